Imports System.Resources

' Start-up: the form resources and the dialogs Main walks through.
Public Class StartUpTests

    ''' <summary>
    ''' Each listed form must have an icon under "$this.Icon". ResourceManager(t) finds a form's
    ''' resources by the type's namespace and name, so a form whose resource file no longer matches
    ''' its class fails here rather than at start-up.
    ''' </summary>
    <Fact>
    Public Sub EveryFormFindsItsResources()
        Dim forms() As Type = {GetType(frmAbout), GetType(frmAccessList), GetType(frmAppLogin), GetType(frmConnectionList), _
            GetType(frmFlash), GetType(frmLocalServerSetup), GetType(frmMessageDisplay), GetType(frmMessenger), _
            GetType(frmMsgWin), GetType(frmRegistration), GetType(frmRunMode), GetType(frmSelectServerList), _
            GetType(frmSetAppPass), GetType(frmSetClientIP), GetType(frmSetDispLimit), GetType(frmSetSvrPass)}
        For Each t As Type In forms
            Assert.IsType(Of Icon)(New ResourceManager(t).GetObject("$this.Icon"))
        Next
        ' The About logo must keep its 60 by 60 size.
        Assert.Equal(New Size(60, 60), CType(New ResourceManager(GetType(frmAbout)).GetObject("pbxLogo.Image"), Image).Size)
        ' These four forms each carry the same status LED picture, which must be 15 by 6.
        For Each t As Type In {GetType(frmConnectionList), GetType(frmLocalServerSetup), GetType(frmMessenger), GetType(frmSetClientIP)}
            Assert.Equal(New Size(15, 6), CType(New ResourceManager(t).GetObject("picStatusLED.Image"), Image).Size)
        Next
        Using flash As New frmFlash()
            ' Each button image list must hold three images. The widest list must also match the
            ' 114 by 20 size its name gives.
            For Each list As ImageList In {flash.btn52x20, flash.btn58x20, flash.btn68x20, flash.btn75x20, flash.btn114x20}
                Assert.Equal(3, list.Images.Count)
            Next
            Assert.Equal(New Size(114, 20), flash.btn114x20.Images(0).Size)
            Assert.True(flash.imgLED.Images.Count > 2)
        End Using
    End Sub

    ''' <summary>
    ''' The first click, with a confirmation that does not match, must leave DialogResult at None so
    ''' the dialog stays open, and must fill the error label. The second click, with a match, closes
    ''' with OK and stores the password and hint in the shared appPass and passHint.
    ''' </summary>
    <Fact>
    Public Sub SetAppPassRefusesAMismatchAndKeepsAMatch()
        Using f As New frmSetAppPass()
            f.Show()
            f.tbxAppPass.Text = "one"
            f.tbxConfirm.Text = "two"
            f.btnOK.PerformClick()
            Assert.Equal(DialogResult.None, f.DialogResult)
            Assert.NotEqual(String.Empty, f.labError.Text)
            f.tbxConfirm.Text = "one"
            f.tbxPassHint.Text = "a hint"
            f.btnOK.PerformClick()
            Assert.Equal(DialogResult.OK, f.DialogResult)
            Assert.Equal("one", appPass)
            Assert.Equal("a hint", passHint)
        End Using
    End Sub

    ''' <summary>
    ''' The first form accepts the right password after one wrong try. The second form, given three
    ''' wrong tries, disables its OK button and leaves passValid False.
    ''' </summary>
    <Fact>
    Public Sub AppLoginRefusesAWrongPasswordThreeTimesAndTakesTheRightOne()
        appPass = "right"
        Using f As New frmAppLogin()
            ' appLoginCount is shared, so it is reset for each form; otherwise tries made on an
            ' earlier form would count against this one.
            appLoginCount = 0
            f.Show()
            f.tbxAppPass.Text = "wrong"
            f.btnOK.PerformClick()
            Assert.False(passValid)
            Assert.Equal(DialogResult.None, f.DialogResult)
            f.tbxAppPass.Text = "right"
            f.btnOK.PerformClick()
            Assert.True(passValid)
            Assert.Equal(DialogResult.OK, f.DialogResult)
        End Using
        Using f As New frmAppLogin()
            appLoginCount = 0
            f.Show()
            f.tbxAppPass.Text = "wrong"
            For i As Integer = 1 To 3
                f.btnOK.PerformClick()
            Next
            Assert.False(f.btnOK.Enabled)
            Assert.False(passValid)
        End Using
    End Sub

    <Fact>
    Public Sub LocalServerSetupRefusesABadPortAndTakesAGoodEntry()
        Using f As New frmLocalServerSetup()
            f.Show()
            f.tbxServerName.Text = "srv"
            ' The server must listen on one of this machine's own addresses.
            hostName = Dns.GetHostName()
            ' This needs the first resolved address to be IPv4, so that splitting on dots gives
            ' the four parts the IP boxes take.
            Dim octets() As String = Dns.Resolve(hostName).AddressList(0).ToString().Split("."c)
            f.tbxIP1.Text = octets(0) : f.tbxIP2.Text = octets(1) : f.tbxIP3.Text = octets(2) : f.tbxIP4.Text = octets(3)
            ' With the same name and address, port 80 is refused and port 5000 is taken, so the
            ' only thing that decides the outcome is the port.
            f.tbxServerPort.Text = "80"
            f.btnOK.PerformClick()
            Assert.Equal(DialogResult.None, f.DialogResult)
            f.tbxServerPort.Text = "5000"
            f.btnOK.PerformClick()
            Assert.Equal(DialogResult.OK, f.DialogResult)
        End Using
    End Sub

End Class
