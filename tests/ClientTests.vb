Imports System.Net.Sockets
Imports System.Threading

' Client mode: the server list checks, messages on the wire, and a login through the Connector.
Public Class ClientTests

    ''' <summary>
    ''' Builds a send request with every ID field set, turns it into its wire string with GetMsgStr
    ''' and parses that string back through the string constructor. Each assertion then checks that
    ''' one field survived the round trip, including the ID nested in the receiver list.
    ''' </summary>
    <Fact>
    Public Sub AnInstantMessageReadsBackEveryField()
        ' homeSite is shared module state. Each test sets it itself, because the tests run one
        ' after another in one process and would otherwise see a value left by an earlier test.
        homeSite = "site"
        Dim id As ID = ServerTests.NewID("alice", "pc1", "10.0.0.2")
        id.serverName = "srv" : id.connectToPort = 5000 : id.runAsServer = True
        Dim msg As New InstantMessage(id, MessageType.SendRequest)
        msg.msgSendRequest.content = "hello, world"
        ' The receiver is a full ID, so the round trip also covers an ID nested inside the message
        ' body, not only the sender's.
        msg.msgSendRequest.receiverList = {ServerTests.NewID("bob", "pc2", "10.0.0.3")}
        Dim back As New InstantMessage(msg.GetMsgStr())
        Assert.Equal(MessageType.SendRequest, back.msgType)
        Assert.Equal("alice", back.msgID.name)
        Assert.Equal("pc1", back.msgID.hostName)
        Assert.Equal("10.0.0.2", back.msgID.IP.ToString())
        Assert.Equal("srv", back.msgID.serverName)
        Assert.Equal(5000, back.msgID.connectToPort)
        Assert.True(back.msgID.runAsServer)
        Assert.Equal("hello, world", back.msgSendRequest.content)
        Assert.Equal("bob", back.msgSendRequest.receiverList(0).name)
    End Sub

    ''' <summary>
    ''' Two servers are listed: entry 0 has the same IP as localAddress and entry 1 has another.
    ''' With no entry chosen (-1), OkToConnect must refuse and leave remoteServer Nothing. With
    ''' entry 1 it must allow and set remoteServer to that entry. The last case, in server mode with
    ''' the entry whose IP is the local one, must be refused as well.
    ''' </summary>
    <Fact>
    Public Sub OkToConnectRefusesAndAllows()
        ' Shared flags are reset first, so an earlier test can't leave the module busy or in
        ' server mode.
        busy = False
        serverMode = False
        localAddress = IPAddress.Parse("10.0.0.2")
        remoteServerList = {New ServerID("self", "me", "p", "h", IPAddress.Parse("10.0.0.2"), 5000), _
                            New ServerID("other", "me", "p", "h", IPAddress.Parse("10.0.0.9"), 5000)}
        remoteServerIndex = -1
        Assert.False(OkToConnect())
        Assert.Null(remoteServer)
        remoteServerIndex = 1
        Assert.True(OkToConnect())
        Assert.Equal("other", remoteServer.name)
        serverMode = True
        remoteServerIndex = 0
        Assert.False(OkToConnect())
    End Sub

    ''' <summary>
    ''' The server thread sets this just before it sends its stop text, so a test can see the online
    ''' list as it stood while the client was still connected.
    ''' </summary>
    Private Shared onlineBeforeStop() As ID

    ' A server on loopback that answers the first login with the given result, then sends update.
    Private Shared Function LogIn(result As ResultType, ByRef request As InstantMessage, Optional update As InstantMessage = Nothing) As Boolean
        ' Resets the shared client state, so no server, connection or exit flag from an earlier
        ' test carries over into this login.
        serverMode = False
        appExit = False
        homeSite = "site"
        localServer = Nothing
        serverConnection = Nothing
        localAddress = IPAddress.Loopback
        chatPort = 0
        maxRequestLimit = Integer.MaxValue
        maxSeconds = 3600   ' as Main sets it, so the trial clock leaves the window open
        winClient = New frmMessenger()
        ' Reading Handle forces the form's window to be created here on the test thread, before
        ' the connector thread starts using winClient.
        Dim handle As IntPtr = winClient.Handle
        ' Port 0 lets the system choose a free port. The chosen port is read back from
        ' LocalEndpoint and put into remoteServer, so the Connector dials this listener.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        remoteServer = New ServerID("srv", "alice", "pw", "srvhost", IPAddress.Loopback, CType(listener.LocalEndpoint, IPEndPoint).Port)

        Dim got As InstantMessage = Nothing
        ' The fake server takes one connection and reads one length-prefixed login string. It
        ' answers with a LoginResponse that carries the request's own ID and the given result, and
        ' sends update when one is given. It then records onlineList and sends the stop text,
        ' which is the hash of "Server Stops" followed by a null character.
        Dim server As New Thread(Sub()
                                     Using sock As Socket = listener.AcceptSocket()
                                         Dim stream As New NetworkStream(sock)
                                         got = New InstantMessage(New BinaryReader(stream).ReadString())
                                         Dim answer As New InstantMessage(got.msgID, MessageType.LoginResponse)
                                         answer.msgLoginResponse.result = result
                                         Dim writer As New BinaryWriter(stream)
                                         writer.Write(answer.GetMsgStr())
                                         writer.Flush()
                                         If update IsNot Nothing Then writer.Write(update.GetMsgStr()) : writer.Flush()
                                         ' The pause gives the client time to handle the response
                                         ' and the update before onlineList is sampled.
                                         Thread.Sleep(500)
                                         onlineBeforeStop = onlineList
                                         writer.Write(Hash("Server Stops") & ControlChars.NullChar)
                                         writer.Flush()
                                         ' Keeps the socket open briefly after the stop text, so
                                         ' the client can read it before the connection closes.
                                         Thread.Sleep(500)
                                     End Using
                                     listener.Stop()
                                 End Sub)
        server.Start()
        ' Connect runs on its own thread, and that thread ends when Connect returns.
        Dim connector As New Thread(Sub()
                                        winClient.activeConnector = New Connector()
                                        winClient.activeConnector.Connect()
                                    End Sub)
        connector.Start()
        ' Waits through ServerTests.PumpUntil until both the connector thread and the server
        ' thread have ended.
        ServerTests.PumpUntil(Function() Not connector.IsAlive AndAlso Not server.IsAlive)
        request = got
        ' True means the connector thread finished. request is Nothing when no login string
        ' reached the server.
        Return Not connector.IsAlive
    End Function

    ''' <summary>
    ''' The server accepts and then sends a ListUpdateRequest. The request must be a LoginRequest
    ''' from remoteServer's login name with its password "pw" and the loopback address. The status
    ''' list must contain "srv!".
    ''' </summary>
    <Fact>
    Public Sub ConnectLogsInWithTheServerPassword()
        Dim request As InstantMessage = Nothing
        ' onlineList starts as Nothing, so the one entry checked below can only have come from the
        ' update.
        onlineList = Nothing
        clientPrefs = New Preferences()
        Dim update As New InstantMessage(ServerTests.NewID("srv", "srvhost", "127.0.0.1"), MessageType.ListUpdateRequest)
        update.msgListUpdateRequest.addEntryList = {ServerTests.NewID("carl", "pc3", "10.0.0.3")}
        Assert.True(LogIn(ResultType.Accept, request, update))
        Assert.Equal(MessageType.LoginRequest, request.msgType)
        Assert.Equal("alice", request.msgID.name)
        Assert.Equal("pw", request.msgLoginRequest.pwd)
        ' The address is loopback because LogIn set localAddress to IPAddress.Loopback.
        Assert.Equal("127.0.0.1", request.msgID.IP.ToString())
        Dim status As String = String.Join("|", winClient.lvwStatusDisp.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        Assert.Contains("srv!", status)
        ' A user the server announces is added to the still empty online list.
        Assert.Equal("carl", onlineBeforeStop.Single().name)
    End Sub

    <Fact>
    Public Sub AWrongPasswordLeavesTheClientDisconnected()
        Dim request As InstantMessage = Nothing
        ' With ResultType.Invalid the session still ends, so LogIn must return True.
        Assert.True(LogIn(ResultType.Invalid, request))
        Dim status As String = String.Join("|", winClient.lvwStatusDisp.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        ' The client is told (a status line) and is not logged in.
        Assert.NotEqual(String.Empty, status)
        Assert.DoesNotContain("srv!", status)
        Assert.Equal(0, winClient.lvwOnlineList.Items.Count)
    End Sub

End Class
