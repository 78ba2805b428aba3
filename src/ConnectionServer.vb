Imports System.IO
Imports System.Net.Sockets

Friend Class ConnectionServer
    ''' <summary>
    ''' Single-slot argument array passed to Control.Invoke for every status, message and list
    ''' display call this connection makes. The constructor sizes it to one element, and each caller
    ''' overwrites element 0 just before its Invoke. Because of that, a value placed there lasts
    ''' only until the next display call.
    ''' </summary>
    Private mArgs() As Object
    ''' <summary>
    ''' Filled in only when a login response is accepted. The Finally block of Receiver sets it back
    ''' to Nothing.
    ''' </summary>
    Private mUser As UserInfo
    ''' <summary>
    ''' Socket handed to the constructor. It stays Nothing when the constructor got a missing
    ''' argument, and in that case Receiver skips its whole body and runs only its Finally block.
    ''' </summary>
    Private mSocketID As Socket
    ''' <summary>
    ''' Identity used for everything this connection sends. The constructor builds it from the ID it
    ''' is given. An accepted login response then overwrites its registration and server-name
    ''' fields. Receiver copies its fields into locals once, before login, and compares against
    ''' those locals from then on.
    ''' </summary>
    Private mConnectID As ID
    ''' <summary>
    ''' Stream over mSocketID that both mNetReader and mNetWriter share. Strings go out through
    ''' BinaryWriter.Write(String) and come in through BinaryReader.ReadString, so both sides
    ''' exchange length-prefixed strings.
    ''' </summary>
    Private mSocketStream As NetworkStream
    Private mNetReader As BinaryReader
    Private mNetWriter As BinaryWriter

    ''' <summary>
    ''' Rebuilt before each outgoing message. The forwarding and broadcast code in Receiver sets the
    ''' same property on other connection objects before writing through their netWriter.
    ''' </summary>
    Private mSendMsg As InstantMessage
    ''' <summary>
    ''' Holds the most recently parsed incoming message. Every case of the main loop reads its typed
    ''' sub-message from here.
    ''' </summary>
    Private mReceiveMsg As InstantMessage

    ''' <summary>
    ''' Position of this connection in the shared serverConnection and disconnectServer arrays.
    ''' Setting disconnectServer(listIndex) to True is how Receiver stops its own main loop. The
    ''' Finally block clears serverConnection(listIndex) and resets that flag.
    ''' </summary>
    Private mListIndex As Integer
    Private mMreDisconnect As Threading.ManualResetEvent

    ''' <summary>
    ''' Filled by ReadLoginResponse on its own thread and polled by Receiver while it waits for the
    ''' login reply. The readStr property never hands out Nothing.
    ''' </summary>
    Private mReadStr As String
    ''' <summary>
    ''' Set by ReadLoginResponse when its ReadString throws, so the login wait loop in Receiver
    ''' stops at once instead of waiting out the tick count.
    ''' </summary>
    Private mReadFailed As Boolean
    ' ConnectionClient takes this lock too: both kinds of connection thread rewrite the online list.
    Friend Shared ReadOnly mListLock As New Object

    ''' <summary>
    ''' Invoke argument array. Only element 0 is ever written.
    ''' </summary>
    Friend Property args() As Object()

        Get
            Return mArgs
        End Get

        Set(ByVal Value As Object())
            mArgs = Value
        End Set

    End Property

    Friend Property user() As UserInfo

        Get
            Return mUser
        End Get

        Set(ByVal Value As UserInfo)
            mUser = Value
        End Set

    End Property

    Friend Property socketID() As Socket

        Get
            Return mSocketID
        End Get

        Set(ByVal Value As Socket)
            mSocketID = Value
        End Set

    End Property

    Friend Property connectID() As ID

        Get
            Return mConnectID
        End Get

        Set(ByVal Value As ID)
            mConnectID = Value
        End Set

    End Property

    Friend Property socketStream() As NetworkStream

        Get
            Return mSocketStream
        End Get

        Set(ByVal Value As NetworkStream)
            mSocketStream = Value
        End Set

    End Property

    Friend Property netReader() As BinaryReader

        Get
            Return mNetReader
        End Get

        Set(ByVal Value As BinaryReader)
            mNetReader = Value
        End Set

    End Property

    Friend Property netWriter() As BinaryWriter

        Get
            Return mNetWriter
        End Get

        Set(ByVal Value As BinaryWriter)
            mNetWriter = Value
        End Set

    End Property

    Friend Property sendMsg() As InstantMessage

        Get
            Return mSendMsg
        End Get

        Set(ByVal Value As InstantMessage)
            mSendMsg = Value
        End Set

    End Property

    Friend Property receiveMsg() As InstantMessage

        Get
            Return mReceiveMsg
        End Get

        Set(ByVal Value As InstantMessage)
            mReceiveMsg = Value
        End Set

    End Property

    ''' <summary>
    ''' Slot index into serverConnection and disconnectServer, fixed in the constructor from
    ''' serverListIndex.
    ''' </summary>
    Friend Property listIndex() As Integer

        Get
            Return mListIndex
        End Get

        Set(ByVal Value As Integer)
            mListIndex = Value
        End Set

    End Property

    Friend Property mreDisconnect() As Threading.ManualResetEvent

        Get
            Return mMreDisconnect
        End Get

        Set(ByVal Value As Threading.ManualResetEvent)
            mMreDisconnect = Value
        End Set

    End Property

    ''' <summary>
    ''' The getter and setter both turn Nothing into String.Empty. The login wait loop and the reply
    ''' checks can therefore call readStr.Length without testing for Nothing first, even before the
    ''' reader thread has written anything.
    ''' </summary>
    Friend Property readStr() As String

        Get

            If mReadStr Is Nothing Then mReadStr = String.Empty
            Return mReadStr
        End Get

        Set(ByVal Value As String)

            If Value Is Nothing Then
                mReadStr = String.Empty
            Else : mReadStr = Value
            End If

        End Set

    End Property

    ''' <summary>
    ''' Prepares the connection but does not start any traffic. Receiver does all sending and
    ''' reading. When either argument is Nothing, only args is sized and socketID is left Nothing.
    ''' In that case listIndex stays 0 and no streams exist, and Receiver goes straight to its
    ''' cleanup. An exception part-way through is reported only when errMsgOn is set, and the object
    ''' is left partly built.
    ''' </summary>
    Public Sub New(ByVal connectSocket As Socket, ByVal connectionID As ID)

        Try

            ' Sized first, so even an object whose setup fails has the one-element array that
            ' Receiver's status calls write into.
            ReDim args(0)

            If Not connectSocket Is Nothing AndAlso Not connectionID Is Nothing Then
                socketID = connectSocket
                ' The flags below are set on the ID built here. runAsServer follows the global
                ' serverMode. connectAsClient False and directConnect True are the same for every
                ' connection this constructor builds, and note starts empty.
                connectID = New ID(connectionID)

                With connectID

                    If serverMode Then
                        .runAsServer = True
                    Else : .runAsServer = False
                    End If

                    .connectAsClient = False
                    .directConnect = True
                    .note = String.Empty

                End With

                ' listIndex is taken from the global serverListIndex at construction time. ReDim
                ' Preserve then sets the upper bound of disconnectServer to exactly that index.
                ' For example, listIndex 3 gives four flags and keeps flags 0 to 2 as they were,
                ' while a longer array would be cut back to four. This connection's flag starts
                ' False so that Receiver's main loop can run.
                listIndex = serverListIndex
                ReDim Preserve disconnectServer(listIndex)
                disconnectServer(listIndex) = False

                ' The reader and writer are built after the stream because both wrap it. Closing
                ' happens in reverse order in Receiver's Finally block.
                socketStream = New NetworkStream(socketID)
                netReader = New BinaryReader(socketStream)
                netWriter = New BinaryWriter(socketStream)
                readStr = String.Empty
            Else : socketID = Nothing
            End If

        Catch expErr As Exception

            ' Reports any constructor failure only when errMsgOn is set. Nothing is rethrown, so
            ' the caller gets an object whose socketID may still be Nothing.
            If errMsgOn Then MessageBox.Show(Decrypt("IRBLT<^wnKzzc[icd>ZDdTUK@im`\liqqTFF`NCuGf_A_ylNsc>W[ghf=Z;]j[", String.Empty, String.Empty, String.Empty) & expErr.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Runs on a thread that Receiver starts once per login, so the blocking ReadString does not
    ''' stop Receiver from counting ticks. A successful read lands in readStr, where Receiver's wait
    ''' loop sees a non-empty length and stops. A failed read sets mReadFailed, which also stops
    ''' that loop, and shows the exception text when errMsgOn is set.
    ''' </summary>
    Private Sub ReadLoginResponse()

        Try
            readStr = netReader.ReadString()
        Catch expErr As Exception
            mReadFailed = True
            If errMsgOn Then MessageBox.Show(expErr.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Handles one connection from login to teardown. It sends a login request, waits for the reply
    ''' and, if the reply is accepted, exchanges lists with the remote end. It then loops reading
    ''' messages until one of these happens: the socket drops, a control word arrives, this slot's
    ''' disconnectServer flag is set, or a read throws. Messages are routed to other connections,
    ''' shown locally or merged into the shared onlineList and linkServerList. The Finally block
    ''' withdraws entries reached through this link, tells the other connections, and releases the
    ''' socket.
    ''' </summary>
    Friend Sub Receiver()
        Dim userName, hostName, userIP, serverName, serverHostName, serverIP As String
        Dim localName, localHostName, localIP, linkHost, linkIP As String
        Dim onHostName, onIP, onServerHostName, onServerIP As String
        Dim lstName, lstHostName, lstIP, lstLinkHost, lstLinkIP, _
                lstServerName, lstServerHostName, lstServerIP As String
        Dim memName, memHostName, memIP, memServerName, memServerHostName, memServerIP As String
        Dim conName, conHostName, conIP, conLinkHost, conLinkIP, _
                conServerName, conServerHostName, conServerIP As String
        Dim rcvName, rcvHostName, rcvIP, rcvServerName, _
                rcvServerHostName, rcvServerIP As String
        Dim rcvStr, msgStr, errNote As String
        ' Hashed opening and closing tags, computed once per call. An incoming string counts as a
        ' full InstantMessage only when both tags are found in the right order. Strings that
        ' contain a NullChar are handled as control words before this test.
        Dim hdrMsg As String = Hash("<Message>")
        Dim ftrMsg As String = Hash("</Message>")
        ' Becomes True only on an accepted LoginResponse. It gates the main read loop, the
        ' list-handling cases and the list cleanup in the Finally block. A rejected or missing
        ' reply therefore leaves the shared lists untouched.
        Dim connected As Boolean
        Dim newIdx, removeIdx, iIdx, jIdx As Integer
        ' Declared Long because the busy-wait loops compare it with a cap larger than Integer can
        ' hold.
        Dim lwCount As Long
        Dim newOnList(), removeEntryList(), linkOnList() As ID
        Dim newMemStat() As MemberStatus
        Dim userPrefs As Preferences

        Try

            ' With no socket, or a socket that is not connected, everything up to the Catch blocks
            ' is skipped and only the Finally cleanup runs.
            If Not socketID Is Nothing AndAlso socketID.Connected Then
                linkHost = String.Empty
                linkIP = String.Empty
                localName = String.Empty
                localHostName = String.Empty
                localIP = String.Empty

                ' The local server's name, host name and IP text are read only in server mode.
                ' They become the link fields and the own entry in every list this connection
                ' sends. In client mode they stay empty strings.
                If serverMode Then

                    With localServer
                        localName = .name
                        localHostName = .hostName
                        localIP = .IP.ToString
                    End With

                End If

                connected = False

                ' Snapshot of this connection's identity into locals. serverIP is taken from
                ' connectToIP, the address this connection reaches. Every later test of whether an
                ' entry is the remote end, or is reached through it, compares against these
                ' locals. serverName and serverHostName are refreshed by an accepted login
                ' response, serverHostName is overwritten by OnlineListRequest, and hostName and
                ' userName by a client-mode OnlineListResponse.
                With connectID
                    userName = .name
                    hostName = .hostName
                    userIP = .IP.ToString()
                    serverName = .serverName
                    serverHostName = .serverHostName
                    serverIP = .connectToIP.ToString()
                End With

                Try

                    ' Sends the login request. If building or writing it throws, the failure is
                    ' only reported, and the wait below still runs and ends empty or on a read
                    ' failure.
                    If Not connectID Is Nothing AndAlso socketStream.CanWrite Then
                        sendMsg = New InstantMessage(connectID, MessageType.LoginRequest)

                        ' The registration status and key are filled in only when gbRegValid is
                        ' set. Otherwise they keep whatever values the new InstantMessage starts
                        ' with.
                        If gbRegValid Then
                            sendMsg.msgLoginRequest.regStat = 1
                            sendMsg.msgLoginRequest.keyID = localKeyID
                        End If

                        sendMsg.msgLoginRequest.pwd = remoteServer.pass
                        ' GetMsgStr produces the serialized message. Write(String) adds the length
                        ' prefix that ReadString on the other side needs, and Flush pushes the
                        ' bytes onto the socket at once.
                        netWriter.Write(sendMsg.GetMsgStr)
                        netWriter.Flush()
                    End If

                Catch expErr As Exception

                    If errMsgOn Then MessageBox.Show(Decrypt("QJotV@aWODD^Sxt[IHbD_xAG;m;TYm_gJrYJBHpcq\@mLyLc\[nrtKEjTbn`dL_?XrCweu]W@yi]I[", String.Empty, String.Empty, String.Empty) & expErr.Message)

                End Try

                ' The reply fields are reset before the wait, so a value left in them from an
                ' earlier use of this object cannot be mistaken for the reply.
                readStr = String.Empty
                mReadFailed = False
                ' iThrd sets how many changes of the shared timeCount value the wait allows.
                ' iCount remembers the last value seen, so each change is counted once.
                Dim iCount, iThrd, iIter As Integer
                iThrd = 10
                iIter = 0
                iCount = timeCount
                Dim bRead As Boolean = False

                ' The wait ends on the first of three events: a non-empty reply, a failed read, or
                ' too many ticks. Because the test is iIter <= iThrd, with iThrd 10 the loop keeps
                ' going through ten counted changes of timeCount and stops on the eleventh. The
                ' loop never sleeps; it keeps re-checking until one of the three events happens.
                While readStr.Length = 0 AndAlso iIter <= iThrd AndAlso Not mReadFailed

                    ' A change in timeCount counts as one tick. Re-reading the same value does
                    ' not, however fast the loop spins.
                    If iCount <> timeCount Then
                        iCount = timeCount
                        iIter += 1
                    End If

                    ' bRead makes sure only one reader thread is started for this login, however
                    ' many times the loop body runs.
                    If Not bRead Then
                        bRead = True

                        Try
                            ' The read runs on its own thread so this loop can stop waiting even
                            ' while ReadString is still blocked on the socket.
                            Dim thrdRead As New Threading.Thread(New Threading.ThreadStart(AddressOf ReadLoginResponse))
                            thrdRead.Start()
                        Catch expErr As Exception
                            If errMsgOn Then MessageBox.Show(Decrypt("[DB?YfdMBye[wKy_kp>JU=ZtacUQ?eoB[dvof\OusY<alXyKppSNh_bYL@jcMpaoBriDE[NyDLXf^QH\sxh_gCuWI]d[", String.Empty, String.Empty, String.Empty) & expErr.Message)
                        End Try

                    End If

                End While

                ' The reply is moved into rcvStr and the field is cleared, so readStr holds
                ' nothing once the reply has been taken.
                If readStr.Length > 0 Then
                    rcvStr = readStr
                    readStr = String.Empty
                Else : rcvStr = String.Empty
                End If

                ' A reply that is empty or only whitespace counts as no reply. Control then passes
                ' to the status shown after this If, and connected stays False, so the main loop
                ' does not run.
                If rcvStr.Trim.Length > 0 Then
                    ' A NullChar marks a control word rather than a full message. This code sends
                    ' control words the same way, as a hashed word followed by NullChar. Only the
                    ' text before the first NullChar is compared.
                    Dim iStrIdx As Integer = rcvStr.IndexOf(ControlChars.NullChar)

                    If iStrIdx >= 0 Then
                        Dim frstWord As String = rcvStr.Substring(0, iStrIdx)

                        ' The control word is compared with hashed labels. Only the Connect To
                        ' Client case shows a status text. Every control word, whether matched or
                        ' not, sets this slot's disconnect flag below.
                        Select Case frstWord
                            Case Hash("Disconnect")
                            Case Hash("Connect To Client")

                                If serverMode Then

                                    If Not winServer Is Nothing Then

                                        Try
                                            ' The status text is decrypted into args(0) and shown
                                            ' through Invoke on the form's status delegate. An
                                            ' exception from the UI call is swallowed, so the
                                            ' login handling carries on without the status.
                                            msgStr = "WgHzn?Po]RDbHN``eBKkf`djEGctDr@I]Bvnk>xnrtl=DtrybK;huLAj^lW<ft\[]"
                                            args(0) = Decrypt(msgStr, String.Empty, String.Empty, errNote)
                                            winServer.Invoke(winServer.dlmStatusDisplay, args)
                                        Catch expErr As Exception
                                        End Try

                                    End If

                                Else

                                    If Not winClient Is Nothing Then

                                        Try
                                            msgStr = "kWvJo<r^FvGGJet=DibT`hpplCGjS;=Duwh?eCtJarn=JNi_mK^GXqS;x<BXVoZ@JbgacaY[]"
                                            args(0) = Decrypt(msgStr, String.Empty, String.Empty, errNote)
                                            winClient.Invoke(winClient.dlmStatusDisplay, args)
                                        Catch expErr As Exception
                                        End Try

                                    End If

                                End If

                            Case Hash("Server Stops")
                            Case Else
                        End Select

                        ' A control word in place of the login reply ends this connection.
                        ' connected stays False, so the main loop is skipped and the Finally block
                        ' does no list cleanup.
                        disconnectServer(listIndex) = True
                    Else
                        Dim hdrPos As Integer = rcvStr.IndexOf(hdrMsg)
                        Dim ftrPos As Integer = rcvStr.IndexOf(ftrMsg)

                        ' The footer must start after the end of the header, not merely after its
                        ' start. For example, with a five-character header found at index 0, the
                        ' footer must begin at index 6 or later, so at least one character lies
                        ' between the two tags. A string that fails this test is ignored, and the
                        ' connection then ends without login.
                        If hdrPos >= 0 AndAlso ftrPos > hdrPos + hdrMsg.Length Then
                            ' The message is parsed from the raw string. rcvStr is cleared
                            ' straight after, because it is reused for message content below.
                            receiveMsg = New InstantMessage(rcvStr)
                            rcvStr = String.Empty

                            ' Sender fields from the message header are trimmed, and the IP text
                            ' and server-address text are converted to strings. The same
                            ' comparisons later use them against list entries and connections.
                            With receiveMsg.msgID
                                rcvName = .name.Trim
                                rcvHostName = .hostName.Trim
                                rcvIP = .IP.ToString
                                rcvServerName = .serverName.Trim
                                rcvServerHostName = .serverHostName.Trim
                                rcvServerIP = .connectToIP.ToString
                            End With

                            ' If the sender has the same host name (ignoring case) and IP text as
                            ' this connection's identity but gives another name, the name this
                            ' connection already knows is used instead. Every displayed sender
                            ' name and note then shows one name per host.
                            If String.Equals(rcvHostName.ToLower, hostName.ToLower) AndAlso _
                                    String.Equals(rcvIP, userIP) AndAlso _
                                    Not String.Equals(rcvName, userName) Then
                                rcvName = userName
                            End If

                            ' Only a login response is acted on here. Any other message type
                            ' leaves connected False, so the main loop never starts.
                            Select Case receiveMsg.msgType
                                Case MessageType.LoginResponse

                                    If receiveMsg.msgLoginResponse.result = ResultType.Accept Then
                                        connected = True

                                        ' The remote's registration status, key, server name and
                                        ' server host name are copied into connectID. The local
                                        ' serverName and serverHostName are refreshed from them,
                                        ' so the banner and every later filter use the names the
                                        ' remote reported.
                                        With connectID
                                            .regStat = receiveMsg.msgID.regStat
                                            .keyID = receiveMsg.msgID.keyID.Trim
                                            .serverName = receiveMsg.msgID.serverName.Trim
                                            .serverHostName = receiveMsg.msgID.serverHostName.Trim
                                            serverName = .serverName
                                            serverHostName = .serverHostName
                                        End With

                                        ' The active connector on the window for the current mode
                                        ' gets the same server names, so it agrees with this
                                        ' connection.
                                        If serverMode Then

                                            If Not winServer Is Nothing Then
                                                winServer.activeConnector.connectID.serverName = serverName
                                                winServer.activeConnector.connectID.serverHostName = serverHostName
                                            End If

                                        ElseIf Not winClient Is Nothing Then
                                            winClient.activeConnector.connectID.serverName = serverName
                                            winClient.activeConnector.connectID.serverHostName = serverHostName
                                        End If

                                        ' The user record is built from the connection number, the
                                        ' response's registration status, the remote server's
                                        ' names and the address this connection reaches, with
                                        ' fresh preferences.
                                        user = New UserInfo

                                        With user
                                            .userID = connectID.number
                                            .regStat = receiveMsg.msgLoginResponse.regStat
                                            .loginName = serverName
                                            .hostName = serverHostName
                                            .userIP = connectID.connectToIP
                                            .userPrefs = New Preferences
                                        End With

                                        ' disconnectServer is resized to match serverConnection.
                                        ' For example, three connections give flags 0 to 2, and
                                        ' existing flags are kept. If serverConnection is Nothing,
                                        ' the flags array becomes Nothing.
                                        If serverConnection Is Nothing Then
                                            disconnectServer = Nothing
                                        Else : ReDim Preserve disconnectServer(serverConnection.Length - 1)
                                        End If

                                        ' The banner is the decrypted prefix, then the configured
                                        ' remote server name, then "!". If the remote reported a
                                        ' non-empty name that differs from the configured one, it
                                        ' is added in parentheses. For example, configured Alpha
                                        ' and reported Beta give prefix + "Alpha (Beta)!", while
                                        ' reported Alpha or an empty name gives prefix + "Alpha!".
                                        Dim sbBanner As New Text.StringBuilder

                                        With sbBanner
                                            msgStr = "owiOjLA\T@i@scV<f\N=W;QmulLEpQugPlvhuDm<qq[U>bpFsT^[]"
                                            .Append(Decrypt(msgStr, String.Empty, String.Empty, errNote))
                                            .Append(remoteServer.name)

                                            If Not String.Equals(remoteServer.name, serverName) AndAlso _
                                                    serverName.Length > 0 Then
                                                With sbBanner
                                                    .Append(" (")
                                                    .Append(serverName)
                                                    .Append(")")
                                                End With
                                            End If

                                            .Append("!")
                                        End With

                                        args(0) = sbBanner.ToString
                                        sbBanner = Nothing

                                        ' The banner is shown on the server window in server mode
                                        ' and on the client window otherwise. A failing Invoke is
                                        ' ignored.
                                        If serverMode Then

                                            If Not winServer Is Nothing Then

                                                Try
                                                    winServer.Invoke(winServer.dlmStatusDisplay, args)
                                                Catch expErr As Exception
                                                End Try

                                            End If

                                        ElseIf Not winClient Is Nothing Then

                                            Try
                                                winClient.Invoke(winClient.dlmStatusDisplay, args)
                                            Catch expErr As Exception
                                            End Try

                                        End If

                                        ' In server mode the remote is sent this server's list
                                        ' straight after login. Entries that belong to the remote
                                        ' side are left out, and this server's own entry is added
                                        ' at the end. Nothing is sent when onlineList is Nothing.
                                        If serverMode AndAlso Not onlineList Is Nothing Then
                                            newIdx = 0

                                            For iIdx = 0 To onlineList.Length - 1

                                                With onlineList(iIdx)
                                                    onHostName = .hostName
                                                    onIP = .IP.ToString
                                                    linkHost = .linkHost
                                                    linkIP = .linkIP
                                                    onServerHostName = .serverHostName
                                                    onServerIP = .connectToIP.ToString
                                                End With

                                                ' An entry is sent only when all three nested tests
                                                ' pass. It must not be the remote server itself
                                                ' (host name ignoring case, and IP text), must not
                                                ' be hosted by it (server host and server address),
                                                ' and must not be linked through it. Entries the
                                                ' remote already owns are therefore not sent back to
                                                ' it.
                                                If Not String.Equals(onHostName.ToLower, serverHostName.ToLower) OrElse Not String.Equals(onIP, serverIP) Then

                                                    If Not String.Equals(onServerHostName.ToLower, serverHostName.ToLower) OrElse Not String.Equals(onServerIP, serverIP) Then

                                                        ' The link test compares linkHost exactly, not in
                                                        ' lower case. An empty linkHost or linkIP always
                                                        ' passes, so an entry with no link is kept even when
                                                        ' the remote's host name matches nothing else.
                                                        If Not String.Equals(linkHost, serverHostName) OrElse linkHost.Length <= 0 OrElse _
                                                                Not String.Equals(linkIP, serverIP) OrElse linkIP.Length <= 0 Then
                                                            ' The array grows by one for each kept entry. Each
                                                            ' copy is marked as not direct, gets this server as
                                                            ' its link, and has its note cleared before it is
                                                            ' sent.
                                                            ReDim Preserve newOnList(newIdx)
                                                            newOnList(newIdx) = New ID(onlineList(iIdx))

                                                            With newOnList(newIdx)
                                                                .directConnect = False
                                                                .linkHost = localHostName
                                                                .linkIP = localIP
                                                                .note = String.Empty
                                                            End With

                                                            newIdx += 1
                                                        End If
                                                    End If
                                                End If

                                            Next

                                            ' This server's own entry always goes last. It carries
                                            ' the remote server's names, the address and port this
                                            ' connection reaches, and connectAsClient True. The
                                            ' OnlineListRequest reply builds the same entry with
                                            ' the local server's own names and connectAsClient
                                            ' False.
                                            ReDim Preserve newOnList(newIdx)
                                            newOnList(newIdx) = New ID

                                            With newOnList(newIdx)
                                                .name = localName
                                                .hostName = localHostName
                                                .IP = localServer.IP
                                                .linkHost = localHostName
                                                .linkIP = localIP
                                                .runAsServer = True
                                                .connectAsClient = True
                                                .directConnect = False
                                                .serverName = serverName
                                                .serverHostName = serverHostName
                                                .connectToIP = connectID.connectToIP
                                                .connectToPort = connectID.connectToPort
                                            End With

                                            ' If writing the list fails, the failure is only
                                            ' reported. Login stays accepted and the list request
                                            ' below is still sent.
                                            Try

                                                If Not connectID Is Nothing AndAlso socketStream.CanWrite Then
                                                    sendMsg = New InstantMessage(connectID, MessageType.OnlineListResponse)
                                                    sendMsg.msgOnlineListResponse.onlineList = newOnList
                                                    netWriter.Write(sendMsg.GetMsgStr)
                                                    netWriter.Flush()
                                                End If

                                            Catch expErr As Exception
                                                If errMsgOn Then MessageBox.Show(Decrypt("LHPuBJaJpdnTU^VFU`b^>@fojsPrkTjG\DBN^hrNzI?BmxLuLaeU]>hGwEjit?SuM`etrFQsGyZ]=[", String.Empty, String.Empty, String.Empty) & expErr.Message)
                                            End Try

                                            newOnList = Nothing
                                        End If

                                        ' After login the remote is asked for its list. The
                                        ' request carries the server preferences in server mode
                                        ' and the client preferences otherwise. The reply is
                                        ' handled by the OnlineListResponse case of the main loop.
                                        Try

                                            If Not connectID Is Nothing AndAlso socketStream.CanWrite Then
                                                sendMsg = New InstantMessage(connectID, MessageType.OnlineListRequest)

                                                If serverMode Then
                                                    sendMsg.msgOnlineListRequest.userPrefs = serverPrefs
                                                Else : sendMsg.msgOnlineListRequest.userPrefs = clientPrefs
                                                End If

                                                netWriter.Write(sendMsg.GetMsgStr)
                                                netWriter.Flush()
                                            End If

                                        Catch expErr As Exception

                                            If errMsgOn Then MessageBox.Show(Decrypt("LHPuBJaJpdnTU^VFU`b^>@fojsPrkTjG\DBN^hrNzI?BmxLuLaeU]>hGwEjit?SuM`etrFQsGyZ]=[", String.Empty, String.Empty, String.Empty) & expErr.Message)

                                        End Try

                                        ' The connection list window is told about this connection
                                        ' with True here, after an accepted login. The Finally
                                        ' block sends False for the same connectID.
                                        If Not winConList Is Nothing Then UpdateConListWindow(connectID, True)
                                    Else

                                        ' For a refused login, a status text is chosen from the
                                        ' result. Accept, Receive and Offline map to empty text,
                                        ' which shows no status. Unknown and any unlisted value
                                        ' share one text.
                                        If serverMode Then

                                            If Not winServer Is Nothing Then

                                                Select Case receiveMsg.msgLoginResponse.result
                                                    Case ResultType.Accept
                                                        msgStr = String.Empty
                                                    Case ResultType.Reject
                                                        msgStr = "[H;uGsPxsL_;PUTWkVmnVjExa[qyrSepBGLhykko]SKQN]ttPNjE<LFy^OdNU]v["
                                                    Case ResultType.Invalid
                                                        msgStr = "[>B@ukSvWohWJCDv?XlcFRoL>FIjy\pyQXHaIOdlMzL><_D?w\wxij[p_]x["
                                                    Case ResultType.Receive
                                                        msgStr = String.Empty
                                                    Case ResultType.Offline
                                                        msgStr = String.Empty
                                                    Case ResultType.Err
                                                        msgStr = "BAsj\<eBQfC\MKYTqFqN=wz]Y["
                                                    Case ResultType.Unknown
                                                        msgStr = "oaMn^QiHKdsN\VnYXs>ic<IU<P]ZAMM>yq;[]"
                                                    Case Else
                                                        msgStr = "oaMn^QiHKdsN\VnYXs>ic<IU<P]ZAMM>yq;[]"
                                                End Select

                                                If msgStr.Length > 0 Then

                                                    Try
                                                        args(0) = Decrypt(msgStr, String.Empty, String.Empty, errNote)
                                                        winServer.Invoke(winServer.dlmStatusDisplay, args)
                                                    Catch expErr As Exception
                                                    End Try

                                                End If

                                            End If

                                        ElseIf Not winClient Is Nothing Then

                                            Select Case receiveMsg.msgLoginResponse.result
                                                Case ResultType.Accept
                                                    msgStr = String.Empty
                                                Case ResultType.Reject
                                                    msgStr = "[H;uGsPxsL_;PUTWkVmnVjExa[qyrSepBGLhykko]SKQN]ttPNjE<LFy^OdNU]v["
                                                Case ResultType.Invalid
                                                    msgStr = "[>B@ukSvWohWJCDv?XlcFRoL>FIjy\pyQXHaIOdlMzL><_D?w\wxij[p_]x["
                                                Case ResultType.Receive
                                                    msgStr = String.Empty
                                                Case ResultType.Offline
                                                    msgStr = String.Empty
                                                Case ResultType.Err
                                                    msgStr = "BAsj\<eBQfC\MKYTqFqN=wz]Y["
                                                Case ResultType.Unknown
                                                    msgStr = "oaMn^QiHKdsN\VnYXs>ic<IU<P]ZAMM>yq;[]"
                                                Case Else
                                                    msgStr = "oaMn^QiHKdsN\VnYXs>ic<IU<P]ZAMM>yq;[]"
                                            End Select

                                            If msgStr.Length > 0 Then

                                                Try
                                                    args(0) = Decrypt(msgStr, String.Empty, String.Empty, errNote)
                                                    winClient.Invoke(winClient.dlmStatusDisplay, args)
                                                Catch expErr As Exception
                                                End Try

                                            End If

                                        End If

                                        ' A hashed Disconnected word followed by NullChar is
                                        ' written back. The receiving side treats it as a control
                                        ' word, the same way this code does when it finds a
                                        ' NullChar.
                                        If socketStream.CanWrite Then
                                            netWriter.Write(Hash("Disconnected") & ControlChars.NullChar)
                                            netWriter.Flush()
                                        End If

                                        ' The slot's flag is set, so both this connection and the
                                        ' rest of the program see it as ending. connected is still
                                        ' False, so the main loop is skipped.
                                        disconnectServer(listIndex) = True
                                    End If

                                Case Else
                            End Select

                        End If

                    End If

                Else

                    ' This status is shown when the wait ended without text: the tick limit ran
                    ' out, the read failed, or the reply was only whitespace.
                    Try
                        msgStr = "rJilZBhNvG^<i??e>yzdXtRgpcEa]?R=MfebggQWNiJL_H>G>=Iv>ELGGHuDSV@b`>E=LDvxnWD=yvy]`["
                        args(0) = Decrypt(msgStr, String.Empty, String.Empty, errNote)
                        If serverMode Then
                            If Not winServer Is Nothing Then winServer.Invoke(winServer.dlmStatusDisplay, args)
                        ElseIf Not winClient Is Nothing Then
                            winClient.Invoke(winClient.dlmStatusDisplay, args)
                        End If
                    Catch expErr As Exception
                    End Try

                End If

                ' Whatever the login result, the status LED timer is stopped and the first image
                ' of the LED list is shown. The Images.Count check avoids an index error when the
                ' list is empty, and any exception here is ignored.
                Try

                    If serverMode Then

                        If Not winServer Is Nothing Then

                            With winServer

                                If .tmrStatusLED.Enabled Then .tmrStatusLED.Enabled = False

                                If .imgLED.Images.Count > 0 Then .picStatusLED.Image = .imgLED.Images.Item(0)

                                .picStatusLED.Refresh()
                            End With

                        End If

                    Else

                        If Not winClient Is Nothing Then

                            With winClient

                                If .tmrStatusLED.Enabled Then .tmrStatusLED.Enabled = False

                                If .imgLED.Images.Count > 0 Then .picStatusLED.Image = .imgLED.Images.Item(0)

                                .picStatusLED.Refresh()
                            End With

                        End If

                    End If

                Catch expErr As Exception
                End Try

                ' The main loop runs only after an accepted login. It stops when the socket is no
                ' longer connected, when anything sets this slot's disconnectServer flag, or
                ' through Exit Do on a control word, a login request or a read failure.
                Do While socketID.Connected AndAlso Not disconnectServer(listIndex) AndAlso connected

                    Try
                        rcvStr = String.Empty

                        ' ReadString blocks until a whole length-prefixed string arrives. When the
                        ' stream cannot be read, rcvStr stays empty and the loop goes straight
                        ' back to its condition.
                        If socketStream.CanRead Then rcvStr = netReader.ReadString()

                        If rcvStr.Trim.Length > 0 Then
                            Dim iStrIdx As Integer = rcvStr.IndexOf(ControlChars.NullChar)

                            ' Control words are handled as before login, but here they also leave
                            ' the loop through Exit Do, so the Finally block withdraws this link's
                            ' entries.
                            If iStrIdx >= 0 Then
                                Dim frstWord As String = rcvStr.Substring(0, iStrIdx)

                                Select Case frstWord
                                    Case Hash("Disconnect")
                                    Case Hash("Connect To Client")

                                        If serverMode Then

                                            If Not winServer Is Nothing Then

                                                Try
                                                    msgStr = "WgHzn?Po]RDbHN``eBKkf`djEGctDr@I]Bvnk>xnrtl=DtrybK;huLAj^lW<ft\[]"
                                                    args(0) = Decrypt(msgStr, String.Empty, String.Empty, errNote)
                                                    winServer.Invoke(winServer.dlmStatusDisplay, args)
                                                Catch expErr As Exception
                                                End Try

                                            End If

                                        Else

                                            If Not winClient Is Nothing Then

                                                Try
                                                    msgStr = "kWvJo<r^FvGGJet=DibT`hpplCGjS;=Duwh?eCtJarn=JNi_mK^GXqS;x<BXVoZ@JbgacaY[]"
                                                    args(0) = Decrypt(msgStr, String.Empty, String.Empty, errNote)
                                                    winClient.Invoke(winClient.dlmStatusDisplay, args)
                                                Catch expErr As Exception
                                                End Try

                                            End If

                                        End If

                                    Case Hash("Server Stops")
                                    Case Else
                                End Select

                                disconnectServer(listIndex) = True
                                Exit Do
                            Else
                                Dim iHdrPos As Integer = rcvStr.IndexOf(hdrMsg)
                                Dim iFtrPos As Integer = rcvStr.IndexOf(ftrMsg)

                                ' The same header and footer order test as for the login reply. A
                                ' string that fails it is dropped silently, and the loop reads the
                                ' next one.
                                If iHdrPos >= 0 AndAlso iFtrPos > iHdrPos + hdrMsg.Length Then
                                    receiveMsg = New InstantMessage(rcvStr)
                                    rcvStr = String.Empty

                                    With receiveMsg.msgID
                                        rcvName = .name.Trim
                                        rcvHostName = .hostName.Trim
                                        rcvIP = .IP.ToString
                                        rcvServerName = .serverName.Trim
                                        rcvServerHostName = .serverHostName.Trim
                                        rcvServerIP = .connectToIP.ToString
                                    End With

                                    ' The same renaming rule as for the login reply: a known host
                                    ' and IP text under another name is shown with the name this
                                    ' connection already holds.
                                    If String.Equals(rcvHostName.ToLower, hostName.ToLower) AndAlso _
                                        String.Equals(rcvIP, userIP) AndAlso _
                                        Not String.Equals(rcvName, userName) Then
                                        rcvName = userName
                                    End If

                                    Select Case receiveMsg.msgType
                                        ' A login request on a connection that is already logged
                                        ' in is answered with a hashed control word ending in
                                        ' NullChar. This connection then ends.
                                        Case MessageType.LoginRequest

                                            If socketStream.CanWrite Then
                                                msgStr = "Wd\_hQxHUKo[J`<cEsUP]ES;qDeMpL`\\NNK;sWgCtcrf>Uf@Pp^;p?rqXwy<lk[]"
                                                rcvStr = Decrypt(msgStr, String.Empty, String.Empty, errNote)
                                                netWriter.Write(Hash(rcvStr) & ControlChars.NullChar)
                                                netWriter.Flush()
                                            End If

                                            disconnectServer(listIndex) = True
                                            Exit Do
                                        ' Login responses after the first are ignored.
                                        Case MessageType.LoginResponse
                                        Case MessageType.SendRequest

                                            ' rcvStr now holds the message text. An empty text
                                            ' makes the whole request a no-op.
                                            rcvStr = receiveMsg.msgSendRequest.content

                                            If rcvStr.Length > 0 Then
                                                newIdx = 0
                                                newOnList = Nothing

                                                ' Only receivers that have an entry, an IP value and
                                                ' a connectToIP value are kept. All later matching
                                                ' calls ToString on both, so a Nothing value would
                                                ' throw and end the connection.
                                                If Not receiveMsg.msgSendRequest.receiverList Is Nothing Then

                                                    For iIdx = 0 To receiveMsg.msgSendRequest.receiverList.Length - 1

                                                        If Not receiveMsg.msgSendRequest.receiverList(iIdx) Is Nothing AndAlso _
                                                                Not receiveMsg.msgSendRequest.receiverList(iIdx).IP Is Nothing AndAlso _
                                                                Not receiveMsg.msgSendRequest.receiverList(iIdx).connectToIP Is Nothing Then
                                                            ReDim Preserve newOnList(newIdx)
                                                            newOnList(newIdx) = New ID(receiveMsg.msgSendRequest.receiverList(iIdx))
                                                            newIdx += 1
                                                        End If

                                                    Next

                                                End If

                                                If Not newOnList Is Nothing Then

                                                    ' In server mode each receiver is either skipped,
                                                    ' delivered on this machine, or forwarded over
                                                    ' exactly one other connection. Routing uses the
                                                    ' link fields, so those are filled in first.
                                                    If serverMode Then

                                                        If Not onlineList Is Nothing Then

                                                            ' Each receiver gets linkHost and linkIP from the
                                                            ' first onlineList entry that matches it on host
                                                            ' name and server host name (both ignoring case), IP
                                                            ' text and server address. A receiver with no
                                                            ' matching entry keeps the link it arrived with.
                                                            For iIdx = 0 To newOnList.Length - 1

                                                                With newOnList(iIdx)
                                                                    memName = .name.Trim
                                                                    memHostName = .hostName.Trim
                                                                    memIP = .IP.ToString
                                                                    memServerName = .serverName.Trim
                                                                    memServerHostName = .serverHostName.Trim
                                                                    memServerIP = .connectToIP.ToString
                                                                End With

                                                                For jIdx = 0 To onlineList.Length - 1

                                                                    With onlineList(jIdx)
                                                                        lstName = .name
                                                                        lstHostName = .hostName
                                                                        lstIP = .IP.ToString
                                                                        lstServerName = .serverName
                                                                        lstServerHostName = .serverHostName
                                                                        lstServerIP = .connectToIP.ToString
                                                                    End With

                                                                    If String.Equals(memHostName.ToLower, lstHostName.ToLower) AndAlso _
                                                                            String.Equals(memIP, lstIP) AndAlso _
                                                                            String.Equals(memServerHostName.ToLower, _
                                                                            lstServerHostName.ToLower) AndAlso _
                                                                            String.Equals(memServerIP, lstServerIP) Then
                                                                        newOnList(iIdx).linkHost = onlineList(jIdx).linkHost
                                                                        newOnList(iIdx).linkIP = onlineList(jIdx).linkIP
                                                                        Exit For
                                                                    End If

                                                                Next

                                                            Next

                                                        End If

                                                        ' newMemStat collects one error record for each
                                                        ' receiver that no rule below could deliver or
                                                        ' forward. newIdx is reused as its count.
                                                        newMemStat = Nothing
                                                        newIdx = 0

                                                        For iIdx = 0 To newOnList.Length - 1
                                                            Dim bNxt As Boolean = False

                                                            If Not newOnList(iIdx) Is Nothing Then

                                                                With newOnList(iIdx)
                                                                    memName = .name.Trim
                                                                    memHostName = .hostName.Trim
                                                                    memIP = .IP.ToString
                                                                    linkHost = .linkHost.Trim
                                                                    linkIP = .linkIP.Trim
                                                                    memServerName = .serverName.Trim
                                                                    memServerHostName = .serverHostName.Trim
                                                                    memServerIP = .connectToIP.ToString
                                                                End With

                                                                ' A receiver equal to the server this connection
                                                                ' reaches needs neither display nor forwarding here,
                                                                ' so bNxt skips it.
                                                                If String.Equals(memHostName.ToLower, serverHostName.ToLower) AndAlso _
                                                                        String.Equals(memIP, serverIP) Then
                                                                    bNxt = True
                                                                ElseIf String.Equals(memHostName.ToLower, hostName.ToLower) AndAlso _
                                                                        String.Equals(memIP, userIP) Then
                                                                    ' A receiver equal to this connection's own host and
                                                                    ' IP text is delivered on this machine. It is not
                                                                    ' forwarded, whatever happens below.
                                                                    Dim bInChatList As Boolean = False

                                                                    ' The sender is looked up in the window's online
                                                                    ' list by host name and IP text. With chatListOnly
                                                                    ' those values sit one column further right, in
                                                                    ' sub-items 2 and 3 instead of 1 and 2.
                                                                    If Not winServer Is Nothing AndAlso winServer.lvwOnlineList.Items.Count > 0 Then
                                                                        Dim item As Windows.Forms.ListViewItem

                                                                        For jIdx = 0 To winServer.lvwOnlineList.Items.Count - 1
                                                                            item = winServer.lvwOnlineList.Items(jIdx)

                                                                            With item

                                                                                If chatListOnly Then
                                                                                    lstHostName = .SubItems(2).Text
                                                                                    lstIP = .SubItems(3).Text
                                                                                Else
                                                                                    lstHostName = .SubItems(1).Text
                                                                                    lstIP = .SubItems(2).Text
                                                                                End If

                                                                            End With

                                                                            If String.Equals(lstHostName.ToLower, rcvHostName.ToLower) AndAlso _
                                                                                    String.Equals(lstIP, rcvIP) Then
                                                                                bInChatList = True
                                                                                Exit For
                                                                            End If

                                                                        Next

                                                                    End If

                                                                    ' The listed, access-checked path works as follows.
                                                                    ' With chatListOnly the text is shown only when
                                                                    ' SenderInChatList agrees, and otherwise it is
                                                                    ' stored as a note on the sender's list entry. The
                                                                    ' ElseIf branch shows the text directly when the
                                                                    ' sender is unlisted or fails AccessListCheckOK
                                                                    ' against serverPrefs.
                                                                    If bInChatList AndAlso AccessListCheckOK(serverPrefs, _
                                                                            receiveMsg.msgID.hostName, receiveMsg.msgID.IP.ToString) Then

                                                                        If chatListOnly Then
                                                                            ' SenderInChatList gets the sender's host and IP,
                                                                            ' the receiver's link and the sender's server
                                                                            ' fields, so a sender reached through a link can
                                                                            ' still be found.
                                                                            Dim senderFound As Boolean = SenderInChatList(rcvHostName, rcvIP, _
                                                                                                                linkHost, linkIP, _
                                                                                                                rcvServerHostName, _
                                                                                                                rcvServerIP)

                                                                            If senderFound Then

                                                                                If Not winServer Is Nothing Then
                                                                                    Dim rnd As Random
                                                                                    Dim seedTime As Date = Date.Now
                                                                                    ' Ticks is a 64-bit count. Masking with
                                                                                    ' Integer.MaxValue keeps its low 31 bits, so the
                                                                                    ' seed always fits CInt without overflow. For
                                                                                    ' example, 2^31 + 5 ticks becomes seed 5.
                                                                                    rnd = New Random(CInt(seedTime.Ticks And Integer.MaxValue))

                                                                                    ' The shared dispMsg record is filled with a random
                                                                                    ' number, the sender name, the text and the current
                                                                                    ' time, then passed to the display delegate through
                                                                                    ' args(0).
                                                                                    With dispMsg
                                                                                        .msgNumber = rnd.Next()
                                                                                        .msgSender = rcvName
                                                                                        .msgContent = rcvStr
                                                                                        .msgDateTime = Now
                                                                                    End With

                                                                                    args(0) = dispMsg

                                                                                    Try
                                                                                        lwCount = 0

                                                                                        ' The display waits while msgDispBusy is set, up to
                                                                                        ' the counter cap, and then calls Invoke anyway.
                                                                                        While msgDispBusy
                                                                                            lwCount += 1
                                                                                            If lwCount = 10000000000 Then Exit While
                                                                                        End While

                                                                                        winServer.Invoke(winServer.dlmMessageDisplay, args)
                                                                                    Catch expErr As Exception
                                                                                    End Try

                                                                                End If

                                                                            Else

                                                                                ' When the sender is not in the chat list, the text
                                                                                ' is stored as a note on the first onlineList entry
                                                                                ' for the sender. That entry must have the same host
                                                                                ' name (ignoring case) and IP text. AndAlso binds
                                                                                ' tighter than OrElse, so the parenthesized test has
                                                                                ' three alternatives: the sender is its own server;
                                                                                ' the sender's server host and address equal the
                                                                                ' entry's; or the receiver's link equals the entry's
                                                                                ' server.
                                                                                If Not onlineList Is Nothing Then

                                                                                    For jIdx = 0 To onlineList.Length - 1

                                                                                        With onlineList(jIdx)
                                                                                            lstHostName = .hostName
                                                                                            lstIP = .IP.ToString
                                                                                            lstServerHostName = .serverHostName
                                                                                            lstServerIP = .connectToIP.ToString
                                                                                        End With

                                                                                        If String.Equals(rcvHostName.ToLower, lstHostName.ToLower) AndAlso _
                                                                                                String.Equals(rcvIP, lstIP) AndAlso _
                                                                                                (String.Equals(rcvHostName.ToLower, rcvServerHostName.ToLower) AndAlso _
                                                                                                String.Equals(rcvIP, rcvServerIP) OrElse _
                                                                                                String.Equals(rcvServerHostName.ToLower, _
                                                                                                lstServerHostName.ToLower) AndAlso _
                                                                                                String.Equals(rcvServerIP, _
                                                                                                lstServerIP) OrElse (String.Equals(linkHost.ToLower, _
                                                                                                lstServerHostName.ToLower) AndAlso String.Equals(linkIP, lstServerIP))) Then

                                                                                            ' The note is rebuilt from scratch each time and
                                                                                            ' replaces any earlier note. Its form is "(", the
                                                                                            ' sender name, ". ", the date as a month
                                                                                            ' abbreviation, day and year, ". ", the long time,
                                                                                            ' ")", a line break, and then the text.
                                                                                            With onlineList(jIdx)
                                                                                                .note = "("
                                                                                                .note += rcvName
                                                                                                .note += ". "
                                                                                                .note += Format(Now, "MMM dd, yyyy")
                                                                                                .note += ". "
                                                                                                .note += Now.ToLongTimeString
                                                                                                .note += ")"
                                                                                                .note += vbCrLf
                                                                                                .note += rcvStr
                                                                                            End With

                                                                                            Exit For
                                                                                        End If

                                                                                    Next

                                                                                End If

                                                                            End If

                                                                        ElseIf Not winServer Is Nothing Then
                                                                            Dim rnd As Random
                                                                            Dim seedTime As Date = Date.Now
                                                                            rnd = New Random(CInt(seedTime.Ticks And Integer.MaxValue))

                                                                            With dispMsg
                                                                                .msgNumber = rnd.Next()
                                                                                .msgSender = rcvName
                                                                                .msgContent = rcvStr
                                                                                .msgDateTime = Now
                                                                            End With

                                                                            args(0) = dispMsg

                                                                            Try
                                                                                lwCount = 0

                                                                                While msgDispBusy
                                                                                    lwCount += 1
                                                                                    If lwCount = 10000000000 Then Exit While
                                                                                End While

                                                                                winServer.Invoke(winServer.dlmMessageDisplay, args)
                                                                            Catch expErr As Exception
                                                                            End Try

                                                                        End If

                                                                    End If

                                                                    ' A receiver matching this machine is marked handled
                                                                    ' even when nothing was shown. It is therefore never
                                                                    ' also forwarded or recorded as an error.
                                                                    bNxt = True

                                                                End If

                                                                ' Forwarding sends a one-entry receiver list whose
                                                                ' link points at this server. The next hop receives
                                                                ' only this receiver, with this server as the way
                                                                ' back.
                                                                If Not bNxt Then
                                                                    ReDim linkOnList(0)
                                                                    linkOnList(0) = New ID(newOnList(iIdx))

                                                                    With linkOnList(0)
                                                                        .linkHost = localHostName
                                                                        .linkIP = localIP
                                                                    End With

                                                                    ' The route search tries six rules in order and
                                                                    ' stops at the first connection that matches. The
                                                                    ' first three search client connections, and the
                                                                    ' other three search server connections only when
                                                                    ' none of those matched. A client entry is skipped
                                                                    ' when it is Nothing, has no connectID, lies beyond
                                                                    ' disconnectClient, or is flagged to disconnect.
                                                                    If Not clientConnection Is Nothing AndAlso _
                                                                            Not disconnectClient Is Nothing Then

                                                                        For jIdx = 0 To clientConnection.Length - 1

                                                                            If Not clientConnection(jIdx) Is Nothing AndAlso _
                                                                                    jIdx < disconnectClient.Length AndAlso _
                                                                                    Not clientConnection(jIdx).connectID Is Nothing AndAlso _
                                                                                    Not disconnectClient(jIdx) Then

                                                                                With clientConnection(jIdx).connectID
                                                                                    conName = .name
                                                                                    conHostName = .hostName
                                                                                    conIP = .IP.ToString
                                                                                    conServerName = .serverName
                                                                                    conServerHostName = .serverHostName
                                                                                    conServerIP = .connectToIP.ToString
                                                                                End With

                                                                                ' Rule 1: a client connection whose own host name
                                                                                ' (ignoring case) and IP text equal the receiver's.
                                                                                If String.Equals(memHostName.ToLower, conHostName.ToLower) AndAlso _
                                                                                        String.Equals(memIP, conIP) Then

                                                                                    Try

                                                                                        ' Writes to a client connection are made inside
                                                                                        ' SyncLock on that connection object, the same lock
                                                                                        ' the broadcast code below takes. Two threads
                                                                                        ' therefore never interleave strings on its writer.
                                                                                        SyncLock clientConnection(jIdx)
                                                                                            With clientConnection(jIdx)

                                                                                                If Not receiveMsg.msgID Is Nothing AndAlso Not .socketStream Is Nothing Then
                                                                                                    ' The target's receiveMsg identity is set from the
                                                                                                    ' incoming message's identity. The outgoing
                                                                                                    ' SendRequest is built from that identity, with the
                                                                                                    ' same text and the one-entry receiver list.
                                                                                                    .receiveMsg.msgID = New ID(receiveMsg.msgID)
                                                                                                    .sendMsg = New InstantMessage(.receiveMsg.msgID, MessageType.SendRequest)
                                                                                                    .sendMsg.msgSendRequest.content = rcvStr
                                                                                                    .sendMsg.msgSendRequest.receiverList = linkOnList
                                                                                                    .netWriter.Write(.sendMsg.GetMsgStr)
                                                                                                    .netWriter.Flush()
                                                                                                End If

                                                                                            End With
                                                                                        End SyncLock

                                                                                    Catch expErr As Exception
                                                                                        ' On a write failure the exception text is kept in
                                                                                        ' errNote and shown if errMsgOn is set. bNxt is
                                                                                        ' still set below, so a failed write ends the search
                                                                                        ' instead of trying further rules.
                                                                                        errNote = expErr.Message

                                                                                        If errMsgOn Then MessageBox.Show(Decrypt("hAuB;hqJxBredGBLiSMU@gu?pVx_UKYSk?]q]VN=ZFUtXYvID><[nvNUcyQh;pxfIWQ_nz>WvM\]m[", String.Empty, String.Empty, String.Empty) & expErr.Message)
                                                                                    End Try

                                                                                    bNxt = True
                                                                                    Exit For
                                                                                End If

                                                                            End If

                                                                        Next

                                                                        ' Rule 2: a client connection that runs as a server
                                                                        ' and whose host and IP text equal the receiver's
                                                                        ' server host and server address.
                                                                        If Not bNxt Then

                                                                            For jIdx = 0 To clientConnection.Length - 1

                                                                                If Not clientConnection(jIdx) Is Nothing AndAlso _
                                                                                        jIdx < disconnectClient.Length AndAlso _
                                                                                        Not clientConnection(jIdx).connectID Is Nothing AndAlso _
                                                                                        Not disconnectClient(jIdx) Then

                                                                                    With clientConnection(jIdx).connectID
                                                                                        conName = .name
                                                                                        conHostName = .hostName
                                                                                        conIP = .IP.ToString
                                                                                        conServerName = .serverName
                                                                                        conServerHostName = .serverHostName
                                                                                        conServerIP = .connectToIP.ToString
                                                                                    End With

                                                                                    ' Only connections flagged runAsServer can carry
                                                                                    ' traffic for receivers hosted behind them.
                                                                                    If clientConnection(jIdx).connectID.runAsServer AndAlso _
                                                                                            String.Equals(memServerHostName.ToLower, conHostName.ToLower) AndAlso _
                                                                                            String.Equals(memServerIP, conIP) Then

                                                                                        Try

                                                                                            SyncLock clientConnection(jIdx)
                                                                                                With clientConnection(jIdx)

                                                                                                    If Not receiveMsg.msgID Is Nothing AndAlso Not .socketStream Is Nothing Then
                                                                                                        .receiveMsg.msgID = New ID(receiveMsg.msgID)
                                                                                                        .sendMsg = New InstantMessage(.receiveMsg.msgID, MessageType.SendRequest)
                                                                                                        .sendMsg.msgSendRequest.content = rcvStr
                                                                                                        .sendMsg.msgSendRequest.receiverList = linkOnList
                                                                                                        .netWriter.Write(.sendMsg.GetMsgStr)
                                                                                                        .netWriter.Flush()
                                                                                                    End If

                                                                                                End With
                                                                                            End SyncLock

                                                                                        Catch expErr As Exception
                                                                                            errNote = expErr.Message

                                                                                            If errMsgOn Then MessageBox.Show(Decrypt("hAuB;hqJxBredGBLiSMU@gu?pVx_UKYSk?]q]VN=ZFUtXYvID><[nvNUcyQh;pxfIWQ_nz>WvM\]m[", String.Empty, String.Empty, String.Empty) & expErr.Message)
                                                                                        End Try

                                                                                        bNxt = True
                                                                                        Exit For
                                                                                    End If

                                                                                End If

                                                                            Next

                                                                        End If

                                                                        ' Rule 3: a client connection that runs as a server
                                                                        ' and matches the receiver's link host and link IP
                                                                        ' exactly. An empty link field never matches.
                                                                        If Not bNxt Then

                                                                            For jIdx = 0 To clientConnection.Length - 1

                                                                                If Not clientConnection(jIdx) Is Nothing AndAlso _
                                                                                        jIdx < disconnectClient.Length AndAlso _
                                                                                        Not clientConnection(jIdx).connectID Is Nothing AndAlso _
                                                                                        Not disconnectClient(jIdx) Then

                                                                                    With clientConnection(jIdx).connectID
                                                                                        conName = .name
                                                                                        conHostName = .hostName
                                                                                        conIP = .IP.ToString
                                                                                        conServerName = .serverName
                                                                                        conServerHostName = .serverHostName
                                                                                        conServerIP = .connectToIP.ToString
                                                                                    End With

                                                                                    If clientConnection(jIdx).connectID.runAsServer AndAlso _
                                                                                            String.Equals(linkHost, conHostName) AndAlso _
                                                                                            linkHost.Length > 0 AndAlso String.Equals(linkIP, conIP) AndAlso _
                                                                                            linkIP.Length > 0 Then

                                                                                        Try

                                                                                            SyncLock clientConnection(jIdx)
                                                                                                With clientConnection(jIdx)

                                                                                                    If Not receiveMsg.msgID Is Nothing AndAlso Not .socketStream Is Nothing Then
                                                                                                        .receiveMsg.msgID = New ID(receiveMsg.msgID)
                                                                                                        .sendMsg = New InstantMessage(.receiveMsg.msgID, MessageType.SendRequest)
                                                                                                        .sendMsg.msgSendRequest.content = rcvStr
                                                                                                        .sendMsg.msgSendRequest.receiverList = linkOnList
                                                                                                        .netWriter.Write(.sendMsg.GetMsgStr)
                                                                                                        .netWriter.Flush()
                                                                                                    End If

                                                                                                End With
                                                                                            End SyncLock

                                                                                        Catch expErr As Exception
                                                                                            errNote = expErr.Message

                                                                                            If errMsgOn Then MessageBox.Show(Decrypt("hAuB;hqJxBredGBLiSMU@gu?pVx_UKYSk?]q]VN=ZFUtXYvID><[nvNUcyQh;pxfIWQ_nz>WvM\]m[", String.Empty, String.Empty, String.Empty) & expErr.Message)
                                                                                        End Try

                                                                                        bNxt = True
                                                                                        Exit For
                                                                                    End If

                                                                                End If

                                                                            Next

                                                                        End If

                                                                    End If

                                                                    ' The server-connection rules run only when no
                                                                    ' client rule matched and both serverConnection and
                                                                    ' disconnectServer exist. These writes are not
                                                                    ' wrapped in a SyncLock.
                                                                    If Not bNxt AndAlso Not serverConnection Is Nothing AndAlso _
                                                                            Not disconnectServer Is Nothing Then

                                                                        For jIdx = 0 To serverConnection.Length - 1

                                                                            If Not serverConnection(jIdx) Is Nothing AndAlso _
                                                                                    jIdx < disconnectServer.Length AndAlso _
                                                                                    Not serverConnection(jIdx).connectID Is Nothing AndAlso _
                                                                                    Not disconnectServer(jIdx) Then

                                                                                With serverConnection(jIdx).connectID
                                                                                    conName = .name
                                                                                    conHostName = .hostName
                                                                                    conIP = .IP.ToString
                                                                                    conServerName = .serverName
                                                                                    conServerHostName = .serverHostName
                                                                                    conServerIP = .connectToIP.ToString
                                                                                End With

                                                                                ' Rule 4: a server connection whose reached server
                                                                                ' host (ignoring case) and address equal the
                                                                                ' receiver's own host and IP text.
                                                                                If String.Equals(memHostName.ToLower, conServerHostName.ToLower) AndAlso _
                                                                                        String.Equals(memIP, conServerIP) Then

                                                                                    Try

                                                                                        With serverConnection(jIdx)

                                                                                            If Not receiveMsg.msgID Is Nothing AndAlso Not .socketStream Is Nothing Then
                                                                                                .receiveMsg.msgID = New ID(receiveMsg.msgID)
                                                                                                .sendMsg = New InstantMessage(.receiveMsg.msgID, MessageType.SendRequest)
                                                                                                .sendMsg.msgSendRequest.content = rcvStr
                                                                                                .sendMsg.msgSendRequest.receiverList = linkOnList
                                                                                                .netWriter.Write(.sendMsg.GetMsgStr)
                                                                                                .netWriter.Flush()
                                                                                            End If

                                                                                        End With

                                                                                    Catch expErr As Exception
                                                                                        errNote = expErr.Message

                                                                                        If errMsgOn Then MessageBox.Show(Decrypt("hAuB;hqJxBredGBLiSMU@gu?pVx_UKYSk?]q]VN=ZFUtXYvID><[nvNUcyQh;pxfIWQ_nz>WvM\]m[", String.Empty, String.Empty, String.Empty) & expErr.Message)
                                                                                    End Try

                                                                                    bNxt = True
                                                                                    Exit For
                                                                                End If

                                                                            End If

                                                                        Next

                                                                        ' Rule 5: a server connection whose reached server
                                                                        ' host and address equal the receiver's server host
                                                                        ' and server address.
                                                                        If Not bNxt Then

                                                                            For jIdx = 0 To serverConnection.Length - 1

                                                                                If Not serverConnection(jIdx) Is Nothing AndAlso _
                                                                                        jIdx < disconnectServer.Length AndAlso _
                                                                                        Not serverConnection(jIdx).connectID Is Nothing AndAlso _
                                                                                        Not disconnectServer(jIdx) Then

                                                                                    With serverConnection(jIdx).connectID
                                                                                        conName = .name
                                                                                        conHostName = .hostName
                                                                                        conIP = .IP.ToString
                                                                                        conServerName = .serverName
                                                                                        conServerHostName = .serverHostName
                                                                                        conServerIP = .connectToIP.ToString
                                                                                    End With

                                                                                    If String.Equals(memServerHostName.ToLower, conServerHostName.ToLower) AndAlso _
                                                                                            String.Equals(memServerIP, conServerIP) Then

                                                                                        Try

                                                                                            With serverConnection(jIdx)

                                                                                                If Not receiveMsg.msgID Is Nothing AndAlso Not .socketStream Is Nothing Then
                                                                                                    .receiveMsg.msgID = New ID(receiveMsg.msgID)
                                                                                                    .sendMsg = New InstantMessage(.receiveMsg.msgID, MessageType.SendRequest)
                                                                                                    .sendMsg.msgSendRequest.content = rcvStr
                                                                                                    .sendMsg.msgSendRequest.receiverList = linkOnList
                                                                                                    .netWriter.Write(.sendMsg.GetMsgStr)
                                                                                                    .netWriter.Flush()
                                                                                                End If

                                                                                            End With

                                                                                        Catch expErr As Exception
                                                                                            errNote = expErr.Message

                                                                                            If errMsgOn Then MessageBox.Show(Decrypt("hAuB;hqJxBredGBLiSMU@gu?pVx_UKYSk?]q]VN=ZFUtXYvID><[nvNUcyQh;pxfIWQ_nz>WvM\]m[", String.Empty, String.Empty, String.Empty) & expErr.Message)
                                                                                        End Try

                                                                                        bNxt = True
                                                                                        Exit For
                                                                                    End If

                                                                                End If

                                                                            Next

                                                                        End If

                                                                        ' Rule 6: a server connection whose reached server
                                                                        ' host and address equal the receiver's non-empty
                                                                        ' link host and link IP, compared exactly.
                                                                        If Not bNxt Then

                                                                            For jIdx = 0 To serverConnection.Length - 1

                                                                                If Not serverConnection(jIdx) Is Nothing AndAlso _
                                                                                        jIdx < disconnectServer.Length AndAlso _
                                                                                        Not serverConnection(jIdx).connectID Is Nothing AndAlso _
                                                                                        Not disconnectServer(jIdx) Then

                                                                                    With serverConnection(jIdx).connectID
                                                                                        conName = .name
                                                                                        conHostName = .hostName
                                                                                        conIP = .IP.ToString
                                                                                        conServerName = .serverName
                                                                                        conServerHostName = .serverHostName
                                                                                        conServerIP = .connectToIP.ToString
                                                                                    End With

                                                                                    If String.Equals(linkHost, conServerHostName) AndAlso _
                                                                                            linkHost.Length > 0 AndAlso String.Equals(linkIP, conServerIP) AndAlso _
                                                                                            linkIP.Length > 0 Then

                                                                                        Try

                                                                                            With serverConnection(jIdx)

                                                                                                If Not receiveMsg.msgID Is Nothing AndAlso Not .socketStream Is Nothing Then
                                                                                                    .receiveMsg.msgID = New ID(receiveMsg.msgID)
                                                                                                    .sendMsg = New InstantMessage(.receiveMsg.msgID, MessageType.SendRequest)
                                                                                                    .sendMsg.msgSendRequest.content = rcvStr
                                                                                                    .sendMsg.msgSendRequest.receiverList = linkOnList
                                                                                                    .netWriter.Write(.sendMsg.GetMsgStr)
                                                                                                    .netWriter.Flush()
                                                                                                End If

                                                                                            End With

                                                                                        Catch expErr As Exception
                                                                                            errNote = expErr.Message

                                                                                            If errMsgOn Then MessageBox.Show(Decrypt("hAuB;hqJxBredGBLiSMU@gu?pVx_UKYSk?]q]VN=ZFUtXYvID><[nvNUcyQh;pxfIWQ_nz>WvM\]m[", String.Empty, String.Empty, String.Empty) & expErr.Message)
                                                                                        End Try

                                                                                        bNxt = True
                                                                                        Exit For
                                                                                    End If

                                                                                End If

                                                                            Next

                                                                        End If

                                                                    End If

                                                                End If

                                                                ' A receiver that no rule matched gets an error
                                                                ' status whose note is errNote as it stands at that
                                                                ' moment. That may be empty or left over from an
                                                                ' earlier failure in this call.
                                                                If Not bNxt Then
                                                                    ReDim Preserve newMemStat(newIdx)
                                                                    newMemStat(newIdx) = New MemberStatus
                                                                    newMemStat(newIdx).result = ResultType.Err
                                                                    newMemStat(newIdx).note = errNote
                                                                    newIdx += 1
                                                                End If

                                                            End If

                                                        Next

                                                        newOnList = Nothing
                                                    Else

                                                        ' In client mode nothing is forwarded. Only
                                                        ' receivers equal to this connection's own host and
                                                        ' IP text are handled, and every other receiver is
                                                        ' ignored.
                                                        For iIdx = 0 To newOnList.Length - 1

                                                            If Not newOnList(iIdx) Is Nothing Then

                                                                With newOnList(iIdx)
                                                                    memName = .name.Trim
                                                                    memHostName = .hostName.Trim
                                                                    memIP = .IP.ToString
                                                                    linkHost = .linkHost.Trim
                                                                    linkIP = .linkIP.Trim
                                                                    memServerName = .serverName.Trim
                                                                    memServerHostName = .serverHostName.Trim
                                                                    memServerIP = .connectToIP.ToString
                                                                End With

                                                                If String.Equals(memHostName.ToLower, hostName.ToLower) AndAlso _
                                                                        String.Equals(memIP, userIP) Then
                                                                    Dim bInChatList As Boolean = False

                                                                    ' The sender lookup uses the same column shift for
                                                                    ' chatListOnly as in server mode, but reads the
                                                                    ' client window's list.
                                                                    If Not winClient Is Nothing AndAlso winClient.lvwOnlineList.Items.Count > 0 Then
                                                                        Dim item As Windows.Forms.ListViewItem

                                                                        For jIdx = 0 To winClient.lvwOnlineList.Items.Count - 1
                                                                            item = winClient.lvwOnlineList.Items(jIdx)

                                                                            With item

                                                                                If chatListOnly Then
                                                                                    lstHostName = .SubItems(2).Text
                                                                                    lstIP = .SubItems(3).Text
                                                                                Else
                                                                                    lstHostName = .SubItems(1).Text
                                                                                    lstIP = .SubItems(2).Text
                                                                                End If

                                                                            End With

                                                                            If String.Equals(lstHostName.ToLower, rcvHostName.ToLower) AndAlso _
                                                                                    String.Equals(lstIP, rcvIP) Then
                                                                                bInChatList = True
                                                                                Exit For
                                                                            End If

                                                                        Next

                                                                    End If

                                                                    ' Display here also needs a client window. Without
                                                                    ' one, nothing happens at all, not even a note.
                                                                    If bInChatList AndAlso AccessListCheckOK(clientPrefs, _
                                                                            receiveMsg.msgID.hostName, receiveMsg.msgID.IP.ToString) AndAlso _
                                                                            Not winClient Is Nothing Then

                                                                        If chatListOnly Then

                                                                            If SenderInChatList(rcvHostName, rcvIP, linkHost, linkIP, _
                                                                                    rcvServerHostName, rcvServerIP) Then
                                                                                ' The text is read again from the message before
                                                                                ' display, so what is shown is always the request's
                                                                                ' content.
                                                                                rcvStr = receiveMsg.msgSendRequest.content
                                                                                Dim rnd As Random
                                                                                Dim seedTime As Date = Date.Now
                                                                                rnd = New Random(CInt(seedTime.Ticks And Integer.MaxValue))

                                                                                With dispMsg
                                                                                    .msgNumber = rnd.Next()
                                                                                    .msgSender = rcvName
                                                                                    .msgContent = rcvStr
                                                                                    .msgDateTime = Now
                                                                                End With

                                                                                args(0) = dispMsg
                                                                                Try
                                                                                    lwCount = 0

                                                                                    While msgDispBusy
                                                                                        lwCount += 1
                                                                                        If lwCount = 10000000000 Then Exit While
                                                                                    End While

                                                                                    winClient.Invoke(winClient.dlmMessageDisplay, args)
                                                                                Catch expErr As Exception
                                                                                End Try

                                                                            ElseIf Not onlineList Is Nothing Then

                                                                                ' This is the same note rule as in server mode,
                                                                                ' including the three-way test on the sender's
                                                                                ' server and the receiver's link.
                                                                                For jIdx = 0 To onlineList.Length - 1

                                                                                    With onlineList(jIdx)
                                                                                        lstHostName = .hostName
                                                                                        lstIP = .IP.ToString
                                                                                        lstServerHostName = .serverHostName
                                                                                        lstServerIP = .connectToIP.ToString
                                                                                    End With

                                                                                    If String.Equals(rcvHostName.ToLower, lstHostName.ToLower) AndAlso _
                                                                                            String.Equals(rcvIP, lstIP) AndAlso _
                                                                                            (String.Equals(rcvHostName.ToLower, rcvServerHostName.ToLower) AndAlso _
                                                                                            String.Equals(rcvIP, rcvServerIP) OrElse _
                                                                                            String.Equals(rcvServerHostName.ToLower, lstServerHostName.ToLower) AndAlso _
                                                                                            String.Equals(rcvServerIP, lstServerIP) OrElse _
                                                                                            (String.Equals(linkHost.ToLower, lstServerHostName.ToLower) AndAlso _
                                                                                            String.Equals(linkIP, lstServerIP))) Then

                                                                                        With onlineList(jIdx)
                                                                                            .note = "("
                                                                                            .note += rcvName
                                                                                            .note += ". "
                                                                                            .note += Format(Now, "MMM dd, yyyy")
                                                                                            .note += ". "
                                                                                            .note += Now.ToLongTimeString
                                                                                            .note += ")"
                                                                                            .note += vbCrLf
                                                                                            .note += rcvStr
                                                                                        End With

                                                                                        Exit For
                                                                                    End If

                                                                                Next

                                                                            End If

                                                                        Else
                                                                            ' The ElseIf branch shows the text directly when the
                                                                            ' sender is unlisted or fails AccessListCheckOK
                                                                            ' against clientPrefs.
                                                                            rcvStr = receiveMsg.msgSendRequest.content
                                                                            Dim rnd As Random
                                                                            Dim seedTime As Date = Date.Now
                                                                            rnd = New Random(CInt(seedTime.Ticks And Integer.MaxValue))

                                                                            With dispMsg
                                                                                .msgNumber = rnd.Next()
                                                                                .msgSender = rcvName
                                                                                .msgContent = rcvStr
                                                                                .msgDateTime = Now
                                                                            End With

                                                                            args(0) = dispMsg

                                                                            Try
                                                                                lwCount = 0

                                                                                While msgDispBusy
                                                                                    lwCount += 1
                                                                                    If lwCount = 10000000000 Then Exit While
                                                                                End While

                                                                                winClient.Invoke(winClient.dlmMessageDisplay, args)
                                                                            Catch expErr As Exception
                                                                            End Try

                                                                        End If

                                                                    End If

                                                                End If

                                                            End If

                                                        Next

                                                    End If

                                                End If

                                            End If

                                        Case MessageType.SendResponse

                                        Case MessageType.OnlineListRequest

                                            ' List requests are answered only in server mode and
                                            ' only after login. A client ignores them.
                                            If connected Then

                                                If serverMode Then
                                                    ' The requester's own preferences decide which
                                                    ' entries it may see. serverHostName is replaced by
                                                    ' the request's host name for the rest of this call,
                                                    ' so later filtering and the Finally cleanup compare
                                                    ' against that name.
                                                    userPrefs = receiveMsg.msgOnlineListRequest.userPrefs
                                                    serverHostName = receiveMsg.msgID.hostName
                                                    newOnList = Nothing
                                                    newIdx = 0

                                                    If Not onlineList Is Nothing Then

                                                        For iIdx = 0 To onlineList.Length - 1

                                                            With onlineList(iIdx)
                                                                lstHostName = .hostName
                                                                lstIP = .IP.ToString
                                                                linkHost = .linkHost
                                                                linkIP = .linkIP
                                                                lstServerHostName = .serverHostName
                                                                lstServerIP = .connectToIP.ToString
                                                            End With

                                                            ' Entries are filtered with the same three tests as
                                                            ' the list sent after login: not the remote itself,
                                                            ' not hosted by it, and not linked through it. An
                                                            ' entry must also pass AccessListCheckOK with the
                                                            ' requester's preferences. When those preferences
                                                            ' are Nothing, no entry is copied and only the own
                                                            ' entry below is sent.
                                                            If Not String.Equals(lstHostName.ToLower, serverHostName.ToLower) OrElse Not String.Equals(lstIP, serverIP) Then

                                                                If Not String.Equals(lstServerHostName.ToLower, serverHostName.ToLower) OrElse Not String.Equals(lstServerIP, serverIP) Then

                                                                    If Not String.Equals(linkHost, serverHostName) OrElse linkHost.Length <= 0 OrElse _
                                                                            Not String.Equals(linkIP, serverIP) OrElse linkIP.Length <= 0 Then

                                                                        If Not userPrefs Is Nothing AndAlso _
                                                                                AccessListCheckOK(userPrefs, onlineList(iIdx).hostName, onlineList(iIdx).IP.ToString) Then
                                                                            ReDim Preserve newOnList(newIdx)
                                                                            newOnList(newIdx) = New ID(onlineList(iIdx))

                                                                            With newOnList(newIdx)
                                                                                .directConnect = False
                                                                                .linkHost = localHostName
                                                                                .linkIP = localIP
                                                                                .note = String.Empty
                                                                            End With

                                                                            newIdx += 1
                                                                        End If

                                                                    End If

                                                                End If

                                                            End If

                                                        Next

                                                    End If

                                                    ' The own entry here describes the local server
                                                    ' itself: its own names, address and port, and
                                                    ' connectAsClient False.
                                                    ReDim Preserve newOnList(newIdx)
                                                    newOnList(newIdx) = New ID

                                                    With newOnList(newIdx)
                                                        .name = localName
                                                        .hostName = localHostName
                                                        .IP = localServer.IP
                                                        .linkHost = localHostName
                                                        .linkIP = localIP
                                                        .runAsServer = True
                                                        .connectAsClient = False
                                                        .directConnect = False
                                                        .serverName = localName
                                                        .serverHostName = localHostName
                                                        .connectToIP = localServer.IP
                                                        .connectToPort = localServer.port
                                                    End With

                                                    Try

                                                        If socketStream.CanWrite AndAlso Not connectID Is Nothing Then
                                                            sendMsg = New InstantMessage(connectID, MessageType.OnlineListResponse)

                                                            ' The response copies the request's localUpdate
                                                            ' flag. The OnlineListResponse case below skips its
                                                            ' rebroadcast when that flag is set.
                                                            If receiveMsg.msgOnlineListRequest.localUpdate Then
                                                                sendMsg.msgOnlineListResponse.localUpdate = True
                                                            End If

                                                            sendMsg.msgOnlineListResponse.onlineList = newOnList
                                                            netWriter.Write(sendMsg.GetMsgStr)
                                                            netWriter.Flush()
                                                        End If

                                                    Catch expErr As Exception
                                                        If errMsgOn Then MessageBox.Show(Decrypt("ZySaXTsdWifMBstl_mzlaq]tQsoHZbLOiG\EYdmTmaTdJ>WfUEwv;=CaE\^FiW`KlASVgZ`_Nfz];[", String.Empty, String.Empty, String.Empty) & expErr.Message)
                                                    End Try

                                                    newOnList = Nothing
                                                End If

                                            End If

                                        Case MessageType.OnlineListResponse

                                            ' A server merges the received list into onlineList
                                            ' and linkServerList, then rebroadcasts it. A client
                                            ' simply replaces its onlineList.
                                            If connected Then

                                                If serverMode Then

                                                    ' mListLock serializes list rewrites across
                                                    ' connection threads. The busy flags are also
                                                    ' honoured: the thread spins while either flag is
                                                    ' set, and clears both itself if the counter reaches
                                                    ' its cap.
                                                    SyncLock mListLock
                                                    lwCount = 0

                                                    While onlineListBusy OrElse listUpdateBusy
                                                        lwCount += 1

                                                        If lwCount >= 10000000000 Then

                                                            If onlineListBusy Then onlineListBusy = False
                                                            If listUpdateBusy Then listUpdateBusy = False
                                                            Exit While
                                                        End If

                                                    End While

                                                    onlineListBusy = True
                                                    ' The array reference from before the merge is kept.
                                                    ' If any step throws, the Catch below points
                                                    ' onlineList back at it.
                                                    Dim prevOnList() As ID = onlineList

                                                    Try
                                                        Dim newUpdate As Boolean = False
                                                        newOnList = Nothing
                                                        newIdx = 0

                                                        ' Step A: every entry belonging to the remote side
                                                        ' is removed, because the received list replaces
                                                        ' them. An entry belongs to the remote side when it
                                                        ' is the remote server, is hosted by it, or is
                                                        ' linked through it. The remote server's own entry
                                                        ' is the one exception and is kept.
                                                        If Not onlineList Is Nothing Then

                                                            For iIdx = 0 To onlineList.Length - 1

                                                                With onlineList(iIdx)
                                                                    lstHostName = .hostName
                                                                    lstIP = .IP.ToString
                                                                    linkHost = .linkHost
                                                                    linkIP = .linkIP
                                                                    lstServerHostName = .serverHostName
                                                                    lstServerIP = .connectToIP.ToString
                                                                End With

                                                                ' AndAlso binds tighter than OrElse, so this test
                                                                ' has three alternatives: same host and IP text as
                                                                ' the remote; same server host and server address;
                                                                ' or a non-empty link equal to the remote's host and
                                                                ' address.
                                                                If String.Equals(lstHostName.ToLower, serverHostName.ToLower) AndAlso _
                                                                        String.Equals(lstIP, serverIP) OrElse _
                                                                        (String.Equals(lstServerHostName.ToLower, serverHostName.ToLower) AndAlso _
                                                                        String.Equals(lstServerIP, serverIP)) OrElse (String.Equals(linkHost, serverHostName) AndAlso _
                                                                        linkHost.Length > 0 AndAlso String.Equals(linkIP, serverIP) AndAlso _
                                                                        linkIP.Length > 0) Then

                                                                    If String.Equals(lstHostName.ToLower, serverHostName.ToLower) AndAlso _
                                                                            String.Equals(lstIP, serverIP) Then
                                                                        ReDim Preserve newOnList(newIdx)
                                                                        newOnList(newIdx) = New ID(onlineList(iIdx))
                                                                        newIdx += 1
                                                                    End If

                                                                Else
                                                                    ReDim Preserve newOnList(newIdx)
                                                                    newOnList(newIdx) = New ID(onlineList(iIdx))
                                                                    newIdx += 1
                                                                End If

                                                            Next

                                                            ' The survivors are written into a fresh onlineList,
                                                            ' and newIdx becomes their count, which is the next
                                                            ' append position. If no entry survived, onlineList
                                                            ' becomes Nothing and appending starts at 0.
                                                            If Not newOnList Is Nothing Then
                                                                newIdx = newOnList.Length
                                                                ReDim onlineList(newIdx - 1)

                                                                For iIdx = 0 To newIdx - 1
                                                                    onlineList(iIdx) = New ID(newOnList(iIdx))
                                                                Next

                                                            ElseIf newOnList Is Nothing Then
                                                                onlineList = Nothing
                                                                newIdx = 0
                                                            Else : newIdx = onlineList.Length
                                                            End If

                                                            newOnList = Nothing
                                                        End If

                                                        ' Step B: each valid received entry is marked
                                                        ' directConnect when a local client connection has
                                                        ' the same host and IP text. Failing that, an entry
                                                        ' that runs as a server is marked when a server
                                                        ' connection reaches that same host and address.
                                                        ' clientConnection must exist here, because it is
                                                        ' indexed without a Nothing test.
                                                        If Not receiveMsg.msgOnlineListResponse.onlineList Is Nothing Then

                                                            For iIdx = 0 To receiveMsg.msgOnlineListResponse.onlineList.Length - 1

                                                                If Not receiveMsg.msgOnlineListResponse.onlineList(iIdx) Is Nothing AndAlso _
                                                                        Not receiveMsg.msgOnlineListResponse.onlineList(iIdx).IP Is Nothing AndAlso _
                                                                        Not receiveMsg.msgOnlineListResponse.onlineList(iIdx).connectToIP Is Nothing Then

                                                                    With receiveMsg.msgOnlineListResponse.onlineList(iIdx)
                                                                        lstHostName = .hostName.Trim
                                                                        lstIP = .IP.ToString
                                                                    End With

                                                                    newUpdate = False

                                                                    For jIdx = 0 To clientConnection.Length - 1

                                                                        If Not clientConnection(jIdx) Is Nothing AndAlso _
                                                                                Not clientConnection(jIdx).connectID Is Nothing Then

                                                                            With clientConnection(jIdx).connectID
                                                                                conHostName = .hostName
                                                                                conIP = .IP.ToString
                                                                            End With

                                                                            If String.Equals(lstHostName.ToLower, conHostName.ToLower) AndAlso _
                                                                                    String.Equals(lstIP, conIP) Then
                                                                                ' The flag is set on the received entry itself, so
                                                                                ' the copy appended in step C carries it.
                                                                                receiveMsg.msgOnlineListResponse.onlineList(iIdx).directConnect = True
                                                                                newUpdate = True
                                                                                Exit For
                                                                            End If

                                                                        End If

                                                                    Next

                                                                    If Not newUpdate AndAlso _
                                                                            receiveMsg.msgOnlineListResponse.onlineList(iIdx).runAsServer AndAlso _
                                                                            Not serverConnection Is Nothing Then

                                                                        For jIdx = 0 To serverConnection.Length - 1

                                                                            If Not serverConnection(jIdx) Is Nothing AndAlso _
                                                                                    Not serverConnection(jIdx).connectID Is Nothing Then

                                                                                With serverConnection(jIdx).connectID
                                                                                    conServerHostName = .serverHostName
                                                                                    conServerIP = .connectToIP.ToString
                                                                                End With

                                                                                If String.Equals(lstHostName.ToLower, conServerHostName.ToLower) AndAlso _
                                                                                        String.Equals(lstIP, conServerIP) Then
                                                                                    receiveMsg.msgOnlineListResponse.onlineList(iIdx).directConnect = True
                                                                                    Exit For
                                                                                End If

                                                                            End If

                                                                        Next

                                                                    End If

                                                                End If

                                                            Next

                                                            ' Step C: received entries that are new are
                                                            ' appended. Entries for this local server, and
                                                            ' entries whose host and IP text are already in
                                                            ' onlineList, are skipped.
                                                            For iIdx = 0 To receiveMsg.msgOnlineListResponse.onlineList.Length - 1

                                                                If Not receiveMsg.msgOnlineListResponse.onlineList(iIdx) Is Nothing AndAlso _
                                                                        Not receiveMsg.msgOnlineListResponse.onlineList(iIdx).IP Is Nothing AndAlso _
                                                                        Not receiveMsg.msgOnlineListResponse.onlineList(iIdx).connectToIP Is Nothing Then

                                                                    With receiveMsg.msgOnlineListResponse.onlineList(iIdx)
                                                                        lstHostName = .hostName.Trim
                                                                        lstIP = .IP.ToString
                                                                    End With

                                                                    newUpdate = False

                                                                    If String.Equals(lstHostName.ToLower, localHostName.ToLower) AndAlso _
                                                                            String.Equals(lstIP, localIP) Then
                                                                        newUpdate = True
                                                                    ElseIf Not onlineList Is Nothing Then

                                                                        For jIdx = 0 To onlineList.Length - 1

                                                                            With onlineList(jIdx)

                                                                                If String.Equals(.hostName.ToLower, lstHostName.ToLower) AndAlso _
                                                                                        String.Equals(.IP.ToString, lstIP) Then
                                                                                    newUpdate = True
                                                                                    Exit For
                                                                                End If

                                                                            End With

                                                                        Next

                                                                    End If

                                                                    If Not newUpdate Then

                                                                        ' Only entries allowed by the server's own
                                                                        ' preferences are added, at position newIdx.
                                                                        If AccessListCheckOK(serverPrefs, lstHostName, lstIP) Then
                                                                            ReDim Preserve onlineList(newIdx)
                                                                            onlineList(newIdx) = _
                                                                                New ID(receiveMsg.msgOnlineListResponse.onlineList(iIdx))

                                                                            ' If the appended entry is the remote end itself and
                                                                            ' runs as a server, it takes this connection's known
                                                                            ' name when rcvName differs from it, ignoring case.
                                                                            ' Being the remote end also marks the entry for the
                                                                            ' server-field rewrite below.
                                                                            If String.Equals(lstHostName.ToLower, hostName.ToLower) AndAlso _
                                                                                    String.Equals(lstIP, userIP) Then

                                                                                If onlineList(newIdx).runAsServer AndAlso _
                                                                                        Not String.Equals(rcvName.ToLower, userName.ToLower) Then
                                                                                    onlineList(newIdx).name = userName
                                                                                End If

                                                                                newUpdate = True
                                                                            End If

                                                                            ' An appended entry that matches a local client
                                                                            ' connection by host and IP text is also marked for
                                                                            ' the rewrite.
                                                                            If Not newUpdate Then

                                                                                For jIdx = 0 To clientConnection.Length - 1

                                                                                    If Not clientConnection(jIdx) Is Nothing AndAlso _
                                                                                            Not clientConnection(jIdx).connectID Is Nothing Then

                                                                                        With clientConnection(jIdx).connectID
                                                                                            conHostName = .hostName
                                                                                            conIP = .IP.ToString
                                                                                        End With

                                                                                        If String.Equals(lstHostName.ToLower, conHostName.ToLower) AndAlso _
                                                                                            String.Equals(lstIP, conIP) Then
                                                                                            newUpdate = True
                                                                                            Exit For
                                                                                        End If

                                                                                    End If

                                                                                Next

                                                                            End If

                                                                            If Not newUpdate AndAlso _
                                                                                receiveMsg.msgOnlineListResponse.onlineList(iIdx).runAsServer AndAlso _
                                                                                Not serverConnection Is Nothing Then

                                                                                For jIdx = 0 To serverConnection.Length - 1

                                                                                    If Not serverConnection(jIdx) Is Nothing AndAlso _
                                                                                            Not serverConnection(jIdx).connectID Is Nothing Then

                                                                                        With serverConnection(jIdx).connectID
                                                                                            conServerHostName = .serverHostName
                                                                                            conServerIP = .connectToIP.ToString
                                                                                        End With

                                                                                        If String.Equals(lstHostName.ToLower, conServerHostName.ToLower) AndAlso _
                                                                                            String.Equals(lstIP, conServerIP) Then
                                                                                            Exit For
                                                                                        End If

                                                                                    End If

                                                                                Next

                                                                            End If

                                                                            ' Marked entries get the local server's name, host
                                                                            ' name and address as their server fields, because
                                                                            ' this server reaches them directly. Other appended
                                                                            ' entries keep the server fields they arrived with.
                                                                            If newUpdate Then

                                                                                If Not String.Equals(onlineList(newIdx).serverName.ToLower, localName.ToLower) OrElse _
                                                                                    Not String.Equals(onlineList(newIdx).serverHostName.ToLower, localHostName.ToLower) OrElse _
                                                                                    Not String.Equals(onlineList(newIdx).connectToIP.ToString, localIP) _
                                                                                    Then

                                                                                    With onlineList(newIdx)
                                                                                        .serverName = localName
                                                                                        .serverHostName = localHostName
                                                                                        .connectToIP = localServer.IP
                                                                                    End With

                                                                                End If

                                                                            End If

                                                                            ' newIdx advances only when an entry was actually
                                                                            ' appended. Skipped entries leave no gap.
                                                                            newIdx += 1
                                                                        End If

                                                                    End If

                                                                End If

                                                            Next

                                                        End If

                                                        ' Step D: link entries belonging to the remote side
                                                        ' are removed by compacting the array in place. For
                                                        ' example, with four entries where only entry 1 is
                                                        ' dropped: entry 0 stays and newIdx becomes 1, entry
                                                        ' 2 moves to slot 1, entry 3 moves to slot 2, and
                                                        ' the array is cut to three.
                                                        newIdx = 0
                                                        If Not linkServerList Is Nothing Then

                                                            For iIdx = 0 To linkServerList.Length - 1

                                                                With linkServerList(iIdx)
                                                                    conHostName = .hostName
                                                                    conIP = .IP.ToString
                                                                    conLinkHost = .linkHost
                                                                    conLinkIP = .linkIP
                                                                    conServerHostName = .serverHostName
                                                                    conServerIP = .connectToIP.ToString()
                                                                End With

                                                                If Not String.Equals(conHostName.ToLower, serverHostName.ToLower) OrElse _
                                                                        Not String.Equals(conIP, serverIP) Then

                                                                    If Not String.Equals(conServerHostName.ToLower, _
                                                                            serverHostName.ToLower) OrElse Not String.Equals(conServerIP, serverIP) Then

                                                                        If Not String.Equals(conLinkHost, serverHostName) OrElse conLinkHost.Length <= 0 OrElse _
                                                                                Not String.Equals(conLinkIP, serverIP) OrElse conLinkIP.Length <= 0 Then

                                                                            If newIdx < iIdx Then linkServerList(newIdx) = _
                                                                                    New ID(linkServerList(iIdx))

                                                                            newIdx += 1
                                                                        End If

                                                                    End If

                                                                End If

                                                            Next

                                                            If newIdx > 0 Then

                                                                If newIdx < linkServerList.Length Then
                                                                    ReDim Preserve linkServerList(newIdx - 1)
                                                                End If

                                                            Else : linkServerList = Nothing
                                                            End If

                                                        End If

                                                        '*******************************************************************************
                                                        '* Check for clientConnection or serverConnection before updating linkServerList.  If not
                                                        '* clientConnection or serverConnection is active, never let linkServerList get populated.
                                                        '*******************************************************************************
                                                        Dim bLinkClientOK As Boolean = False

                                                        For iIdx = 0 To clientConnection.Length - 1

                                                            If Not clientConnection(iIdx) Is Nothing AndAlso _
                                                                Not clientConnection(iIdx).connectID Is Nothing Then
                                                                bLinkClientOK = True
                                                                Exit For
                                                            End If

                                                        Next

                                                        If Not bLinkClientOK AndAlso Not serverConnection Is Nothing Then

                                                            For iIdx = 0 To serverConnection.Length - 1

                                                                If Not serverConnection(iIdx) Is Nothing AndAlso _
                                                                    Not serverConnection(iIdx).connectID Is Nothing Then
                                                                    bLinkClientOK = True
                                                                    Exit For
                                                                End If

                                                            Next

                                                        End If

                                                        ' When links are allowed, newIdx starts at the
                                                        ' current link count, so step F appends after the
                                                        ' entries that survived step D.
                                                        newIdx = 0

                                                        If bLinkClientOK Then

                                                            If Not linkServerList Is Nothing Then
                                                                newIdx = linkServerList.Length
                                                            End If

                                                        Else : linkServerList = Nothing
                                                        End If
                                                        '*** End ***

                                                        If Not receiveMsg.msgOnlineListResponse.onlineList Is Nothing Then

                                                            ' Step F: every valid received entry that runs as a
                                                            ' server is added to linkServerList, unless an
                                                            ' identical link entry already exists.
                                                            For iIdx = 0 To receiveMsg.msgOnlineListResponse.onlineList.Length - 1

                                                                If Not receiveMsg.msgOnlineListResponse.onlineList(iIdx) Is Nothing AndAlso _
                                                                    Not receiveMsg.msgOnlineListResponse.onlineList(iIdx).IP Is Nothing AndAlso _
                                                                    Not receiveMsg.msgOnlineListResponse.onlineList(iIdx).connectToIP Is Nothing Then

                                                                    If receiveMsg.msgOnlineListResponse.onlineList(iIdx).runAsServer Then

                                                                        With receiveMsg.msgOnlineListResponse.onlineList(iIdx)
                                                                            lstHostName = .hostName.Trim
                                                                            lstIP = .IP.ToString
                                                                            lstLinkHost = .linkHost.Trim
                                                                            lstLinkIP = .linkIP.Trim
                                                                            lstServerHostName = .serverHostName.Trim
                                                                            lstServerIP = .connectToIP.ToString()
                                                                        End With

                                                                        newUpdate = False

                                                                        If Not linkServerList Is Nothing Then

                                                                            For jIdx = 0 To linkServerList.Length - 1

                                                                                With linkServerList(jIdx)
                                                                                    conHostName = .hostName
                                                                                    conIP = .IP.ToString
                                                                                    conLinkHost = .linkHost
                                                                                    conLinkIP = .linkIP
                                                                                    conServerHostName = .serverHostName
                                                                                    conServerIP = .connectToIP.ToString()
                                                                                End With

                                                                                ' Two link entries count as identical only when all
                                                                                ' six fields match: host, link host and server host
                                                                                ' ignoring case, and IP, link IP and server address
                                                                                ' as exact text.
                                                                                If String.Equals(lstHostName.ToLower, conHostName.ToLower) AndAlso _
                                                                                        String.Equals(lstIP, conIP) AndAlso String.Equals(lstLinkHost.ToLower, _
                                                                                        conLinkHost.ToLower) AndAlso String.Equals(lstLinkIP, conLinkIP) AndAlso _
                                                                                        String.Equals(lstServerHostName.ToLower, conServerHostName.ToLower) AndAlso _
                                                                                        String.Equals(lstServerIP, conServerIP) Then
                                                                                    newUpdate = True
                                                                                    Exit For
                                                                                End If

                                                                            Next

                                                                        End If

                                                                        If Not newUpdate Then
                                                                            ReDim Preserve linkServerList(newIdx)
                                                                            linkServerList(newIdx) = _
                                                                                New ID(receiveMsg.msgOnlineListResponse.onlineList(iIdx))
                                                                            newIdx += 1
                                                                        End If

                                                                    End If

                                                                End If

                                                            Next

                                                        End If

                                                        ' The merged list is shown, then the buttons are
                                                        ' updated. Connect follows OkToConnect(). Disconnect
                                                        ' and the connection-list menu item are enabled only
                                                        ' while either list has entries.
                                                        If Not winServer Is Nothing Then
                                                            args(0) = onlineList

                                                            Try
                                                                winServer.Invoke(winServer.dlmOnlineListDisplay, args)
                                                            Catch expErr As Exception
                                                            End Try

                                                            If OkToConnect() Then

                                                                If Not winServer.btnConnect.Enabled Then
                                                                    winServer.btnConnect.Enabled = True
                                                                End If

                                                            ElseIf winServer.btnConnect.Enabled Then
                                                                winServer.btnConnect.Enabled = False
                                                            End If

                                                            If onlineList Is Nothing AndAlso linkServerList Is Nothing Then

                                                                If winServer.btnDisconnect.Enabled Then
                                                                    winServer.btnDisconnect.Enabled = False
                                                                End If

                                                                If winServer.mniTooConList.Enabled Then
                                                                    winServer.mniTooConList.Enabled = False
                                                                End If

                                                            Else

                                                                If Not winServer.btnDisconnect.Enabled Then
                                                                    winServer.btnDisconnect.Enabled = True
                                                                End If

                                                                If Not winServer.mniTooConList.Enabled Then
                                                                    winServer.mniTooConList.Enabled = True
                                                                End If

                                                            End If

                                                        End If

                                                        ' Unless the sender marked this as a local update,
                                                        ' the whole merged list is sent on to every client
                                                        ' connection and every other server connection. The
                                                        ' rest of the network then sees it as reached
                                                        ' through this server.
                                                        If Not receiveMsg.msgOnlineListResponse.localUpdate Then
                                                            newOnList = Nothing
                                                            newIdx = 0

                                                            If Not onlineList Is Nothing Then

                                                                For iIdx = 0 To onlineList.Length - 1
                                                                    ' Each entry is marked as not direct, its link is
                                                                    ' set to this server, and its note is cleared.
                                                                    ReDim Preserve newOnList(newIdx)
                                                                    newOnList(newIdx) = New ID(onlineList(iIdx))

                                                                    With newOnList(newIdx)
                                                                        .directConnect = False
                                                                        .linkHost = localHostName
                                                                        .linkIP = localIP
                                                                        .note = String.Empty
                                                                    End With

                                                                    newIdx += 1
                                                                Next

                                                            End If

                                                            ' The local server's own entry is appended last, as
                                                            ' in the reply to a list request.
                                                            ReDim Preserve newOnList(newIdx)
                                                            newOnList(newIdx) = New ID

                                                            With newOnList(newIdx)
                                                                .name = localName
                                                                .hostName = localHostName
                                                                .IP = localServer.IP
                                                                .linkHost = localHostName
                                                                .linkIP = localIP
                                                                .runAsServer = True
                                                                .connectAsClient = False
                                                                .directConnect = False
                                                                .serverName = localName
                                                                .serverHostName = localHostName
                                                                .connectToIP = localServer.IP
                                                                .connectToPort = localServer.port
                                                            End With

                                                            ' Every client connection with a connectID and
                                                            ' stream gets the list. The write happens under that
                                                            ' connection's lock, and a failure is only reported.
                                                            For iIdx = 0 To clientConnection.Length - 1

                                                                If Not clientConnection(iIdx) Is Nothing AndAlso _
                                                                    Not clientConnection(iIdx).connectID Is Nothing AndAlso _
                                                                    Not clientConnection(iIdx).socketStream Is Nothing Then

                                                                    Try

                                                                        SyncLock clientConnection(iIdx)
                                                                            With clientConnection(iIdx)
                                                                                .sendMsg = New InstantMessage(.connectID, MessageType.OnlineListResponse)
                                                                                .sendMsg.msgOnlineListResponse.onlineList = newOnList
                                                                                .netWriter.Write(.sendMsg.GetMsgStr)
                                                                                .netWriter.Flush()
                                                                            End With
                                                                        End SyncLock

                                                                    Catch expErr As Exception

                                                                        If errMsgOn Then MessageBox.Show(Decrypt("koS?FLRgSTuTvlgsc`vz^AC@_bwmDflePPhZjIxySGRgISJT_qWZ<rO\mS>UWxKI]YXh@xAd@oF]x[", String.Empty, String.Empty, String.Empty) & expErr.Message)

                                                                    End Try

                                                                End If

                                                            Next

                                                            If Not serverConnection Is Nothing Then

                                                                For iIdx = 0 To serverConnection.Length - 1

                                                                    ' The connection at listIndex is skipped, so the
                                                                    ' remote that sent this list does not get it
                                                                    ' straight back.
                                                                    If iIdx <> listIndex AndAlso Not serverConnection(iIdx) Is Nothing AndAlso _
                                                                            Not serverConnection(iIdx).connectID Is Nothing AndAlso _
                                                                            Not serverConnection(iIdx).socketStream Is Nothing Then

                                                                        Try

                                                                            With serverConnection(iIdx)
                                                                                .sendMsg = New InstantMessage(.connectID, MessageType.OnlineListResponse)
                                                                                .sendMsg.msgOnlineListResponse.onlineList = newOnList
                                                                                .netWriter.Write(.sendMsg.GetMsgStr)
                                                                                .netWriter.Flush()
                                                                            End With

                                                                        Catch expErr As Exception

                                                                            If errMsgOn Then MessageBox.Show(Decrypt("koS?FLRgSTuTvlgsc`vz^AC@_bwmDflePPhZjIxySGRgISJT_qWZ<rO\mS>UWxKI]YXh@xAd@oF]x[", String.Empty, String.Empty, String.Empty) & expErr.Message)

                                                                        End Try

                                                                    End If

                                                                Next

                                                                newOnList = Nothing
                                                            End If

                                                        End If

                                                    Catch expErr As Exception
                                                        ' Only onlineList is restored here. Changes already
                                                        ' made to linkServerList stay.
                                                        onlineList = prevOnList
                                                        If errMsgOn Then MessageBox.Show(expErr.Message)
                                                    End Try

                                                    ' The busy flag is cleared before the lock is
                                                    ' released. mreConnect is then set whether or not
                                                    ' the merge succeeded, releasing anything waiting on
                                                    ' it.
                                                    onlineListBusy = False
                                                    End SyncLock
                                                    mreConnect.Set()

                                                Else
                                                    ' In client mode the received list replaces
                                                    ' onlineList outright. This connection's own entry
                                                    ' is dropped, and so is any entry refused by
                                                    ' clientPrefs.
                                                    onlineList = Nothing
                                                    newIdx = 0

                                                    If Not receiveMsg.msgOnlineListResponse.onlineList Is Nothing Then

                                                        For iIdx = 0 To receiveMsg.msgOnlineListResponse.onlineList.Length - 1

                                                            If Not receiveMsg.msgOnlineListResponse.onlineList(iIdx) Is Nothing AndAlso _
                                                                    Not receiveMsg.msgOnlineListResponse.onlineList(iIdx).IP Is Nothing AndAlso _
                                                                    Not receiveMsg.msgOnlineListResponse.onlineList(iIdx).connectToIP Is Nothing Then

                                                                With receiveMsg.msgOnlineListResponse.onlineList(iIdx)
                                                                    lstHostName = .hostName.Trim
                                                                    lstIP = .IP.ToString
                                                                    lstServerHostName = .serverHostName.Trim
                                                                    lstServerIP = .connectToIP.ToString
                                                                End With

                                                                If Not String.Equals(lstHostName.ToLower, hostName.ToLower) OrElse Not String.Equals(lstIP, userIP) Then

                                                                    If AccessListCheckOK(clientPrefs, lstHostName, lstIP) Then

                                                                        ' The name and host name locals are refreshed from
                                                                        ' the message header. From the next entry on, the
                                                                        ' own-entry test uses them, and so does the rest of
                                                                        ' this Receiver call.
                                                                        If Not String.Equals(userName, receiveMsg.msgID.name.Trim) Then
                                                                            userName = receiveMsg.msgID.name.Trim
                                                                        End If

                                                                        If Not String.Equals(hostName, receiveMsg.msgID.hostName.Trim) Then
                                                                            hostName = receiveMsg.msgID.hostName.Trim
                                                                        End If

                                                                        ReDim Preserve onlineList(newIdx)
                                                                        onlineList(newIdx) = New ID(receiveMsg.msgOnlineListResponse.onlineList(iIdx))
                                                                        newIdx += 1
                                                                    End If

                                                                End If

                                                            End If

                                                        Next

                                                    End If

                                                    If Not winClient Is Nothing Then

                                                        If Not winClient.btnDisconnect.Enabled Then
                                                            winClient.btnDisconnect.Enabled = True
                                                        End If

                                                        args(0) = onlineList

                                                        Try
                                                            winClient.Invoke(winClient.dlmOnlineListDisplay, args)
                                                        Catch expErr As Exception
                                                        End Try

                                                    End If

                                                End If

                                            End If

                                        Case MessageType.ListUpdateRequest

                                            ' Leaves before taking the lock, so a list update that
                                            ' arrives before login changes nothing.
                                            If Not connected Then Exit Select
                                            lwCount = 0
                                            SyncLock mListLock

                                            While onlineListBusy OrElse listUpdateBusy

                                                lwCount += 1

                                                If lwCount = 10000000000 Then

                                                    If onlineListBusy Then onlineListBusy = False
                                                    If listUpdateBusy Then listUpdateBusy = False
                                                    Exit While
                                                End If

                                            End While

                                            listUpdateBusy = True

                                            Try
                                                Dim bNewUpdate As Boolean = False
                                                Dim bFound As Boolean

                                                ' Removal keeps the order of the list. At the first
                                                ' entry whose host name (ignoring case) and IP text
                                                ' match, newIdx takes that index, and every later
                                                ' entry is copied one slot down. For example,
                                                ' removing B from A, B, C, D gives newIdx 1, C moves
                                                ' to slot 1 and D to slot 2, and the array is cut to
                                                ' A, C, D.
                                                If Not receiveMsg.msgListUpdateRequest.removeEntryList Is Nothing AndAlso Not onlineList Is Nothing Then

                                                    For iIdx = 0 To receiveMsg.msgListUpdateRequest.removeEntryList.Length - 1

                                                        ' A removal can leave onlineList as Nothing, so the
                                                        ' outer loop stops once nothing is left to remove
                                                        ' from.
                                                        If onlineList Is Nothing Then Exit For

                                                        If Not receiveMsg.msgListUpdateRequest.removeEntryList(iIdx) Is Nothing AndAlso _
                                                                Not receiveMsg.msgListUpdateRequest.removeEntryList(iIdx).IP Is Nothing AndAlso _
                                                                Not receiveMsg.msgListUpdateRequest.removeEntryList(iIdx).connectToIP Is Nothing Then

                                                            With receiveMsg.msgListUpdateRequest.removeEntryList(iIdx)
                                                                conHostName = .hostName.Trim
                                                                conIP = .IP.ToString
                                                            End With

                                                            bFound = False

                                                            For jIdx = 0 To onlineList.Length - 1

                                                                If Not onlineList(jIdx) Is Nothing Then

                                                                    With onlineList(jIdx)
                                                                        lstHostName = .hostName
                                                                        lstIP = .IP.ToString
                                                                    End With

                                                                    ' bFound is tested first, so after a match every
                                                                    ' later entry shifts down, including a later
                                                                    ' duplicate of the same host. Only the first
                                                                    ' occurrence is removed for each removal entry.
                                                                    If bFound Then
                                                                        onlineList(newIdx) = New ID(onlineList(jIdx))
                                                                        newIdx += 1
                                                                    ElseIf String.Equals(conHostName.ToLower, lstHostName.ToLower) AndAlso _
                                                                        String.Equals(conIP, lstIP) Then
                                                                        newIdx = jIdx

                                                                        If Not bNewUpdate Then bNewUpdate = True
                                                                        If Not bFound Then bFound = True
                                                                    End If

                                                                End If

                                                            Next

                                                            If bFound Then

                                                                ' If the only entry matched, newIdx is 0 and the
                                                                ' list becomes Nothing instead of an empty array.
                                                                If newIdx > 0 Then
                                                                    ReDim Preserve onlineList(newIdx - 1)
                                                                Else : onlineList = Nothing
                                                                End If

                                                            End If

                                                        End If

                                                    Next

                                                End If

                                                If Not receiveMsg.msgListUpdateRequest.addEntryList Is Nothing Then

                                                    If serverMode Then
                                                        userPrefs = serverPrefs
                                                    Else : userPrefs = clientPrefs
                                                    End If

                                                    ' Additions are appended after the current last
                                                    ' entry.
                                                    If onlineList Is Nothing Then
                                                        newIdx = 0
                                                    Else : newIdx = onlineList.Length
                                                    End If

                                                    For iIdx = 0 To receiveMsg.msgListUpdateRequest.addEntryList.Length - 1

                                                        If Not receiveMsg.msgListUpdateRequest.addEntryList(iIdx) Is Nothing AndAlso _
                                                                Not receiveMsg.msgListUpdateRequest.addEntryList(iIdx).IP Is Nothing AndAlso _
                                                                Not receiveMsg.msgListUpdateRequest.addEntryList(iIdx).connectToIP Is Nothing Then

                                                            With receiveMsg.msgListUpdateRequest.addEntryList(iIdx)
                                                                conHostName = .hostName.Trim
                                                                conIP = .IP.ToString
                                                            End With

                                                            ' An addition is kept only when the preferences for
                                                            ' the current mode allow it and no entry with the
                                                            ' same host name and IP text is already listed.
                                                            If AccessListCheckOK(userPrefs, conHostName, conIP) Then
                                                                bFound = False

                                                                If Not onlineList Is Nothing Then

                                                                    For jIdx = 0 To onlineList.Length - 1

                                                                        If Not onlineList(jIdx) Is Nothing Then

                                                                            With onlineList(jIdx)
                                                                                lstHostName = .hostName
                                                                                lstIP = .IP.ToString
                                                                            End With

                                                                            If String.Equals(conHostName.ToLower, lstHostName.ToLower) AndAlso _
                                                                                String.Equals(conIP, lstIP) Then
                                                                                bFound = True
                                                                                Exit For
                                                                            End If

                                                                        End If

                                                                    Next

                                                                End If

                                                                If Not bFound Then
                                                                    ReDim Preserve onlineList(newIdx)
                                                                    onlineList(newIdx) = New ID(receiveMsg.msgListUpdateRequest.addEntryList(iIdx))
                                                                    newIdx += 1
                                                                    If Not bNewUpdate Then bNewUpdate = True
                                                                End If

                                                            End If

                                                        End If

                                                    Next

                                                End If

                                                ' The display and button states are refreshed only
                                                ' when something was actually removed or added.
                                                If bNewUpdate Then

                                                    If serverMode Then

                                                        If Not winServer Is Nothing Then
                                                            args(0) = onlineList

                                                            Try
                                                                winServer.Invoke(winServer.dlmOnlineListDisplay, args)
                                                            Catch expErr As Exception
                                                            End Try

                                                        End If

                                                        If Not winServer Is Nothing Then

                                                            If OkToConnect() Then

                                                                If Not winServer.btnConnect.Enabled Then
                                                                    winServer.btnConnect.Enabled = True
                                                                End If

                                                            ElseIf winServer.btnConnect.Enabled Then
                                                                winServer.btnConnect.Enabled = False
                                                            End If

                                                            If onlineList Is Nothing AndAlso linkServerList Is Nothing Then

                                                                If winServer.btnDisconnect.Enabled Then
                                                                    winServer.btnDisconnect.Enabled = False
                                                                End If

                                                                If winServer.mniTooConList.Enabled Then
                                                                    winServer.mniTooConList.Enabled = False
                                                                End If

                                                            Else

                                                                If Not winServer.btnDisconnect.Enabled Then
                                                                    winServer.btnDisconnect.Enabled = True
                                                                End If

                                                                If Not winServer.mniTooConList.Enabled Then
                                                                    winServer.mniTooConList.Enabled = True
                                                                End If

                                                            End If

                                                        End If

                                                    ElseIf Not winClient Is Nothing Then
                                                        args(0) = onlineList

                                                        Try
                                                            winClient.Invoke(winClient.dlmOnlineListDisplay, args)
                                                        Catch expErr As Exception
                                                        End Try

                                                    End If

                                                End If

                                                ' A server rebuilds linkServerList from scratch,
                                                ' using every onlineList entry that runs as a server
                                                ' and dropping exact duplicates. It then relays the
                                                ' update. The relay happens even when nothing
                                                ' changed here.
                                                If serverMode Then
                                                    newIdx = 0
                                                    linkServerList = Nothing

                                                    If Not onlineList Is Nothing Then

                                                        For iIdx = 0 To onlineList.Length - 1

                                                            If Not onlineList(iIdx) Is Nothing AndAlso _
                                                                    Not onlineList(iIdx).IP Is Nothing AndAlso _
                                                                    Not onlineList(iIdx).connectToIP Is Nothing AndAlso _
                                                                    onlineList(iIdx).runAsServer Then

                                                                With onlineList(iIdx)
                                                                    lstHostName = .hostName
                                                                    lstIP = .IP.ToString
                                                                    lstLinkHost = .linkHost
                                                                    lstLinkIP = .linkIP
                                                                    lstServerHostName = .serverHostName
                                                                    lstServerIP = .connectToIP.ToString
                                                                End With

                                                                bNewUpdate = False

                                                                If Not linkServerList Is Nothing Then

                                                                    For jIdx = 0 To linkServerList.Length - 1

                                                                        With linkServerList(jIdx)
                                                                            conHostName = .hostName
                                                                            conIP = .IP.ToString
                                                                            conLinkHost = .linkHost
                                                                            conLinkIP = .linkIP
                                                                            conServerHostName = .serverHostName
                                                                            conServerIP = .connectToIP.ToString
                                                                        End With

                                                                        If String.Equals(lstHostName.ToLower, conHostName.ToLower) AndAlso _
                                                                            String.Equals(lstIP, conIP) AndAlso String.Equals(lstLinkHost.ToLower, _
                                                                            conLinkHost.ToLower) AndAlso String.Equals(lstLinkIP, conLinkIP) AndAlso _
                                                                            String.Equals(lstServerHostName.ToLower, conServerHostName.ToLower) AndAlso _
                                                                            String.Equals(lstServerIP, conServerIP) Then
                                                                            bNewUpdate = True
                                                                            Exit For
                                                                        End If

                                                                    Next

                                                                End If

                                                                If Not bNewUpdate Then
                                                                    ReDim Preserve linkServerList(newIdx)
                                                                    linkServerList(newIdx) = New ID(onlineList(iIdx))
                                                                    newIdx += 1
                                                                End If

                                                            End If

                                                        Next

                                                    End If

                                                    ' The forwarded removal list holds copies of the
                                                    ' valid removal entries, marked as not direct and
                                                    ' linked through this server.
                                                    newIdx = 0
                                                    removeEntryList = Nothing

                                                    If Not receiveMsg.msgListUpdateRequest.removeEntryList Is Nothing Then

                                                        For iIdx = 0 To receiveMsg.msgListUpdateRequest.removeEntryList.Length - 1

                                                            If Not receiveMsg.msgListUpdateRequest.removeEntryList(iIdx) Is Nothing AndAlso _
                                                                Not receiveMsg.msgListUpdateRequest.removeEntryList(iIdx).IP Is Nothing AndAlso _
                                                                Not receiveMsg.msgListUpdateRequest.removeEntryList(iIdx).connectToIP Is Nothing Then
                                                                ReDim Preserve removeEntryList(newIdx)
                                                                removeEntryList(newIdx) = New ID(receiveMsg.msgListUpdateRequest.removeEntryList(iIdx))

                                                                With removeEntryList(newIdx)
                                                                    .directConnect = False
                                                                    .linkHost = localHostName
                                                                    .linkIP = localIP
                                                                End With

                                                                newIdx += 1
                                                            End If

                                                        Next

                                                    End If

                                                    ' The forwarded additions hold only entries that
                                                    ' this server's own preferences allow, marked the
                                                    ' same way.
                                                    newIdx = 0
                                                    newOnList = Nothing

                                                    If Not receiveMsg.msgListUpdateRequest.addEntryList Is Nothing Then

                                                        For iIdx = 0 To receiveMsg.msgListUpdateRequest.addEntryList.Length - 1

                                                            If Not receiveMsg.msgListUpdateRequest.addEntryList(iIdx) Is Nothing AndAlso _
                                                                    Not receiveMsg.msgListUpdateRequest.addEntryList(iIdx).IP Is Nothing AndAlso _
                                                                    Not receiveMsg.msgListUpdateRequest.addEntryList(iIdx).connectToIP Is Nothing Then

                                                                With receiveMsg.msgListUpdateRequest.addEntryList(iIdx)
                                                                    conHostName = .hostName.Trim
                                                                    conIP = .IP.ToString
                                                                End With

                                                                If AccessListCheckOK(serverPrefs, conHostName, conIP) Then
                                                                    ReDim Preserve newOnList(newIdx)
                                                                    newOnList(newIdx) = New ID(receiveMsg.msgListUpdateRequest.addEntryList(iIdx))

                                                                    With newOnList(newIdx)
                                                                        .directConnect = False
                                                                        .linkHost = localHostName
                                                                        .linkIP = localIP
                                                                    End With

                                                                    newIdx += 1
                                                                End If

                                                            End If

                                                        Next

                                                    End If

                                                    ' Every client connection with a stream gets the
                                                    ' update under its lock. clientConnection must exist
                                                    ' here, because it is indexed without a Nothing
                                                    ' test.
                                                    For iIdx = 0 To clientConnection.Length - 1

                                                        If Not clientConnection(iIdx) Is Nothing AndAlso _
                                                                Not clientConnection(iIdx).connectID Is Nothing AndAlso _
                                                                Not clientConnection(iIdx).socketStream Is Nothing Then

                                                            Try

                                                                SyncLock clientConnection(iIdx)
                                                                    With clientConnection(iIdx)
                                                                        .sendMsg = New InstantMessage(.connectID, MessageType.ListUpdateRequest)
                                                                        .sendMsg.msgListUpdateRequest.addEntryList = newOnList
                                                                        .sendMsg.msgListUpdateRequest.removeEntryList = removeEntryList
                                                                        .netWriter.Write(.sendMsg.GetMsgStr)
                                                                        .netWriter.Flush()
                                                                    End With
                                                                End SyncLock

                                                            Catch expErr As Exception

                                                                If errMsgOn Then MessageBox.Show(Decrypt("koS?FLRgSTuTvlgsc`vz^AC@_bwmDflePPhZjIxySGRgISJT_qWZ<rO\mS>UWxKI]YXh@xAd@oF]x[", String.Empty, String.Empty, String.Empty) & expErr.Message)

                                                            End Try

                                                        End If

                                                    Next

                                                    If Not serverConnection Is Nothing Then

                                                        For iIdx = 0 To serverConnection.Length - 1

                                                            ' The update is relayed to every other server
                                                            ' connection, but not back over this one.
                                                            If iIdx <> listIndex AndAlso Not serverConnection(iIdx) Is Nothing AndAlso _
                                                                    Not serverConnection(iIdx).connectID Is Nothing AndAlso _
                                                                    Not serverConnection(iIdx).socketStream Is Nothing Then

                                                                Try

                                                                    With serverConnection(iIdx)
                                                                        .sendMsg = New InstantMessage(.connectID, MessageType.ListUpdateRequest)
                                                                        .sendMsg.msgListUpdateRequest.addEntryList = newOnList
                                                                        .sendMsg.msgListUpdateRequest.removeEntryList = removeEntryList
                                                                        .netWriter.Write(.sendMsg.GetMsgStr)
                                                                        .netWriter.Flush()
                                                                    End With

                                                                Catch expErr As Exception

                                                                    If errMsgOn Then MessageBox.Show(Decrypt("koS?FLRgSTuTvlgsc`vz^AC@_bwmDflePPhZjIxySGRgISJT_qWZ<rO\mS>UWxKI]YXh@xAd@oF]x[", String.Empty, String.Empty, String.Empty) & expErr.Message)

                                                                End Try

                                                            End If

                                                        Next

                                                        newOnList = Nothing
                                                        removeEntryList = Nothing
                                                    End If

                                                End If

                                            Catch expErr As Exception
                                                If errMsgOn Then MessageBox.Show(expErr.Message)
                                            End Try

                                            ' The busy flag is cleared inside the lock, after both
                                            ' the local update and the relay.
                                            listUpdateBusy = False
                                            End SyncLock

                                        Case MessageType.ListUpdateResponse

                                        Case MessageType.ConfigUpdateRequest

                                            ' A configuration update is ignored before login.
                                            If Not connected Then Exit Select

                                            If Not receiveMsg.msgConfigUpdateRequest.config Is Nothing Then
                                                Dim idx As Integer
                                                rcvStr = String.Empty

                                                ' After the loop, rcvStr holds the last
                                                ' configuration element. It stays empty when the
                                                ' array has no elements.
                                                For idx = 0 To receiveMsg.msgConfigUpdateRequest.config.Length - 1
                                                    rcvStr = receiveMsg.msgConfigUpdateRequest.config(idx)
                                                Next

                                            End If

                                        Case MessageType.ConfigUpdateResponse

                                        Case MessageType.Unknown

                                        Case Else

                                    End Select

                                End If
                            End If

                        End If

                    Catch expErr As Exception

                        ' Any exception while reading or handling a message sets this slot's flag,
                        ' if the slot exists, and ends the loop. Handling then passes to the
                        ' Finally cleanup.
                        If Not disconnectServer Is Nothing AndAlso listIndex < disconnectServer.Length Then disconnectServer(listIndex) = True
                        Exit Do

                    End Try

                Loop

                ' The disconnect status with the remote's reported name is shown only when the
                ' connection was logged in. A failed login has already shown its own status.
                If connected Then
                    Dim strBuff As New Text.StringBuilder
                    msgStr = "[cHQCDPmOpbeIhpw>LfxynPN;w]diFXm`lr;h]C["

                    With strBuff
                        .Append(Decrypt(msgStr, String.Empty, String.Empty, errNote))
                        .Append(serverName)
                        .Append("!")
                    End With

                    args(0) = strBuff.ToString
                    strBuff = Nothing

                    If serverMode Then

                        If Not winServer Is Nothing Then

                            Try
                                winServer.Invoke(winServer.dlmStatusDisplay, args)
                            Catch expErr As Exception
                            End Try

                        End If

                    Else

                        If Not winClient Is Nothing Then

                            Try
                                winClient.Invoke(winClient.dlmStatusDisplay, args)
                            Catch expErr As Exception
                            End Try

                        End If

                    End If

                End If

            End If

        Catch expErr As SocketException

            ' Each listed socket error code selects its own status text. Any other code uses a
            ' general text and, when errMsgOn is set, also shows the code and the exception
            ' message.
            Select Case expErr.ErrorCode
                Case 10013
                    msgStr = "[I=D?_XJwNEw>yWqB`lHN;_GKc?VCpgLT;C`=R^bmO@AaCX]`hcA?]H["
                Case 10048
                    msgStr = "OuIhU^nPop?^jqd[LJJZAGahJ?I\rzQg_\i_PdgUrpEI[<PvqQD[]"
                Case 10049
                    msgStr = "[E]ajgd_CWwBWvIddfck@_XLM[TCnuiEQCqCaoETZioijTxr;]G["
                Case 10056
                    msgStr = "kDbxyChyNNSboGb=;@ykjrzpHpAO;AGI^NiL?X]IMEdNw>Eehcdz]PfwMNeVG]p["
                Case 10057
                    msgStr = "PCr>vyCoBJdkRgc>=>\Wka[UKmYKnHNWXfxsTbx_CG`FxiY]a["
                Case 10060
                    msgStr = "cBqDC@JLTV<Df;alf`mG`nmZ`l`bgHaemmx`eWNLECup>HIK`;xjGZ=[]"
                Case 10061
                    msgStr = ";<`jwYa?z>ZXsog@c\Ad]=Ysh^kXOkdjIPv\lvs_=tdHl>HY;Ia<cMZRfyWo>Xbz`mrsf]ghT]i["
                Case Else
                    msgStr = "?q;zuHdH`R^L\R^LBJdGiaC>XMLg;nJIyKt[]"

                    If errMsgOn Then MessageBox.Show(Decrypt("KLuLNZVk_H?YxUXVjSa]Oa[UqPYQCkoJb[uucFe`Eu]N[nFSyP]KWsN=fjKlPjB@fgcGWJcDTy;[]", String.Empty, String.Empty, String.Empty) & expErr.ErrorCode & ". " & expErr.Message)
            End Select

            args(0) = Decrypt(msgStr, String.Empty, String.Empty, errNote)

            If serverMode Then

                If Not winServer Is Nothing Then

                    Try
                        winServer.Invoke(winServer.dlmStatusDisplay, args)
                    Catch expErr1 As Exception
                    End Try

                End If

            ElseIf Not winClient Is Nothing Then

                Try
                    winClient.Invoke(winClient.dlmStatusDisplay, args)
                Catch expErr1 As Exception
                End Try

            End If

        Catch expErr As Exception
            ' Any other exception shows a status naming the configured remote server. The reported
            ' name is added in parentheses when it is non-empty and differs, in the same way as
            ' the login banner.
            Dim strBuff As New Text.StringBuilder
            msgStr = "K`KfFv>W`Lv[_A<@TIfl;v\TJR[uil`cUFAcywj<FmO`MDGPVSsG;LEmkgkUaux[]"

            With strBuff
                .Append(Decrypt(msgStr, String.Empty, String.Empty, errNote))
                .Append(remoteServer.name)

                If Not String.Equals(remoteServer.name, serverName) AndAlso serverName.Length > 0 Then

                    With strBuff
                        .Append(" (")
                        .Append(serverName)
                        .Append(")!")
                    End With

                Else : .Append("!")
                End If

            End With

            args(0) = strBuff.ToString
            strBuff = Nothing

            If serverMode Then

                If Not winServer Is Nothing Then

                    Try
                        winServer.Invoke(winServer.dlmStatusDisplay, args)
                    Catch expErr1 As Exception
                    End Try

                End If

            ElseIf Not winClient Is Nothing Then

                Try
                    winClient.Invoke(winClient.dlmStatusDisplay, args)
                Catch expErr1 As Exception
                End Try

            End If

            If errMsgOn Then MessageBox.Show(Decrypt("kloAbYlI[ircFcGj[@iwCWIwLj@IIfpe<eB@UblqsZLlfiC<r?U`zj@@pPXWs]\Odg<[]", String.Empty, String.Empty, String.Empty) & expErr.Message)
        Finally

            ' List cleanup is skipped while the application is exiting, and also when the
            ' connection was never logged in. The socket is still closed in both cases.
            If Not appExit Then

                If connected Then

                    If serverMode Then
                        newIdx = 0

                        ' In server mode, link entries belonging to the remote side are removed
                        ' first, using the same in-place compaction as step D of the list merge.
                        If Not linkServerList Is Nothing Then

                            For iIdx = 0 To linkServerList.Length - 1

                                With linkServerList(iIdx)
                                    conHostName = .hostName
                                    conIP = .IP.ToString
                                    conLinkHost = .linkHost
                                    conLinkIP = .linkIP
                                    conServerHostName = .serverHostName
                                    conServerIP = .connectToIP.ToString
                                End With

                                If Not String.Equals(conHostName.ToLower, serverHostName.ToLower) OrElse _
                                    Not String.Equals(conIP, serverIP) Then

                                    If Not String.Equals(conServerHostName.ToLower, serverHostName.ToLower) OrElse _
                                        Not String.Equals(conServerIP, serverIP) Then

                                        If Not String.Equals(conLinkHost, serverHostName) OrElse _
                                                conLinkHost.Length <= 0 OrElse Not String.Equals(conLinkIP, serverIP) OrElse conLinkIP.Length <= 0 Then

                                            If newIdx < iIdx Then linkServerList(newIdx) = New ID(linkServerList(iIdx))
                                            newIdx += 1
                                        End If

                                    End If

                                End If

                            Next

                            If newIdx > 0 Then

                                If newIdx < linkServerList.Length Then
                                    ReDim Preserve linkServerList(newIdx - 1)
                                End If

                            Else : linkServerList = Nothing
                            End If

                        End If

                        newOnList = Nothing
                        newIdx = 0
                        removeEntryList = Nothing
                        removeIdx = 0

                        ' onlineList is split in two. Entries that are the remote, are hosted by
                        ' it, or are linked through a non-empty link to it go into
                        ' removeEntryList, marked as not direct and linked through this server.
                        ' All others are kept in order.
                        If Not onlineList Is Nothing Then

                            For iIdx = 0 To onlineList.Length - 1

                                With onlineList(iIdx)
                                    lstHostName = .hostName
                                    lstIP = .IP.ToString
                                    linkHost = .linkHost
                                    linkIP = .linkIP
                                    lstServerHostName = .serverHostName
                                    lstServerIP = .connectToIP.ToString
                                End With

                                ' As in the merge, the first AndAlso pair binds before OrElse. The
                                ' parenthesized part holds the hosted-by and linked-through
                                ' alternatives.
                                If String.Equals(lstHostName.ToLower, serverHostName.ToLower) AndAlso _
                                        String.Equals(lstIP, serverIP) OrElse (String.Equals(lstServerHostName.ToLower, _
                                        serverHostName.ToLower) AndAlso String.Equals(lstServerIP, _
                                        serverIP) OrElse (String.Equals(linkHost, serverHostName) AndAlso _
                                        linkHost.Length > 0 AndAlso String.Equals(linkIP, serverIP) AndAlso linkIP.Length > 0)) Then
                                    ReDim Preserve removeEntryList(removeIdx)
                                    removeEntryList(removeIdx) = New ID(onlineList(iIdx))

                                    With removeEntryList(removeIdx)
                                        .directConnect = False
                                        .linkHost = localHostName
                                        .linkIP = localIP
                                        .note = String.Empty
                                    End With

                                    removeIdx += 1
                                Else
                                    ReDim Preserve newOnList(newIdx)
                                    newOnList(newIdx) = New ID(onlineList(iIdx))
                                    newIdx += 1
                                End If

                            Next

                            ' onlineList is rewritten only when some entry was moved out. If every
                            ' entry was moved, it becomes Nothing.
                            If Not newOnList Is Nothing AndAlso newOnList.Length <> onlineList.Length Then
                                newIdx = newOnList.Length
                                ReDim onlineList(newIdx - 1)

                                For iIdx = 0 To newIdx - 1
                                    onlineList(iIdx) = New ID(newOnList(iIdx))
                                Next

                            ElseIf newOnList Is Nothing Then
                                onlineList = Nothing
                                newIdx = 0
                            Else : newIdx = onlineList.Length
                            End If

                        End If

                        If Not winServer Is Nothing Then

                            Try
                                args(0) = onlineList
                                winServer.Invoke(winServer.dlmOnlineListDisplay, args)
                            Catch expErr As Exception
                            End Try

                        End If

                        ' Only connections that are still live hear about the removals. A client
                        ' connection is skipped when its disconnectClient flag is set. A server
                        ' connection is skipped when it is this connection, or when its
                        ' disconnectServer flag is set or missing.
                        If Not removeEntryList Is Nothing Then

                            For iIdx = 0 To clientConnection.Length - 1

                                If Not clientConnection(iIdx) Is Nothing AndAlso iIdx < disconnectClient.Length AndAlso _
                                        Not clientConnection(iIdx).connectID Is Nothing AndAlso _
                                        Not disconnectClient(iIdx) AndAlso Not clientConnection(iIdx).socketStream Is Nothing Then

                                    Try

                                        SyncLock clientConnection(iIdx)
                                            With clientConnection(iIdx)
                                                .sendMsg = New InstantMessage(.connectID, MessageType.ListUpdateRequest)
                                                .sendMsg.msgListUpdateRequest.removeEntryList = removeEntryList
                                                .netWriter.Write(.sendMsg.GetMsgStr)
                                                .netWriter.Flush()
                                            End With
                                        End SyncLock

                                    Catch expErr As Exception

                                        If errMsgOn Then MessageBox.Show(Decrypt("OIg<kkrjdEs[jOHVkwhdFyX^D=x<fydnBLCuoAHKSWE@kD>WR;?arVaZ@@?IhLkyeeeHSxTfeDE]q[", String.Empty, String.Empty, String.Empty) & expErr.Message)

                                    End Try

                                End If

                            Next

                            If Not serverConnection Is Nothing Then

                                For iIdx = 0 To serverConnection.Length - 1

                                    If iIdx <> listIndex AndAlso Not serverConnection(iIdx) Is Nothing AndAlso _
                                            iIdx < disconnectServer.Length AndAlso _
                                            Not serverConnection(iIdx).connectID Is Nothing AndAlso _
                                            Not disconnectServer(iIdx) AndAlso Not serverConnection(iIdx).socketStream Is Nothing Then

                                        Try

                                            With serverConnection(iIdx)
                                                .sendMsg = New InstantMessage(.connectID, MessageType.ListUpdateRequest)
                                                .sendMsg.msgListUpdateRequest.removeEntryList = removeEntryList
                                                .netWriter.Write(.sendMsg.GetMsgStr)
                                                .netWriter.Flush()
                                            End With

                                        Catch expErr As Exception

                                            If errMsgOn Then MessageBox.Show(Decrypt("OIg<kkrjdEs[jOHVkwhdFyX^D=x<fydnBLCuoAHKSWE@kD>WR;?arVaZ@@?IhLkyeeeHSxTfeDE]q[", String.Empty, String.Empty, String.Empty) & expErr.Message)

                                        End Try

                                    End If

                                Next

                            End If

                        End If

                        removeEntryList = Nothing
                    Else
                        ' A client loses its whole list when its one server connection ends, and
                        ' shows the empty list.
                        onlineList = Nothing

                        If Not winClient Is Nothing Then

                            Try
                                args(0) = onlineList
                                winClient.Invoke(winClient.dlmOnlineListDisplay, args)
                            Catch expErr As Exception
                            End Try

                        End If

                    End If

                End If
            End If

            ' Cleared on every path through Finally, outside mListLock, whatever state the flag
            ' was left in.
            onlineListBusy = False

            ' The reader and writer are closed before the stream, and the stream before the
            ' socket. Each is set to Nothing so that a second cleanup does nothing. Any failure is
            ' only reported.
            Try

                If Not netReader Is Nothing Then
                    netReader.Close()
                    netReader = Nothing
                End If

                If Not netWriter Is Nothing Then
                    netWriter.Close()
                    netWriter = Nothing
                End If

                If Not socketStream Is Nothing Then
                    socketStream.Close()
                    socketStream = Nothing
                End If

                If Not socketID Is Nothing Then

                    ' Shutdown is attempted only on a connected socket. Close runs in either case.
                    If socketID.Connected Then socketID.Shutdown(SocketShutdown.Both)
                    socketID.Close()
                    socketID = Nothing
                End If

            Catch expErr As Exception

                If errMsgOn Then MessageBox.Show(Decrypt("kUa^NQ?WfjTbjbykJP[cr\dQP;Ts[dR\Br_SUqieIob;_\GHHqhZtYGYfY?iem]Hkq]^OcxFFEQkXz[Rh]K[", String.Empty, String.Empty, String.Empty) & expErr.Message)

            End Try

            ' The connection list window is told about this connection before connectID is cleared
            ' a few steps below.
            If Not winConList Is Nothing Then UpdateConListWindow(connectID, False)

            ' Frees this connection's slot in the shared array.
            If Not serverConnection Is Nothing AndAlso Not serverConnection(listIndex) Is Nothing Then serverConnection(listIndex) = Nothing

            ' The flags array is resized to match serverConnection again, and this slot's flag is
            ' reset to False. A later connection placed at the same index can then run its main
            ' loop. If serverConnection is Nothing, the flags become Nothing too.
            If serverConnection Is Nothing Then

                disconnectServer = Nothing
            Else

                If Not disconnectServer Is Nothing AndAlso listIndex < disconnectServer.Length Then disconnectServer(listIndex) = False
                ReDim Preserve disconnectServer(serverConnection.Length - 1)
            End If

            ' Every list and message this call built is released, along with the user and
            ' identity. A full garbage collection then runs before the thread leaves.
            userPrefs = Nothing
            newOnList = Nothing
            linkOnList = Nothing
            removeEntryList = Nothing
            newMemStat = Nothing
            sendMsg = Nothing
            receiveMsg = Nothing
            user = Nothing
            connectID = Nothing
            GC.Collect()
        End Try

    End Sub

End Class
