' Saves the messenger window's layout and tells open connections to stop when the form closes. The
' handler first closes any companion windows that were created. It then copies the window
' position, restore size, panel and group box sizes, word-wrap settings, the server list
' selection, and list view column positions and widths into either the svr-prefixed or the
' cli-prefixed variables, depending on serverMode. Next it writes a NUL-terminated stop notice to
' every live entry of serverConnection and clientConnection. A Finally block appends a timestamped
' line to the status log, closes both logs and, past a counter limit, shows a message box. The
' handler never changes the CancelEventArgs, so it does not cancel the close.
#Region "Imports"
Imports System.Text
Imports System.Net.Sockets
Imports Microsoft.VisualBasic.ControlChars
Imports System.ComponentModel
#End Region

Partial Friend Class frmMessenger
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All the saving and notifying sits in one Try. Any failure skips straight to the error
    ''' message, for example a list view with fewer columns than a loop below reads. The Finally
    ''' still writes and closes the logs, and because e is left alone the form closes either way.
    ''' </summary>
    Private Sub frmMessenger_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' x is reused as the column position by every column loop below.
            Dim x As Integer
            Dim minWidth As Integer
            ' Each companion window is closed only if its reference is set; a reference still at
            ' Nothing is skipped. These closes happen before any layout is read or any connection
            ' is told to stop.
            If Not (winAccList Is Nothing) Then
                winAccList.Close()
            End If
            If Not (winConList Is Nothing) Then
                winConList.Close()
            End If
            If Not (winMsgDisp Is Nothing) Then
                winMsgDisp.Close()
            End If
            If Not (winFlash Is Nothing) Then
                winFlash.Close()
            End If
            ' Any saved column width at or below 3 is replaced by 3. A column dragged to width 0
            ' is stored as 3, and one 120 wide is stored as 120, so a stored width never falls
            ' below 3.
            minWidth = 3
            ' serverMode chooses which variables receive the layout: the svr-prefixed ones in
            ' server mode, the cli-prefixed ones otherwise. Each mode keeps its own saved layout,
            ' and only the active mode's values are overwritten.
            If serverMode Then
                ' Position rule for a maximized window: svrMaxWin is True and the origin is 0,0. A
                ' Normal window stores its real Left and Top. A minimized window stores False with
                ' 0,0, because a minimized form's Left and Top do not give the spot it is restored
                ' to.
                If Me.WindowState = FormWindowState.Maximized Then
                    svrMaxWin = True
                    svrLeft = 0
                    svrTop = 0
                Else
                    svrMaxWin = False
                    If Me.WindowState = FormWindowState.Normal Then
                        svrLeft = Me.Left
                        svrTop = Me.Top
                    Else
                        svrLeft = 0
                        svrTop = 0
                    End If
                End If
                ' Width and Height are saved as the restore size, so a maximized or minimized
                ' window stores the size it returns to.
                If Me.WindowState = FormWindowState.Normal Then
                    svrWidth = Me.Width
                    svrHeight = Me.Height
                Else
                    svrWidth = Me.RestoreBounds.Width
                    svrHeight = Me.RestoreBounds.Height
                End If

                ' Panel and group box sizes are read as they are at this moment, whatever the
                ' window state. Unlike the form size, they have no separate restore value.
                svrPanMainWidth = panMain.Width
                svrPanMainHeight = panMain.Height

                svrPanMsgWidth = panMsg.Width
                svrPanMsgHeight = panMsg.Height

                svrMsgDispWidth = gbxMsgDisp.Width
                svrMsgDispHeight = gbxMsgDisp.Height
                ' The two word-wrap check boxes are saved as plain Booleans next to the sizes of
                ' the group boxes they belong to.
                svrMsgDispWW = cbxMsgDispWordWrap.Checked

                svrMsgInputWidth = gbxMsgInput.Width
                svrMsgInputHeight = gbxMsgInput.Height
                svrMsgInputWW = cbxMsgInputWordWrap.Checked

                svrPanSelWidth = panSel.Width
                svrPanSelHeight = panSel.Height

                svrPanStatWidth = panStatus.Width
                svrPanStatHeight = panStatus.Height

                ' SelectedIndex is -1 when nothing is chosen in ddlSelectServer, and that -1 is
                ' saved as it is.
                svrListIndex = ddlSelectServer.SelectedIndex
                svrPanListWidth = panList.Width
                svrPanListHeight = panList.Height

                svrChatWidth = gbxChatList.Width
                svrChatHeight = gbxChatList.Height

                svrOnlineWidth = gbxOnlineList.Width
                svrOnlineHeight = gbxOnlineList.Height

                ' Each status column is found by its header text, not by a fixed position. Its
                ' place in Columns goes into an Index variable, and its width, clamped to
                ' minWidth, goes into a Width variable. The loop reads exactly three columns, so
                ' lvwStatusDisp must have at least three. Otherwise Columns(x) throws, control
                ' jumps to the Catch, and the stop notices below are skipped. A header that
                ' matches no Case leaves its pair of variables holding their earlier values.
                For x = 0 To 2
                    Select Case lvwStatusDisp.Columns(x).Text
                        Case "Message"
                            svrStatMsgIndex = x
                            If lvwStatusDisp.Columns(x).Width > minWidth Then
                                svrStatMsgWidth = lvwStatusDisp.Columns(x).Width
                            Else
                                svrStatMsgWidth = minWidth
                            End If

                        Case "Time"
                            svrStatTimeIndex = x
                            If lvwStatusDisp.Columns(x).Width > minWidth Then
                                svrStatTimeWidth = lvwStatusDisp.Columns(x).Width
                            Else
                                svrStatTimeWidth = minWidth
                            End If

                        Case "Date"
                            svrStatDateIndex = x
                            If lvwStatusDisp.Columns(x).Width > minWidth Then
                                svrStatDateWidth = lvwStatusDisp.Columns(x).Width
                            Else
                                svrStatDateWidth = minWidth
                            End If

                    End Select
                Next x

                ' Same header lookup for the six chat list columns. For example, if "User IP" is
                ' the third column with width 2, svrChatUsrIPIndex becomes 2 and svrChatUsrIPWidth
                ' becomes 3.
                For x = 0 To 5
                    Select Case lvwChatList.Columns(x).Text
                        Case "User Name"
                            svrChatUsrNameIndex = x
                            If lvwChatList.Columns(x).Width > minWidth Then
                                svrChatUsrNameWidth = lvwChatList.Columns(x).Width
                            Else
                                svrChatUsrNameWidth = minWidth
                            End If

                        Case "User Host"
                            svrChatUsrHostIndex = x
                            If lvwChatList.Columns(x).Width > minWidth Then
                                svrChatUsrHostWidth = lvwChatList.Columns(x).Width
                            Else
                                svrChatUsrHostWidth = minWidth
                            End If

                        Case "User IP"
                            svrChatUsrIPIndex = x
                            If lvwChatList.Columns(x).Width > minWidth Then
                                svrChatUsrIPWidth = lvwChatList.Columns(x).Width
                            Else
                                svrChatUsrIPWidth = minWidth
                            End If
                        Case "Server Name"
                            svrChatSvrNameIndex = x
                            If lvwChatList.Columns(x).Width > minWidth Then
                                svrChatSvrNameWidth = lvwChatList.Columns(x).Width
                            Else
                                svrChatSvrNameWidth = minWidth
                            End If
                        Case "Server Host"
                            svrChatSvrHostIndex = x
                            If lvwChatList.Columns(x).Width > minWidth Then
                                svrChatSvrHostWidth = lvwChatList.Columns(x).Width
                            Else
                                svrChatSvrHostWidth = minWidth
                            End If

                        Case "Server IP"
                            svrChatSvrIPIndex = x
                            If lvwChatList.Columns(x).Width > minWidth Then
                                svrChatSvrIPWidth = lvwChatList.Columns(x).Width
                            Else
                                svrChatSvrIPWidth = minWidth
                            End If

                    End Select
                Next x

                ' -1 means no Msg column was found. It stays -1 whenever chatListOnly is False,
                ' because the online list is then read as six columns with no Msg case.
                svrOnlineFlagIndex = -1
                If chatListOnly Then
                    ' With chatListOnly set, the online list is read as seven columns, so it must
                    ' hold at least seven. For the Msg column only the position is recorded; its
                    ' width is not saved.
                    For x = 0 To 6
                        Select Case lvwOnlineList.Columns(x).Text
                            Case "Msg"
                                svrOnlineFlagIndex = x

                            Case "User Name"
                                svrOnlineUsrNameIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    svrOnlineUsrNameWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    svrOnlineUsrNameWidth = minWidth
                                End If

                            Case "User Host"
                                svrOnlineUsrHostIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    svrOnlineUsrHostWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    svrOnlineUsrHostWidth = minWidth
                                End If

                            Case "User IP"
                                svrOnlineUsrIPIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    svrOnlineUsrIPWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    svrOnlineUsrIPWidth = minWidth
                                End If
                            Case "Server Name"
                                svrOnlineSvrNameIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    svrOnlineSvrNameWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    svrOnlineSvrNameWidth = minWidth
                                End If
                            Case "Server Host"
                                svrOnlineSvrHostIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    svrOnlineSvrHostWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    svrOnlineSvrHostWidth = minWidth
                                End If
                            Case "Server IP"
                                svrOnlineSvrIPIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    svrOnlineSvrIPWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    svrOnlineSvrIPWidth = minWidth
                                End If
                        End Select
                    Next x
                Else
                    ' Without chatListOnly, only the first six online list columns are read.
                    For x = 0 To 5
                        Select Case lvwOnlineList.Columns(x).Text
                            Case "User Name"
                                svrOnlineUsrNameIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    svrOnlineUsrNameWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    svrOnlineUsrNameWidth = minWidth
                                End If

                            Case "User Host"
                                svrOnlineUsrHostIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    svrOnlineUsrHostWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    svrOnlineUsrHostWidth = minWidth
                                End If

                            Case "User IP"
                                svrOnlineUsrIPIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    svrOnlineUsrIPWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    svrOnlineUsrIPWidth = minWidth
                                End If
                            Case "Server Name"
                                svrOnlineSvrNameIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    svrOnlineSvrNameWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    svrOnlineSvrNameWidth = minWidth
                                End If
                            Case "Server Host"
                                svrOnlineSvrHostIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    svrOnlineSvrHostWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    svrOnlineSvrHostWidth = minWidth
                                End If
                            Case "Server IP"
                                svrOnlineSvrIPIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    svrOnlineSvrIPWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    svrOnlineSvrIPWidth = minWidth
                                End If
                        End Select
                    Next x
                End If
            Else
                ' Client mode mirrors the server branch field for field into the cli-prefixed
                ' variables. It uses the same position rule: 0,0 when maximized or minimized, and
                ' real Left and Top only when Normal.
                If Me.WindowState = FormWindowState.Maximized Then
                    cliMaxWin = True
                    cliLeft = 0
                    cliTop = 0
                Else
                    cliMaxWin = False
                    If Me.WindowState = FormWindowState.Normal Then
                        cliLeft = Me.Left
                        cliTop = Me.Top
                    Else
                        cliLeft = 0
                        cliTop = 0
                    End If
                End If
                With Me
                    ' RestoreBounds supplies the size the window returns to whenever the state is
                    ' not Normal, the same as in the server branch.
                    If .WindowState = FormWindowState.Normal Then
                        cliWidth = .Width
                        cliHeight = .Height
                    Else
                        cliWidth = .RestoreBounds.Width
                        cliHeight = .RestoreBounds.Height
                    End If

                    cliPanMainWidth = .panMain.Width
                    cliPanMainHeight = .panMain.Height

                    cliPanMsgWidth = .panMsg.Width
                    cliPanMsgHeight = .panMsg.Height

                    cliMsgDispWidth = .gbxMsgDisp.Width
                    cliMsgDispHeight = .gbxMsgDisp.Height
                    cliMsgDispWW = .cbxMsgDispWordWrap.Checked

                    cliMsgInputWidth = .gbxMsgInput.Width
                    cliMsgInputHeight = .gbxMsgInput.Height
                    cliMsgInputWW = .cbxMsgInputWordWrap.Checked

                    cliPanSelWidth = .panSel.Width
                    cliPanSelHeight = .panSel.Height

                    cliPanStatWidth = .panStatus.Width
                    cliPanStatHeight = .panStatus.Height

                    cliListIndex = .ddlSelectServer.SelectedIndex
                    cliPanListWidth = .panList.Width
                    cliPanListHeight = .panList.Height

                    cliChatWidth = .gbxChatList.Width
                    cliChatHeight = .gbxChatList.Height

                    cliOnlineWidth = .gbxOnlineList.Width
                    cliOnlineHeight = .gbxOnlineList.Height
                End With

                ' This column lookup matches the server branch. It has the same preconditions:
                ' three status columns, six chat columns, and six or seven online columns.
                For x = 0 To 2
                    Select Case lvwStatusDisp.Columns(x).Text
                        Case "Message"
                            cliStatMsgIndex = x
                            If lvwStatusDisp.Columns(x).Width > minWidth Then
                                cliStatMsgWidth = lvwStatusDisp.Columns(x).Width
                            Else
                                cliStatMsgWidth = minWidth
                            End If

                        Case "Time"
                            cliStatTimeIndex = x
                            If lvwStatusDisp.Columns(x).Width > minWidth Then
                                cliStatTimeWidth = lvwStatusDisp.Columns(x).Width
                            Else
                                cliStatTimeWidth = minWidth
                            End If

                        Case "Date"
                            cliStatDateIndex = x
                            If lvwStatusDisp.Columns(x).Width > minWidth Then
                                cliStatDateWidth = lvwStatusDisp.Columns(x).Width
                            Else
                                cliStatDateWidth = minWidth
                            End If

                    End Select
                Next x

                For x = 0 To 5
                    Select Case lvwChatList.Columns(x).Text
                        Case "User Name"
                            cliChatUsrNameIndex = x
                            If lvwChatList.Columns(x).Width > minWidth Then
                                cliChatUsrNameWidth = lvwChatList.Columns(x).Width
                            Else
                                cliChatUsrNameWidth = minWidth
                            End If

                        Case "User Host"
                            cliChatUsrHostIndex = x
                            If lvwChatList.Columns(x).Width > minWidth Then
                                cliChatUsrHostWidth = lvwChatList.Columns(x).Width
                            Else
                                cliChatUsrHostWidth = minWidth
                            End If

                        Case "User IP"
                            cliChatUsrIPIndex = x
                            If lvwChatList.Columns(x).Width > minWidth Then
                                cliChatUsrIPWidth = lvwChatList.Columns(x).Width
                            Else
                                cliChatUsrIPWidth = minWidth
                            End If
                        Case "Server Name"
                            cliChatSvrNameIndex = x
                            If lvwChatList.Columns(x).Width > minWidth Then
                                cliChatSvrNameWidth = lvwChatList.Columns(x).Width
                            Else
                                cliChatSvrNameWidth = minWidth
                            End If
                        Case "Server Host"
                            cliChatSvrHostIndex = x
                            If lvwChatList.Columns(x).Width > minWidth Then
                                cliChatSvrHostWidth = lvwChatList.Columns(x).Width
                            Else
                                cliChatSvrHostWidth = minWidth
                            End If
                        Case "Server IP"
                            cliChatSvrIPIndex = x
                            If lvwChatList.Columns(x).Width > minWidth Then
                                cliChatSvrIPWidth = lvwChatList.Columns(x).Width
                            Else
                                cliChatSvrIPWidth = minWidth
                            End If

                    End Select
                Next x

                ' Stays -1 unless chatListOnly is set and a column headed Msg is found.
                cliOnlineFlagIndex = -1

                If chatListOnly Then
                    For x = 0 To 6
                        Select Case lvwOnlineList.Columns(x).Text
                            Case "Msg"
                                cliOnlineFlagIndex = x

                            Case "User Name"
                                cliOnlineUsrNameIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    cliOnlineUsrNameWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    cliOnlineUsrNameWidth = minWidth
                                End If

                            Case "User Host"
                                cliOnlineUsrHostIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    cliOnlineUsrHostWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    cliOnlineUsrHostWidth = minWidth
                                End If

                            Case "User IP"
                                cliOnlineUsrIPIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    cliOnlineUsrIPWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    cliOnlineUsrIPWidth = minWidth
                                End If
                            Case "Server Name"
                                cliOnlineSvrNameIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    cliOnlineSvrNameWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    cliOnlineSvrNameWidth = minWidth
                                End If
                            Case "Server Host"
                                cliOnlineSvrHostIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    cliOnlineSvrHostWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    cliOnlineSvrHostWidth = minWidth
                                End If
                            Case "Server IP"
                                cliOnlineSvrIPIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    cliOnlineSvrIPWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    cliOnlineSvrIPWidth = minWidth
                                End If
                        End Select
                    Next x
                Else
                    For x = 0 To 5
                        Select Case lvwOnlineList.Columns(x).Text
                            Case "User Name"
                                cliOnlineUsrNameIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    cliOnlineUsrNameWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    cliOnlineUsrNameWidth = minWidth
                                End If

                            Case "User Host"
                                cliOnlineUsrHostIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    cliOnlineUsrHostWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    cliOnlineUsrHostWidth = minWidth
                                End If

                            Case "User IP"
                                cliOnlineUsrIPIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    cliOnlineUsrIPWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    cliOnlineUsrIPWidth = minWidth
                                End If
                            Case "Server Name"
                                cliOnlineSvrNameIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    cliOnlineSvrNameWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    cliOnlineSvrNameWidth = minWidth
                                End If
                            Case "Server Host"
                                cliOnlineSvrHostIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    cliOnlineSvrHostWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    cliOnlineSvrHostWidth = minWidth
                                End If
                            Case "Server IP"
                                cliOnlineSvrIPIndex = x
                                If lvwOnlineList.Columns(x).Width > minWidth Then
                                    cliOnlineSvrIPWidth = lvwOnlineList.Columns(x).Width
                                Else
                                    cliOnlineSvrIPWidth = minWidth
                                End If
                        End Select
                    Next x
                End If
            End If

            Dim index As Integer
            ' appExit is set before any stop notice is written and before the logs close. It is
            ' set even when neither connection array exists.
            appExit = True
            If Not (serverConnection Is Nothing) Then
                Dim acc As String
                ' The stop notice is the Hash result followed by a Chr(0) terminator. It is built
                ' once and reused for every entry of serverConnection.
                acc = Hash("Client Stops") & Chr(0)
                ' LBound to UBound walks every slot. Slots at Nothing and entries without a
                ' socketStream are skipped, so only connections that still have a stream receive
                ' the notice.
                For index = LBound(serverConnection) To UBound(serverConnection)
                    If Not (serverConnection(index) Is Nothing) Then
                        If Not (serverConnection(index).socketStream Is Nothing) Then
                            ' Each Write and Flush has its own Try with an empty Catch. A broken
                            ' socket is ignored and the notice still reaches the remaining
                            ' entries. Flush pushes the buffered notice out right away instead of
                            ' leaving it in the writer.
                            Try
                                serverConnection(index).netWriter.Write(acc)
                                serverConnection(index).netWriter.Flush()
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Next index
            End If
            ' Only the reference is dropped here; nothing is called on the object before it is
            ' cleared.
            If Not (disconnectClient Is Nothing) Then
                disconnectClient = Nothing
            End If
            If Not (clientConnection Is Nothing) Then
                Dim acc As String
                ' Same pattern for every live entry of clientConnection, with a different text
                ' passed to Hash.
                acc = Hash("Server Stops") & Chr(0)
                For index = LBound(clientConnection) To UBound(clientConnection)
                    If Not (clientConnection(index) Is Nothing) Then
                        If Not (clientConnection(index).socketStream Is Nothing) Then
                            Try
                                clientConnection(index).netWriter.Write(acc)
                                clientConnection(index).netWriter.Flush()
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Next index
            End If
            If Not (disconnectServer Is Nothing) Then
                disconnectServer = Nothing
            End If
            ' Unlike svrLeft and cliLeft, leftPos and topPos take Left and Top exactly as they
            ' are, whatever the window state.
            leftPos = Me.Left
            topPos = Me.Top
        Catch ex As Exception

            ' With errMsgOn off, the error is swallowed silently. With it on, the output of
            ' Decrypt is shown as a prefix to ex.Message.
            If errMsgOn Then
                Dim err1, err2, string1 As String
                err1 = "<WdZIHDEzKEckKQPn]Qa`SEPGx^Z]kYIbRI?qOCjgBpAl`lnQ`ZQ\qBjFNh]b["
                err2 = Decrypt(err1, String.Empty, String.Empty, string1)
                MessageBox.Show(err2 & ex.Message)
            End If
        Finally
            ' The Finally runs whether or not the Try above failed, so the log entry is written
            ' and the files are closed even after an error.
            Try
                Dim strLogEntry As New StringBuilder()
                Dim err1, string1 As String
                err1 = "AMHAwJSw;Yt^qSA;tbHGsjhCLDP=c\pNgzzSVJt]G["
                strLogEntry.Append(Decrypt(err1, String.Empty, String.Empty, string1))
                ' The entry is the Decrypt result, then in parentheses the long time, a period,
                ' and the date in MMM dd, yyyy form. It ends with a CRLF.
                strLogEntry.Append(" (").Append(Now.ToLongTimeString() & ". ")
                strLogEntry.Append(Format(Now(), "MMM dd, yyyy") & ")" & Chr(13) & Chr(10))

                ' AndAlso keeps BaseStream from being read when swStatLog is Nothing. CanWrite is
                ' False once the stream has been closed, so the entry is written only to a status
                ' log that is still open.
                If Not (swStatLog Is Nothing) AndAlso swStatLog.BaseStream.CanWrite Then
                    swStatLog.Write(strLogEntry.ToString())
                End If

                ' Nested Try/Finally blocks make each Close run even if an earlier one throws.
                ' swMsgLog closes before fsMsgLog, and swStatLog before fsStatLog. Closing a
                ' StreamWriter flushes its buffer, so text written just above is pushed out before
                ' the file streams close. Any exception reaches the Catch below only after all
                ' four closes have been tried.
                Try
                    If Not (swMsgLog Is Nothing) Then swMsgLog.Close()
                Finally
                    Try
                        If Not (fsMsgLog Is Nothing) Then fsMsgLog.Close()
                    Finally
                        Try
                            If Not (swStatLog Is Nothing) Then swStatLog.Close()
                        Finally
                            If Not (fsStatLog Is Nothing) Then fsStatLog.Close()
                        End Try
                    End Try
                End Try

                ' This message appears only when iTrialTimeCount is strictly greater than
                ' maxSeconds; equal values show nothing. It is shown after both logs are already
                ' closed.
                If iTrialTimeCount > maxSeconds Then
                    ' A fresh builder holds the body: five Decrypt results, each ending in CRLF,
                    ' with an extra blank line after the third. The Decrypt result held in msg
                    ' becomes the box title.
                    strLogEntry = New StringBuilder()
                    Dim msg As String
                    err1 = "KkcdJFE`I_TKqXQYWQ?obwMQx`lsdnOyrb=?HKQJQ\Q^L]W["
                    msg = Decrypt(err1, String.Empty, String.Empty, string1)
                    err1 = "kkWP`zBO@ApPjJFR\JDUyCZHPkFRLShHGn@QTV<=vt;vrbQscPV>MEVxTBJ`t[qnF]q\rWo>DNMxCe[[]"
                    strLogEntry.Append(Decrypt(err1, String.Empty, String.Empty, string1))
                    strLogEntry.Append(Chr(13) & Chr(10))
                    err1 = "uHWz<bLiZq^^fp=pt>=`zzgz=L;OKyZv^eTI@BWkwQ?h_nvpnxJMd>>H<SiQMLGrZMaetv;]A["
                    strLogEntry.Append(Decrypt(err1, String.Empty, String.Empty, string1))
                    strLogEntry.Append(Chr(13) & Chr(10))
                    err1 = "]evMs>FLxO[_BtCS_qdMug[Rq_`^Ms?HykIzClT=cw[dFP;SFuEbSqoTIW_uHHgGGhofTqh]L["
                    strLogEntry.Append(Decrypt(err1, String.Empty, String.Empty, string1))
                    strLogEntry.Append(Chr(13) & Chr(10))
                    strLogEntry.Append(Chr(13) & Chr(10))
                    err1 = "<syaS?CmroQgorD>KxcGPJM`JA?lE>fofgR<NhJ>mGbPaBdd\@T?gkuh\jR<brM[mGDdTpp]]["
                    strLogEntry.Append(Decrypt(err1, String.Empty, String.Empty, string1))
                    strLogEntry.Append(Chr(13) & Chr(10))
                    err1 = "G@EbQX[Ul@vG?wfIafar;j;h>ZEUl^vQohL_;XEExZukSNF]bwZuC>b[]"
                    strLogEntry.Append(Decrypt(err1, String.Empty, String.Empty, string1))
                    strLogEntry.Append(Chr(13) & Chr(10))
                    MessageBox.Show(strLogEntry.ToString(), msg)
                End If

                ' GC.Collect is reached only when every earlier step in this Try succeeded; an
                ' exception jumps past it to the Catch.
                GC.Collect()
            Catch ex As Exception
                ' Errors from logging, closing the files or the message box end here. With
                ' errMsgOn off they are dropped without a trace, and either way the handler does
                ' not rethrow them.
                If errMsgOn Then
                    Dim err1, err2, string1 As String
                    err1 = "k_MDPuHJsl\atAGbCgWHRNOHwZLbsAFathlQeHI\VF`]qnKmIdSNqXwbphlzawLXMWGxI]u["
                    err2 = Decrypt(err1, String.Empty, String.Empty, string1)
                    MessageBox.Show(err2 & ex.Message)
                End If
            End Try
        End Try
    End Sub

End Class
