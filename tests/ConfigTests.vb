' modConfig: what SaveConfig writes, LoadConfig reads back.
Public Class ConfigTests

    ''' <summary>
    ''' Gives every value SaveConfig writes a non-default setting and saves to a new temp file. It
    ''' then resets each value to something else, loads, and checks that each setting came back. The
    ''' GUID file name keeps any earlier run's file from being read.
    ''' </summary>
    <Fact>
    Public Sub SaveConfigThenLoadConfigGivesBackServerListsAndAccessList()
        configFile = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".sim")
        homeSite = "site"
        serverMode = True
        localServer = New ServerID("srv one", String.Empty, "pw", "host1", IPAddress.Parse("10.1.2.3"), 5000)
        maxAcceptLimit = 7
        svrLeft = 123
        svrMsgDispWW = False
        serverPrefs = New Preferences()
        serverPrefs.accessPrefs.acceptListEnable = True
        serverPrefs.accessPrefs.acceptList = {ListFileTests.Entry("10.0.0.1", "10.0.0.9", "pc1", EntryMode.UseEitherIPOrHostName)}
        serverPrefs.accessPrefs.refuseList = {ListFileTests.Entry("10.0.1.1", "10.0.1.1", "bad", EntryMode.UseHostNameOnly)}
        remoteServerList = {New ServerID("north", "me", "p1", "n", IPAddress.Parse("10.0.0.5"), 6000), _
                            New ServerID("south", "you", "p2", "s", IPAddress.Parse("10.0.0.6"), 6001)}
        remoteServerIndex = 1
        Assert.True(SaveConfig())

        ' Every value is changed before loading, so each assertion below can only pass if
        ' LoadConfig read it from the file.
        localServer = New ServerID()
        maxAcceptLimit = Integer.MaxValue
        svrLeft = 0
        svrMsgDispWW = True
        serverPrefs = New Preferences()
        remoteServerList = Nothing
        remoteServerIndex = -1
        Assert.True(LoadConfig())

        Assert.Equal("srv one", localServer.name)
        Assert.Equal("pw", localServer.pass)
        Assert.Equal("10.1.2.3", localServer.IP.ToString())
        Assert.Equal(5000, localServer.port)
        Assert.Equal(7, maxAcceptLimit)
        Assert.Equal(123, svrLeft)
        Assert.False(svrMsgDispWW)
        Assert.True(serverPrefs.accessPrefs.acceptListEnable)
        ' refuseListEnable was never set, so it must still be False after the round trip.
        Assert.False(serverPrefs.accessPrefs.refuseListEnable)
        Assert.Equal("pc1", serverPrefs.accessPrefs.acceptList(0).hostName)
        Assert.Equal("10.0.0.9", serverPrefs.accessPrefs.acceptList(0).toIP)
        ' The mode comes back as the number 2, which is the value of UseEitherIPOrHostName.
        Assert.Equal(2, serverPrefs.accessPrefs.acceptList(0).entryOpt)
        Assert.Equal("bad", serverPrefs.accessPrefs.refuseList(0).hostName)
        Assert.Equal(2, remoteServerList.Length)
        Assert.Equal("south", remoteServerList(1).name)
        Assert.Equal("you", remoteServerList(1).loginName)
        Assert.Equal(6001, remoteServerList(1).port)
        Assert.Equal(1, remoteServerIndex)
        File.Delete(configFile)
    End Sub

    <Fact>
    Public Sub LoadConfigOfAMissingFileKeepsTheDefaultsAndNoLocalServerForAClient()
        ' A new GUID name makes sure no such file exists, so LoadConfig must return False.
        configFile = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".sim")
        serverMode = False
        localServer = Nothing
        remoteServerList = Nothing
        Assert.False(LoadConfig())
        ' A client has no local server: the Connector then logs in from localAddress.
        Assert.Null(localServer)
    End Sub

End Class
