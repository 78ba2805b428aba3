' Handles keyboard and mouse events for the form's controls, keeps the message input box's undo
' history in step with editing, animates the status LED and routes menu clicks. For the input box,
' KeyDown records which editing key was pressed and KeyPress marks whether a typed character
' arrived. TextChanged then reads those shared fields to decide whether the new text snapshot
' extends the previous undo entry or starts a new one, and it clears them afterwards. KeyUp and
' the mouse handlers copy the box's selection into the current undo entry unless that entry's
' selLock is set, and a press that leaves a non-empty selection backs it up for the next
' TextChanged. Right-button presses on the other controls set giObjectID to a per-control code
' before calling PopupMenu, and each menu item passes a fixed code to PopupMenuOps.
Option Strict Off
Option Explicit On 
Partial Friend Class frmMessenger
	Inherits System.Windows.Forms.Form

    'New blink status LED

    Private Sub rtbMsgInput_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtbMsgInput.TextChanged
        Try
            ' isBusy stays set for the whole body, so a TextChanged raised while this one is still
            ' running, for example by code it calls, is skipped rather than recorded.
            If Not isBusy Then
                isBusy = True
                Dim cmpEntry As New UndoEntry
                ' No snapshot is taken while either flag is set; with only gbMsgInputUndoRedoOps
                ' set, the handler changes nothing at all.
                If gbMsgInputUndoRedoOps Or clearAfterSend Then
                    If clearAfterSend Then
                        ' clearAfterSend is used up by the first change that sees it, so only one
                        ' clearing of the box is handled this way.
                        clearAfterSend = False
                        ' lastMsgUndoEntry is raised only when the undo position is at the last
                        ' slot of the list (currentIndex = length - 1) at the moment the box is
                        ' cleared.
                        If msgInputUndoList.currentIndex = msgInputUndoList.length - 1 Then
                            lastMsgUndoEntry = True
                        End If
                        ' Forcing a new entry and clearing the key history makes the first
                        ' keystroke of the next message start its own undo entry, instead of
                        ' extending the one from before the send.
                        If Not gbMsgInputNewUndoEntry Then
                            gbMsgInputNewUndoEntry = True
                        End If
                        gbMsgInputIsKeyTyped = False
                        giMsgInputCurrentKey = 0
                        giMsgInputPreviousKey = 0
                    End If
                Else
                    ' This is a snapshot of the box after the change; which selection goes with it
                    ' depends on giTextBlockID just below.
                    cmpEntry.textStr = rtbMsgInput.Text
                    ''Start Hack''
                    If giTextBlockID = 1100 Then
                        ' giTextBlockID 1100 is set by the input box's mouse handlers when they
                        ' found a non-empty selection. The entry then gets the backed-up start
                        ' with zero length; for example, a backup of start 4 and length 6 is
                        ' stored as selStart 4, selLength 0. The flag is cleared right after, so
                        ' it applies to one change only.
                        cmpEntry.selStart = giBackupSelStart
                        cmpEntry.selLength = 0
                    Else
                        cmpEntry.selStart = rtbMsgInput.SelectionStart
                        cmpEntry.selLength = rtbMsgInput.SelectionLength
                    End If
                    ''End Hack''
                    giTextBlockID = 0
                    ' This is the typed path: giMsgInputCurrentKey holds what KeyDown recorded for
                    ' this keystroke, which is 8 (Backspace), 9 (Tab), 13 (Enter), 32 (Space), 46
                    ' (Delete) or 0 for other keys.
                    If gbMsgInputIsKeyTyped Then
                        If gbMsgInputNewUndoEntry Then
                            ' A Backspace that follows a Backspace overwrites the entry at
                            ' currentIndex - 1 instead of adding one, so a run of them becomes one
                            ' undo step. At index 0 there is no earlier slot, so the snapshot and
                            ' entry 0 go to CopyEntry instead.
                            If giMsgInputCurrentKey = 8 And giMsgInputPreviousKey = 8 Then
                                If msgInputUndoList.currentIndex > 0 Then
                                    If msgInputUndoList.UpdateUndoList(cmpEntry, msgInputUndoList.currentIndex - 1) Then
                                    End If
                                Else
                                    Call msgInputUndoList.CopyEntry(msgInputUndoList.entry(0), cmpEntry)
                                End If
                            ElseIf giMsgInputCurrentKey = 9 And giMsgInputPreviousKey = 9 Then
                                If msgInputUndoList.currentIndex > 0 Then
                                    If msgInputUndoList.UpdateUndoList(cmpEntry, msgInputUndoList.currentIndex - 1) Then
                                    End If
                                Else
                                    Call msgInputUndoList.CopyEntry(msgInputUndoList.entry(0), cmpEntry)
                                End If
                            ElseIf giMsgInputCurrentKey = 46 And giMsgInputPreviousKey = 46 Then
                                If msgInputUndoList.currentIndex > 0 Then
                                    If msgInputUndoList.UpdateUndoList(cmpEntry, msgInputUndoList.currentIndex - 1) Then
                                    End If
                                Else
                                    Call msgInputUndoList.CopyEntry(msgInputUndoList.entry(0), cmpEntry)
                                End If
                            ElseIf giMsgInputCurrentKey = 13 And giMsgInputPreviousKey = 13 Then
                                If msgInputUndoList.currentIndex > 0 Then
                                    If msgInputUndoList.UpdateUndoList(cmpEntry, msgInputUndoList.currentIndex - 1) Then
                                    End If
                                Else
                                    Call msgInputUndoList.CopyEntry(msgInputUndoList.entry(0), cmpEntry)
                                End If
                            Else
                                ' Any other key while a new entry is due goes to UpdateUndoList at
                                ' currentIndex. The flag is cleared only when that call returns
                                ' True, so a failed update leaves the next change to try again.
                                If msgInputUndoList.UpdateUndoList(cmpEntry, msgInputUndoList.currentIndex) Then
                                    gbMsgInputNewUndoEntry = False
                                End If
                            End If
                        Else
                            ' This branch continues a run: the snapshot replaces the entry before
                            ' currentIndex. For example, typing "a" goes through the branch above
                            ' at currentIndex and clears the flag, then "b" and a Space both
                            ' overwrite at currentIndex - 1, giving one step for "ab ".
                            If msgInputUndoList.currentIndex > 0 Then
                                If msgInputUndoList.UpdateUndoList(cmpEntry, msgInputUndoList.currentIndex - 1) Then
                                End If
                            Else
                                Call msgInputUndoList.CopyEntry(msgInputUndoList.entry(0), cmpEntry)
                            End If
                        End If
                        ' After recording, only Backspace, Tab, Delete and Enter force a new
                        ' entry. The first Backspace after typing has therefore already been
                        ' folded into the typing entry above, and further Backspaces coalesce
                        ' through the repeated-key branch.
                        If Not gbMsgInputNewUndoEntry Then
                            If giMsgInputCurrentKey = 8 Then
                                gbMsgInputNewUndoEntry = True
                            ElseIf giMsgInputCurrentKey = 9 Then
                                gbMsgInputNewUndoEntry = True
                            ElseIf giMsgInputCurrentKey = 46 Then
                                gbMsgInputNewUndoEntry = True
                            ElseIf giMsgInputCurrentKey = 13 Then
                                gbMsgInputNewUndoEntry = True
                            End If
                        End If
                        ' The key moves into giMsgInputPreviousKey for the next repeat comparison,
                        ' and the per-change fields are cleared so a later untyped change is not
                        ' taken for a keystroke.
                        giMsgInputPreviousKey = giMsgInputCurrentKey
                        giMsgInputCurrentKey = 0
                        gbMsgInputIsKeyTyped = False
                    Else
                        ' Untyped changes always go to UpdateUndoList at currentIndex. They also
                        ' force the next change into a new entry with no key history.
                        If msgInputUndoList.UpdateUndoList(cmpEntry, msgInputUndoList.currentIndex) Then
                        End If
                        If Not gbMsgInputNewUndoEntry Then
                            gbMsgInputNewUndoEntry = True
                        End If
                        gbMsgInputIsKeyTyped = False
                        giMsgInputCurrentKey = 0
                        giMsgInputPreviousKey = 0
                    End If
                End If
                isBusy = False
            End If
        Catch e_rtbMsgInput_TextChanged As Exception
            ' Resetting isBusy on failure keeps one exception from stopping undo recording for
            ' every later change.
            isBusy = False
        End Try
    End Sub


    ''' <summary>
    ''' KeyDown runs before KeyPress and TextChanged for the same keystroke and sets the key code
    ''' and typed flag that they read. For most editing keys it also clears selLock on the current
    ''' undo entry, so KeyUp and the mouse handlers resume copying the selection into it.
    ''' </summary>
    Private Sub rtbMsgInput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rtbMsgInput.KeyDown
        Try
            ' Any key cancels a selection backup from the mouse handlers, so only a change that
            ' follows a mouse selection with no key in between uses the backed-up start.
            giTextBlockID = 0
            giMsgInputCurrentKey = 0
            Select Case e.KeyCode
                Case Keys.Back
                    giMsgInputCurrentKey = e.KeyCode
                    If Not gbMsgInputIsKeyTyped Then
                        gbMsgInputIsKeyTyped = True
                    End If
                    If msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock Then
                        msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock = False
                    Else
                        Exit Sub
                    End If
                Case Keys.Tab
                    giMsgInputCurrentKey = e.KeyCode
                    If Not gbMsgInputIsKeyTyped Then
                        gbMsgInputIsKeyTyped = True
                    End If
                    If msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock Then
                        msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock = False
                    Else
                        Exit Sub
                    End If
                Case Keys.Enter
                    ' Shift+Enter sends instead of inserting a line: Handled is set, SendMessage
                    ' runs and the key is not recorded. The typed flag is then cleared in KeyUp.
                    If e.Shift Then
                        e.Handled = True
                        Call SendMessage()
                        Exit Sub
                    End If
                    giMsgInputCurrentKey = e.KeyCode
                    If Not gbMsgInputIsKeyTyped Then
                        gbMsgInputIsKeyTyped = True
                    End If
                    If msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock Then
                        msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock = False
                    End If
                ' Modifier, lock, paging, Home, End, Escape, PrintScreen and Insert keys leave all
                ' undo state untouched; Keys.Next is PageDown and Keys.Menu is Alt.
                Case Keys.ShiftKey
                    Exit Sub
                Case Keys.ControlKey
                    Exit Sub
                Case Keys.Menu
                    Exit Sub
                Case Keys.Pause
                    Exit Sub
                Case Keys.CapsLock
                    Exit Sub
                Case Keys.Escape
                    Exit Sub
                Case Keys.Space
                    giMsgInputCurrentKey = e.KeyCode
                    If Not gbMsgInputIsKeyTyped Then
                        gbMsgInputIsKeyTyped = True
                    End If
                    If msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock Then
                        msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock = False
                    Else
                        Exit Sub
                    End If
                Case Keys.PageUp
                    Exit Sub
                Case Keys.Next
                    Exit Sub
                Case Keys.End
                    Exit Sub
                Case Keys.Home
                    Exit Sub
                Case Keys.Left
                    ' SelectionLength is an Integer used as a condition, so any non-zero selection
                    ' is collapsed before the control moves the caret. The arrow also ends the
                    ' current typing run by forcing a new undo entry.
                    If rtbMsgInput.SelectionLength Then rtbMsgInput.SelectionLength = 0
                    If Not gbMsgInputNewUndoEntry Then
                        gbMsgInputNewUndoEntry = True
                    End If
                    If msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock Then
                        msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock = False
                    Else
                        Exit Sub
                    End If
                Case Keys.Up
                    If rtbMsgInput.SelectionLength Then rtbMsgInput.SelectionLength = 0
                    If Not gbMsgInputNewUndoEntry Then
                        gbMsgInputNewUndoEntry = True
                    End If
                    If msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock Then
                        msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock = False
                    Else
                        Exit Sub
                    End If
                Case Keys.Right
                    If rtbMsgInput.SelectionLength Then rtbMsgInput.SelectionLength = 0
                    If Not gbMsgInputNewUndoEntry Then
                        gbMsgInputNewUndoEntry = True
                    End If
                    If msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock Then
                        msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock = False
                    Else
                        Exit Sub
                    End If
                Case Keys.Down
                    If rtbMsgInput.SelectionLength Then rtbMsgInput.SelectionLength = 0
                    If Not gbMsgInputNewUndoEntry Then
                        gbMsgInputNewUndoEntry = True
                    End If
                    If msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock Then
                        msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock = False
                    Else
                        Exit Sub
                    End If
                Case Keys.PrintScreen
                    Exit Sub
                Case Keys.Insert
                    Exit Sub
                Case Keys.Delete
                    ' Delete is recorded as key 46 for the repeated-key coalescing in TextChanged;
                    ' unlike Backspace, it leaves selLock as it is.
                    giMsgInputCurrentKey = e.KeyCode
                    If Not gbMsgInputIsKeyTyped Then
                        gbMsgInputIsKeyTyped = True
                    Else
                        Exit Sub
                    End If
                Case Else
                    ' Any other key, such as a letter, digit or Ctrl shortcut, only clears
                    ' selLock. giMsgInputCurrentKey stays 0, so TextChanged treats the change as
                    ' plain typing.
                    If msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock Then
                        msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock = False
                    End If
            End Select
        Catch e_rtbMsgInput_KeyDown As Exception
        End Try
    End Sub

    Private Sub rtbMsgInput_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtbMsgInput.KeyPress
        Try
            If Not gbMsgInputIsKeyTyped Then
                gbMsgInputIsKeyTyped = True
            End If
            ' The typed flag set above survives only for codes 8, 9, 10, 13 and 32 to 126. Any
            ' other Asc value, such as control code 22 from Ctrl+V, clears it, so the TextChanged
            ' that follows takes the untyped path.
            Select Case Asc(e.KeyChar)
                Case 8 'Backspace
                Case 9 'Tab
                Case 10 'LineFeed - Ingore Char
                Case 13 'Enter
                Case 32 'Space
                Case 33
                Case 34
                Case 35
                Case 36
                Case 37
                Case 38
                Case 39
                Case 40
                Case 41
                Case 42
                Case 43
                Case 44
                Case 45
                Case 46
                Case 47
                Case 48
                Case 49
                Case 50
                Case 51
                Case 52
                Case 53
                Case 54
                Case 55
                Case 56
                Case 57
                Case 58
                Case 59
                Case 60
                Case 61
                Case 62
                Case 63
                Case 64
                Case 65
                Case 66
                Case 67
                Case 68
                Case 69
                Case 70
                Case 71
                Case 72
                Case 73
                Case 74
                Case 75
                Case 76
                Case 77
                Case 78
                Case 79
                Case 80
                Case 81
                Case 82
                Case 83
                Case 84
                Case 85
                Case 86
                Case 87
                Case 88
                Case 89
                Case 90
                Case 91
                Case 92
                Case 93
                Case 94
                Case 95
                Case 96
                Case 97
                Case 98
                Case 99
                Case 100
                Case 101
                Case 102
                Case 103
                Case 104
                Case 105
                Case 106
                Case 107
                Case 108
                Case 109
                Case 110
                Case 111
                Case 112
                Case 113
                Case 114
                Case 115
                Case 116
                Case 117
                Case 118
                Case 119
                Case 120
                Case 121
                Case 122
                Case 123
                Case 124
                Case 125
                Case 126
                Case Else
                    gbMsgInputIsKeyTyped = False
            End Select
        Catch e_rtbMsgInput_KeyPress As Exception
        End Try
    End Sub

    ''' <summary>
    ''' KeyUp runs after the keystroke has been applied and copies the box's selection into the
    ''' current undo entry unless that entry is locked, so the entry holds where the caret ended up.
    ''' </summary>
    Private Sub rtbMsgInput_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rtbMsgInput.KeyUp
        Try
            ' For Shift+Enter, only the typed flag is cleared here, since KeyPress may have set it
            ' during the send. This stops it leaking into the next TextChanged.
            If e.Shift And e.KeyCode = Keys.Enter Then
                If gbMsgInputIsKeyTyped Then
                    gbMsgInputIsKeyTyped = False
                End If
            Else
                If Not msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock Then
                    Dim rtbTextBoxSelStart, rtbTextBoxSelLength As Integer
                    rtbTextBoxSelStart = rtbMsgInput.SelectionStart
                    rtbTextBoxSelLength = rtbMsgInput.SelectionLength
                    If msgInputUndoList.entry(msgInputUndoList.currentIndex).selStart <> rtbTextBoxSelStart Then
                        msgInputUndoList.entry(msgInputUndoList.currentIndex).selStart = rtbTextBoxSelStart
                    End If
                    If msgInputUndoList.entry(msgInputUndoList.currentIndex).selLength <> rtbTextBoxSelLength Then
                        msgInputUndoList.entry(msgInputUndoList.currentIndex).selLength = rtbTextBoxSelLength
                    End If
                End If
            End If
        Catch e_rtbMsgInput_KeyUp As Exception
        End Try
    End Sub

    Private Sub rtbMsgInput_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtbMsgInput.MouseDown
        Dim tempLength, tempPosition As Integer
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    ' The caret position at press time is kept in giCursorPos for MouseUp to
                    ' compare with. The key history is cleared so that a key pressed before the
                    ' click does not count as a repeat after it.
                    giCursorPos = rtbMsgInput.SelectionStart
                    giMsgInputCurrentKey = 0
                    giMsgInputPreviousKey = 0
                    ' Only the length is copied here, whether or not the entry is locked; the
                    ' start is copied on MouseUp.
                    If msgInputUndoList.entry(msgInputUndoList.currentIndex).selLength <> rtbMsgInput.SelectionLength Then
                        msgInputUndoList.entry(msgInputUndoList.currentIndex).selLength = rtbMsgInput.SelectionLength
                    End If
                Case MouseButtons.Right
                    Call rtbMsgInput.Focus()
                    ' 1100 identifies the input box to PopupMenu, and the same number in
                    ' giTextBlockID marks a selection backup taken from this box.
                    giObjectID = 1100
                    Call PopupMenu(giObjectID)
                    tempPosition = rtbMsgInput.SelectionStart
                    tempLength = rtbMsgInput.SelectionLength
                    ' A non-empty selection, read after PopupMenu returns, is backed up and
                    ' flagged so that the next TextChanged stores its start with zero length; an
                    ' empty selection clears the backup and the flag.
                    If tempLength > 0 Then
                        giBackupSelStart = tempPosition
                        giBackupSelLength = tempLength
                        giTextBlockID = 1100
                    Else
                        giBackupSelStart = 0
                        giBackupSelLength = 0
                        giTextBlockID = 0
                    End If
                    If Not msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock Then
                        If msgInputUndoList.entry(msgInputUndoList.currentIndex).selStart <> tempPosition Then
                            msgInputUndoList.entry(msgInputUndoList.currentIndex).selStart = tempPosition
                        End If
                        If msgInputUndoList.entry(msgInputUndoList.currentIndex).selLength <> tempLength Then
                            msgInputUndoList.entry(msgInputUndoList.currentIndex).selLength = tempLength
                        End If
                    End If
                Case MouseButtons.Middle
            End Select
        Catch e_rtbMsgInput_MouseDown As Exception
        End Try
    End Sub

    Private Sub rtbMsgInput_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtbMsgInput.MouseUp
        Dim tempLength, tempPosition As Integer
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    tempPosition = rtbMsgInput.SelectionStart
                    tempLength = rtbMsgInput.SelectionLength
                    ' This is the same backup as on a right-button press, taken from the selection
                    ' left by a left-button click or drag.
                    If tempLength > 0 Then
                        giBackupSelStart = tempPosition
                        giBackupSelLength = tempLength
                        giTextBlockID = 1100
                    Else
                        giBackupSelStart = 0
                        giBackupSelLength = 0
                        giTextBlockID = 0
                    End If
                    If Not msgInputUndoList.entry(msgInputUndoList.currentIndex).selLock Then
                        If msgInputUndoList.entry(msgInputUndoList.currentIndex).selStart <> tempPosition Then
                            msgInputUndoList.entry(msgInputUndoList.currentIndex).selStart = tempPosition
                        End If
                        If msgInputUndoList.entry(msgInputUndoList.currentIndex).selLength <> tempLength Then
                            msgInputUndoList.entry(msgInputUndoList.currentIndex).selLength = tempLength
                        End If
                    End If
                    ' A click that moved the caret since MouseDown ends the typing run. For
                    ' example, giCursorPos 5 and a new start of 12 force a new undo entry and
                    ' clear the key history, while a start still at 5 leaves them as they were.
                    If Not giCursorPos = tempPosition Then
                        If Not gbMsgInputNewUndoEntry Then
                            gbMsgInputNewUndoEntry = True
                        End If
                        gbMsgInputIsKeyTyped = False
                        giMsgInputCurrentKey = 0
                        giMsgInputPreviousKey = 0
                    End If
                Case MouseButtons.Right
                Case MouseButtons.Middle
            End Select
        Catch e_rtbMsgInput_MouseUp As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Only the right button does anything here: it sets code 1200 and opens the popup menu.
    ''' </summary>
    Private Sub rtbMsgDisp_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtbMsgDisp.MouseDown
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    Exit Sub
                Case MouseButtons.Right
                    giObjectID = 1200
                    ' The same pattern follows for the other controls, each with its own code:
                    ' status list 1300, chat list 1500, online list 1600, host label 1700 and
                    ' server label 1400.
                    Call PopupMenu(giObjectID)
                Case MouseButtons.Middle
                    Exit Sub
            End Select
        Catch e_rtbMsgDisp_MouseDown As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Every button returns at once, so releasing the mouse over the display box has no effect; the
    ''' MouseUp handlers below that only exit behave the same way.
    ''' </summary>
    Private Sub rtbMsgDisp_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtbMsgDisp.MouseUp
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    Exit Sub
                Case MouseButtons.Right
                    Exit Sub
                Case MouseButtons.Middle
                    Exit Sub
            End Select
        Catch e_rtbMsgDisp_MouseUp As Exception
        End Try
    End Sub


    Private Sub lvwStatusDisp_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwStatusDisp.MouseDown
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    Exit Sub
                Case MouseButtons.Right
                    ' The status list opens the popup menu under code 1300.
                    giObjectID = 1300
                    Call PopupMenu(giObjectID)
                Case MouseButtons.Middle
                    Exit Sub
            End Select
        Catch e_lvwStatusDisp_MouseDown As Exception
        End Try
    End Sub

    Private Sub lvwStatusDisp_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwStatusDisp.MouseUp
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    Exit Sub
                Case MouseButtons.Right
                    Exit Sub
                Case MouseButtons.Middle
                    Exit Sub
            End Select
        Catch e_lvwStatusDisp_MouseUp As Exception
        End Try
    End Sub


    Private Sub lvwChatList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwChatList.MouseDown
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    Exit Sub
                Case MouseButtons.Right
                    ' The chat list opens the popup menu under code 1500.
                    giObjectID = 1500
                    Call PopupMenu(giObjectID)
                Case MouseButtons.Middle
                    Exit Sub
            End Select
        Catch e_lvwChatList_MouseDown As Exception
        End Try
    End Sub

    Private Sub lvwChatList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwChatList.MouseUp
        Try
            Select Case e.Button
                Case MouseButtons.Left
                Case MouseButtons.Right
                Case MouseButtons.Middle
            End Select
            ' Whichever button was released, focus returns to the input box, but only when the box
            ' is both visible and enabled.
            If rtbMsgInput.Visible And rtbMsgInput.Enabled Then
                Call rtbMsgInput.Focus()
            End If
        Catch e_lvwChatList_MouseUp As Exception
        End Try
    End Sub


    Private Sub lvwOnlineList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwOnlineList.MouseDown
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    Exit Sub
                Case MouseButtons.Right
                    ' The online list opens the popup menu under code 1600.
                    giObjectID = 1600
                    Call PopupMenu(giObjectID)
                Case MouseButtons.Middle
                    Exit Sub
            End Select
        Catch e_lvwOnlineList_MouseDown As Exception
        End Try
    End Sub

    Private Sub lvwOnlineList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwOnlineList.MouseUp
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    Exit Sub
                Case MouseButtons.Right
                    Exit Sub
                Case MouseButtons.Middle
                    Exit Sub
            End Select
        Catch e_lvwOnlineList_MouseUp As Exception
        End Try
    End Sub


    Private Sub labHostID_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles labHostID.MouseDown
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    Exit Sub
                Case MouseButtons.Right
                    ' The host label opens the popup menu under code 1700.
                    giObjectID = 1700
                    Call PopupMenu(giObjectID)
                Case MouseButtons.Middle
                    Exit Sub
            End Select
        Catch e_labHostID_MouseDown As Exception
        End Try
    End Sub

    Private Sub labHostID_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles labHostID.MouseUp
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    Exit Sub
                Case MouseButtons.Right
                    Exit Sub
                Case MouseButtons.Middle
                    Exit Sub
            End Select
        Catch e_labHostID_MouseUp As Exception
        End Try
    End Sub

    Private Sub labServerInfo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles labServerInfo.MouseDown
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    Exit Sub
                Case MouseButtons.Right
                    ' The server label opens the popup menu under code 1400.
                    giObjectID = 1400
                    Call PopupMenu(giObjectID)
                Case MouseButtons.Middle
                    Exit Sub
            End Select
        Catch e_labServerInfo_MouseDown As Exception
        End Try
    End Sub

    Private Sub labServerInfo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles labServerInfo.MouseUp
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    Exit Sub
                Case MouseButtons.Right
                    Exit Sub
                Case MouseButtons.Middle
                    Exit Sub
            End Select
        Catch e_labServerInfo_MouseUp As Exception
        End Try
    End Sub


    ''' <summary>
    ''' The LED image bounces through indices 1 to Count - 1 and back, and index 0 is never shown by
    ''' this timer. Failures in a tick are swallowed, so the timer keeps running.
    ''' </summary>
    Private Sub tmrStatusLED_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrStatusLED.Tick
        ' These values are Static, so the frame index and direction survive between ticks; the
        ' first tick moves from 1 to 2.
        Static intTimes As Integer = 1
        Static status As Boolean = True
        Try
            If status Then
                ' With 4 images, the shown indices run 2, 3, then one tick that only flips
                ' direction, then 2, 1, another flip-only tick, then 2 again. With 2 or fewer
                ' images, intTimes stays 1, each tick just flips status, and no image is ever
                ' assigned.
                If intTimes < (imgLED.Images.Count - 1) Then
                    intTimes += 1
                    picStatusLED.Image = imgLED.Images.Item(intTimes)

                Else
                    status = False
                End If
            Else
                If intTimes > 1 Then
                    intTimes -= 1
                    picStatusLED.Image = imgLED.Images.Item(intTimes)

                Else
                    status = True
                End If
            End If
        Catch e_tmrStatusLED_tick As Exception

        End Try
    End Sub

    Private Sub mniEditUndo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniEditUndo.Click
        ' The menu items differ only in the code they pass to PopupMenuOps: Edit items use 1 to 7,
        ' list items 11 to 17, list message items 21 to 23 and main display items 91 to 96.
        Call PopupMenuOps(1)
    End Sub

    Private Sub mniEditRedo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniEditRedo.Click
        Call PopupMenuOps(2)
    End Sub

    Private Sub mniEditCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniEditCut.Click
        Call PopupMenuOps(3)
    End Sub

    Private Sub mniEditCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniEditCopy.Click
        Call PopupMenuOps(4)
    End Sub

    Private Sub mniEditPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniEditPaste.Click
        Call PopupMenuOps(5)
    End Sub

    Private Sub mniEditDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniEditDelete.Click
        Call PopupMenuOps(6)
    End Sub

    Private Sub mniEditSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniEditSelectAll.Click
        Call PopupMenuOps(7)
    End Sub

    Private Sub mniListClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniListClear.Click
        ' Clear passes 17, the last code of the list range, even though it is declared first among
        ' the list items.
        Call PopupMenuOps(17)
    End Sub

    Private Sub mniListAddToAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniListAddToAccept.Click
        Call PopupMenuOps(11)
    End Sub

    Private Sub mniListAddToRefuse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniListAddToRefuse.Click
        Call PopupMenuOps(12)
    End Sub

    Private Sub mniListCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniListCopy.Click
        Call PopupMenuOps(13)
    End Sub

    Private Sub mniListSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniListSaveAs.Click
        Call PopupMenuOps(14)
    End Sub

    Private Sub mniListRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniListRemove.Click
        Call PopupMenuOps(15)
    End Sub

    Private Sub mniListRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniListRefresh.Click
        Call PopupMenuOps(16)
    End Sub

    Private Sub mniListSendMsg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniListSendMsg.Click
        ' The list message actions (send, read, clear) use codes 21 to 23.
        Call PopupMenuOps(21)
    End Sub

    Private Sub mniListReadMsg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniListReadMsg.Click
        Call PopupMenuOps(22)
    End Sub

    Private Sub mniListClearMsg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniListClearMsg.Click
        Call PopupMenuOps(23)
    End Sub


    Private Sub mniMainCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniMainCopy.Click
        ' The main display box's menu items use codes 91 to 96.
        Call PopupMenuOps(91)
    End Sub

    Private Sub mniMainClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniMainClear.Click
        Call PopupMenuOps(92)
    End Sub

    Private Sub mniMainSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniMainSaveAs.Click
        Call PopupMenuOps(93)
    End Sub

    Private Sub mniMainSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniMainSelectAll.Click
        Call PopupMenuOps(94)
    End Sub

    Private Sub mniMainSetMsgLimit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniMainSetMsgLimit.Click
        Call PopupMenuOps(95)
    End Sub

    Private Sub mniMainSetStatLimit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniMainSetStatLimit.Click
        Call PopupMenuOps(96)
    End Sub

    Private Sub btnServerListSetup_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnServerListSetup.MouseDown
        ' Any mouse button pressed on the server list setup button swaps its background to image 0
        ' of btn52x20.
        Me.btnServerListSetup.BackgroundImage = Me.btn52x20.Images.Item(0)

    End Sub
End Class
