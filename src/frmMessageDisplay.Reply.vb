' Sends the text typed in rtbReply as a reply to the senders picked in lvwSenderList, over the
' form's open network connections, and handles word wrap and panel layout for the window. A click
' on btnReply runs ReplyMessage. ReplyMessage checks the input, copies the matching entries of
' senderList into an ID array, then routes by serverMode. A server sends one request per receiver
' through the first client or server connection that matches it; a client sends one request
' listing every receiver through the first usable server connection. Each connection array is read
' together with the disconnect flag array at the same index, and a successful send sets
' clearAfterSend and empties the reply box and selection.
Partial Friend Class frmMessageDisplay
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Builds and sends one reply. Each exit path either returns before sending anything or falls
    ''' through to the sent check at the end; exceptions are caught at the bottom and shown only
    ''' when errMsgOn is set.
    ''' </summary>
    Private Sub ReplyMessage()

        ' validate text box, retrieve reply message
        ' build sendRequest
        ' send sendRequest to server controllers

        Dim sent As Boolean = False
        ' Passed to every Decrypt and Encrypt call in the main path; errCryptInfo is kept apart so
        ' the catch block does not reuse a value the failed path may have changed.
        Dim cryptInfo As String = Nothing
        Dim errCryptInfo As String = Nothing

        ' The catch block still clears the form if sent became True before the exception, so a
        ' message that already went out is not left in the reply box.
        Try

            ' A disabled button raises no Click events, so a second click cannot start another
            ' reply while this one runs; this method does not enable it again on any path.
            btnReply.Enabled = False

            ' Trim removes only whitespace, so a reply made only of spaces and line breaks is
            ' rejected here, before any sender lookup.
            If rtbReply.Text.Trim = String.Empty Then 'check for a reply

                Dim msgCaption As String = Decrypt("OxpW?IR[IhEeVYjgRMsUkRbmxDFCQoas^NpBwIUTHFX<^Lg[]", String.Empty, String.Empty, cryptInfo)
                Dim msgText As String = Decrypt("KSdx^;b?spA=^<^FGmWL_wEmiB[wDSlJe]?qlCon\cuSSn?q[LXlHLVn`rMiy]b[", String.Empty, String.Empty, cryptInfo)
                ' Both strings come from Decrypt, and the notice is shown through MsgWin before
                ' returning; nothing is sent.
                MsgWin(msgText, msgCaption, 0, 4)

                Exit Sub

            End If

            ' When every row is selected (selCount = maxCount), the method skips matching rows and
            ' uses the whole senderList instead.
            Dim maxCount As Integer = lvwSenderList.Items.Count   ' the number of senders contained in the list view
            Dim selCount As Integer = lvwSenderList.SelectedItems.Count ' the number of selected senders

            If selCount = 0 Then 'check for a selected sender

                Dim msgCaption As String = Decrypt("[kzneCtTkeVCz_[CtOEmpVS_rIno=iufNRrNK?X^^Yr?ZsT[]", String.Empty, String.Empty, cryptInfo)
                Dim msgText As String = Decrypt("S_xZx[sNn`N_CtkvEgsg^Ze]hk;pJnhYy`EuThITnyO[<rO?LbQJc;ZZlz<os]ADxwYieXz?LoKPicH@sdvxchUZ^Gi^iw^wT[r>DwE;XpKNIdof\md^;uwEgYCd=zL`qWc[]", String.Empty, String.Empty, cryptInfo)
                MsgWin(msgText, msgCaption, 0, 4)

                Exit Sub

            End If

            ' Sets selLock on the current replyUndoList entry once input has passed both checks
            ' and before the request is built.
            replyUndoList.entry(replyUndoList.currentIndex).selLock = True

            ' build send request

            Dim senders() As ID = Nothing ' holds the IDs of the selected senders (used to form send request)
            ' Counts how many IDs are already in senders; it is also the index at which the next
            ' match is stored.
            Dim senderCount As Integer = 0 ' counts the number of selected senders

            ' get msg body

            Dim msgBody As String = String.Empty

            ' remove any trailing white spaces from the reply text

            Dim trailPosition As Integer = (rtbReply.TextLength - 1) ' character positions range from 0 to (textLength - 1)
            ' Scans backward from the last character to find the last one that is neither
            ' whitespace nor a control character. For "hi \r\n", length 5, positions 4 (\n), 3
            ' (\r) and 2 (space) are skipped and position 1 ('i') gives Substring(0, 2) = "hi". If
            ' no character qualifies, msgBody stays String.Empty.
            Dim trailCtr As Integer

            For trailCtr = trailPosition To 0 Step -1

                If Not Char.IsWhiteSpace(rtbReply.Text, trailCtr) AndAlso Not Char.IsControl(rtbReply.Text, trailCtr) Then ' we found the last visible character

                    If msgEncrypt Then

                        ' With msgEncrypt on, the body is the Hash of the "<MsgEncrypt>" tag
                        ' followed by the Encrypt output for the trimmed text, using homeSite;
                        ' otherwise the trimmed plain text is sent.
                        msgBody = Hash("<MsgEncrypt>") & Encrypt(rtbReply.Text.Substring(0, trailCtr + 1), String.Empty, homeSite, cryptInfo)

                    Else

                        msgBody = rtbReply.Text.Substring(0, trailCtr + 1)

                    End If
                    ' Only the first visible character found from the end matters, so the scan
                    ' stops there.
                    Exit For

                End If

            Next

            ' add a node if a sender is selected in the list view

            If selCount <> maxCount Then ' ##### Selected senders #####

                ' Resets the accumulator before matching, so the array grows only from rows found
                ' in this call.
                senderCount = 0
                senders = Nothing

                Dim selNode As ListViewItem
                Dim selName As String
                Dim selHostName As String
                Dim selIP As String
                Dim selServerName As String
                Dim selServerHostName As String
                Dim selConnectToIP As String
                Dim name, hostName, IP, serverName, serverHostName, connectToIP As String
                Dim ctr As Integer
                Dim i As Integer

                ' Each selected row is matched against senderList on all six columns: name, host
                ' name, IP, server name, server host name and connect-to IP. A row with no match
                ' adds nothing, so senders can end up shorter than selCount.
                For ctr = 0 To selCount - 1

                    selNode = lvwSenderList.SelectedItems.Item(ctr) ' get a node selected in the list

                    ' Sub-item columns 0 to 5 must stay in the same order as the six fields
                    ' compared below; any change to the list view columns breaks the matching.
                    selName = selNode.SubItems(0).Text 'get node information
                    selHostName = selNode.SubItems(1).Text
                    selIP = selNode.SubItems(2).Text
                    selServerName = selNode.SubItems(3).Text
                    selServerHostName = selNode.SubItems(4).Text
                    selConnectToIP = selNode.SubItems(5).Text

                    ' If senderList is Nothing, no row can match and senders stays Nothing, which
                    ' ends the method at the check after this block.
                    If Not (senderList Is Nothing) Then 'check for a non-empty node collection

                        For i = 0 To senderList.Length - 1

                            With senderList(i)

                                name = .name
                                hostName = .hostName
                                ' IP and connectToIP are compared as strings because the list view
                                ' holds their text form, so both sides go through ToString.
                                IP = .IP.ToString
                                serverName = .serverName
                                serverHostName = .serverHostName
                                connectToIP = .connectToIP.ToString

                            End With

                            ' All six comparisons are exact and case-sensitive, unlike the host
                            ' name checks used later for routing.
                            If (selName = name) AndAlso _
                                (selHostName = hostName) AndAlso _
                                (selIP = IP) AndAlso _
                                (selServerName = serverName) AndAlso _
                                (selServerHostName = serverHostName) AndAlso _
                                (selConnectToIP = connectToIP) Then

                                ' Grows the array by one and keeps existing entries, so after n
                                ' matches senders has indices 0 to n - 1.
                                ReDim Preserve senders(senderCount)

                                ' New ID(...) is stored instead of the senderList element, so the
                                ' request gets its own ID objects and not the ones held by
                                ' senderList.
                                senders(senderCount) = New ID(senderList(i)) ' make a separate copy ID added to
                                ' the send request

                                senderCount += 1 'increment by 1

                                ' Stops at the first senderList entry that matches, so a row adds
                                ' at most one ID even if senderList holds duplicates.
                                Exit For

                            End If

                        Next

                    End If

                Next

            Else ' ##### All senders #####

                If Not (senderList Is Nothing) Then

                    ' With every row selected, each senderList entry is copied, even one with no
                    ' row in the list view.
                    senderCount = senderList.Length
                    ' ReDim to senderCount - 1 gives exactly senderCount slots.
                    ReDim senders(senderCount - 1)

                    Dim ctr As Integer

                    For ctr = 0 To senderCount - 1

                        senders(ctr) = New ID(senderList(ctr)) 'make a separate copy of the ID added to 
                        'the send request

                    Next

                End If

            End If

            ' Reached when senderList is Nothing or no selected row matched; nothing is sent, and
            ' the reply text and selection are left as they were.
            If senders Is Nothing Then

                Exit Sub

            End If

            ' Server mode tries up to six routes for each receiver on its own. Client mode hands
            ' the full receiver list to one server connection.
            If serverMode Then ' build and send the send request to server controllers, if this is a server

                Dim serverName, serverHostName, serverIP As String

                ' The local server's name, host name and IP fill the msgID of every request built
                ' below, so receivers see this server as the sender.
                With localServer ' get localServer info

                    serverName = .name
                    serverHostName = .hostName
                    serverIP = .IP.ToString

                End With

                Dim i As Integer

                ' Carries the result of earlier receivers across iterations, because sent is reset
                ' for each receiver so it can control the route fallbacks.
                Dim anySent As Boolean = False
                For i = 0 To senders.Length - 1

                    ' Folds in the previous receiver's result before the reset. With three
                    ' receivers where only the second is delivered, anySent becomes True at the
                    ' start of the third pass, and the final merge after the loop makes sent True.
                    anySent = anySent OrElse sent
                    sent = False

                    Dim name, hostName, IP, linkHost, linkIP, cltName, cltIP, sName, sHostName, sIP, srvHostName, srvIP As String
                    Dim recvList() As ID

                    ' hostName and IP are used for the direct routes, sHostName and sIP (taken
                    ' from connectToIP) for the server-relayed routes, and linkHost and linkIP for
                    ' the linked routes.
                    With senders(i)

                        name = .name
                        hostName = .hostName
                        IP = .IP.ToString
                        linkHost = .linkHost
                        linkIP = .linkIP
                        sName = .serverName
                        sHostName = .serverHostName
                        sIP = .connectToIP.ToString

                    End With

                    ' Each request carries a one-element receiver list with a fresh copy of this
                    ' receiver's ID, so every connection is told about only the one receiver it is
                    ' reached through.
                    ReDim recvList(0) : recvList(0) = New ID(senders(i))

                    ' The three client-connection routes run only when both the connection array
                    ' and its disconnect flag array exist.
                    If Not (clientConnection Is Nothing) AndAlso (Not disconnectClient Is Nothing) Then

                        ' send the send request to the client connection (direct connection)

                        Dim j As Integer

                        For j = 0 To clientConnection.Length - 1

                            ' The j < disconnectClient.Length test comes before
                            ' disconnectClient(j), and AndAlso stops at the first False, so a flag
                            ' array shorter than the connection array cannot cause an index error.
                            ' Connections that are Nothing, have no connectID or are flagged for
                            ' disconnect are skipped.
                            If Not clientConnection(j) Is Nothing AndAlso _
                            j < disconnectClient.Length AndAlso _
                            Not clientConnection(j).connectID Is Nothing AndAlso _
                            Not disconnectClient(j) Then

                                With clientConnection(j).connectID

                                    cltName = .hostName
                                    cltIP = .IP.ToString

                                End With

                                ' Direct route: the receiver itself is this client connection.
                                ' Host names are compared case-insensitively and the IP text
                                ' exactly.
                                If hostName.ToLower = cltName.ToLower AndAlso _
                                IP = cltIP Then

                                    Try

                                        With clientConnection(j)

                                            If Not (.socketStream Is Nothing) Then 'see if the stream is created

                                                ' A new InstantMessage replaces the connection's
                                                ' sendMsg each time, so requests for earlier
                                                ' receivers are not reused.
                                                .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest) ' build the send request

                                                With .sendMsg

                                                    .msgID = New ID ' build the sender ID
                                                    With .msgID

                                                        .name = serverName
                                                        .hostName = serverHostName
                                                        .IP = localServer.IP
                                                        ' Marks the sender ID as a server that is neither
                                                        ' connected as a client nor direct, with this
                                                        ' server's IP and port as the connect-to address.
                                                        .runAsServer = True
                                                        .connectAsClient = False
                                                        .directConnect = False
                                                        .serverName = serverName
                                                        .serverHostName = serverHostName
                                                        .connectToIP = localServer.IP
                                                        .connectToPort = localServer.port

                                                    End With

                                                    With .msgSendRequest
                                                        .receiverList = recvList
                                                        .content = msgBody

                                                    End With

                                                End With

                                                'send the message

                                                .netWriter.Write(.sendMsg.GetMsgStr)
                                                ' Flush pushes the text written to netWriter onto
                                                ' the stream now, before the next receiver is
                                                ' handled.
                                                .netWriter.Flush()

                                            End If

                                        End With
                                    Catch ex As Exception
                                        ' A failed write moves on to the next connection in the
                                        ' same route instead of giving up on this receiver.
                                        Continue For
                                    End Try

                                    ' On the direct route a receiver counts as sent only if the
                                    ' connection had a stream to write to; otherwise the relayed
                                    ' and linked routes below are tried.
                                    sent = Not (clientConnection(j).socketStream Is Nothing)

                                    ' One matching connection is enough; the first match ends the
                                    ' scan of this route.
                                    Exit For

                                End If

                            End If

                        Next j

                        ' send the send request to the client connection (server-relayed)

                        If Not sent Then

                            ' Server-relayed route: looks for a client connection that runs as a
                            ' server and matches the receiver's server host name and connect-to
                            ' IP.
                            For j = 0 To clientConnection.Length - 1

                                If Not clientConnection(j) Is Nothing AndAlso _
                                j < disconnectClient.Length AndAlso _
                                Not clientConnection(j).connectID Is Nothing AndAlso _
                                Not disconnectClient(j) Then

                                    With clientConnection(j).connectID

                                        cltName = .hostName
                                        cltIP = .IP.ToString

                                    End With

                                    ' runAsServer limits this route to connections from other
                                    ' servers, so an ordinary client sharing the same address is
                                    ' not chosen as a relay.
                                    If clientConnection(j).connectID.runAsServer AndAlso _
                                    sHostName.ToLower = cltName.ToLower AndAlso _
                                    sIP = cltIP Then

                                        Try

                                            With clientConnection(j)

                                                If Not (.socketStream Is Nothing) Then 'see if the stream is created

                                                    .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest) ' build the send request

                                                    With .sendMsg

                                                        .msgID = New ID ' build the sender ID
                                                        With .msgID

                                                            .name = serverName
                                                            .hostName = serverHostName
                                                            .IP = localServer.IP
                                                            .runAsServer = True
                                                            .connectAsClient = False
                                                            .directConnect = False
                                                            .serverName = serverName
                                                            .serverHostName = serverHostName
                                                            .connectToIP = localServer.IP
                                                            .connectToPort = localServer.port

                                                        End With

                                                        With .msgSendRequest
                                                            .receiverList = recvList
                                                            .content = msgBody

                                                        End With

                                                    End With

                                                    'send the message

                                                    .netWriter.Write(.sendMsg.GetMsgStr)
                                                    .netWriter.Flush()

                                                End If

                                            End With
                                        Catch ex As Exception
                                            Continue For
                                        End Try

                                        ' Marks the receiver as handled and stops trying the later
                                        ' routes.
                                        sent = True

                                        Exit For

                                    End If

                                End If

                            Next j

                        End If

                        ' send the send request to the client connection (linked)

                        If Not sent Then

                            ' Linked route: the fallback when neither the direct nor the
                            ' server-relayed route found a connection.
                            For j = 0 To clientConnection.Length - 1

                                If Not clientConnection(j) Is Nothing AndAlso _
                                j < disconnectClient.Length AndAlso _
                                Not clientConnection(j).connectID Is Nothing AndAlso _
                                Not disconnectClient(j) Then

                                    With clientConnection(j).connectID

                                        cltName = .hostName
                                        cltIP = .IP.ToString

                                    End With

                                    ' linkHost and linkIP are compared exactly, and both must be
                                    ' non-empty, so a receiver without link data can never match a
                                    ' connection whose host or IP text is also empty.
                                    If clientConnection(j).connectID.runAsServer AndAlso _
                                    linkHost = cltName AndAlso Not linkHost = String.Empty AndAlso _
                                    linkIP = cltIP AndAlso Not linkIP = String.Empty Then

                                        Try

                                            With clientConnection(j)

                                                If Not (.socketStream Is Nothing) Then 'see if the stream is created

                                                    .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest) ' build the send request

                                                    With .sendMsg

                                                        .msgID = New ID ' build the sender ID
                                                        With .msgID

                                                            .name = serverName
                                                            .hostName = serverHostName
                                                            .IP = localServer.IP
                                                            .runAsServer = True
                                                            .connectAsClient = False
                                                            .directConnect = False
                                                            .serverName = serverName
                                                            .serverHostName = serverHostName
                                                            .connectToIP = localServer.IP
                                                            .connectToPort = localServer.port

                                                        End With

                                                        With .msgSendRequest
                                                            .receiverList = recvList
                                                            .content = msgBody

                                                        End With

                                                    End With

                                                    'send the message

                                                    .netWriter.Write(.sendMsg.GetMsgStr)
                                                    .netWriter.Flush()

                                                End If

                                            End With
                                        Catch ex As Exception
                                            Continue For
                                        End Try

                                        sent = True

                                        Exit For

                                    End If

                                End If

                            Next j

                        End If

                    End If

                    ' send the send request to the server connection (direct connection)

                    If Not sent AndAlso Not (serverConnection Is Nothing) AndAlso Not (disconnectServer Is Nothing) Then

                        ' The server-connection routes are tried only when no client-connection
                        ' route worked, and in the same order: direct, server-relayed, then
                        ' linked.
                        Dim j As Integer

                        For j = 0 To serverConnection.Length - 1

                            ' Same usability test as for client connections: in bounds for
                            ' disconnectServer, connectID present, and not flagged for disconnect.
                            If Not serverConnection(j) Is Nothing AndAlso _
                            j < disconnectServer.Length AndAlso _
                            Not serverConnection(j).connectID Is Nothing AndAlso _
                            Not disconnectServer(j) Then

                                ' For server connections the address that is compared comes from
                                ' serverHostName and connectToIP, not from hostName and IP as with
                                ' client connections.
                                With serverConnection(j).connectID

                                    srvHostName = .serverHostName
                                    srvIP = .connectToIP.ToString

                                End With

                                ' Direct route: the receiver is the remote server itself. The host
                                ' name is compared case-insensitively.
                                If hostName.ToLower = srvHostName.ToLower AndAlso _
                                IP = srvIP Then

                                    Try

                                        With serverConnection(j)

                                            If Not (.socketStream Is Nothing) Then 'see if the stream is created

                                                .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest) ' build the send request

                                                With .sendMsg

                                                    .msgID = New ID ' build the sender ID
                                                    With .msgID

                                                        .name = serverName
                                                        .hostName = serverHostName
                                                        .IP = localServer.IP
                                                        .runAsServer = True
                                                        .connectAsClient = False
                                                        .directConnect = False
                                                        .serverName = serverName
                                                        .serverHostName = serverHostName
                                                        .connectToIP = localServer.IP
                                                        .connectToPort = localServer.port

                                                    End With

                                                    With .msgSendRequest
                                                        .receiverList = recvList
                                                        .content = msgBody

                                                    End With

                                                End With

                                                'send the message

                                                .netWriter.Write(.sendMsg.GetMsgStr)
                                                .netWriter.Flush()

                                            End If

                                        End With
                                    Catch ex As Exception
                                        Continue For
                                    End Try

                                    sent = True

                                    Exit For

                                End If

                            End If

                        Next j

                        ' send the send request to the server connection (server-relayed)

                        If Not sent Then

                            ' Server-relayed route: the receiver's own server host name and
                            ' connect-to IP must match the connection's. No runAsServer check is
                            ' made here because these are server connections.
                            For j = 0 To serverConnection.Length - 1

                                If Not serverConnection(j) Is Nothing AndAlso _
                                j < disconnectServer.Length AndAlso _
                                Not serverConnection(j).connectID Is Nothing AndAlso _
                                Not disconnectServer(j) Then

                                    With serverConnection(j).connectID

                                        srvHostName = .serverHostName
                                        srvIP = .connectToIP.ToString

                                    End With

                                    If sHostName.ToLower = srvHostName.ToLower AndAlso _
                                    sIP = srvIP Then

                                        Try

                                            With serverConnection(j)

                                                If Not (.socketStream Is Nothing) Then 'see if the stream is created

                                                    .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest) ' build the send request

                                                    With .sendMsg

                                                        .msgID = New ID ' build the sender ID
                                                        With .msgID

                                                            .name = serverName
                                                            .hostName = serverHostName
                                                            .IP = localServer.IP
                                                            .runAsServer = True
                                                            .connectAsClient = False
                                                            .directConnect = False
                                                            .serverName = serverName
                                                            .serverHostName = serverHostName
                                                            .connectToIP = localServer.IP
                                                            .connectToPort = localServer.port

                                                        End With

                                                        With .msgSendRequest
                                                            .receiverList = recvList
                                                            .content = msgBody

                                                        End With

                                                    End With

                                                    'send the message

                                                    .netWriter.Write(.sendMsg.GetMsgStr)
                                                    .netWriter.Flush()

                                                End If

                                            End With
                                        Catch ex As Exception
                                            Continue For
                                        End Try

                                        sent = True

                                        Exit For

                                    End If

                                End If

                            Next j

                        End If

                        ' send the send request to the server connection (linked)

                        If Not sent Then

                            ' Linked route over server connections; the last route tried before
                            ' this receiver is left unsent.
                            For j = 0 To serverConnection.Length - 1

                                If Not serverConnection(j) Is Nothing AndAlso _
                                j < disconnectServer.Length AndAlso _
                                Not serverConnection(j).connectID Is Nothing AndAlso _
                                Not disconnectServer(j) Then


                                    With serverConnection(j).connectID

                                        srvHostName = .serverHostName
                                        srvIP = .connectToIP.ToString

                                    End With

                                    ' As with linked client connections, the comparison is exact
                                    ' and needs non-empty link values.
                                    If linkHost = srvHostName AndAlso Not linkHost = String.Empty AndAlso _
                                    linkIP = srvIP AndAlso Not linkIP = String.Empty Then

                                        Try

                                            With serverConnection(j)

                                                If Not (.socketStream Is Nothing) Then 'see if the stream is created

                                                    .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest) ' build the send request

                                                    With .sendMsg

                                                        .msgID = New ID ' build the sender ID
                                                        With .msgID

                                                            .name = serverName
                                                            .hostName = serverHostName
                                                            .IP = localServer.IP
                                                            .runAsServer = True
                                                            .connectAsClient = False
                                                            .directConnect = False
                                                            .serverName = serverName
                                                            .serverHostName = serverHostName
                                                            .connectToIP = localServer.IP
                                                            .connectToPort = localServer.port

                                                        End With

                                                        With .msgSendRequest
                                                            .receiverList = recvList
                                                            .content = msgBody

                                                        End With

                                                    End With

                                                    'send the message

                                                    .netWriter.Write(.sendMsg.GetMsgStr)
                                                    .netWriter.Flush()

                                                End If

                                            End With
                                        Catch ex As Exception
                                            Continue For
                                        End Try

                                        sent = True

                                        Exit For

                                    End If

                                End If

                            Next j

                        End If

                    End If

                Next i

                ' Merges the last receiver's result with the earlier ones, so sent is True if any
                ' receiver was delivered, even when later ones found no route.
                sent = sent OrElse anySent

            Else ' simply send a send request to the server, if this is a client

                ' Client path: one request carries all of senders as its receiver list.
                sent = False

                If Not (serverConnection Is Nothing) AndAlso Not (disconnectServer Is Nothing) Then

                    ' use our direct connection to send the send request

                    Dim j As Integer

                    ' Uses the first usable server connection whose write does not throw; no
                    ' address matching is done here.
                    For j = 0 To serverConnection.Length - 1

                        If Not serverConnection(j) Is Nothing AndAlso _
                        j < disconnectServer.Length AndAlso _
                        Not serverConnection(j).connectID Is Nothing AndAlso _
                        Not disconnectServer(j) Then

                            Try

                                With serverConnection(j)

                                    If Not (.socketStream Is Nothing) Then 'see if the stream is created

                                        ' The full senders array is sent as the receiver list,
                                        ' unlike the server path, which sends one receiver per
                                        ' request.
                                        .sendMsg = New InstantMessage(.connectID, MessageType.SendRequest) ' build the send request
                                        .sendMsg.msgSendRequest.receiverList = senders
                                        .sendMsg.msgSendRequest.content = msgBody

                                        'send the message

                                        .netWriter.Write(.sendMsg.GetMsgStr)
                                        .netWriter.Flush()

                                    End If

                                End With
                            Catch ex As Exception
                                Continue For
                            End Try

                            ' Set after the Try even when the connection had no stream, and the
                            ' loop ends at this first usable connection.
                            sent = True

                            Exit For

                        End If

                    Next j

                End If

            End If

            ' On success the reply text and selection are cleared and clearAfterSend is set; on
            ' failure both stay so the user can try again.
            If sent Then

                ' we are done 

                clearAfterSend = True
                ' Clearing the selection means the next reply needs a fresh choice of senders.
                lvwSenderList.SelectedItems.Clear()
                rtbReply.Text = String.Empty

            End If

        Catch ex As Exception

            ' The error text is the Decrypt output followed by the exception message, shown only
            ' when errMsgOn is set.
            If errMsgOn Then

                MessageBox.Show(Decrypt("KDrVF>cDlK\;^aQ^Ul<fGuctx^LIjVukdqzrziUDnEKDDjiGIj`exywiPgTB`Z`x^xLGcu[BR]h[", String.Empty, String.Empty, errCryptInfo) & ex.Message)

            End If

            ' Repeats the success cleanup for an exception thrown after a request went out, so a
            ' delivered reply is not left on screen.
            If sent Then

                ' we are done 

                clearAfterSend = True
                lvwSenderList.SelectedItems.Clear()
                rtbReply.Text = String.Empty

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Runs the reply, then moves focus to btnClose if it is enabled. Any exception that escapes
    ''' ReplyMessage is reported the same way, gated by errMsgOn.
    ''' </summary>
    Private Sub btnReply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReply.Click

        Dim cryptInfo As String = Nothing

        Try

            ReplyMessage()

            ' Focus goes to btnClose only when it is enabled, since the reply button was just
            ' disabled.
            If btnClose.Enabled Then

                btnClose.Focus()

            End If

        Catch ex As Exception

            If errMsgOn Then

                MessageBox.Show(Decrypt("k<@oQ@<?]SQSchk\`KhWp[SSYKryuhynJ<bePbHIBklu@jHFZ]k[gi>ENwKMs`FzxsprsCikn@H]A[", String.Empty, String.Empty, cryptInfo) & ex.Message)

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Mirrors the check box state onto word wrap for the received message box, then returns focus
    ''' to the reply box.
    ''' </summary>
    Private Sub cbxMsgDispWordWrap_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxMsgDispWordWrap.CheckedChanged

        Dim cryptInfo As String = Nothing

        Try

            rtbMsgDisp.WordWrap = cbxMsgDispWordWrap.Checked

            ' Focus is set only when rtbReply is visible and enabled, because a hidden or disabled
            ' control cannot take focus.
            If rtbReply.Visible AndAlso rtbReply.Enabled Then

                rtbReply.Focus()

            End If

        Catch ex As Exception

            If errMsgOn Then

                MessageBox.Show(Decrypt("KxTQnjrLsGon;\_B[ctWRDZGBGkDxyQ=];O@>RTbePVxLgwOQZeIJgf]F^mljc=\quZgOr<miKZN`LVFbRNhN=PnpauOOQ\BqJo;`]d[", String.Empty, String.Empty, cryptInfo) & ex.Message)

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Same as the message box handler, but toggles word wrap for the reply box itself.
    ''' </summary>
    Private Sub cbxReplyWordWrap_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxReplyWordWrap.CheckedChanged

        Dim cryptInfo As String = Nothing

        Try

            rtbReply.WordWrap = cbxReplyWordWrap.Checked

            If rtbReply.Visible AndAlso rtbReply.Enabled Then

                rtbReply.Focus()

            End If

        Catch ex As Exception

            If errMsgOn Then

                MessageBox.Show(Decrypt("CCiQvcjIrp[k=bW[ZasvBh@c>NB;h^>yTiKupePGM[GMZQI>KvtjIk_QfqQnpiULkNvazBMyxfY>GF\>gsU=iOYjSu@K;]xAunM[]", String.Empty, String.Empty, cryptInfo) & ex.Message)

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Keeps the message panel filling the form, with a margin of 8 horizontally and 33 vertically,
    ''' and repositions the controls on it.
    ''' </summary>
    Private Sub panMsgDisp_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panMsgDisp.Resize

        ' maintain the design width, height of the msg panel when a user resizes this window

        Dim cryptInfo As String = Nothing

        ' Static keeps the flag between calls; setting panMsgDisp's size inside this handler
        ' raises Resize again, and the flag makes that nested call return at once instead of
        ' recursing.
        Static executing As Boolean = False ' used to track reentrant calls

        If Not executing Then ' OK to execute

            Try

                executing = True

                ' Layout is skipped while minimized, when Width and Height no longer reflect the
                ' usable area.
                If Not (WindowState = FormWindowState.Minimized) Then

                    ' maintain design width, height for this user control

                    If (panMsgDisp.Width > (Width - 8)) AndAlso _
                    (Width >= 290) Then

                        ' The panel shrinks only while the form is at least 290 wide. Below that
                        ' it keeps its larger width, so it is not pushed under its design size.
                        panMsgDisp.Width = (Width - 8)

                    End If

                    ' The same rule applies to height, with a floor of 240 for the form height.
                    If (panMsgDisp.Height > (Height - 33)) AndAlso _
                    (Height >= 240) Then

                        panMsgDisp.Height = (Height - 33)

                    End If

                    ' Growing has no floor: the panel always widens to Width - 8. With Width 400
                    ' the panel becomes 392.
                    If panMsgDisp.Width < (Width - 8) Then

                        panMsgDisp.Width = (Width - 8)

                    End If

                    If panMsgDisp.Height < (Height - 33) Then

                        panMsgDisp.Height = (Height - 33)

                    End If

                    ' maintain position of objects on the panMsgDisp

                    If labSim.Width <> panMsgDisp.Width - 19 Then

                        ' labSim keeps a 19-pixel margin: with a panel 392 wide, labSim is 373
                        ' wide.
                        labSim.Width = panMsgDisp.Width - 19

                    End If

                    If panListSelection.Width <> panMsgDisp.Width - 18 Then

                        panListSelection.Width = panMsgDisp.Width - 18

                    End If

                    ' Leaves 71 pixels below the selection panel for the buttons. With Height 300,
                    ' the panel is 267 high and the selection panel 196 high.
                    If panListSelection.Height <> panMsgDisp.Height - 71 Then

                        panListSelection.Height = panMsgDisp.Height - 71

                    End If

                    ' Centers btnReply horizontally. With a 392-wide panel and an 80-wide button,
                    ' Left = (392 - 80) / 2 = 156; CInt rounds half values to the nearest even
                    ' number.
                    If btnReply.Left <> CInt((panMsgDisp.Width - btnReply.Width) / 2) Then

                        btnReply.Left = CInt((panMsgDisp.Width - btnReply.Width) / 2)

                    End If

                    ' Both buttons sit 31 pixels above the panel's bottom edge; with a 267-high
                    ' panel, Top = 236.
                    If btnReply.Top <> panMsgDisp.Height - 31 Then

                        btnReply.Top = panMsgDisp.Height - 31

                    End If

                    ' Anchors btnClose 64 pixels from the panel's right edge, so Left = 328 for a
                    ' 392-wide panel.
                    If btnClose.Left <> (panMsgDisp.Width - 64) Then

                        btnClose.Left = panMsgDisp.Width - 64

                    End If

                    If btnClose.Top <> panMsgDisp.Height - 31 Then

                        btnClose.Top = panMsgDisp.Height - 31

                    End If

                End If

                ' Cleared on both the normal path and the catch path, so one failure does not stop
                ' all later layout updates.
                executing = False

            Catch ex As Exception

                If errMsgOn Then

                    MessageBox.Show(Decrypt("RwfRGUCbmm]LBWUlHU\I@B@k_b_Ib[DJ@JCpWXgLisdmIMIiRSZOP>tzhWk;KEmDjPmC[>?OjA`S[P]]J[", String.Empty, String.Empty, cryptInfo) & ex.Message)

                End If

                ' Without this reset, an exception in the layout code would leave executing True
                ' and every later resize would be ignored.
                executing = False

            End Try

        End If

    End Sub

End Class
