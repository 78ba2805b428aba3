' Sends the text typed in rtbMsgInput to the recipients picked in lvwOnlineList, and shows it in
' the local message view when a send route was taken. SendMessageDirect first stops on a blank
' message or an empty selection with a warning box. It then trims trailing non-printing
' characters, may encrypt the text, and builds rcvList by matching the selected rows against
' onlineList. In server mode each recipient gets its own SendRequest, routed through the first
' client or server connection whose host, server or link address matches. Otherwise one
' SendRequest carrying the whole list goes through the first usable server connection. A static
' busy flag blocks a second call while one is running, and it is cleared on every exit path after
' it is set.
Imports System.Net.Sockets

Partial Friend Class frmMessenger
    Inherits System.Windows.Forms.Form

    Private Sub SendMessageDirect()
        ' Static keeps the value between calls on the same form instance, so a call made while an
        ' earlier one has not finished returns at once.
        Static busy As Boolean = False

        Dim bRtn2 As Boolean
        Dim sentAny As Boolean
        Dim rcvList() As ID
        Dim retStr, errRetStr As String
        Dim i, c, k, j As Integer
        Dim waitCount As Long
        Dim item As System.Windows.Forms.ListViewItem
        Dim rnd As Random
        Dim rcvBackupList() As ID
        Dim linkHost, linkIP, ourName, ourHostName, ourIP, msgText As String
        Dim rcvName, rcvHostName, rcvIP, rcvServerName, rcvServerHostName, rcvConnectToIP As String
        Dim str4, str5, str6, tempStr, titleStr, str1, str2, str3, hashStr As String
        Dim exc1, exc2, exc3, exc4, exc5, exc6, exc7, exc8 As Exception
        Dim errTempStr, errStr As String

        Try
            ' A running send and a missing onlineList both end the call quietly and return focus
            ' to the input box. busy is not changed here, because this call never set it.
            If (busy = True OrElse onlineList Is Nothing) Then
                rtbMsgInput.Focus()
                Exit Sub
            End If

            ' Both counts are read once. Comparing them later decides between matching single rows
            ' and sending to every onlineList entry.
            Dim totalItems As Integer = lvwOnlineList.Items.Count
            Dim selectedItems As Integer = lvwOnlineList.SelectedItems.Count

            ' Trim is used only for this test. The text that is sent is cut later by the character
            ' scan, which follows a different rule. For example, input made only of character code
            ' 1 passes this test but is sent as an empty string.
            If String.Equals(rtbMsgInput.Text.Trim, String.Empty) Then 'Message is blank
                tempStr = "[Q`P[UR=sZ^cturHhqy_WFpqeZ[yeOa=?[p<_euoqYKR>Aa[]"
                titleStr = Decrypt(tempStr, String.Empty, String.Empty, retStr)
                tempStr = "gxpqKo@[[wz=pm_yRakfueSmBJ`KgO?URNTwGlU=a@GxgLvf=>UWGr`" & _
                        "Xiyo]f["
                msgText = Decrypt(tempStr, String.Empty, String.Empty, retStr)
                MsgWin(msgText, titleStr, 0, 4)
                rtbMsgInput.Focus()
                Exit Sub
            End If
            ' With no row selected there is no recipient, so focus moves to the list for the user
            ' to pick one.
            If (selectedItems = 0) Then
                tempStr = ";BY\mq`Px@FoixcLv_aGmlwc_NNf^br`tkyWgVbcZqroQ@@[]"
                titleStr = Decrypt(tempStr, String.Empty, String.Empty, retStr)
                tempStr = "oZR]bxIPI;FGgeH;?zHUJTD]nOvHOf<Ue^qQ@rkk;NImAJ>bNN??Ow@cRTvwgGvYJmyteZZrweH;y" & _
                        "XWHjNCzNTB[M@[uxXv`?e\WGjSeptml_M`V>JGGhuAco<ljTDbKU_b[]"
                msgText = Decrypt(tempStr, String.Empty, String.Empty, retStr)
                MsgWin(msgText, titleStr, 0, 4)
                lvwOnlineList.Focus()
                Exit Sub
            End If

            ' busy is set only after both checks pass, so the warning paths above never leave it
            ' set.
            busy = True

            ' Sets selLock on the current msgInputUndoList entry before any sending starts.
            msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock = True

            msgText = ""
            ' Scans backward for the last character with code 33 to 126 or above 160 and keeps
            ' everything up to it. Trailing spaces, line breaks and control characters are cut off. If
            ' no character qualifies, msgText stays "".
            For i = rtbMsgInput.TextLength - 1 To 0 Step -1
                Select Case AscW(rtbMsgInput.Text.Substring(i, 1))
                    Case 33 To 126, Is > 160
                        ' With msgEncrypt on, the kept text goes to Encrypt with homeSite as its
                        ' third argument, and the result is prefixed by Hash of a fixed tag.
                        ' Example: for input "hi  " the scan stops at index 1, so only "hi" is
                        ' encrypted or kept.
                        If (msgEncrypt = True) Then
                            hashStr = Hash("<MsgEncrypt>")
                            msgText = hashStr & Encrypt(rtbMsgInput.Text.Substring _
                                        (0, i + 1), String.Empty, homeSite, retStr)
                        Else
                            msgText = rtbMsgInput.Text.Substring(0, i + 1)
                        End If
                        Exit For
                End Select
            Next

            ' For a partial selection, each selected row is matched back to an onlineList entry,
            ' because the list view holds only the text columns.
            If (selectedItems <> totalItems) Then 'not all selected
                If (chatListOnly = True) Then 'chat list only
                    ' j is the offset of the first compared column, so columns j to j+5 are read.
                    ' Example: with chatListOnly set, SubItems(1) to SubItems(6) are compared.
                    j = 1
                Else 'online list
                    j = 0
                End If
                k = 0
                rcvList = Nothing
                ' Rows are visited in selection order, so rcvList keeps that order.
                For i = 0 To selectedItems - 1
                    item = lvwOnlineList.SelectedItems(i)
                    With item
                        str1 = .SubItems(j).Text
                        str2 = .SubItems(j + 1).Text
                        str3 = .SubItems(j + 2).Text
                        str4 = .SubItems(j + 3).Text
                        str5 = .SubItems(j + 4).Text
                        str6 = .SubItems(j + 5).Text
                    End With
                    If (onlineList IsNot Nothing) Then
                        ' An entry matches only when all six fields equal the row texts by
                        ' ordinal, case-sensitive comparison. The first matching entry is taken
                        ' and later duplicates are ignored. A row with no match adds nothing.
                        For c = 0 To onlineList.Length - 1
                            With onlineList(c)
                                rcvName = .name
                                rcvHostName = .hostName
                                rcvIP = .IP.ToString
                                rcvServerName = .serverName
                                rcvServerHostName = .serverHostName
                                rcvConnectToIP = .connectToIP.ToString
                            End With
                            If (String.Equals(str1, rcvName) = True AndAlso _
                                    String.Equals(str2, rcvHostName) = True AndAlso _
                                    String.Equals(str3, rcvIP) = True AndAlso _
                                    String.Equals(str4, rcvServerName) = True AndAlso _
                                    String.Equals(str5, rcvServerHostName) = True AndAlso _
                                    String.Equals(str6, rcvConnectToIP) = True) Then
                                ' ReDim Preserve grows the array by one slot for each match, and k
                                ' is its length afterwards. Example: three selected rows with two
                                ' matches end with k = 2 and entries at rcvList(0) and rcvList(1).
                                ReDim Preserve rcvList(k)
                                rcvList(k) = New ID(onlineList(c))
                                k += 1
                                Exit For
                            End If
                        Next
                    End If
                Next
            Else 'all selected
                ' When every row is selected, every onlineList entry becomes a recipient, in
                ' onlineList order, whatever the rows contain.
                If (onlineList IsNot Nothing) Then
                    k = onlineList.Length
                    ' With an empty onlineList, ReDim to index -1 gives a zero-length array rather
                    ' than Nothing, so the Nothing check below does not stop the call.
                    ReDim rcvList(k - 1)
                    For i = 0 To k - 1
                        rcvList(i) = New ID(onlineList(i))
                    Next
                End If
            End If

            ' Nothing here means that no selected row matched any onlineList entry. busy is
            ' released before leaving because this call has already set it.
            If (rcvList Is Nothing) Then
                busy = False
                Exit Sub
            End If

            ' Server mode routes each recipient on its own. The Else branch hands the whole list
            ' to one server connection.
            If (serverMode = True) Then
                With localServer
                    ourName = .name
                    ourHostName = .hostName
                    ourIP = .IP.ToString
                End With

                ' For each recipient the six searches run in a fixed order and stop at the first
                ' route taken. Client connections are tried by the recipient's host and IP, then
                ' by its server host and connect-to IP, then by its link host and IP. The same
                ' three searches then run on server connections.
                For i = 0 To rcvList.Length - 1
                    ' bRtn2 is reset for every recipient. sentAny keeps whether any recipient got
                    ' a route, and that decides whether the message is shown below.
                    If (bRtn2 = True) Then sentAny = True
                    bRtn2 = False
                    With rcvList(i)
                        rcvName = .name
                        rcvHostName = .hostName
                        rcvIP = .IP.ToString
                        linkHost = .linkHost
                        linkIP = .linkIP
                        rcvServerName = .serverName
                        rcvServerHostName = .serverHostName
                        rcvConnectToIP = .connectToIP.ToString
                    End With

                    ' rcvBackupList holds only this recipient, so each SendRequest names a single
                    ' receiver even when many were selected. ReDim makes a new array on each pass,
                    ' so a request written earlier keeps its own list.
                    ReDim rcvBackupList(0)
                    rcvBackupList(0) = New ID(rcvList(i))

                    'Choose highest level connection to send message through
                    If (clientConnection IsNot Nothing AndAlso disconnectClient IsNot Nothing) Then

                        'Send through server that user is directly connected to by hostname and ip
                        For c = 0 To clientConnection.Length - 1
                            ' A connection is usable only when it exists, has a connectID, has a
                            ' slot in disconnectClient and that slot is False. The index test
                            ' comes before disconnectClient(c), so a shorter flag array is never
                            ' read out of range.
                            If (clientConnection(c) IsNot Nothing AndAlso _
                                    c < disconnectClient.Length AndAlso clientConnection(c).connectID IsNot Nothing AndAlso _
                                    disconnectClient(c) = False) Then
                                With clientConnection(c).connectID
                                    str2 = .hostName
                                    str3 = .IP.ToString
                                End With
                                ' Host names are compared in lower case and IPs as strings.
                                ' Example: recipient host "PC1" and connection host "pc1" with the
                                ' same IP text match.
                                If (String.Equals(rcvHostName.ToLower, str2.ToLower) = True AndAlso _
                                        String.Equals(rcvIP, str3) = True) Then
                                    Try
                                        With clientConnection(c)
                                            If (.socketStream IsNot Nothing) Then
                                                ' The request is addressed to the connection's own
                                                ' connectID. msgID describes the local server as
                                                ' both sender and server, with its IP and port as
                                                ' the connect-to address.
                                                .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest)
                                                With .sendMsg
                                                    .msgID = New ID
                                                    With .msgID
                                                        .name = ourName
                                                        .hostName = ourHostName
                                                        .IP = localServer.IP
                                                        .runAsServer = True
                                                        .connectAsClient = False
                                                        .directConnect = False
                                                        .serverName = ourName
                                                        .serverHostName = ourHostName
                                                        .connectToIP = localServer.IP
                                                        .connectToPort = localServer.port
                                                    End With
                                                    .msgSendRequest.receiverList = rcvBackupList
                                                    .msgSendRequest.content = msgText
                                                End With
                                                ' A write error moves on to the next route. bRtn2
                                                ' below records that a route was chosen. It is set
                                                ' even when socketStream is Nothing and nothing is
                                                ' written.
                                                .netWriter.Write(.sendMsg.GetMsgStr)
                                                .netWriter.Flush()
                                            End If
                                        End With
                                    Catch exc1
                                        ' Continue For skips the bRtn2 and Exit For lines below
                                        ' and resumes the loop over c, so the next client
                                        ' connection in this same search is tried.
                                        Continue For
                                    End Try
                                    bRtn2 = True
                                    Exit For
                                End If
                            End If
                        Next

                        'Send through server user is directly connected to by serverhostname and serverip
                        If (bRtn2 = False) Then
                            ' Runs only when the host and IP search found no route, and scans the
                            ' same client connections again from index 0.
                            For c = 0 To clientConnection.Length - 1
                                If (clientConnection(c) IsNot Nothing AndAlso _
                                        c < disconnectClient.Length AndAlso clientConnection(c).connectID IsNot Nothing AndAlso _
                                        disconnectClient(c) = False) Then
                                    With clientConnection(c).connectID
                                        str2 = .hostName
                                        str3 = .IP.ToString
                                    End With
                                    ' Only connections whose connectID has runAsServer set are
                                    ' accepted here. Their host and IP are compared with the
                                    ' recipient's serverHostName and connectToIP.
                                    If (clientConnection(c).connectID.runAsServer = True AndAlso String.Equals(rcvServerHostName.ToLower, str2.ToLower) = True AndAlso _
                                            String.Equals(rcvConnectToIP, str3) = True) Then
                                        Try
                                            With clientConnection(c)
                                                If (.socketStream IsNot Nothing) Then
                                                    .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest)
                                                    With .sendMsg
                                                        .msgID = New ID
                                                        With .msgID
                                                            .name = ourName
                                                            .hostName = ourHostName
                                                            .IP = localServer.IP
                                                            .runAsServer = True
                                                            .connectAsClient = False
                                                            .directConnect = False
                                                            .serverName = ourName
                                                            .serverHostName = ourHostName
                                                            .connectToIP = localServer.IP
                                                            .connectToPort = localServer.port
                                                        End With
                                                        .msgSendRequest.receiverList = rcvBackupList
                                                        .msgSendRequest.content = msgText
                                                    End With
                                                    .netWriter.Write(.sendMsg.GetMsgStr)
                                                    .netWriter.Flush()
                                                End If
                                            End With
                                        Catch exc2
                                            Continue For
                                        End Try
                                        bRtn2 = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        'Send through server that user is relay connected
                        'to via serverhostname and serverip
                        If (bRtn2 = False) Then
                            For c = 0 To clientConnection.Length - 1
                                If (clientConnection(c) IsNot Nothing AndAlso _
                                        c < disconnectClient.Length AndAlso clientConnection(c).connectID IsNot Nothing AndAlso _
                                        disconnectClient(c) = False) Then
                                    With clientConnection(c).connectID
                                        str2 = .hostName
                                        str3 = .IP.ToString
                                    End With
                                    ' linkHost and linkIP must both be non-empty and equal the
                                    ' connection's host and IP. Here the host comparison is
                                    ' case-sensitive, unlike the two searches above. The non-empty
                                    ' tests keep a recipient with no link from matching a
                                    ' connection whose fields are also empty.
                                    If (clientConnection(c).connectID.runAsServer = True AndAlso String.Equals(linkHost, str2) = True AndAlso _
                                            String.Equals(linkHost, String.Empty) = False AndAlso String.Equals(linkIP, str3) = True AndAlso _
                                            String.Equals(linkIP, String.Empty) = False) Then
                                        Try
                                            With clientConnection(c)
                                                If (.socketStream IsNot Nothing) Then
                                                    .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest)
                                                    With .sendMsg
                                                        .msgID = New ID
                                                        With .msgID
                                                            .name = ourName
                                                            .hostName = ourHostName
                                                            .IP = localServer.IP
                                                            .runAsServer = True
                                                            .connectAsClient = False
                                                            .directConnect = False
                                                            .serverName = ourName
                                                            .serverHostName = ourHostName
                                                            .connectToIP = localServer.IP
                                                            .connectToPort = localServer.port
                                                        End With
                                                        .msgSendRequest.receiverList = rcvBackupList
                                                        .msgSendRequest.content = msgText
                                                    End With
                                                    .netWriter.Write(.sendMsg.GetMsgStr)
                                                    .netWriter.Flush()
                                                End If
                                            End With
                                        Catch exc3
                                            Continue For
                                        End Try
                                        bRtn2 = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If

                    ' Server connections are searched only when no client connection was used.
                    ' Each one is compared by its serverHostName and connectToIP, not by its
                    ' hostName and IP, and runAsServer is not checked.
                    If (bRtn2 = False AndAlso serverConnection IsNot Nothing AndAlso disconnectServer IsNot Nothing) Then
                        'Send through host that user is directly connected to by hostname and ip
                        For c = 0 To serverConnection.Length - 1
                            If (serverConnection(c) IsNot Nothing AndAlso _
                                    c < disconnectServer.Length AndAlso serverConnection(c).connectID IsNot Nothing AndAlso _
                                    disconnectServer(c) = False) Then
                                With serverConnection(c).connectID
                                    str5 = .serverHostName
                                    str6 = .connectToIP.ToString
                                End With
                                ' The recipient's own host and IP are compared against the
                                ' connection's server host and connect-to IP, with the host in
                                ' lower case.
                                If (String.Equals(rcvHostName.ToLower, str5.ToLower) = True AndAlso _
                                        String.Equals(rcvIP, str6) = True) Then
                                    Try
                                        With serverConnection(c)
                                            If (.socketStream IsNot Nothing) Then
                                                .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest)
                                                With .sendMsg
                                                    .msgID = New ID
                                                    With .msgID
                                                        .name = ourName
                                                        .hostName = ourHostName
                                                        .IP = localServer.IP
                                                        .runAsServer = True
                                                        .connectAsClient = False
                                                        .directConnect = False
                                                        .serverName = ourName
                                                        .serverHostName = ourHostName
                                                        .connectToIP = localServer.IP
                                                        .connectToPort = localServer.port
                                                    End With
                                                    .msgSendRequest.receiverList = rcvBackupList
                                                    .msgSendRequest.content = msgText
                                                End With
                                                .netWriter.Write(.sendMsg.GetMsgStr)
                                                .netWriter.Flush()
                                            End If
                                        End With
                                    Catch exc4
                                        Continue For
                                    End Try
                                    bRtn2 = True
                                    Exit For
                                End If
                            End If
                        Next

                        'Send through server user is directly connected to by serverhostname and serverip
                        If (bRtn2 = False) Then
                            For c = 0 To serverConnection.Length - 1
                                If (serverConnection(c) IsNot Nothing AndAlso _
                                        c < disconnectServer.Length AndAlso serverConnection(c).connectID IsNot Nothing AndAlso _
                                        disconnectServer(c) = False) Then
                                    With serverConnection(c).connectID
                                        str5 = .serverHostName
                                        str6 = .connectToIP.ToString
                                    End With
                                    ' Second server-side search: the recipient's serverHostName
                                    ' and connectToIP against the same two connection fields.
                                    If (String.Equals(rcvServerHostName.ToLower, str5.ToLower) = True AndAlso _
                                            String.Equals(rcvConnectToIP, str6) = True) Then
                                        Try
                                            With serverConnection(c)
                                                If (.socketStream IsNot Nothing) Then
                                                    .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest)
                                                    With .sendMsg
                                                        .msgID = New ID
                                                        With .msgID
                                                            .name = ourName
                                                            .hostName = ourHostName
                                                            .IP = localServer.IP
                                                            .runAsServer = True
                                                            .connectAsClient = False
                                                            .directConnect = False
                                                            .serverName = ourName
                                                            .serverHostName = ourHostName
                                                            .connectToIP = localServer.IP
                                                            .connectToPort = localServer.port
                                                        End With
                                                        .msgSendRequest.receiverList = rcvBackupList
                                                        .msgSendRequest.content = msgText
                                                    End With
                                                    .netWriter.Write(.sendMsg.GetMsgStr)
                                                    .netWriter.Flush()
                                                End If
                                            End With
                                        Catch exc5
                                            Continue For
                                        End Try
                                        bRtn2 = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        'Send through server that user is relay connected
                        'to via serverhostname and serverip
                        If (bRtn2 = False) Then
                            For c = 0 To serverConnection.Length - 1
                                If (serverConnection(c) IsNot Nothing AndAlso _
                                        c < disconnectServer.Length AndAlso serverConnection(c).connectID IsNot Nothing AndAlso _
                                        disconnectServer(c) = False) Then
                                    With serverConnection(c).connectID
                                        str5 = .serverHostName
                                        str6 = .connectToIP.ToString
                                    End With
                                    ' Last search: link host and link IP, both non-empty and
                                    ' compared case-sensitively. If this search fails too, the
                                    ' recipient is skipped without a message or an error, and the
                                    ' loop goes on to the next one.
                                    If (String.Equals(linkHost, str5) = True AndAlso _
                                            String.Equals(linkHost, String.Empty) = False AndAlso String.Equals(linkIP, str6) = True AndAlso _
                                            String.Equals(linkIP, String.Empty) = False) Then
                                        Try
                                            With serverConnection(c)
                                                If (.socketStream IsNot Nothing) Then
                                                    .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest)
                                                    With .sendMsg
                                                        .msgID = New ID
                                                        With .msgID
                                                            .name = ourName
                                                            .hostName = ourHostName
                                                            .IP = localServer.IP
                                                            .runAsServer = True
                                                            .connectAsClient = False
                                                            .directConnect = False
                                                            .serverName = ourName
                                                            .serverHostName = ourHostName
                                                            .connectToIP = localServer.IP
                                                            .connectToPort = localServer.port
                                                        End With
                                                        .msgSendRequest.receiverList = rcvBackupList
                                                        .msgSendRequest.content = msgText
                                                    End With
                                                    .netWriter.Write(.sendMsg.GetMsgStr)
                                                    .netWriter.Flush()
                                                End If
                                            End With
                                        Catch exc6
                                            Continue For
                                        End Try
                                        bRtn2 = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
                ' Inside the loop, sentAny records only the results of recipients before the
                ' current one, so the last recipient's result is still in bRtn2. This line merges
                ' the two. Example: A is routed and B is not. On B's turn sentAny becomes True, B
                ' leaves bRtn2 False, and this line sets it True.
                If (sentAny = True) Then bRtn2 = True
            Else
                ' Client mode starts from False, so only a connection that passes the checks below
                ' turns the display on.
                bRtn2 = False
                If (serverConnection IsNot Nothing AndAlso disconnectServer IsNot Nothing) Then
                    'Send through the first available server connection
                    For c = 0 To serverConnection.Length - 1
                        ' No host matching is done here. The first server connection that passes
                        ' the usability checks carries the message.
                        If (serverConnection(c) IsNot Nothing AndAlso _
                                c < disconnectServer.Length AndAlso serverConnection(c).connectID IsNot Nothing AndAlso _
                                disconnectServer(c) = False) Then
                            Try
                                With serverConnection(c)
                                    If (.socketStream IsNot Nothing) Then
                                        .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest)
                                        ' The whole rcvList goes in one request, and msgID is not
                                        ' filled in here, unlike the server-mode requests.
                                        .sendMsg.msgSendRequest.receiverList = rcvList
                                        .sendMsg.msgSendRequest.content = msgText
                                        .netWriter.Write(.sendMsg.GetMsgStr)
                                        .netWriter.Flush()
                                    End If
                                End With
                            Catch exc7
                                Continue For
                            End Try
                            ' The first connection that passes the checks counts as sent, even if
                            ' its stream is Nothing.
                            bRtn2 = True
                            Exit For
                        End If
                    Next
                End If
            End If

            ' The message is shown only when a route was taken. When nothing was sent, the typed
            ' text stays in the input box.
            If (bRtn2 = True) Then
                ' Ticks is a Long, and masking it with Int32.MaxValue keeps its low 31 bits so
                ' CInt cannot overflow. Any tick count gives a seed from 0 to 2147483647.
                rnd = New Random(CInt(DateTime.Now.Ticks And Int32.MaxValue))
                With dispMsg
                    If (serverMode = True) Then
                        .msgSender = localServer.name
                    Else
                        .msgSender = loginName
                    End If
                    ' Random.Next() returns a non-negative Integer below Int32.MaxValue.
                    .msgNumber = rnd.Next
                    ' The displayed content is the same msgText that was sent, so with msgEncrypt
                    ' on it is the hash-prefixed encrypted form.
                    .msgContent = msgText
                    .msgDateTime = Now
                End With
                ' Spins until msgDispBusy clears, giving up after 10,000,000,000 passes. waitCount
                ' is a Long because that limit is outside the Integer range. MessageDisplay is
                ' called either way.
                waitCount = 0
                While (msgDispBusy = True)
                    waitCount += 1
                    If (waitCount = 10000000000) Then
                        Exit While
                    End If
                End While
                MessageDisplay(dispMsg)
                ' clearAfterSend is set before the input is emptied, so it is already True when
                ' the Text assignment runs.
                clearAfterSend = True
                rtbMsgInput.Text = ""
            End If

            ' Reached after every send attempt, whether a route was found or not, and releases
            ' busy for the next call.
            busy = False
            rtbMsgInput.Focus()
        Catch exc8
            ' Any exception in the body ends up here. The message box shows a decrypted prefix
            ' followed by the exception text, but only when errMsgOn is set.
            If (errMsgOn = True) Then
                errTempStr = "kpPIvroZsl=kOZukRFEj`GUEBimU@QfNfoLNdew>fs@^\or]nv\Ru^mlitjcwj" & _
                        "_o]vbj\=RxC]P["
                errStr = Decrypt(errTempStr, String.Empty, String.Empty, errRetStr)
                MessageBox.Show(errStr & exc8.Message)
            End If
            ' busy is released even after an error, so later sends are not blocked by the static
            ' flag.
            busy = False
            rtbMsgInput.Focus()
        End Try
    End Sub
End Class
