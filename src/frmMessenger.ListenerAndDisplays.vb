' Runs the form's TCP listener, which binds to localServer, accepts clients into the
' clientConnection array and compacts that array between accepts. It also renders online lists,
' status lines and chat messages into the form's list views and rich text box, and writes status
' lines and messages to their log writers. Listener reports through Me.Invoke with the shared args
' array, and ConnectorThread runs on a thread that RequestServerConnection starts. The display
' methods touch controls directly. Fields such as appExit, clientConnection, msgDispBusy and args
' are shared state between these paths.
Option Strict On
Option Explicit On

Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Text
Imports System.IO

Partial Friend Class frmMessenger
    Inherits System.Windows.Forms.Form

#Region " Main Form Fields "

    'Public Windows Controls

    'Other public field.

    'Other fields

#End Region

#Region " Main Form Methods "

    ''' <summary>
    ''' Binds the listening socket once, then loops until appExit is True. Each pass compacts
    ''' clientConnection, sizes it so the next client's slot is its last element, and blocks in
    ''' Accept. Socket errors are turned into status text, and the socket is closed in Finally on
    ''' every exit path.
    ''' </summary>
    Private Sub Listener()

        Dim index As Integer

        'Create socket for listening the incoming connections from clients
        Try
            ' localServer must already hold an IP and port. A bad or busy address surfaces as a
            ' SocketException in the handler below, not as a silent failure.
            localEndPoint = New IPEndPoint(localServer.IP, localServer.port)
            ' An IPv4 TCP stream socket. An IPv6 address in localServer.IP would fail at Bind.
            listenerSocket = New Socket(AddressFamily.InterNetwork, _
                                            SocketType.Stream, _
                                            ProtocolType.Tcp)

            'Set options for listenerSocket

            With listenerSocket
                'Use the local address exclusively
                .SetSocketOption(SocketOptionLevel.Socket, _
                                    SocketOptionName.ExclusiveAddressUse, 1)

                'Do not reuse local addresses
                .SetSocketOption(SocketOptionLevel.Socket, _
                                    SocketOptionName.ReuseAddress, 0)

                'Disable delayed lingering
                .SetSocketOption(SocketOptionLevel.Socket, _
                                    SocketOptionName.DontLinger, 1)

                'Bind the socket to a local end point
                .Bind(localEndPoint)

                'Start listening
                .Listen(System.Int32.MaxValue)
            End With

            'Display the status of the listener
            args(0) = "Server started. Waiting for connection request..."
            ' Invoke runs dlmStatusDisplay on the form's thread and waits for it to finish. args
            ' is a field, so the text placed in args(0) must be set just before each Invoke.
            Me.Invoke(dlmStatusDisplay, args)

            ' appExit is only tested between accepts. While Accept blocks, the loop cannot see a
            ' change until Accept returns or throws.
            Do Until appExit = True

                'Check if there is any dead socket in the client
                'connection list to adjust the listen index and reset
                'the client list to its initial state
                If clientConnection Is Nothing Then

                    'Reset the client list index and resize the client list
                    clientListIndex = 0
                    ' With clientListIndex at 0, this creates a one-slot array whose only slot
                    ' receives the first accepted client.
                    ReDim clientConnection(clientListIndex)

                Else

                    'Client Connection List is already initiated.

                    'Adjust the client list to get the next available index
                    Dim newIndex As Integer = -1

                    'Re-order the client list array so that is does not contain
                    'any null value.
                    For index = 0 To clientConnection.Length - 1
                        ' Compaction example: [A, Nothing, B, Nothing] keeps A at slot 0 (newIndex
                        ' 0). B is found at index 2 with newIndex 1, so it moves to slot 1 and
                        ' slot 2 is cleared. The loop ends with newIndex 1.
                        If Not (clientConnection(index) Is Nothing) Then
                            newIndex += 1
                            If newIndex < index Then
                                clientConnection(newIndex) = _
                                    clientConnection(index)
                                ' Each moved client is told its new slot, so its own listIndex
                                ' stays in step with its position in the array.
                                clientConnection(newIndex).listIndex = _
                                    newIndex
                                clientConnection(index) = Nothing
                            End If
                        End If
                    Next

                    ' newIndex is the last occupied slot, so the next free slot is newIndex + 1.
                    ' In the example, clientListIndex becomes 2 and the array is resized to bounds
                    ' 0..2 with B in slot 1.
                    If newIndex >= 0 Then
                        'There are some active connections
                        clientListIndex = newIndex + 1
                    Else
                        'There is no activate connection, so the list starts again at its first slot
                        clientListIndex = 0
                    End If

                    If clientListIndex > 0 Then
                        ' ReDim Preserve keeps the compacted entries and makes clientListIndex the
                        ' upper bound, so the accepted client lands in the last slot. An array that
                        ' has that size already is kept, so a slot that a client frees meanwhile stays free.
                        If clientListIndex <> clientConnection.Length - 1 Then ReDim Preserve clientConnection(clientListIndex)
                    Else
                        ' Every slot is empty here, so starting over with a single fresh slot
                        ' loses nothing.
                        ReDim clientConnection(clientListIndex)
                    End If

                End If

                ' clientListCount counts the slot about to be filled. Three slots (0..2) give a
                ' count of 3, which is compared with maxAcceptLimit.
                clientListCount = clientListIndex + 1

                'Accept incoming connection
                If clientListCount <= maxAcceptLimit Then
                    ' Accept blocks until a client connects, and its socket goes to the slot at
                    ' clientListIndex. When the count exceeds maxAcceptLimit, no Accept happens
                    ' and the loop repeats the compaction until a client slot frees.
                    clientConnection(clientListIndex) = _
                        New ConnectionClient(listenerSocket.Accept())
                End If

            Loop

        Catch se As SocketException
            ' Errors raised after appExit is set are not reported, so shutting down while Accept
            ' is blocked shows no message.
            If Not (appExit) Then
                ' ErrorCode carries the Winsock error number. Each known number gets its own
                ' status text, and any other number falls to the generic message.
                Select Case se.ErrorCode
                    Case 10013
                        args(0) = "Access permission is denied!"
                    Case 10048
                        args(0) = "Address is already in use!"
                    Case 10049
                        args(0) = "Address is not available!"
                    Case 10056
                        args(0) = "Socket has already been connected!"
                    Case 10057
                        args(0) = "Socket is not connected!"
                    Case 10060
                        args(0) = "Connection attempt timed out!"
                    Case 10061
                        args(0) = "No response from the requested IP and port!"
                    Case Else
                        args(0) = "Network error!"
                        ' The detailed box with the error code and message appears only when
                        ' errMsgOn is set. The status line is shown either way.
                        If errMsgOn Then
                            MessageBox.Show( _
                                Decrypt("kU`_vtG;XIWjGnySEoBSI;awQgU" & _
                                    "Z>zGkjv[Z_NqBCaQ]bljyJhpjxB[dr" & _
                                    "<ZfAcOsl^W>u]w[", _
                                    String.Empty, String.Empty) & _
                                    se.ErrorCode & ". " + se.Message)
                        End If
                End Select
                ' Shows the chosen text on the form's thread, using the same shared args array as
                ' the start-up message.
                Me.Invoke(dlmStatusDisplay, args)
            End If
        Catch ex As Exception
            ' Non-socket failures also stay silent once appExit is set.
            If Not (appExit) Then
                args(0) = "Application error!"
                Me.Invoke(dlmStatusDisplay, args)
            End If

            ' Unlike the status line above, this box is not gated by appExit, only by errMsgOn.
            If errMsgOn Then
                MessageBox.Show( _
                    Decrypt("KgviLyoaawTCHoNfbJzjgBETHd^x_wvQAN=GDkvEPmT" & _
                        "\ilzHL=;_V>XE;lvmz][[", _
                        String.Empty, String.Empty) & ex.Message)
            End If

        Finally
            'close socket
            Try
                ' Cleanup runs on every exit from the loop. The Nothing check covers a failure
                ' before the socket was created.
                If Not (listenerSocket Is Nothing) Then
                    If listenerSocket.Connected Then
                        listenerSocket.Shutdown(SocketShutdown.Both)
                    End If
                    listenerSocket.Close()
                    ' Clearing the field lets other code test listenerSocket Is Nothing to see
                    ' that no listener is open.
                    listenerSocket = Nothing
                End If
                localEndPoint = Nothing
            Catch ex As Exception
                If errMsgOn Then
                    MessageBox.Show( _
                        Decrypt("W\xqLpAfcyhxohc@?bNdUmSgGvvPkE]^LZCGdLD" & _
                            "CsYI;AQO\ju_WjEBotzk_lYlQcoEd?ELUlUa]r[", _
                            String.Empty, String.Empty) & ex.Message)
                End If
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds lvwOnlineList from idList and reselects rows that match rows selected before the
    ''' rebuild. In chat-list-only mode, column 0 is a marker column and the data starts at column
    ''' 1.
    ''' </summary>
    Friend Sub OnlineListDisplay(ByVal idList() As ID)

        Try

            'Remember the currently selected items of the list view
            Dim CurrentLvwItemList() As ListViewItem
            Dim index As Integer
            Dim items As Integer

            CurrentLvwItemList = Nothing
            items = lvwOnlineList.SelectedItems.Count
            Dim startCol As Integer

            'Check if the list view is in chat list only mode
            If chatListOnly Then
                ' startCol shifts every column compared below. With startCol 1, columns 1 to 6
                ' hold name, hostName, IP, serverName, serverHostName and connectToIP.
                startCol = 1
            Else
                startCol = 0
            End If

            If items > 0 Then

                'There are one or more selected items on the list view
                ReDim CurrentLvwItemList(items - 1)
                For index = 0 To items - 1
                    CurrentLvwItemList(index) = lvwOnlineList.SelectedItems(index)
                Next

            End If

            'Clear the current online list view
            With lvwOnlineList
                .BeginUpdate()
                .Items.Clear()
                .EndUpdate()
            End With

            'check if there is at least one element in the online list
            If idList Is Nothing Then
                ' A Nothing idList leaves the view empty and skips the scroll step at the end.
                Exit Sub
            End If

            'Display the current online list elements to the list view
            items = 0

            ' Entries that are Nothing, or whose IP or connectToIP is Nothing, are skipped before
            ' any text is read. Their other fields, such as name and note, are read without a
            ' check.
            For index = 0 To idList.Length - 1

                Dim checkItem As ListViewItem
                If Not (idList(index) Is Nothing) AndAlso Not (idList(index).IP Is Nothing) AndAlso Not (idList(index).connectToIP Is Nothing) Then

                    If startCol > 0 Then
                        If String.Equals(idList(index).note.Trim(), _
                                            String.Empty) Then
                            ' The marker column shows "*" only when the entry's trimmed note is
                            ' non-empty.
                            checkItem = New ListViewItem(String.Empty)
                        Else
                            checkItem = New ListViewItem("*")
                        End If
                        checkItem.SubItems.Add(idList(index).name.Trim())
                    Else
                        checkItem = New ListViewItem(idList(index).name.Trim())
                    End If

                    With checkItem.SubItems
                        .Add(idList(index).hostName.Trim())
                        .Add(idList(index).IP.ToString())
                        .Add(idList(index).serverName.Trim())
                        .Add(idList(index).serverHostName.Trim())
                        .Add(idList(index).connectToIP.ToString())
                    End With

                    ' Rows with a blank name are built but never added. They also do not advance
                    ' items, so items stays equal to the index of the next added row.
                    If Not (String.Equals(idList(index).name.Trim(), String.Empty)) Then
                        With lvwOnlineList
                            .BeginUpdate()
                            .Items.Add(checkItem)
                            .EndUpdate()
                        End With
                        If Not (CurrentLvwItemList Is Nothing) Then
                            Dim indexB As Integer
                            Dim checkItemB As ListViewItem
                            For indexB = 0 To CurrentLvwItemList.Length - 1
                                checkItemB = CurrentLvwItemList(indexB)
                                ' An old row counts as the same entry only when all six data
                                ' columns match exactly. A change in any of them, such as a new
                                ' IP, drops that row's selection.
                                If String.Equals(checkItemB.SubItems(startCol).Text, checkItem.SubItems(startCol).Text) AndAlso _
                                    String.Equals(checkItemB.SubItems(startCol + 1).Text, checkItem.SubItems(startCol + 1).Text) AndAlso _
                                    String.Equals(checkItemB.SubItems(startCol + 2).Text, checkItem.SubItems(startCol + 2).Text) AndAlso _
                                    String.Equals(checkItemB.SubItems(startCol + 3).Text, checkItem.SubItems(startCol + 3).Text) AndAlso _
                                    String.Equals(checkItemB.SubItems(startCol + 4).Text, checkItem.SubItems(startCol + 4).Text) AndAlso _
                                    String.Equals(checkItemB.SubItems(startCol + 5).Text, checkItem.SubItems(startCol + 5).Text) Then
                                    ' items indexes the row just added. This check stops an
                                    ' out-of-range access if the two ever disagree.
                                    If items >= lvwOnlineList.Items.Count Then
                                        Exit For
                                    End If
                                    If startCol > 0 Then
                                        ' The old marker text is carried over to the new row, so a
                                        ' reselected row keeps the marker it showed before the
                                        ' rebuild.
                                        lvwOnlineList.Items(items).SubItems(0).Text = checkItemB.SubItems(0).Text
                                    End If
                                    lvwOnlineList.Items(items).Selected = True
                                    Exit For
                                End If
                                checkItemB = Nothing
                            Next
                        End If
                        items += 1
                    End If
                End If
            Next

            ' Scrolls to the last row, so the newest entry is visible after each rebuild.
            If lvwOnlineList.Items.Count > 0 Then
                lvwOnlineList.EnsureVisible(lvwOnlineList.Items.Count - 1)
            End If
        Catch ex As Exception
            If errMsgOn Then
                MessageBox.Show( _
                    Decrypt("[BrJf`BdSBo]fj_Biaa@YAPiSIvYDlpp>e=SpLbk_gd" & _
                        "mr]rfyW^wFvV=fWMz_qI;`mOl]PcSh]P[", _
                        String.Empty, String.Empty) & ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Appends one status line with the current time and date to lvwStatusDisp and writes the same
    ''' line to swStatLog. Nothing and empty text are ignored.
    ''' </summary>
    Friend Sub StatusDisplay(ByVal sText As String)

        Try
            If sText Is Nothing Then Exit Sub          'Check if the string is valid.
            If String.Equals(sText, String.Empty) Then Exit Sub 'Check if the string has any value.

            ' Text after the first null character is dropped. For example, "Ready" followed by a
            ' null and further text is shown as "Ready".
            Dim nullCharIndex As Integer = sText.IndexOf(vbNullChar)

            ' Time and date are read once, so the list view row and the log line carry identical
            ' stamps.
            Dim timeText As String = DateAndTime.Now.ToLongTimeString
            Dim dateText As String = Format(DateAndTime.Now, "MMM dd, yyyy")

            ' When statDispLimit is Int32.MaxValue, a count above it can never occur, so the
            ' threshold becomes MaxValue - 1000. The list is cleared before the new row is added,
            ' so after a clear it holds just that row. With a limit of 100 and 101 rows, the list
            ' is emptied and the new line becomes row 0.
            If (statDispLimit < System.Int32.MaxValue AndAlso lvwStatusDisp.Items.Count > statDispLimit) OrElse _
                (statDispLimit = System.Int32.MaxValue AndAlso lvwStatusDisp.Items.Count > (statDispLimit - 1000)) Then
                'Clear the status/error display when it exceeds its limit
                With lvwStatusDisp
                    .BeginUpdate()
                    .Items.Clear()
                    .EndUpdate()
                End With
            End If

            'Write to the status listview control.
            If nullCharIndex >= 0 Then
                sText = sText.Substring(0, nullCharIndex)
            End If

            Dim lvwItem As New ListViewItem(sText)
            lvwItem.SubItems.Add(timeText)
            lvwItem.SubItems.Add(dateText)

            With lvwStatusDisp
                .BeginUpdate()
                .Items.Add(lvwItem)
                .EndUpdate()
                If lvwStatusDisp.Items.Count > 0 Then
                    .EnsureVisible(lvwStatusDisp.Items.Count - 1)
                End If
                ' Refresh repaints at once, so the line shows even if the form's thread stays busy
                ' after this call.
                .Refresh()
            End With

            'Write to the log file.
            Dim sbStatMsg As New StringBuilder

            ' The log format is "text (time. date)" followed by CR LF, one line per status call.
            With sbStatMsg
                .Append(sText)
                .Append(" (")
                .Append(timeText)
                .Append(". ")
                .Append(dateText)
                .Append(")")
                .Append(ControlChars.CrLf)
            End With

            ' Writing is skipped when the log writer was never opened or its stream is gone.
            If Not (swStatLog Is Nothing) AndAlso Not (swStatLog.BaseStream Is Nothing) Then
                swStatLog.Write(sbStatMsg.ToString)
            End If

            sbStatMsg = Nothing

        Catch ex As Exception
            If errMsgOn Then
                MessageBox.Show( _
                    Decrypt("iLXzboEv>i;MsPt?UdSLgePeA?fgVBzWrsMKiIBHF\EvB" & _
                        "W_KaCAqq<H`iiJqKrBUFy;]<[", _
                        String.Empty, String.Empty) & ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Appends one formatted message to rtbMsgDisp and swMsgLog, decrypting its content first if it
    ''' carries the encryption marker. msgDispBusy makes a call that arrives while another is
    ''' running return at once, so that message is dropped rather than queued.
    ''' </summary>
    Friend Sub MessageDisplay(ByVal Message As DispMessage)

        Try

            If msgDispBusy Then Exit Sub
            If Message Is Nothing Then Exit Sub

            ' The flag is cleared on the normal path and in the handler, so an exception cannot
            ' leave later messages blocked.
            msgDispBusy = True

            'Clear the message display when it exceeds its limit
            If (msgDispLimit < System.Int32.MaxValue AndAlso rtbMsgDisp.Text.Trim.Length > msgDispLimit) OrElse _
                (msgDispLimit = System.Int32.MaxValue AndAlso rtbMsgDisp.Text.Trim.Length > (msgDispLimit - 1000)) Then
                ' The limit is measured on the trimmed text length. The same MaxValue - 1000 rule
                ' as in StatusDisplay applies when the limit is Int32.MaxValue.
                rtbMsgDisp.Text = String.Empty
            End If

            'Decrypt the message content, if encrypted
            Dim sDecryptedMsg As String
            ' The marker is the hash of a fixed tag, and its presence is tested by a substring
            ' search. When it is found, everything after the first sMessageKey.Length characters
            ' is passed to Decrypt with homeSite.
            Dim sMessageKey As String = Hash("<MsgEncrypt>")

            If sMessageKey.Length <= Message.msgContent.Length Then
                If Message.msgContent.IndexOf(sMessageKey) >= 0 Then
                    If sMessageKey.Length < Message.msgContent.Length Then
                        sDecryptedMsg = Decrypt(Message.msgContent.Substring( _
                            sMessageKey.Length), _
                            String.Empty, _
                            homeSite)
                    Else
                        ' Content that consists only of the marker yields an empty body, while the
                        ' header is still shown.
                        sDecryptedMsg = String.Empty
                    End If
                Else
                    'Not encrypted
                    sDecryptedMsg = Message.msgContent
                End If
            Else
                'Not encrypted
                sDecryptedMsg = Message.msgContent
            End If

            'Write to the message text box control.  Note: the
            'StringBulder class is much faster than the String class
            'for appending multiple strings.

            Dim sbText As New StringBuilder

            ' The block reads "(sender. MMM dd, yyyy. long time)", then the body, then a blank
            ' line that separates it from the next message.
            With sbText
                .Append("(")
                .Append(Message.msgSender)
                .Append(". ")
                .Append(Format(Message.msgDateTime, _
                                  "MMM dd, yyyy"))
                .Append(". ")
                .Append(Message.msgDateTime.ToLongTimeString)
                .Append(")")
                .Append(ControlChars.CrLf)
                .Append(sDecryptedMsg)
                .Append(ControlChars.CrLf)
                .Append(ControlChars.CrLf)
            End With

            sDecryptedMsg = String.Empty

            'insert text
            rtbMsgDisp.AppendText(sbText.ToString)
            ' ScrollToCaret relies on AppendText leaving the caret at the end of the text, so the
            ' new message is scrolled into view.
            rtbMsgDisp.ScrollToCaret()

            'Write the message into the message log file.
            If Not (swMsgLog Is Nothing) Then
                ' The log gets the same formatted block that was appended to the display.
                If Not (swMsgLog.BaseStream Is Nothing) Then
                    If msgEncrypt Then
                        swMsgLog.Write(sbText.ToString)
                    Else
                        swMsgLog.Write(sbText.ToString)
                    End If
                End If
            End If

            msgDispBusy = False

        Catch ex As Exception
            If errMsgOn Then
                MessageBox.Show( _
                    Decrypt("[]=TSJH\caa?uPhubys=TUkgG?>ASOHOhe`LuShSFzI" & _
                        "ZKGWo<UjHvyafT^SglrGp_kdIT]e[", String.Empty, _
                        String.Empty) & ex.Message)
            End If
            msgDispBusy = False
        End Try

    End Sub

    ''' <summary>
    ''' Runs on its own thread. It creates a new Connector in activeConnector and calls Connect. It
    ''' then clears linkServerList if no client or server connection still has a connectID. Finally,
    ''' it sets the connect and disconnect controls on the form's thread.
    ''' </summary>
    Private Sub ConnectorThread()

        Dim index As Integer
        Dim link As Boolean

        Try

            activeConnector = New Connector()
            activeConnector.Connect()

            'Check if there is still any linked connection
            link = False

            ' Client links are checked only in serverMode. Server links are checked in either
            ' mode, but only if no client link was found.
            If serverMode AndAlso Not (clientConnection Is Nothing) Then
                For index = 0 To clientConnection.Length - 1
                    If Not (clientConnection(index) Is Nothing) AndAlso _
                        Not (clientConnection(index).connectID Is Nothing) Then
                        link = True
                        Exit For
                    End If
                Next
            End If

            If Not (link) AndAlso Not (serverConnection Is Nothing) Then
                For index = 0 To serverConnection.Length - 1
                    If Not (serverConnection(index) Is Nothing) AndAlso _
                        Not (serverConnection(index).connectID Is Nothing) Then
                        link = True
                        Exit For
                    End If
                Next
            End If

            ' linkServerList survives only while at least one connection, client or server, has a
            ' connectID.
            If Not (link) Then
                linkServerList = Nothing
            End If

        Catch ex As Exception
            If errMsgOn Then
                MessageBox.Show( _
                    Decrypt("CzGiCFr`\HHG_nIAMJhZculskDgbasjqMoq^DVUjPUD?" & _
                        "CCFOK`px^qzf=S]IfWF]yZszcGO[]", _
                        String.Empty, String.Empty) & ex.Message)
            End If
        Finally

            Try
                ' Control states are set in Finally, so they are refreshed whether Connect
                ' succeeds or throws. This is the connector's thread, so the form's thread sets them.
                Me.Invoke(New MethodInvoker(Sub()
                ' In server mode, mreConnect is reset, the Connect controls follow OkToConnect,
                ' and Disconnect and mniTooConList are enabled only while onlineList exists.
                If (serverMode) Then
                    mreConnect.Reset()
                    If OkToConnect() Then
                        ' Each control's Enabled property is set only when it differs from the
                        ' wanted state, so controls already in that state are left untouched.
                        If Not (btnConnect.Enabled) Then btnConnect.Enabled = True
                        If Not (ddlSelectServer.Enabled) Then ddlSelectServer.Enabled = True
                    Else
                        If btnConnect.Enabled Then btnConnect.Enabled = False
                        If ddlSelectServer.Enabled Then ddlSelectServer.Enabled = False
                    End If
                    If onlineList Is Nothing Then
                        If btnDisconnect.Enabled Then btnDisconnect.Enabled = False
                        If mniTooConList.Enabled Then mniTooConList.Enabled = False
                    Else
                        If Not (btnDisconnect.Enabled) Then btnDisconnect.Enabled = True
                        If Not (mniTooConList.Enabled) Then mniTooConList.Enabled = True
                    End If
                Else
                    ' In client mode, Disconnect is always the opposite of Connect: when a new
                    ' connection is allowed, only Connect and the server list are enabled.
                    If OkToConnect() Then
                        If btnDisconnect.Enabled Then btnDisconnect.Enabled = False
                        If Not (btnConnect.Enabled) Then btnConnect.Enabled = True
                        If Not (ddlSelectServer.Enabled) Then ddlSelectServer.Enabled = True
                    Else
                        If btnConnect.Enabled Then btnConnect.Enabled = False
                        If ddlSelectServer.Enabled Then ddlSelectServer.Enabled = False
                        If Not (btnDisconnect.Enabled) Then btnDisconnect.Enabled = True
                    End If
                End If
                End Sub))
            Catch
            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Starts ConnectorThread on a new thread and returns at once, so the caller's thread never
    ''' waits for Connect. IsBackground is not set, so the thread stays a foreground thread that can
    ''' keep the process alive until Connect returns.
    ''' </summary>
    Private Sub RequestServerConnection()

        Try
            Dim connectorThreadObj As Thread
            connectorThreadObj = New Thread(AddressOf ConnectorThread)
            connectorThreadObj.Start()
        Catch ex As Exception
            If errMsgOn Then
                MessageBox.Show( _
                    Decrypt("[LJ=nm?HG;Z`Z<gjFUg_z]f?paHWTT^xijNSov>DfIHPg" & _
                        "MszKn=tykgzlLzlq@_>OvvJgXTP^fl@oZGEz]][", _
                        String.Empty, String.Empty) & ex.Message)
            End If
        End Try

    End Sub

#End Region

End Class
