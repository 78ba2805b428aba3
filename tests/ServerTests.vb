Imports System.Net.Sockets
Imports System.Threading

' Server mode: logins through ConnectionClient, the access lists they pass.
Public Class ServerTests

    ' Lets the form's thread run what the connection threads hand it, until done() or 10 s.
    Friend Shared Sub PumpUntil(done As Func(Of Boolean), Optional seconds As Double = 10)
        Dim limit As Date = Now.AddSeconds(seconds)
        Do Until done() OrElse Now > limit
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    Friend Shared Function NewID(name As String, host As String, ip As String) As ID
        Dim id As New ID()
        id.name = name : id.hostName = host : id.IP = IPAddress.Parse(ip)
        id.connectToIP = IPAddress.Loopback
        Return id
    End Function

    Private Shared client As TcpClient

    ' Starts a server window (not shown) and answers one login with the given password.
    Private Shared Function LoginResult(pwd As String, Optional clientHost As String = "pc1") As InstantMessage
        serverMode = True
        appExit = False
        maxSeconds = 3600   ' as Main sets it, so the trial clock leaves the window open
        winServer = New frmMessenger()
        Dim handle As IntPtr = winServer.Handle
        localServer = New ServerID("srv", String.Empty, "pw", "srvhost", IPAddress.Loopback, 0)
        clientListIndex = 0
        clientConnection = New ConnectionClient(0) {}
        onlineList = Nothing

        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        client = New TcpClient()
        client.Connect(IPAddress.Loopback, CType(listener.LocalEndpoint, IPEndPoint).Port)
        clientConnection(0) = New ConnectionClient(listener.AcceptSocket())
        listener.Stop()

        Dim answer As InstantMessage = SendLogin(client, "bob", clientHost, pwd, 10)
        Assert.NotNull(answer)
        Return answer
    End Function

    ' Reads one string the server sends, letting the form run meanwhile; Nothing when none comes in time.
    Private Shared Function ReadAnswer(stream As NetworkStream, seconds As Double) As String
        Dim answer As String = Nothing
        Dim reader As New Thread(Sub()
                                     Try
                                         answer = New BinaryReader(stream).ReadString()
                                     Catch ex As Exception
                                     End Try
                                 End Sub)
        reader.Start()
        PumpUntil(Function() answer IsNot Nothing, seconds)
        Return answer
    End Function

    ' Sends a login request with pwd on socket; the server's answer, or Nothing when none comes in time.
    Private Shared Function SendLogin(socket As TcpClient, name As String, host As String, pwd As String, seconds As Double) As InstantMessage
        Dim request As New InstantMessage(NewID(name, host, "10.9.8.7"), MessageType.LoginRequest)
        request.msgLoginRequest.pwd = pwd
        Dim writer As New BinaryWriter(socket.GetStream())
        writer.Write(request.GetMsgStr())
        writer.Flush()
        Dim answer As String = ReadAnswer(socket.GetStream(), seconds)
        Return If(answer Is Nothing, Nothing, New InstantMessage(answer))
    End Function

    <Fact>
    Public Sub ALoginWithTheServerPasswordIsTakenAndListed()
        serverPrefs = New Preferences()
        Dim answer As InstantMessage = LoginResult("pw")
        Assert.Equal(ResultType.Accept, answer.msgLoginResponse.result)
        PumpUntil(Function() winServer.lvwOnlineList.Items.Count > 0)
        Assert.Equal("bob", winServer.lvwOnlineList.Items(0).Text)
        ' The client stops: the server takes it off its list.
        Dim writer As New BinaryWriter(client.GetStream())
        writer.Write(Hash("Client Stops") & ControlChars.NullChar)
        writer.Flush()
        PumpUntil(Function() winServer.lvwOnlineList.Items.Count = 0)
        Assert.Equal(0, winServer.lvwOnlineList.Items.Count)
        client.Close()
    End Sub

    ' The refused client is told, the server's status list says so, and its online list stays empty.
    Private Shared Sub AssertRefused(expected As ResultType, pwd As String, host As String)
        Assert.Equal(expected, LoginResult(pwd, host).msgLoginResponse.result)
        client.Close()
        PumpUntil(Function() winServer.lvwStatusDisp.Items.Count > 0)
        Assert.Equal(0, winServer.lvwOnlineList.Items.Count)
    End Sub

    <Fact>
    Public Sub AWrongPasswordOrARefusedHostIsTurnedAway()
        serverPrefs = New Preferences()
        AssertRefused(ResultType.Invalid, "nope", "pc1")
        serverPrefs.accessPrefs.refuseListEnable = True
        Dim refused As New clsAccessList()
        refused.hostName = "badpc" : refused.entryOpt = EntryMode.UseHostNameOnly
        serverPrefs.accessPrefs.refuseList = {refused}
        AssertRefused(ResultType.Reject, "pw", "badpc")
    End Sub

    <Fact>
    Public Sub TheConnectionListShowsAClientAndClosesItsConnection()
        serverPrefs = New Preferences()
        Assert.Equal(ResultType.Accept, LoginResult("pw").msgLoginResponse.result)
        PumpUntil(Function() winServer.lvwOnlineList.Items.Count > 0)
        ConListEdit()
        Dim row As ListViewItem = winConList.lvwConList.Items(0)
        Assert.Equal("bob", row.SubItems(1).Text)
        Assert.Equal("pc1", row.SubItems(2).Text)
        Assert.Equal("10.9.8.7", row.SubItems(3).Text)
        row.Selected = True
        winConList.btnCloseConnection.PerformClick()
        ' The client is sent the disconnect command; once it has gone, the server's lists drop it.
        Dim told As String = ReadAnswer(client.GetStream(), 10)
        Assert.Equal(Hash("Disconnect") & ControlChars.NullChar, told)
        client.Close()
        PumpUntil(Function() winServer.lvwOnlineList.Items.Count = 0)
        Assert.Equal(0, winServer.lvwOnlineList.Items.Count)
        If winConList IsNot Nothing Then winConList.Close()
    End Sub

    <Fact>
    Public Sub ChangingTheServerPasswordKeepsTheNewOne()
        localServer = New ServerID("srv", String.Empty, "old", "srvhost", IPAddress.Loopback, 0)
        Using f As New frmSetSvrPass()
            f.Show()
            f.tbxNewSvrPass.Text = "new"
            ToolsTests.ClickNextMsgWin(1)
            f.btnOK.PerformClick()
        End Using
        Assert.Equal("new", localServer.pass)
    End Sub

    ' Sends a login request from a new client of the listening server; Nothing when no answer comes.
    Private Shared Function TryLogin(port As Integer, name As String, ByRef socket As TcpClient) As InstantMessage
        socket = New TcpClient()
        socket.Connect(IPAddress.Loopback, port)
        Return SendLogin(socket, name, name & "pc", "pw", 3)
    End Function

    <Fact>
    Public Sub TheListenerTakesClientsUpToTheMaxClientsNumber()
        serverMode = True
        appExit = False
        serverPrefs = New Preferences()
        onlineList = Nothing
        clientConnection = Nothing
        maxAcceptLimit = 1
        maxSeconds = 3600   ' as Main sets it, so the trial clock leaves the window open
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        localServer = New ServerID("srv", String.Empty, "pw", "srvhost", IPAddress.Loopback, port)
        winServer = New frmMessenger()
        Dim handle As IntPtr = winServer.Handle
        winServer.args = New Object(0) {}
        Dim listen As New Thread(Sub() GetType(frmMessenger).GetMethod("Listener", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(winServer, Nothing))
        listen.Start()
        PumpUntil(Function() winServer.lvwStatusDisp.Items.Count > 0)

        Dim first, second As TcpClient
        Dim answer As InstantMessage = TryLogin(port, "ann", first)
        Assert.NotNull(answer)
        Assert.Equal(ResultType.Accept, answer.msgLoginResponse.result)
        Assert.Null(TryLogin(port, "ben", second))

        ' When the first client stops, its slot is free again, and the waiting client is taken.
        Dim writer As New BinaryWriter(first.GetStream())
        writer.Write(Hash("Client Stops") & ControlChars.NullChar)
        writer.Flush()
        Dim benTaken As Func(Of Boolean) = Function() onlineList IsNot Nothing AndAlso onlineList.Length = 1 AndAlso onlineList(0).name = "ben"
        PumpUntil(benTaken)
        Dim taken As Boolean = benTaken()

        appExit = True
        PumpUntil(Function() Not listen.IsAlive)
        Assert.False(listen.IsAlive)
        Assert.True(taken)
        ' The program is leaving (appExit), so its lists are not updated any more.
        PumpUntil(Function() False, 0.5)
        first.Close()
        second.Close()
    End Sub

End Class
