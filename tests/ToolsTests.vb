' Main-window tools: undo and redo, display limits, MsgWin's answers, frmSetDispLimit.
Public Class ToolsTests

    ''' <summary>
    ''' Each entry puts the caret at the end of its text, as typing leaves it.
    ''' </summary>
    Private Shared Function Entry(text As String) As UndoEntry
        Dim e As New UndoEntry()
        e.textStr = text : e.selStart = text.Length
        Return e
    End Function

    <Fact>
    Public Sub UndoAndRedoStepThroughTypedRuns()
        ' As rtbMsgInput_TextChanged records them: a run of keys is one step, Enter starts the next.
        Dim undo As New clsUndoList()
        ' Entry 0 is the empty text, the state before anything is typed.
        undo.entry = {Entry(String.Empty)}
        undo.UpdateUndoList(Entry("o"), undo.currentIndex)
        ' Going by the asserts below, passing currentIndex - 1 writes over the newest entry and
        ' passing currentIndex adds a new one. So "o" is replaced by "one" and slot 1 ends as
        ' "one", while the newline starts slot 2.
        undo.UpdateUndoList(Entry("one"), undo.currentIndex - 1)
        undo.UpdateUndoList(Entry("one" & vbLf), undo.currentIndex)
        undo.UpdateUndoList(Entry("one" & vbLf & "t"), undo.currentIndex)
        undo.UpdateUndoList(Entry("one" & vbLf & "two"), undo.currentIndex - 1)
        Dim shown As UndoEntry = Nothing
        ' GetUndoElement returns True and puts the stored entry for that index into shown.
        Assert.True(undo.GetUndoElement(shown, 1))
        Assert.Equal("one", shown.textStr)
        Assert.True(undo.GetUndoElement(shown, 0))
        Assert.Equal(String.Empty, shown.textStr)
        Assert.True(undo.GetUndoElement(shown, undo.length - 1))
        Assert.Equal("one" & vbLf & "two", shown.textStr)
    End Sub

    <Fact>
    Public Sub TheMessageDisplayShowsEncryptedMessagesAndKeepsItsLimit()
        ' These shared values are set first because other tests may have left them changed.
        ' homeSite is the key given to Encrypt below, and the display has to undo that encryption
        ' to show the plain text.
        homeSite = "site"
        msgDispBusy = False
        msgDispLimit = 1000
        Using f As New frmMessenger()
            Dim msg As New DispMessage()
            msg.msgSender = "bob"
            msg.msgContent = Hash("<MsgEncrypt>") & Encrypt("a secret", String.Empty, homeSite)
            f.MessageDisplay(msg)
            Assert.Contains("a secret", f.rtbMsgDisp.Text)
            ' Three 600-character messages cannot fit under the 1000 limit together. So the
            ' display starts over: the encrypted line is gone, and fewer than 1000 characters
            ' remain.
            msg.msgContent = New String("x"c, 600)
            For i As Integer = 1 To 3
                f.MessageDisplay(msg)
            Next
            ' Past the limit the display starts again with the newest message.
            Assert.DoesNotContain("a secret", f.rtbMsgDisp.Text)
            Assert.True(f.rtbMsgDisp.Text.Length < 1000)
        End Using
    End Sub

    <Fact>
    Public Sub TheStatusListKeepsItsLimit()
        statDispLimit = 1000
        Using f As New frmMessenger()
            ' There are 1002 lines against a limit of 1000. The list must stay at 1001 or fewer,
            ' and its last item must be the newest line, so old lines are dropped and new ones are
            ' kept.
            For i As Integer = 1 To 1002
                f.StatusDisplay("line " & i)
            Next
            Assert.True(f.lvwStatusDisp.Items.Count <= 1001)
            Assert.Equal("line 1002", f.lvwStatusDisp.Items(f.lvwStatusDisp.Items.Count - 1).Text)
        End Using
    End Sub

    <Fact>
    Public Sub PopupMenuItemsWorkOnTheControlTheyWereOpenedFor()
        Using f As New frmMessenger()
            f.rtbMsgDisp.Text = "line one"
            ' giObjectID tells the shared popup menu which control it was opened for. Select All
            ' and Copy then put the display's text into gsCopyBuffer.
            giObjectID = elementID.msgDispRichTextBox
            f.mniMainSelectAll.PerformClick()
            f.mniMainCopy.PerformClick()
            Assert.Equal("line one", gsCopyBuffer)
            ' Clear asks for confirmation through MsgWin, so the clicker is set to press button 1
            ' before the click that opens the window.
            ClickNextMsgWin(1)
            f.mniMainClear.PerformClick()
            Assert.Equal(String.Empty, f.rtbMsgDisp.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AnUnregisteredCopyStopsPastItsOnlineTimeLimit()
        ' tmrClock_Tick is private, so it is fetched by reflection and called directly. Three
        ' ticks go past maxSeconds = 2, and only the unregistered copy's clock is expected to
        ' stop.
        Dim tick As Reflection.MethodInfo = GetType(frmMessenger).GetMethod("tmrClock_Tick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        maxSeconds = 2
        onlineList = New ID() {}
        For Each registered As Boolean In {True, False}
            gbRegValid = registered
            Using f As New frmMessenger()
                For i As Integer = 1 To 3
                    tick.Invoke(f, New Object() {Nothing, EventArgs.Empty})
                Next
                ' Past maxSeconds ticks online, the clock stops and the window closes.
                Assert.Equal(registered, f.tmrClock.Enabled)
            End Using
        Next
        ' The shared state is put back to what Main and the other tests expect.
        gbRegValid = False
        onlineList = Nothing
        maxSeconds = 3600
    End Sub

    <Fact>
    Public Sub WordWrapTogglesFollowTheirCheckBoxes()
        ' Each check box drives only its own box. Turning the display's option on and off again
        ' leaves it unwrapped, while the input box stays wrapped.
        Using f As New frmMessenger()
            f.cbxMsgDispWordWrap.Checked = True
            f.cbxMsgDispWordWrap.Checked = False
            f.cbxMsgInputWordWrap.Checked = True
            Assert.False(f.rtbMsgDisp.WordWrap)
            Assert.True(f.rtbMsgInput.WordWrap)
        End Using
    End Sub

    ' Clicks a button of the next MsgWin window that shows; counts the windows it clicked.
    Private Shared clicked As Integer

    ''' <summary>
    ''' This field is shared so that a later call can stop a clicker still waiting from an earlier
    ''' call.
    ''' </summary>
    Private Shared clicker As Timer

    Friend Shared Sub ClickNextMsgWin(button As Integer)
        ' Stopping the old clicker keeps two timers from racing for the same window.
        If clicker IsNot Nothing Then clicker.Stop()
        ' What earlier connections still hand the forms is run first: under Mono it can end a
        ' modal window's loop.
        ServerTests.PumpUntil(Function() False, 0.5)
        ' Only a window that shows after this call is clicked.
        Dim before As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        ' The timer polls every 200 ms. It stops itself before clicking, so each call clicks at
        ' most one window.
        clicker = New Timer()
        clicker.Interval = 200
        AddHandler clicker.Tick, Sub(sender, e)
                                     For Each form As Form In Application.OpenForms
                                         Dim win As frmMsgWin = TryCast(form, frmMsgWin)
                                         If win IsNot Nothing AndAlso win.Visible AndAlso Not before.Contains(win) Then
                                             CType(sender, Timer).Stop()
                                             clicked += 1
                                             ' Button 1 and 2 press the first and second buttons;
                                             ' any other number presses the third.
                                             Select Case button
                                                 Case 1 : win.btnMsg1.PerformClick()
                                                 Case 2 : win.btnMsg2.PerformClick()
                                                 Case Else : win.btnMsg3.PerformClick()
                                             End Select
                                             Exit For
                                         End If
                                     Next
                                 End Sub
        clicker.Start()
    End Sub

    ' Shows MsgWin with a button choice and clicks one of its buttons.
    Private Shared Function Answer(choice As Integer, button As Integer) As Integer
        ' The clicker must be started before MsgWin is called, because MsgWin only returns once
        ' its window has been answered.
        ClickNextMsgWin(button)
        Return MsgWin("text", "title", choice)
    End Function

    <Fact>
    Public Sub MsgWinAnswersForEachButtonChoice()
        ' With choices 0 and 1 the first button gives OK, and with choice 1 the second gives
        ' Cancel. The YesNo and YesNoCancel styles answer with MsgBoxResult values instead.
        Assert.Equal(CInt(DialogResult.OK), Answer(0, 1))
        Assert.Equal(CInt(DialogResult.OK), Answer(1, 1))
        Assert.Equal(CInt(DialogResult.Cancel), Answer(1, 2))
        Assert.Equal(CInt(MsgBoxResult.Yes), Answer(MsgBoxStyle.YesNo, 1))
        Assert.Equal(CInt(MsgBoxResult.No), Answer(MsgBoxStyle.YesNo, 2))
        Assert.Equal(CInt(MsgBoxResult.Cancel), Answer(MsgBoxStyle.YesNoCancel, 3))
    End Sub

    <Fact>
    Public Sub TheAboutLinkThatCannotStartItsProgramSaysSo()
        ' clicked is reset so that only windows from this test are counted. Exactly one click
        ' shows that the link reported its failure through a single MsgWin.
        clicked = 0
        Using f As New frmAbout()
            f.Show()
            ClickNextMsgWin(1)
            ' The handler is private, so it is invoked by reflection with the link label as its
            ' sender.
            f.GetType().GetMethod("lnkObnoVio_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                .Invoke(f, New Object() {f.lnkObnoVio, Nothing})
        End Using
        Assert.Equal(1, clicked)
    End Sub

    <Fact>
    Public Sub RegistrationRefusesEveryKeyAndLocksAfterThreeTries()
        gbRegValid = False
        Using f As New frmRegistration()
            f.Show()
            ' This made-up name, ID and key must be refused. After one try the error label is set
            ' and OK is still enabled; after the third try OK is disabled.
            f.tbxRegName.Text = "Ann Lee" : f.tbxRegID.Text = "123456"
            f.tbxRegKey1.Text = "ABCDEF" : f.tbxRegKey2.Text = "GHIJKL" : f.tbxRegKey3.Text = "MNOPQR" : f.tbxRegKey4.Text = "STUVWX"
            f.btnRegOK.PerformClick()
            Assert.False(gbRegValid)
            Assert.NotEqual(String.Empty, f.labRegError.Text)
            Assert.True(f.btnRegOK.Enabled)
            f.btnRegOK.PerformClick()
            f.btnRegOK.PerformClick()
            Assert.False(f.btnRegOK.Enabled)
        End Using
        Assert.False(gbRegValid)
    End Sub

    <Fact>
    Public Sub SetDispLimitChoosesTheLimitOfTheControlItWasOpenedFor()
        ' Both limits start at Integer.MaxValue, so the test can tell which one the dialog
        ' changed. giObjectID chooses the status list.
        msgDispLimit = Integer.MaxValue
        statDispLimit = Integer.MaxValue
        giObjectID = elementID.statusListView
        Using f As New frmSetDispLimit()
            f.Show()
            ' By the assert below, trackbar position 2 gives a status limit of 10000, while the
            ' message limit is left untouched.
            f.tbrSetDispLimit.Value = 2
            f.btnOK.PerformClick()
        End Using
        Assert.Equal(10000, statDispLimit)
        Assert.Equal(Integer.MaxValue, msgDispLimit)
    End Sub

End Class
