' Sends chat messages typed into the form's input box to the people selected in the chat list, and
' handles the connect and select-all buttons. Connect disables its controls. In server mode it
' also starts a thread that blocks on mreConnect and, once the wait ends, re-enables the controls
' on the UI thread. SendMessage validates the input and selection, trims and optionally encrypts
' the text, and matches each selected row against onlineList. It then writes SendRequest messages
' over the open client or server connections and, if any write path succeeded, shows the message
' locally and clears the input. Every handler catches its own exceptions and shows them only when
' errMsgOn is True.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Net.Sockets
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports System.Security.Cryptography
Imports System.Globalization.CultureInfo


Partial Friend Class frmMessenger
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " MessageSend Functions "

    ''' <summary>
    ''' Runs on a worker thread started by btnConnect_Click in server mode and blocks until
    ''' mreConnect is signalled elsewhere in the form. Whether the wait ends normally or throws, the
    ''' Finally block hands control re-enabling back to the UI thread.
    ''' </summary>
    Private Sub mreConnectSet()

        Try
            ' Blocks with no timeout, so this thread stays alive until the event is set;
            ' btnConnect_Click resets it before starting the thread so the wait is not satisfied
            ' by an earlier signal.
            mreConnect.WaitOne()

        Catch errExc As Exception

            ' The message box is shown from this worker thread, prefixed by the text returned from
            ' Decrypt.
            If errMsgOn = True Then
                MessageBox.Show(Decrypt("pZtL<NYLXa]S\EOKIcHNJRN_YWeg@Dyt@MI]SvEENkHnMH]xz<wpFTx[sOgcpRcSnb?]Y[").ToString & errExc.Message.ToString)
            End If

        Finally

            ' The form may be gone by now, when the program is closing.
            Try
                ' BeginInvoke is needed because this code runs off the UI thread and the lambda
                ' touches controls; the surrounding empty Catch absorbs the exception raised when
                ' the form handle no longer exists.
                Me.BeginInvoke(New MethodInvoker(Sub()
                                                     ' The connect button comes back only if OkToConnect
                                                     ' still allows it, so a state change during the wait
                                                     ' can leave it disabled.
                                                     If OkToConnect() = True AndAlso btnConnect.Enabled = False Then
                                                         btnConnect.Enabled = True
                                                     End If

                                                     ' The server list is re-enabled unconditionally,
                                                     ' undoing the disable done in btnConnect_Click.
                                                     If ddlSelectServer.Enabled = False Then
                                                         ddlSelectServer.Enabled = True
                                                     End If
                                                 End Sub))
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Starts a connection attempt. In server mode the controls are re-enabled later by
    ''' mreConnectSet. Otherwise they stay disabled by this method unless an exception occurs.
    ''' </summary>
    Private Sub btnConnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnConnect.Click

        Try

            ' busy guards against re-entry while a connect is in progress; it is cleared on both
            ' the normal and the error path before the method returns.
            If busy = True Then Exit Sub
            busy = True

            ' Both controls are disabled before any work, and the only re-enable visible here is
            ' in mreConnectSet, which runs only in server mode.
            btnConnect.Enabled = False
            ddlSelectServer.Enabled = False

            ' The status LED timer is started for the attempt; on error it is stopped again and
            ' the LED reset to the first image.
            If tmrStatusLED.Enabled = False Then tmrStatusLED.Enabled = True

            If serverMode = True Then

                ' Reset must come before the thread starts so that the new WaitOne blocks until
                ' the next signal rather than returning at once.
                mreConnect.Reset()
                Dim mreConnectThread As New Thread(AddressOf mreConnectSet)
                mreConnectThread.Start()
            End If

            ' With no remoteServer selected, no request is made and only the busy flag and focus
            ' are restored.
            If remoteServer IsNot Nothing Then

                ' The credentials are copied into the form fields before RequestServerConnection
                ' is called, so that call sees the values of the currently selected server.
                loginName = remoteServer.loginName
                serverPass = remoteServer.pass

                RequestServerConnection()
            End If

            busy = False
            rtbMsgInput.Focus()

        Catch errExc As Exception

            If errMsgOn = True Then
                MessageBox.Show(Decrypt("VcxHq>KP[cw\YOclOJ@A[SEMsWIsbb_Z]SYkkVJWAf\=gR_xIazsDJm=mwgTgPeYmSGPJjt]n[").ToString & errExc.Message.ToString)
            End If

            ' Error cleanup puts the LED back to the first image, if the image list has any, so it
            ' no longer shows an attempt in progress.
            If tmrStatusLED.Enabled = True Then tmrStatusLED.Enabled = False
            If imgLED.Images.Count > 0 Then picStatusLED.Image = imgLED.Images(0)
            picStatusLED.Refresh()

            busy = False
            rtbMsgInput.Focus()

        End Try
    End Sub

    ''' <summary>
    ''' Toggles selection of every row in the online list. If all rows are already selected it
    ''' clears the selection; otherwise it selects every row, including when only some were
    ''' selected.
    ''' </summary>
    Private Sub btnOnlineSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOnlineSelectAll.Click

        Try

            With lvwOnlineList

                Dim x As Integer

                ' An empty list does nothing, so pressing the button on an empty list leaves the
                ' selection as is.
                If .Items.Count > 0 Then

                    ' Example: with 3 items and 3 selected the selection is cleared; with 3 items
                    ' and 1 selected, all 3 become selected.
                    If .Items.Count = .SelectedItems.Count Then

                        .BeginUpdate()
                        .SelectedItems.Clear()
                        .EndUpdate()
                    Else

                        ' BeginUpdate/EndUpdate suppress repainting while each item's Selected
                        ' flag changes, giving one redraw instead of one per item.
                        .BeginUpdate()

                        For x = 0 To .Items.Count - 1

                            If .Items(x).Selected = False Then .Items(x).Selected = True
                        Next

                        .EndUpdate()
                    End If
                End If
            End With

            ' Focus is returned to the message input after the button click so typing can
            ' continue.
            lvwOnlineList.Refresh()
            rtbMsgInput.Focus()

        Catch errExc As Exception

            If errMsgOn = True Then
                MessageBox.Show(Decrypt("wDnalVNyyXxabHO`HsMW[vaZrcElAAFRTZLQfW<npwC>aViGD_KWSFQ>M>tqecgOblTQtKFBZxPRLtW\GPd[]").ToString & errExc.Message.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Same toggle as btnOnlineSelectAll_Click, applied to the chat list, which is the list
    ''' SendMessage reads its recipients from.
    ''' </summary>
    Private Sub btnChatSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChatSelectAll.Click

        Try

            With lvwChatList

                Dim x, lvwChatCount As Integer

                ' The count is read once; the loop below only changes selection, not the number of
                ' items, so the cached value stays valid.
                lvwChatCount = .Items.Count

                If lvwChatCount > 0 Then

                    ' Example: 2 items both selected clears the selection; 2 items with none
                    ' selected selects both.
                    If .SelectedItems.Count = lvwChatCount Then

                        .BeginUpdate()
                        .SelectedItems.Clear()
                        .EndUpdate()
                    Else

                        .BeginUpdate()

                        For x = 0 To lvwChatCount - 1

                            If .Items(x).Selected = False Then .Items(x).Selected = True
                        Next

                        .EndUpdate()
                    End If
                End If

                .Refresh()
            End With

            rtbMsgInput.Focus()

        Catch errExc As Exception

            If errMsgOn = True Then
                MessageBox.Show(Decrypt("xxQk<ejyglA>I`G=AqDnwnZJCa<cMDxL_S<Lt<L__dF]B^;slgpIwTvvC[w`nJPRIfHuTnHIeHJRq^W]`[").ToString & errExc.Message.ToString)
            End If

        End Try
    End Sub

#End Region

#Region " MessageSend Functions "

    ''' <summary>
    ''' Thin wrapper so that any exception escaping SendMessage is reported the same way as in the
    ''' other handlers.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSend.Click

        Try
            SendMessage()

        Catch errExc As Exception

            If errMsgOn = True Then
                MessageBox.Show(Decrypt("Elh=iO>SqbJFoErLmNLS=NcXMNgXGUvsxwjGQ;Q@IQQHHfeoowcsAqxaiLKl>uRhEAU]h[").ToString & errExc.Message.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Builds and sends one message to every selected chat list row that matches an entry in
    ''' onlineList. It works in stages: pre-checks, trimming and optional encryption, matching rows
    ''' to onlineList, routing by mode, then local display and clearing the input. The Static flag
    ''' is set True for the duration of a send and reset on every exit path after it is set.
    ''' </summary>
    Private Sub SendMessage()

#Region " Message Send Init "

        ' Static keeps the value across calls; it is set True once the pre-checks pass and makes a
        ' second call during a send return at once.
        Static y As Boolean = False

#End Region

#Region " Pre-send Checks "

        Try

            ' Returns without a message when a send is already in progress or there is no online
            ' list yet to match recipients against.
            If y = True OrElse onlineList Is Nothing Then

                rtbMsgInput.Focus()
                Exit Sub

            ElseIf rtbMsgInput.Text.Trim = String.Empty Then

                ' Blank or whitespace-only input is rejected with a message window rather than
                ' sent.
                MsgWin(Decrypt("gxpqKo@[[wz=pm_yRakfueSmBJ`KgO?URNTwGlU=a@GxgLvf=>UWGr`Xiyo]f["), Decrypt("[Q`P[UR=sZ^cturHhqy_WFpqeZ[yeOa=?[p<_euoqYKR>Aa[]"), , 4)

                rtbMsgInput.Focus()

                Exit Sub

            ElseIf lvwChatList.Items.Count = 0 Then

                ' With no rows in the chat list there is nobody to send to.
                MsgWin(Decrypt("YfN>?VNlrMkvIRBgDo[mQCKkvfSdy^AJ<?cLnFPE[ssle\AisoomEL@H@LRd<fyrk<zV_Rq;mqHMTerRcqx@`EeH;>fr=WF=K`tyMFV\tOoQZGFx\nOByi[]O["), Decrypt("kc@g<kHYeHSSWvmyyNS[OkqcorQOrPgM<uyVqHf[ZQw@K]f["), , 4)

                rtbMsgInput.Focus()

                Exit Sub
            End If

            Dim selectSendCount As Integer = lvwChatList.SelectedItems.Count

            ' A single-row chat list with nothing selected is treated as if that row were
            ' selected, so the user does not have to click it.
            If selectSendCount = 0 AndAlso lvwChatList.Items.Count = 1 Then
                lvwChatList.Items(0).Selected = True
                selectSendCount = 1
            End If

            ' With two or more rows and none selected, the user is told to pick recipients and
            ' nothing is sent.
            If selectSendCount = 0 Then

                MsgWin(Decrypt("AHpyqDCVhGR>msTkO]ZrjpVwErt]fxctLDGNoW`M^bPvwAFOSHj=i\VE?xyK\K>RsptABDHWA\ixWHD]d\DaUswpp`Qbfbx]LdLGiTsUm^G]OAzOvAq@p<lv<S>?kJ>];["), Decrypt(";Yt[OiS[L[HiZfJTjZRckpEdl>kAMdQWOmjloGn]`ElLi`G[]"), , 4)

                rtbMsgInput.Focus()

                Exit Sub
            End If

#End Region

            ' Marked busy only after all pre-checks pass, so a rejected attempt never leaves the
            ' flag set.
            y = True
            ' Sets selLock on the current undo entry before any text is read; this method does not
            ' clear it again.
            msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock = True

#Region " Message Encryption "

            ' If every character falls outside the accepted range, no iteration assigns sendText,
            ' so an empty string goes on to be sent.
            Dim sendText As String = String.Empty
            ' Index of the last character; the pre-checks guarantee non-blank text here, so the
            ' loop runs at least once.
            Dim rtbMsgLength As Integer = rtbMsgInput.TextLength - 1
            Dim rtbMsgScannerIndex As Integer
            Dim asciiCode As Integer

            ' The scan runs backwards from the last character to the last one in 33..126
            ' (printable ASCII without space) or above 159 and not white space, and only text up to
            ' that character is sent. For "hi \r\n" (length 5) the scan stops at index 1 and "hi" is
            ' sent. Trailing spaces, line breaks and any other trailing characters outside that
            ' range are dropped.
            For rtbMsgScannerIndex = rtbMsgLength To 0 Step -1

                asciiCode = AscW(rtbMsgInput.Text.Substring(rtbMsgScannerIndex, 1))

                If (asciiCode >= 33 AndAlso asciiCode <= 126) OrElse (asciiCode > 159 AndAlso Not Char.IsWhiteSpace(ChrW(asciiCode))) Then

                    ' When encryption is on, sendText is Hash of a fixed marker followed by
                    ' Encrypt of the trimmed text with homeSite. Otherwise it is the trimmed text
                    ' itself.
                    If msgEncrypt = True Then
                        sendText = Hash("<MsgEncrypt>") & Encrypt(rtbMsgInput.Text.Substring(0, rtbMsgScannerIndex + 1), , homeSite)
                    Else
                        sendText = rtbMsgInput.Text.Substring(0, rtbMsgScannerIndex + 1)
                    End If
                    ' Only the first hit from the end matters, since it fixes where the text is
                    ' cut.
                    Exit For
                End If
            Next

            ' sendCount tracks how many recipients were appended and doubles as the next index
            ' when the array grows.
            Dim sendCount As Integer = 0
            Dim msgSendID() As ID = Nothing
            Dim i, r As Integer

#End Region

#Region " Selected Item Parsing "

            ' Each selected row is looked up in onlineList; rows that match no entry are silently
            ' skipped rather than reported.
            For i = 0 To selectSendCount - 1

                Dim eachChatListItem As ListViewItem = lvwChatList.SelectedItems(i)

                With eachChatListItem

                    ' The six columns are assumed to be name, host name, IP, server name, server
                    ' host name and connect-to IP, in that order, matching the fields compared
                    ' below.
                    Dim chatListName As String = .SubItems(0).Text
                    Dim chatListHostName As String = .SubItems(1).Text
                    Dim chatListIP As String = .SubItems(2).Text
                    Dim chatListServerName As String = .SubItems(3).Text
                    Dim chatListServerHostName As String = .SubItems(4).Text
                    Dim chatListConnectToIP As String = .SubItems(5).Text

                    Dim onlineListName As String
                    Dim onlineListHostName As String
                    Dim onlineListIP As String
                    Dim onlineListServerName As String
                    Dim onlineListServerHostName As String
                    Dim onlineListConnectToIP As String

                    If onlineList IsNot Nothing Then

                        For r = 0 To onlineList.Length - 1

                            With onlineList(r)
                                onlineListName = .name
                                onlineListHostName = .hostName
                                onlineListIP = .IP.ToString
                                onlineListServerName = .serverName
                                onlineListServerHostName = .serverHostName
                                onlineListConnectToIP = .connectToIP.ToString
                            End With

                            ' All six values must match exactly. The comparison is case-sensitive,
                            ' including host names, and IPs are compared by their ToString text.
                            If chatListName = onlineListName AndAlso
                                chatListHostName = onlineListHostName AndAlso
                                chatListIP = onlineListIP AndAlso
                                chatListServerName = onlineListServerName AndAlso
                                chatListServerHostName = onlineListServerHostName AndAlso
                                chatListConnectToIP = onlineListConnectToIP Then

                                ' The array grows by one element per matched row, so after
                                ' matching 3 of 4 selected rows it holds indexes 0 to 2.
                                ReDim Preserve msgSendID(sendCount)
                                msgSendID(sendCount) = New ID(onlineList(r))
                                sendCount += 1

                                ' Stops at the first matching entry, so duplicates in onlineList
                                ' add only one recipient per selected row.
                                Exit For
                            End If
                        Next
                    End If

                End With
            Next

            ' When no selected row matched, the flag is reset and nothing is sent or displayed.
            If msgSendID Is Nothing Then
                y = False
                rtbMsgInput.Focus()
                Exit Sub
            End If

#End Region

#Region " Message Send "

            Dim msgSent As Boolean

            ' Server mode routes each recipient separately. Client mode instead sends the whole
            ' recipient list once to the first usable server connection.
            If serverMode = True Then

                Dim localServerName, localServerHostName, localServerIP As String
                Dim msgSentAny As Boolean = False

                ' The local server's identity is read once and reused as the sender identity on
                ' every message built below.
                With localServer
                    localServerName = .name
                    localServerHostName = .hostName
                    localServerIP = .IP.ToString
                End With

                ' For each recipient, up to six routes are tried in order until one succeeds:
                ' client direct, client same-server, client link, then server direct, server
                ' same-server, server link.
                For i = 0 To msgSendID.Length - 1

                    ' Reset per recipient so that one recipient's success does not skip routing
                    ' for the next.
                    msgSent = False

                    Dim connectName, connectHostName, connectIP, linkHost, linkIP, serverName, serverHostName, connectToIP As String

                    With msgSendID(i)
                        connectName = .name
                        connectHostName = .hostName
                        connectIP = .IP.ToString
                        linkHost = .linkHost
                        linkIP = .linkIP
                        serverName = .serverName
                        serverHostName = .serverHostName
                        connectToIP = .connectToIP.ToString
                    End With

                    ' Each message carries a single-element receiver list holding only the current
                    ' recipient, so the peer gets one request per recipient.
                    Dim singleMsgSendID() As ID
                    ReDim singleMsgSendID(0)
                    singleMsgSendID(0) = New ID(msgSendID(i))

                    'SEND MSG TO DIRECT CLIENT CONNECTION
                    If clientConnection IsNot Nothing AndAlso disconnectClient IsNot Nothing Then

                        ' Direct route: a client connection whose host name matches
                        ' case-insensitively and whose IP text matches exactly. The loop exits
                        ' after the first such connection even if its write fails, and later
                        ' stages then get their chance.
                        For r = 0 To clientConnection.Length - 1

                            ' The index check keeps disconnectClient, which may be shorter than
                            ' clientConnection, from being read out of range; a slot flagged for
                            ' disconnect is skipped.
                            If clientConnection(r) IsNot Nothing AndAlso r < disconnectClient.Length AndAlso clientConnection(r).connectID IsNot Nothing AndAlso
                                disconnectClient(r) = False Then

                                Dim clientConnectHostName, clientConnectIP As String

                                With clientConnection(r).connectID
                                    clientConnectHostName = .hostName
                                    clientConnectIP = .IP.ToString
                                End With

                                If connectHostName.ToLower = clientConnectHostName.ToLower AndAlso connectIP = clientConnectIP Then

                                    Try
                                        With clientConnection(r)

                                            If .socketStream IsNot Nothing Then

                                                ' A fresh SendRequest is built for the connection's
                                                ' own identity and stored on the connection before
                                                ' being serialised.
                                                .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest)

                                                With .sendMsg

                                                    ' The sender identity on the wire is the local
                                                    ' server: it runs as server, is not a client and is
                                                    ' not a direct connection, and it points back to the
                                                    ' local server's IP and port.
                                                    .msgID = New ID()
                                                    With .msgID
                                                        .name = localServerName
                                                        .hostName = localServerHostName
                                                        .IP = localServer.IP
                                                        .runAsServer = True
                                                        .connectAsClient = False
                                                        .directConnect = False
                                                        .serverName = localServerName
                                                        .serverHostName = localServerHostName
                                                        .connectToIP = localServer.IP
                                                        .connectToPort = localServer.port
                                                    End With

                                                    .msgSendRequest.receiverList = singleMsgSendID
                                                    .msgSendRequest.content = sendText
                                                End With

                                                ' The message is written as the string from
                                                ' GetMsgStr and flushed so it leaves the buffer at
                                                ' once.
                                                .netWriter.Write(.sendMsg.GetMsgStr)
                                                .netWriter.Flush()
                                                msgSent = True
                                            End If
                                        End With

                                    Catch errExc As Exception
                                    End Try

                                    ' A connection counts as sent only once the write has
                                    ' completed. Write errors are swallowed so the remaining
                                    ' recipients are still tried.

                                    Exit For
                                End If
                            End If
                        Next

                        ' Same-server route: a client connection that itself runs as a server and
                        ' whose host matches the recipient's server host name and connect-to IP.
                        If msgSent = False Then

                            'SEND MSG TO SAME SERVER CONNECTION
                            For r = 0 To clientConnection.Length - 1

                                If clientConnection(r) IsNot Nothing AndAlso r < disconnectClient.Length AndAlso clientConnection(r).connectID IsNot Nothing AndAlso
                                    disconnectClient(r) = False Then

                                    Dim clientConnectHostName, clientConnectIP As String

                                    With clientConnection(r).connectID
                                        clientConnectHostName = .hostName
                                        clientConnectIP = .IP.ToString
                                    End With

                                    ' Host names are compared case-insensitively and IPs by exact
                                    ' text, the same as in the direct route but against the
                                    ' recipient's server fields.
                                    If clientConnection(r).connectID.runAsServer = True AndAlso serverHostName.ToLower = clientConnectHostName.ToLower AndAlso connectToIP = clientConnectIP Then

                                        Try
                                            With clientConnection(r)

                                                If .socketStream IsNot Nothing Then

                                                    .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest)

                                                    With .sendMsg

                                                        .msgID = New ID()
                                                        With .msgID
                                                            .name = localServerName
                                                            .hostName = localServerHostName
                                                            .IP = localServer.IP
                                                            .runAsServer = True
                                                            .connectAsClient = False
                                                            .directConnect = False
                                                            .serverName = localServerName
                                                            .serverHostName = localServerHostName
                                                            .connectToIP = localServer.IP
                                                            .connectToPort = localServer.port
                                                        End With

                                                        .msgSendRequest.receiverList = singleMsgSendID
                                                        .msgSendRequest.content = sendText
                                                    End With

                                                    .netWriter.Write(.sendMsg.GetMsgStr)
                                                    .netWriter.Flush()
                                                End If
                                            End With

                                        Catch errExc As Exception
                                            ' A failed write moves on to the next connection
                                            ' rather than giving up this route.
                                            Continue For
                                        End Try

                                        ' Reached when the write block completes without throwing.
                                        ' It is also reached when socketStream is Nothing and
                                        ' nothing was written.
                                        msgSent = True

                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        ' Link route: only tried when the recipient has both a non-empty linkHost
                        ' and linkIP; here the host comparison is case-sensitive.
                        If msgSent = False Then

                            'SEND MSG TO LINK CLIENT CONNECTION
                            For r = 0 To clientConnection.Length - 1

                                If clientConnection(r) IsNot Nothing AndAlso r < disconnectClient.Length AndAlso clientConnection(r).connectID IsNot Nothing AndAlso
                                    disconnectClient(r) = False Then

                                    Dim clientConnectHostName, clientConnectIP As String

                                    With clientConnection(r).connectID
                                        clientConnectHostName = .hostName
                                        clientConnectIP = .IP.ToString
                                    End With

                                    If clientConnection(r).connectID.runAsServer = True AndAlso linkHost = clientConnectHostName AndAlso
                                        linkHost <> String.Empty AndAlso linkIP = clientConnectIP AndAlso linkIP <> String.Empty Then

                                        Try
                                            With clientConnection(r)

                                                If .socketStream IsNot Nothing Then

                                                    .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest)

                                                    With .sendMsg

                                                        .msgID = New ID()
                                                        With .msgID
                                                            .name = localServerName
                                                            .hostName = localServerHostName
                                                            .IP = localServer.IP
                                                            .runAsServer = True
                                                            .connectAsClient = False
                                                            .directConnect = False
                                                            .serverName = localServerName
                                                            .serverHostName = localServerHostName
                                                            .connectToIP = localServer.IP
                                                            .connectToPort = localServer.port
                                                        End With

                                                        .msgSendRequest.receiverList = singleMsgSendID
                                                        .msgSendRequest.content = sendText
                                                    End With

                                                    .netWriter.Write(.sendMsg.GetMsgStr)
                                                    .netWriter.Flush()
                                                End If
                                            End With

                                        Catch errExc As Exception
                                            Continue For
                                        End Try

                                        msgSent = True

                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If

                    ' Server connections are tried only if no client connection route worked, or
                    ' in server mode when there are no client connection arrays at all.
                    If msgSent = False AndAlso serverConnection IsNot Nothing AndAlso disconnectServer IsNot Nothing Then

                        'SEND MSG TO DIRECT SERVER CONNECTION
                        For r = 0 To serverConnection.Length - 1

                            If serverConnection(r) IsNot Nothing AndAlso r < disconnectServer.Length AndAlso serverConnection(r).connectID IsNot Nothing AndAlso
                                disconnectServer(r) = False Then

                                Dim serverConnectHostName, serverConnectIP As String

                                With serverConnection(r).connectID
                                    ' Server connections are matched on their identity's
                                    ' serverHostName and connectToIP rather than on hostName and
                                    ' IP as the client routes are.
                                    serverConnectHostName = .serverHostName
                                    serverConnectIP = .connectToIP.ToString
                                End With

                                ' Direct server route: the recipient's own host and IP must equal
                                ' the server connection's server host and connect-to IP.
                                If connectHostName.ToLower = serverConnectHostName.ToLower AndAlso connectIP = serverConnectIP Then

                                    Try
                                        With serverConnection(r)

                                            If .socketStream IsNot Nothing Then

                                                .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest)

                                                With .sendMsg

                                                    .msgID = New ID()
                                                    With .msgID
                                                        .name = localServerName
                                                        .hostName = localServerHostName
                                                        .IP = localServer.IP
                                                        .runAsServer = True
                                                        .connectAsClient = False
                                                        .directConnect = False
                                                        .serverName = localServerName
                                                        .serverHostName = localServerHostName
                                                        .connectToIP = localServer.IP
                                                        .connectToPort = localServer.port
                                                    End With

                                                    .msgSendRequest.receiverList = singleMsgSendID
                                                    .msgSendRequest.content = sendText
                                                End With

                                                .netWriter.Write(.sendMsg.GetMsgStr)
                                                .netWriter.Flush()
                                            End If
                                        End With

                                    Catch errExc As Exception
                                        Continue For
                                    End Try

                                    msgSent = True

                                    Exit For
                                End If
                            End If
                        Next

                        ' Same-server route over server connections, matching the recipient's
                        ' server host name and connect-to IP; unlike the client variant,
                        ' runAsServer is not checked.
                        If msgSent = False Then

                            'SEND MSG TO SAME SERVER CONNECTION
                            For r = 0 To serverConnection.Length - 1

                                If serverConnection(r) IsNot Nothing AndAlso r < disconnectServer.Length AndAlso serverConnection(r).connectID IsNot Nothing AndAlso
                                    disconnectServer(r) = False Then

                                    Dim serverConnectHostName, serverConnectIP As String

                                    With serverConnection(r).connectID
                                        serverConnectHostName = .serverHostName
                                        serverConnectIP = .connectToIP.ToString
                                    End With

                                    ' Example: recipient serverHostName "Alpha" and connection
                                    ' serverHostName "alpha" match because both are lowered; the
                                    ' IP text must still be identical.
                                    If serverHostName.ToLower = serverConnectHostName.ToLower AndAlso connectToIP = serverConnectIP Then

                                        Try
                                            With serverConnection(r)

                                                If .socketStream IsNot Nothing Then

                                                    .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest)

                                                    With .sendMsg

                                                        .msgID = New ID()
                                                        With .msgID
                                                            .name = localServerName
                                                            .hostName = localServerHostName
                                                            .IP = localServer.IP
                                                            .runAsServer = True
                                                            .connectAsClient = False
                                                            .directConnect = False
                                                            .serverName = localServerName
                                                            .serverHostName = localServerHostName
                                                            .connectToIP = localServer.IP
                                                            .connectToPort = localServer.port
                                                        End With

                                                        .msgSendRequest.receiverList = singleMsgSendID
                                                        .msgSendRequest.content = sendText
                                                    End With

                                                    .netWriter.Write(.sendMsg.GetMsgStr)
                                                    .netWriter.Flush()
                                                End If
                                            End With

                                        Catch errExc As Exception
                                            Continue For
                                        End Try

                                        msgSent = True

                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        ' Link route over server connections, with the same non-empty and
                        ' case-sensitive rules as the client link route.
                        If msgSent = False Then

                            'SEND MSG TO LINK SERVER CONNECTION
                            For r = 0 To serverConnection.Length - 1

                                If serverConnection(r) IsNot Nothing AndAlso r < disconnectServer.Length AndAlso serverConnection(r).connectID IsNot Nothing AndAlso
                                    disconnectServer(r) = False Then

                                    Dim serverConnectHostName, serverConnectIP As String

                                    With serverConnection(r).connectID
                                        serverConnectHostName = .serverHostName
                                        serverConnectIP = .connectToIP.ToString
                                    End With

                                    If linkHost = serverConnectHostName AndAlso linkHost <> String.Empty AndAlso
                                        linkIP = serverConnectIP AndAlso linkIP <> String.Empty Then

                                        Try
                                            With serverConnection(r)

                                                If .socketStream IsNot Nothing Then

                                                    .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest)

                                                    With .sendMsg

                                                        .msgID = New ID()
                                                        With .msgID
                                                            .name = localServerName
                                                            .hostName = localServerHostName
                                                            .IP = localServer.IP
                                                            .runAsServer = True
                                                            .connectAsClient = False
                                                            .directConnect = False
                                                            .serverName = localServerName
                                                            .serverHostName = localServerHostName
                                                            .connectToIP = localServer.IP
                                                            .connectToPort = localServer.port
                                                        End With

                                                        .msgSendRequest.receiverList = singleMsgSendID
                                                        .msgSendRequest.content = sendText
                                                    End With

                                                    .netWriter.Write(.sendMsg.GetMsgStr)
                                                    .netWriter.Flush()
                                                End If
                                            End With

                                        Catch errExc As Exception
                                            Continue For
                                        End Try

                                        msgSent = True

                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If

                    ' Any one successful recipient marks the whole send as successful. With
                    ' recipients A and B, A sent via a client route and B matching no route,
                    ' msgSentAny ends True.
                    If msgSent = True Then msgSentAny = True
                Next

                ' Folds the per-recipient results into msgSent so the display step below uses one
                ' value for both modes.
                msgSent = msgSentAny
            Else

                ' In client mode msgSent starts False and only becomes True after a completed
                ' write to some server connection.
                msgSent = False

                If serverConnection IsNot Nothing AndAlso disconnectServer IsNot Nothing Then

                    'SEND NEW MSG TO SERVER
                    For i = 0 To serverConnection.Length - 1

                        ' The same index and disconnect checks as in server mode skip slots that
                        ' are empty, unidentified or being closed.
                        If serverConnection(i) IsNot Nothing AndAlso i < disconnectServer.Length AndAlso serverConnection(i).connectID IsNot Nothing AndAlso
                            disconnectServer(i) = False Then

                            Try

                                With serverConnection(i)

                                    If .socketStream IsNot Nothing Then

                                        .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest)
                                        ' The full recipient array is sent in one request, and
                                        ' msgID is left as the InstantMessage constructor sets it.
                                        .sendMsg.msgSendRequest.receiverList = msgSendID
                                        .sendMsg.msgSendRequest.content = sendText
                                        .netWriter.Write(.sendMsg.GetMsgStr)
                                        .netWriter.Flush()
                                    End If
                                End With

                            Catch errExc As Exception
                                ' A failed write tries the next server connection.
                                Continue For
                            End Try

                            msgSent = True

                            ' Stops after the first connection that accepted the write, so the
                            ' message is not sent twice.
                            Exit For
                        End If
                    Next
                End If
            End If

            ' In server mode msgSent is True when any recipient matched a route. Whether the
            ' message is displayed and the input cleared therefore depends on at least one
            ' recipient having matched a route.
            If msgSent = True Then

                'SEND MSG TO DISPLAY WINDOW
                Dim msgRandom As New Random(CInt(DateTime.Now.Ticks And Integer.MaxValue))
                ' msgDisp is filled in below and MessageDisplay is then called with dispMsg.
                Dim msgDisp As DispMessage = dispMsg

                With msgDisp

                    ' The displayed sender is the local server name in server mode and the login
                    ' name otherwise.
                    If serverMode = True Then
                        .msgSender = localServer.name
                    Else
                        .msgSender = loginName
                    End If

                    ' msgNumber is a random non-negative Integer drawn from a generator seeded
                    ' with the tick count masked to 31 bits. The mask keeps the value within
                    ' Integer range so CInt cannot overflow.
                    .msgNumber = msgRandom.Next
                    .msgContent = sendText
                    .msgDateTime = Now
                End With

                ' Counts spins of the wait loop below, which polls msgDispBusy without sleeping.
                Dim sendAttempts As Long = 0

                Do While msgDispBusy = True

                    sendAttempts += 1

                    ' The loop gives up after 10,000,000,000 iterations and calls MessageDisplay
                    ' anyway if msgDispBusy is still True.
                    If sendAttempts = 10000000000 Then
                        Exit Do
                    End If
                Loop

                MessageDisplay(dispMsg)

                ' The flag is set before Text is emptied, so it is already True when the input
                ' box's text changes.
                clearAfterSend = True
                rtbMsgInput.Text = String.Empty

            End If

            ' The outgoing text is discarded and the busy flag released on the normal path,
            ' whether or not anything was sent.
            sendText = String.Empty
            y = False

            rtbMsgInput.Focus()

#End Region

        Catch errExc As Exception

            If errMsgOn = True Then
                MessageBox.Show(Decrypt("[fG_RZSTltX@f]LuNgUKWntmmc[f<DuMqKk[>kXVWLl[IYFvT=eOYYWhgrAolTdRK]b[").ToString & errExc.Message.ToString)
            End If

            ' Releasing the flag on the error path keeps a failed send from blocking every later
            ' one.
            y = False

            rtbMsgInput.Focus()
        End Try
    End Sub

#End Region

End Class
