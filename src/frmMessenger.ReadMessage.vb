' Moves pending notes from the online user list into the sender list and shows them in the message
' display window. Notes come from the selected rows whose status column holds "*", or from every
' online entry with a non-empty note when nothing or everything is selected. Each note is matched
' to an existing sender by name, host, IP, server host and server IP, or appended as a new sender.
' Text after the hashed encryption marker is decrypted, and the note is then cleared in the online
' list. If any sender results, an open display window is refilled; otherwise ShowUnreadMessage is
' called.
Imports Microsoft.Win32
Imports System.Media
Imports System.Runtime.Remoting

Partial Friend Class frmMessenger
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works entirely on form-level state: onlineList, senderList, winMsgDisp, homeSite,
    ''' chatListOnly and errMsgOn. Nothing happens unless onlineList exists, the online list view
    ''' has at least one row and chatListOnly is set. Any exception is caught and is reported only
    ''' when errMsgOn is set.
    ''' </summary>
    Private Sub ReadMessage()
        Dim ctr, numOldSenders, onlineCtr, noteLength, numUsers, hashPos, numSelUsers, UIndex, senderCtr As Integer
        Dim lvwItem As ListViewItem
        Dim showUser As Boolean
        Dim decryptErr As String = Nothing
        ' The marker looked for inside each note is the hash of the literal tag, not the tag
        ' itself. Whatever follows the marker is treated as ciphertext for Decrypt.
        Dim hashMessageEncr As String = Hash("<MsgEncrypt>")
        Dim status, userName, userHostName, userIP, userServerHostName, userServerIP, onlineServerHostName, onlineServerIP, onlineName, onlineHostName, onlineIP As String
        Dim msgDecryptErr As String = Nothing
        Try
            ' With no display window open, the old sender list is dropped, so numOldSenders and
            ' UIndex stay 0 and the list is rebuilt from scratch. With a window open, UIndex
            ' starts after the existing senders, so new senders are appended and old ones keep
            ' their positions.
            numOldSenders = 0
            UIndex = 0
            If winMsgDisp Is Nothing Then
                If senderList IsNot Nothing Then senderList = Nothing
            ElseIf senderList IsNot Nothing Then
                numOldSenders = senderList.Length
                UIndex = numOldSenders
            End If
            numUsers = lvwOnlineList.Items.Count
            numSelUsers = lvwOnlineList.SelectedItems.Count
            If onlineList IsNot Nothing AndAlso numUsers > 0 AndAlso chatListOnly Then
                ' A selection that is empty or covers every row falls through to the all-entries
                ' branch, which scans onlineList directly instead of the selected rows.
                If numSelUsers > 0 AndAlso numSelUsers <> numUsers Then
                    For ctr = 0 To numSelUsers - 1
                        ' Columns are read by fixed position, and column 4 is skipped. Only the
                        ' five identity columns and the status column matter here.
                        With lvwOnlineList.SelectedItems.Item(ctr)
                            ' Status
                            status = .SubItems(0).Text
                            ' User name
                            userName = .SubItems(1).Text
                            ' Host name
                            userHostName = .SubItems(2).Text
                            ' IP
                            userIP = .SubItems(3).Text
                            ' Server host name
                            userServerHostName = .SubItems(5).Text
                            ' Server IP
                            userServerIP = .SubItems(6).Text
                        End With
                        ' Only rows marked "*" are processed. The mark is cleared inside
                        ' BeginUpdate/EndUpdate before the matching online entry is searched for.
                        If String.Equals(status, "*") = True Then
                            With lvwOnlineList
                                .BeginUpdate()
                                .SelectedItems.Item(ctr).SubItems(0).Text = String.Empty
                                .EndUpdate()
                            End With

                            ' Locates the selected row in onlineList by its five identity fields,
                            ' skipping empty slots.
                            For onlineCtr = 0 To onlineList.Length - 1
                                If onlineList(onlineCtr) IsNot Nothing Then
                                    With onlineList(onlineCtr)
                                        onlineName = .name
                                        onlineHostName = .hostName
                                        onlineIP = .IP.ToString
                                        onlineServerHostName = .serverHostName
                                        onlineServerIP = .connectToIP.ToString
                                    End With

                                    ' Name, host name and server host name compare
                                    ' case-insensitively; IP and server IP compare as exact
                                    ' ToString text. For example, "Ann" on "PC1" matches "ann" on
                                    ' "pc1" only when both IP strings are also identical.
                                    If String.Equals(userName.ToLower, onlineName.ToLower) AndAlso _
                                        String.Equals(userHostName.ToLower, onlineHostName.ToLower) AndAlso _
                                        String.Equals(userIP, onlineIP) AndAlso _
                                        String.Equals(userServerHostName.ToLower, onlineServerHostName.ToLower) AndAlso _
                                            String.Equals(userServerIP, onlineServerIP) = True Then

                                        ' Only the first numOldSenders entries are checked, so a
                                        ' sender appended earlier in this same call is never
                                        ' matched again. Exit For leaves senderCtr at the matching
                                        ' index, and the showUser branch writes into
                                        ' senderList(senderCtr).
                                        showUser = False
                                        If numOldSenders > 0 Then
                                            For senderCtr = 0 To numOldSenders - 1
                                                With senderList(senderCtr)
                                                    If String.Equals(userName.ToLower, .name.ToLower) AndAlso _
                                                        String.Equals(userHostName.ToLower, .hostName.ToLower) AndAlso _
                                                        String.Equals(userIP, .IP.ToString) AndAlso _
                                                        String.Equals(userServerHostName.ToLower, .serverHostName.ToLower) AndAlso _
                                                            String.Equals(userServerIP, .connectToIP.ToString) = True Then
                                                        showUser = True
                                                        Exit For
                                                    End If
                                                End With
                                            Next senderCtr
                                        End If

                                        If showUser Then
                                            noteLength = onlineList(onlineCtr).note.Length
                                            ' Note rules: a note shorter than the marker, or with
                                            ' no marker, is stored unchanged plus two CrLf. With a
                                            ' marker, text before it stays plain and text after it
                                            ' is decrypted with homeSite. If fewer than two
                                            ' characters follow the marker, the stored note
                                            ' becomes empty.
                                            If hashMessageEncr.Length <= noteLength Then
                                                hashPos = onlineList(onlineCtr).note.IndexOf(hashMessageEncr)
                                                If hashPos >= 0 Then
                                                    ' Example: with an 8-character marker at position 5
                                                    ' in a 20-character note, 5 + 8 + 1 = 14 < 20.
                                                    ' Substring(0, 5) is kept and Substring(13), the
                                                    ' last 7 characters, goes to Decrypt. For a
                                                    ' 14-character note, 14 < 14 fails and the note is
                                                    ' stored empty.
                                                    If hashPos + hashMessageEncr.Length + 1 < noteLength Then
                                                        If hashPos > 0 Then
                                                            senderList(senderCtr).note = _
                                                                onlineList(onlineCtr).note.Substring(0, hashPos) & _
                                                                Decrypt(onlineList(onlineCtr).note.Substring(hashPos + hashMessageEncr.Length), String.Empty, homeSite, decryptErr) & _
                                                                ControlChars.CrLf & ControlChars.CrLf
                                                        Else
                                                            ' When the marker opens the note, nothing is kept in
                                                            ' plain text and everything after it is decrypted.
                                                            senderList(senderCtr).note = _
                                                                Decrypt(onlineList(onlineCtr).note.Substring(hashMessageEncr.Length), String.Empty, homeSite, decryptErr) & _
                                                                ControlChars.CrLf & ControlChars.CrLf
                                                        End If
                                                    Else
                                                        senderList(senderCtr).note = String.Empty
                                                    End If
                                                Else
                                                    senderList(senderCtr).note = _
                                                        onlineList(onlineCtr).note & _
                                                        ControlChars.CrLf & ControlChars.CrLf
                                                End If
                                            Else
                                                senderList(senderCtr).note = _
                                                    onlineList(onlineCtr).note & _
                                                    ControlChars.CrLf & ControlChars.CrLf
                                            End If

                                            ' Clearing the online note after copying stops the
                                            ' same text from being moved again on a later call.
                                            onlineList(onlineCtr).note = String.Empty
                                            ' Stops at the first matching online entry, so one
                                            ' selected row feeds at most one sender.
                                            Exit For
                                        Else
                                            ' Grows the array by exactly one slot and builds the
                                            ' new sender from the online entry. Its note is then
                                            ' overwritten with the processed text by the same
                                            ' rules as above.
                                            ReDim Preserve senderList(UIndex)
                                            senderList(UIndex) = New ID(onlineList(onlineCtr))

                                            noteLength = onlineList(onlineCtr).note.Length
                                            If hashMessageEncr.Length <= noteLength Then
                                                hashPos = onlineList(onlineCtr).note.IndexOf(hashMessageEncr)
                                                If hashPos >= 0 Then
                                                    If hashPos + hashMessageEncr.Length + 1 < noteLength Then
                                                        If hashPos > 0 Then
                                                            senderList(UIndex).note = _
                                                                onlineList(onlineCtr).note.Substring(0, hashPos) & _
                                                                Decrypt(onlineList(onlineCtr).note.Substring(hashPos + hashMessageEncr.Length), String.Empty, homeSite, decryptErr) & _
                                                                ControlChars.CrLf & ControlChars.CrLf
                                                        Else
                                                            senderList(UIndex).note = _
                                                                Decrypt(onlineList(onlineCtr).note.Substring(hashMessageEncr.Length), String.Empty, homeSite, decryptErr) & _
                                                                ControlChars.CrLf & ControlChars.CrLf
                                                        End If
                                                    Else
                                                        senderList(UIndex).note = String.Empty
                                                    End If
                                                Else
                                                    senderList(UIndex).note = _
                                                        onlineList(onlineCtr).note & _
                                                        ControlChars.CrLf & ControlChars.CrLf
                                                End If
                                            Else
                                                senderList(UIndex).note = _
                                                    onlineList(onlineCtr).note & _
                                                    ControlChars.CrLf & ControlChars.CrLf
                                            End If
                                            onlineList(onlineCtr).note = String.Empty

                                            ' UIndex advances only for appended senders. Updating
                                            ' an existing sender leaves it unchanged.
                                            UIndex += 1
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next onlineCtr
                        End If
                    Next ctr
                Else
                    ' All-entries branch: every non-empty status mark in the view is cleared
                    ' first, whether or not its entry carries a note.
                    With lvwOnlineList
                        For ctr = 0 To numUsers - 1
                            If String.Equals(.Items.Item(ctr).SubItems(0).Text, String.Empty) = False Then
                                .BeginUpdate()
                                .Items.Item(ctr).SubItems(0).Text = String.Empty
                                .EndUpdate()
                            End If
                        Next ctr
                    End With

                    ' Only entries with a non-empty note are considered. They go through the same
                    ' identity match and note rules as in the selected-row branch.
                    For ctr = 0 To onlineList.Length - 1
                        If onlineList(ctr) IsNot Nothing Then
                            If String.Equals(onlineList(ctr).note, String.Empty) = False Then
                                With onlineList(ctr)
                                    userName = .name
                                    userHostName = .hostName
                                    userIP = .IP.ToString
                                    userServerHostName = .serverHostName
                                    userServerIP = .connectToIP.ToString
                                End With

                                showUser = False
                                If numOldSenders > 0 Then
                                    For senderCtr = 0 To numOldSenders - 1
                                        With senderList(senderCtr)
                                            If String.Equals(userName.ToLower, .name.ToLower) AndAlso _
                                                String.Equals(userHostName.ToLower, .hostName.ToLower) AndAlso _
                                                String.Equals(userIP, .IP.ToString) AndAlso _
                                                String.Equals(userServerHostName.ToLower, .serverHostName.ToLower) AndAlso _
                                                    String.Equals(userServerIP, .connectToIP.ToString) = True Then
                                                showUser = True
                                                Exit For
                                            End If
                                        End With
                                    Next senderCtr
                                End If

                                ' senderCtr again holds the matched old sender's index, because
                                ' the search loop exits early on a match.
                                If showUser Then
                                    noteLength = onlineList(ctr).note.Length
                                    If hashMessageEncr.Length <= noteLength Then
                                        hashPos = onlineList(ctr).note.IndexOf(hashMessageEncr)
                                        If hashPos >= 0 Then
                                            If hashPos + hashMessageEncr.Length + 1 < noteLength Then
                                                If hashPos > 0 Then
                                                    senderList(senderCtr).note = _
                                                        onlineList(ctr).note.Substring(0, hashPos) & _
                                                        Decrypt(onlineList(ctr).note.Substring(hashPos + hashMessageEncr.Length), String.Empty, homeSite, decryptErr) & _
                                                        ControlChars.CrLf & ControlChars.CrLf
                                                Else
                                                    senderList(senderCtr).note = _
                                                        Decrypt(onlineList(ctr).note.Substring(hashMessageEncr.Length), String.Empty, homeSite, decryptErr) & _
                                                        ControlChars.CrLf & ControlChars.CrLf
                                                End If
                                            Else
                                                senderList(senderCtr).note = String.Empty
                                            End If
                                        Else
                                            senderList(senderCtr).note = _
                                                onlineList(ctr).note & _
                                                ControlChars.CrLf & ControlChars.CrLf
                                        End If
                                    Else
                                        senderList(senderCtr).note = _
                                            onlineList(ctr).note & _
                                            ControlChars.CrLf & ControlChars.CrLf
                                    End If
                                    onlineList(ctr).note = String.Empty
                                Else
                                    ' No old sender matched, so this entry becomes a new sender at
                                    ' the end of the array.
                                    ReDim Preserve senderList(UIndex)
                                    senderList(UIndex) = New ID(onlineList(ctr))

                                    noteLength = onlineList(ctr).note.Length
                                    If hashMessageEncr.Length <= noteLength Then
                                        hashPos = onlineList(ctr).note.IndexOf(hashMessageEncr)
                                        If hashPos >= 0 Then
                                            If hashPos + hashMessageEncr.Length + 1 < noteLength Then
                                                If hashPos > 0 Then
                                                    senderList(UIndex).note = _
                                                        onlineList(ctr).note.Substring(0, hashPos) & _
                                                        Decrypt(onlineList(ctr).note.Substring(hashPos + hashMessageEncr.Length), String.Empty, homeSite, decryptErr) & _
                                                        ControlChars.CrLf & ControlChars.CrLf
                                                Else
                                                    senderList(UIndex).note = _
                                                        Decrypt(onlineList(ctr).note.Substring(hashMessageEncr.Length), String.Empty, homeSite, decryptErr) & _
                                                        ControlChars.CrLf & ControlChars.CrLf
                                                End If
                                            Else
                                                senderList(UIndex).note = String.Empty
                                            End If
                                        Else
                                            senderList(UIndex).note = _
                                                onlineList(ctr).note & _
                                                ControlChars.CrLf & ControlChars.CrLf
                                        End If
                                    Else
                                        senderList(UIndex).note = _
                                            onlineList(ctr).note & _
                                            ControlChars.CrLf & ControlChars.CrLf
                                    End If
                                    onlineList(ctr).note = String.Empty

                                    UIndex += 1
                                End If
                            End If
                        End If
                    Next ctr
                End If

                ' UIndex is above zero if a sender was appended or if old senders already existed
                ' with the window open. A call that only updates existing senders therefore still
                ' refreshes an open window.
                If UIndex > 0 Then
                    If winMsgDisp Is Nothing Then
                        ' Used when no display window exists; senderList then holds only the
                        ' senders found in this call.
                        ShowUnreadMessage()
                    Else
                        With winMsgDisp
                            With .lvwSenderList
                                .BeginUpdate()
                                ' The sender view is emptied and rebuilt from senderList(0)
                                ' through senderList(UIndex - 1), covering old and new senders in
                                ' array order.
                                .Items.Clear()
                                .EndUpdate()
                            End With
                            For ctr = 0 To UIndex - 1
                                ' Row layout: name, then host name, IP, server name, server host
                                ' name and server IP as sub-items.
                                lvwItem = New ListViewItem(senderList(ctr).name)
                                With lvwItem.SubItems
                                    .Add(senderList(ctr).hostName)
                                    .Add(senderList(ctr).IP.ToString)
                                    .Add(senderList(ctr).serverName)
                                    .Add(senderList(ctr).serverHostName)
                                    .Add(senderList(ctr).connectToIP.ToString)
                                End With
                                With winMsgDisp.lvwSenderList
                                    .BeginUpdate()
                                    .Items.Add(lvwItem)
                                    .EndUpdate()
                                End With
                            Next ctr

                            ' The first sender is selected and its note shown. The text box is
                            ' rewritten only when the trimmed texts differ, and the trailing CrLf
                            ' pairs are trimmed off.
                            If .lvwSenderList.Items(0).Selected = False Then .lvwSenderList.Items(0).Selected = True
                            If String.Equals(.rtbMsgDisp.Text.Trim, senderList(0).note.Trim) = False Then
                                .rtbMsgDisp.Text = senderList(0).note.TrimEnd
                            End If
                            ' Re-enables the sender list and buttons if they are off and moves
                            ' focus to the reply box. The window is then brought forward and
                            ' repainted.
                            If .lvwSenderList.Enabled = False Then .lvwSenderList.Enabled = True
                            If .btnSelectAll.Enabled = False Then .btnSelectAll.Enabled = True
                            If .btnReply.Enabled = False Then .btnReply.Enabled = True
                            .rtbReply.Focus()
                        End With
                        winMsgDisp.BringToFront()
                        winMsgDisp.Refresh()
                    End If
                End If
            End If
        Catch ex As Exception
            ' The report shows a decrypted fixed text followed by the exception message, and
            ' appears only while errMsgOn is set.
            If errMsgOn Then MessageBox.Show(Decrypt("[mN]qf@uKWxLKqIGUqomsoSwMyDHITzAfXUIO`JD_\NA[?_aVmsgqBnrsEcoY@E_U]Z[", String.Empty, String.Empty, msgDecryptErr) & ex.Message)
        End Try
    End Sub

End Class
