Imports System.Reflection

' The access list (.apl) and server list (.rsl) files, and the access-list rules.
Public Class ListFileTests

    ''' <summary>
    ''' Finds a private instance field by name, such as mTempList or miTempIndex in
    ''' frmSelectServerList, which the tests set and read directly. The result is Nothing when no
    ''' such field exists.
    ''' </summary>
    Private Shared Function Field(target As Object, name As String) As FieldInfo
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    ''' <summary>
    ''' Builds one access-list entry: frIP to toIP is the address range, host is the host name, and
    ''' opt picks which of the two AccessListCheckOK compares.
    ''' </summary>
    Friend Shared Function Entry(frIP As String, toIP As String, host As String, opt As EntryMode) As clsAccessList
        Dim e As New clsAccessList()
        e.frIP = frIP : e.toIP = toIP : e.hostName = host : e.entryOpt = opt
        Return e
    End Function

    ' Answers the next file dialog with a file name. Under Mono the dialog is a form of its own,
    ' whose only editable combo box takes the name.
    Private Shared Sub AnswerFileDialog(file As String)
        ' The timer ticks on the UI thread while the modal file dialog runs its own message loop.
        ' That lets it fill in the dialog that PerformClick opens and waits on.
        Dim answer As New Timer()
        answer.Interval = 200
        AddHandler answer.Tick, Sub(sender, e)
                                    For Each form As Form In Application.OpenForms
                                        ' Takes the first combo box whose text can be typed into.
                                        ' Forms that have none are passed over.
                                        Dim name As ComboBox = form.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                                        If form.Visible AndAlso name IsNot Nothing Then
                                            ' The timer is stopped before answering, so a later
                                            ' tick can't answer this dialog or another one a
                                            ' second time.
                                            answer.Stop()
                                            name.Text = file
                                            ' AcceptButton is the dialog's confirming button.
                                            ' Clicking it closes the dialog with the typed name.
                                            form.AcceptButton.PerformClick()
                                            Exit For
                                        End If
                                    Next
                                End Sub
        answer.Start()
    End Sub

    ''' <summary>
    ''' Saves one accept entry and one refuse entry through Save As, then opens the same file. Both
    ''' the list views and accessPrefs must show the saved entries and their modes again, and
    ''' appPass must still be "pw" after the open.
    ''' </summary>
    <Fact>
    Public Sub AnAccessListSavedToAnAplFileOpensAsItWasSaved()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".apl")
        homeSite = "site" : appPass = "pw" : passHint = "hint"
        accessPrefs = New clsAccessPrefs()
        accessPrefs.acceptListEnable = True
        accessPrefs.acceptList = {Entry("10.0.0.1", "10.0.0.9", "good", EntryMode.UseEitherIPOrHostName)}
        accessPrefs.refuseList = {Entry("10.0.1.1", "10.0.1.1", "bad", EntryMode.UseBothIPAndhostName)}
        Using f As New frmAccessList()
            AnswerFileDialog(file)
            f.mnuFilSaveAs.PerformClick()
            ' accessPrefs is replaced before the file is opened, so every value checked afterwards
            ' came from the file.
            accessPrefs = New clsAccessPrefs()
            AnswerFileDialog(file)
            f.mnuFilOpen.PerformClick()
            ' The rule column shows each entry's mode, as the form's own lists name it.
            Assert.Equal("Use Either IP Or Host Name", f.lvwAcceptList.Items(0).SubItems(3).Text)
            Assert.Equal("Use Both IP And Host Name", f.lvwRefuseList.Items(0).SubItems(3).Text)
        End Using
        Assert.True(accessPrefs.acceptListEnable)
        Assert.False(accessPrefs.refuseListEnable)
        Assert.Equal("good", accessPrefs.acceptList(0).hostName)
        Assert.Equal("10.0.0.9", accessPrefs.acceptList(0).toIP)
        ' Modes come back as numbers: 2 for UseEitherIPOrHostName and 3 for UseBothIPAndhostName.
        Assert.Equal(2, accessPrefs.acceptList(0).entryOpt)
        Assert.Equal("10.0.1.1", accessPrefs.refuseList(0).frIP)
        Assert.Equal("bad", accessPrefs.refuseList(0).hostName)
        Assert.Equal(3, accessPrefs.refuseList(0).entryOpt)
        Assert.Equal("pw", appPass)
        IO.File.Delete(file)
    End Sub

    ''' <summary>
    ''' The server list and its chosen index live in the form's private fields, reached through
    ''' Field. After Save As they are cleared to Nothing and -1. After Open, the list box count,
    ''' index 1 and every field of the second server must therefore come from the file.
    ''' </summary>
    <Fact>
    Public Sub AServerListSavedToAnRslFileOpensAsItWasSaved()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".rsl")
        homeSite = "site" : appPass = "pw" : passHint = "hint"
        Using f As New frmSelectServerList()
            Field(f, "mTempList").SetValue(f, New ServerID() { _
                New ServerID("north", "me", "p1", "n", IPAddress.Parse("10.0.0.5"), 6000), _
                New ServerID("south", "you", "p2", "s", IPAddress.Parse("10.0.0.6"), 6001)})
            Field(f, "miTempIndex").SetValue(f, 1)
            AnswerFileDialog(file)
            f.mnuFilSaveAs.PerformClick()
            Field(f, "mTempList").SetValue(f, Nothing)
            Field(f, "miTempIndex").SetValue(f, -1)
            AnswerFileDialog(file)
            f.mnuFilOpen.PerformClick()
            Assert.Equal(2, f.lbxServerList.Items.Count)
            Dim list() As ServerID = Field(f, "mTempList").GetValue(f)
            Assert.Equal(1, Field(f, "miTempIndex").GetValue(f))
            Assert.Equal(2, list.Length)
            Assert.Equal("south", list(1).name)
            Assert.Equal("you", list(1).loginName)
            Assert.Equal("p2", list(1).pass)
            Assert.Equal("s", list(1).hostName)
            Assert.Equal("10.0.0.6", list(1).IP.ToString())
            Assert.Equal(6001, list(1).port)
        End Using
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub AKeyTypedWithSeveralEntriesSelectedReachesEachOfThem()
        accessPrefs = New clsAccessPrefs()
        accessPrefs.refuseList = {Entry("10.0.1.1", "10.0.1.1", "a", EntryMode.UseIPOnly), _
                                  Entry("10.0.2.1", "10.0.2.1", "b", EntryMode.UseIPOnly)}
        Using f As New frmAccessList()
            f.Show()
            f.lvwRefuseList.Items(0).Selected = True
            f.lvwRefuseList.Items(1).Selected = True
            f.tbxRefuseToIP1.Text = "10" : f.tbxRefuseToIP2.Text = "1" : f.tbxRefuseToIP3.Text = "3" : f.tbxRefuseToIP4.Text = "1"
            f.tbxRefuseToIP2.SelectionStart = 1
            ' The handler is private, so it is called by reflection with the second text box as
            ' sender.
            GetType(frmAccessList).GetMethod("tbxRefuseToIP2_KeyPress", BindingFlags.NonPublic Or BindingFlags.Instance) _
                .Invoke(f, New Object() {f.tbxRefuseToIP2, New KeyPressEventArgs("2"c)})
            For i As Integer = 0 To 1
                Assert.Equal("10.12.3.1", accessPrefs.refuseList(i).toIP)
                Assert.Equal("10.12.3.1", f.lvwRefuseList.Items(i).SubItems(1).Text)
            Next
            ' Only the to-address is shared by the edit: the first entry keeps its own
            ' from-address.
            Assert.Equal("10.0.1.1", f.lvwRefuseList.Items(0).SubItems(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub AccessListCheckOKAppliesEachEntryMode()
        Dim prefs As New Preferences()
        ' With neither list enabled, every host is let in.
        Assert.True(AccessListCheckOK(prefs, "any", "10.1.1.1"))
        prefs.accessPrefs.acceptListEnable = True
        prefs.accessPrefs.acceptList = {Entry("10.1.1.1", "10.1.1.1", String.Empty, EntryMode.UseIPOnly)}
        Assert.True(AccessListCheckOK(prefs, "any", "10.1.1.1"))
        Assert.False(AccessListCheckOK(prefs, "any", "10.1.1.2"))
        prefs.accessPrefs.acceptList = {Entry("10.1.1.1", "10.1.1.9", String.Empty, EntryMode.UseIPOnly)}
        Assert.True(AccessListCheckOK(prefs, "any", "10.1.1.5"))
        Assert.False(AccessListCheckOK(prefs, "any", "10.1.2.5"))
        prefs.accessPrefs.acceptList = {Entry("10.0.200.0", "10.1.10.0", String.Empty, EntryMode.UseIPOnly)}
        Assert.True(AccessListCheckOK(prefs, "any", "10.1.5.7"))
        Assert.False(AccessListCheckOK(prefs, "any", "10.0.5.7"))
        ' The entry's PC1 takes the host pc1, so host names match without regard to case.
        prefs.accessPrefs.acceptList = {Entry(String.Empty, String.Empty, "PC1", EntryMode.UseHostNameOnly)}
        Assert.True(AccessListCheckOK(prefs, "pc1", "10.1.1.5"))
        Assert.False(AccessListCheckOK(prefs, "pc2", "10.1.1.5"))
        ' Either mode: a matching IP alone, or a matching host name alone, is enough.
        prefs.accessPrefs.acceptList = {Entry("10.1.1.1", "10.1.1.1", "pc1", EntryMode.UseEitherIPOrHostName)}
        Assert.True(AccessListCheckOK(prefs, "pc9", "10.1.1.1"))
        Assert.True(AccessListCheckOK(prefs, "pc1", "10.9.9.9"))
        Assert.False(AccessListCheckOK(prefs, "pc9", "10.9.9.9"))
        ' Both mode: the IP and the host name must match together.
        prefs.accessPrefs.acceptList = {Entry("10.1.1.1", "10.1.1.1", "pc1", EntryMode.UseBothIPAndhostName)}
        Assert.True(AccessListCheckOK(prefs, "pc1", "10.1.1.1"))
        Assert.False(AccessListCheckOK(prefs, "pc9", "10.1.1.1"))
        Assert.False(AccessListCheckOK(prefs, "pc1", "10.9.9.9"))
        ' A refused host is turned away even when the accept list takes it.
        prefs.accessPrefs.acceptListEnable = False
        prefs.accessPrefs.refuseListEnable = True
        prefs.accessPrefs.refuseList = {Entry("10.1.1.1", "10.1.1.1", "pc1", EntryMode.UseEitherIPOrHostName)}
        ' pc1 is refused by its name alone, because the refuse entry's mode takes either the IP or
        ' the host name.
        Assert.False(AccessListCheckOK(prefs, "pc1", "10.2.2.2"))
        Assert.True(AccessListCheckOK(prefs, "pc2", "10.2.2.2"))
    End Sub

End Class
