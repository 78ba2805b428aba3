' Keyboard and mouse handlers for the reply box, the sender list, the message display and the
' three image buttons. The reply-box handlers keep the reply undo history, and they share
' form-level state to do it. KeyDown records which editing key was pressed and sets the typed
' flag. KeyPress clears that flag for characters outside the listed set. TextChanged then
' snapshots the text and selection into replyUndoList, choosing the target slot from the key
' history and the new-entry flag. KeyUp and the mouse handlers copy the live selection onto the
' current entry unless its selLock is set, and right-clicks pass a numeric object code to
' PopupMenu.
Option Strict On
Option Explicit On 

Partial Friend Class frmMessageDisplay
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds an undo snapshot after every change to the reply text. Which slot it goes to depends
    ''' on gbReplyIsKeyTyped, gbReplyNewUndoEntry and the last two editing keys, all set by the
    ''' handlers below.
    ''' </summary>
    Private Sub rtbReply_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtbReply.TextChanged
        Try
            ' Re-entry guard: any TextChanged raised while this handler is still running returns
            ' at once. The flag is cleared both at the end and in Catch, so an exception cannot
            ' leave later changes ignored.
            If isBusy = True Then
                Exit Sub
            Else
                isBusy = True
            End If

            ' Created before the branch, but it is filled only in the final Else. The undo-redo
            ' and after-send branches never pass it on.
            Dim entry As New UndoEntry()

            ' While gbReplyUndoRedoOps is set, the change records nothing.
            If gbReplyUndoRedoOps = True Then
            ElseIf clearAfterSend = True Then
                ' The after-send flag is consumed once. The change it marks is not stored; instead
                ' it resets the key history and forces the next change to start a new entry.
                ' lastReplyUndoEntry is raised only if the current index is the list's last slot
                ' (length - 1).
                clearAfterSend = False
                If replyUndoList.currentIndex = replyUndoList.length - 1 Then
                    lastReplyUndoEntry = True
                End If
                If gbReplyNewUndoEntry = False Then
                    gbReplyNewUndoEntry = True
                End If
                gbReplyIsKeyTyped = False
                giReplyCurrentKey = 0
                giReplyPreviousKey = 0
            Else
                entry.textStr = rtbReply.Text
                ' Code 2100 means a mouse selection of non-zero length was backed up by
                ' rtbReply_MouseDown or MouseUp. The snapshot then records the backed-up start
                ' with zero length instead of the live selection.
                If giTextBlockID = 2100 Then
                    entry.selStart = giBackupSelStart
                    entry.selLength = 0
                Else
                    entry.selStart = rtbReply.SelectionStart
                    entry.selLength = rtbReply.SelectionLength
                End If
                ' Reset straight away, so the backup applies only to the first change after the
                ' selection. KeyDown also zeroes it, so a keyboard edit always takes the
                ' live-selection path.
                giTextBlockID = 0

                ' Typed path. Backspace, Tab, Delete or Enter pressed twice in a row, with a new
                ' entry pending, writes to the slot before the current one. Example: after a
                ' letter, giReplyPreviousKey is 0, so the first Backspace goes to the final ElseIf
                ' and writes at currentIndex. The block at the end then sets a new entry pending
                ' again and records Back as the previous key. The second Backspace matches the
                ' Back/Back pair and writes at currentIndex - 1.
                If gbReplyIsKeyTyped = True Then
                    If gbReplyNewUndoEntry = True Then
                        If giReplyCurrentKey = Keys.Back And giReplyPreviousKey = Keys.Back Then
                            ' At index 0 there is no earlier slot, so entry(0) and the snapshot
                            ' are passed to CopyEntry instead.
                            If replyUndoList.currentIndex > 0 Then
                                If replyUndoList.UpdateUndoList(entry, replyUndoList.currentIndex - 1) Then
                                End If
                            Else
                                replyUndoList.CopyEntry(replyUndoList.entry(0), entry)
                            End If

                        ElseIf giReplyCurrentKey = Keys.Tab And giReplyPreviousKey = Keys.Tab Then
                            If replyUndoList.currentIndex > 0 Then
                                If replyUndoList.UpdateUndoList(entry, replyUndoList.currentIndex - 1) Then
                                End If
                            Else
                                replyUndoList.CopyEntry(replyUndoList.entry(0), entry)
                            End If

                        ElseIf giReplyCurrentKey = Keys.Delete And giReplyPreviousKey = Keys.Delete Then
                            If replyUndoList.currentIndex > 0 Then
                                If replyUndoList.UpdateUndoList(entry, replyUndoList.currentIndex - 1) Then
                                End If
                            Else
                                replyUndoList.CopyEntry(replyUndoList.entry(0), entry)
                            End If

                        ElseIf giReplyCurrentKey = Keys.Enter And giReplyPreviousKey = Keys.Enter Then
                            If replyUndoList.currentIndex > 0 Then
                                If replyUndoList.UpdateUndoList(entry, replyUndoList.currentIndex - 1) Then
                                End If
                            Else
                                replyUndoList.CopyEntry(replyUndoList.entry(0), entry)
                            End If

                        ElseIf replyUndoList.UpdateUndoList(entry, replyUndoList.currentIndex) Then
                            gbReplyNewUndoEntry = False

                        End If

                    Else
                        ' Continuation of a run: with no new entry pending, the change goes to the
                        ' slot before the current index, or to entry(0) when the index is 0.
                        ' Example: typing "ab" writes "a" at currentIndex, then writes "b" at
                        ' currentIndex - 1.
                        If replyUndoList.currentIndex > 0 Then
                            If replyUndoList.UpdateUndoList(entry, replyUndoList.currentIndex - 1) Then
                            End If
                        Else
                            replyUndoList.CopyEntry(replyUndoList.entry(0), entry)
                        End If

                    End If

                    ' Backspace, Tab, Delete and Enter always leave a new entry pending. This is
                    ' what lets a repeat of the same key match the pair tests above.
                    If gbReplyNewUndoEntry = False Then
                        If giReplyCurrentKey = Keys.Back Then
                            gbReplyNewUndoEntry = True
                        ElseIf giReplyCurrentKey = Keys.Tab Then
                            gbReplyNewUndoEntry = True
                        ElseIf giReplyCurrentKey = Keys.Delete Then
                            gbReplyNewUndoEntry = True
                        ElseIf giReplyCurrentKey = Keys.Enter Then
                            gbReplyNewUndoEntry = True
                        End If
                    End If

                    ' Shift the key history along, and clear the current key and the typed flag so
                    ' the next change must be re-marked by KeyDown or KeyPress.
                    giReplyPreviousKey = giReplyCurrentKey
                    giReplyCurrentKey = 0
                    gbReplyIsKeyTyped = False

                Else
                    ' Untyped change (for example a popup-menu edit, or a character KeyPress
                    ' rejected): written at currentIndex. Afterwards a new entry is set pending
                    ' and the key history is cleared.
                    If replyUndoList.UpdateUndoList(entry, replyUndoList.currentIndex) Then
                    End If
                    If gbReplyNewUndoEntry = False Then
                        gbReplyNewUndoEntry = True
                    End If
                    gbReplyIsKeyTyped = False
                    giReplyCurrentKey = 0
                    giReplyPreviousKey = 0

                End If
            End If

            isBusy = False

        Catch ex As Exception
            isBusy = False

        End Try

    End Sub

    ''' <summary>
    ''' Classifies the pressed key for the undo logic. It also clears the current entry's selLock
    ''' for editing keys, arrow keys and unlisted keys, but not for the modifier, paging, Home/End,
    ''' Print Screen, Insert or Escape keys.
    ''' </summary>
    Private Sub rtbReply_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rtbReply.KeyDown
        Try
            ' Any key press cancels the mouse-selection backup, so the next TextChanged uses the
            ' live selection.
            giTextBlockID = 0
            ' Reset first, so keys that do not set it (letters, digits, arrows and the like) reach
            ' TextChanged as 0 and never form a repeated-key pair.
            giReplyCurrentKey = 0

            Select Case e.KeyCode
                Case Keys.Back
                    giReplyCurrentKey = e.KeyCode
                    If gbReplyIsKeyTyped = False Then
                        gbReplyIsKeyTyped = True
                    End If
                    If replyUndoList.entry(replyUndoList.currentIndex).selLock = True Then
                        replyUndoList.entry(replyUndoList.currentIndex).selLock = False
                    End If

                Case Keys.Tab
                    giReplyCurrentKey = e.KeyCode
                    If gbReplyIsKeyTyped = False Then
                        gbReplyIsKeyTyped = True
                    End If
                    If replyUndoList.entry(replyUndoList.currentIndex).selLock = True Then
                        replyUndoList.entry(replyUndoList.currentIndex).selLock = False
                    End If

                Case Keys.Enter
                    ' Shift+Enter sends the reply instead of inserting a line break. Handled is
                    ' set before ReplyMessage runs, and giReplyCurrentKey stays 0, so the undo
                    ' pairing never sees it as Enter. Focus then moves to btnClose, but only if
                    ' that button is enabled.
                    If e.Shift = True Then
                        e.Handled = True
                        ReplyMessage()
                        If btnClose.Enabled = True Then
                            btnClose.Focus()
                        End If
                    Else
                        giReplyCurrentKey = e.KeyCode
                        If gbReplyIsKeyTyped = False Then
                            gbReplyIsKeyTyped = True
                        End If
                        If replyUndoList.entry(replyUndoList.currentIndex).selLock = True Then
                            replyUndoList.entry(replyUndoList.currentIndex).selLock = False
                        End If
                    End If

                Case Keys.ShiftKey
                    ' Do nothing..

                Case Keys.ControlKey
                    ' Do nothing..

                Case Keys.Menu
                    ' Do nothing..

                Case Keys.Pause
                    ' Do nothing..

                Case Keys.CapsLock
                    ' Do nothing..

                Case Keys.Escape

                Case Keys.Space
                    giReplyCurrentKey = e.KeyCode
                    If gbReplyIsKeyTyped = False Then
                        gbReplyIsKeyTyped = True
                    End If
                    If replyUndoList.entry(replyUndoList.currentIndex).selLock = True Then
                        replyUndoList.entry(replyUndoList.currentIndex).selLock = False
                    End If

                Case Keys.PageUp
                    ' Do nothing..

                Case Keys.PageDown
                    ' Do nothing..

                Case Keys.End, Keys.Home
                    ' Do nothing..

                Case Keys.Left, Keys.Up, Keys.Right, Keys.Down
                    ' Arrow keys collapse any selection to the caret and force the next change to
                    ' open a new undo entry, so edits on either side of a caret move are not
                    ' merged.
                    If rtbReply.SelectionLength <> 0 Then
                        rtbReply.SelectionLength = 0
                    End If
                    If gbReplyNewUndoEntry = False Then
                        gbReplyNewUndoEntry = True
                    End If
                    If replyUndoList.entry(replyUndoList.currentIndex).selLock = True Then
                        replyUndoList.entry(replyUndoList.currentIndex).selLock = False
                    End If

                Case Keys.PrintScreen
                    ' Do nothing..

                Case Keys.Insert
                    'Do nothing..

                Case Keys.Delete
                    giReplyCurrentKey = e.KeyCode
                    If gbReplyIsKeyTyped = False Then
                        gbReplyIsKeyTyped = True
                    End If
                    If replyUndoList.entry(replyUndoList.currentIndex).selLock = True Then
                        replyUndoList.entry(replyUndoList.currentIndex).selLock = False
                    End If

                ' Letters, digits and other unlisted keys leave giReplyCurrentKey at 0. For them,
                ' KeyPress alone decides whether the change counts as typed.
                Case Else
                    If replyUndoList.entry(replyUndoList.currentIndex).selLock = True Then
                        replyUndoList.entry(replyUndoList.currentIndex).selLock = False
                    End If

            End Select

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Sets the typed flag for every character, then clears it in Case Else for codes outside the
    ''' listed set. Such a change then reaches TextChanged's untyped path.
    ''' </summary>
    Private Sub rtbReply_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtbReply.KeyPress

        Try
            If gbReplyIsKeyTyped = False Then
                gbReplyIsKeyTyped = True
            End If

            ' The Keys constants used here equal the matching character codes: Back is 8, Tab is
            ' 9, LineFeed is 10 and Enter is 13. Together with 32 to 126, these are the only codes
            ' that keep the flag set.
            Select Case Asc(e.KeyChar)
                Case Keys.Back
                    ' Backspace key.
                Case Keys.Tab
                    ' Tab key.
                Case Keys.LineFeed
                    ' Linefeed key.
                Case Keys.Enter
                    ' Enter key.
                Case 32
                    ' Space..
                Case 33
                    ' Exclamation point.
                Case 34
                    ' Quotation mark.
                Case 35
                    ' Number sign.
                Case 36
                    ' Dollar sign.
                Case 37
                    ' Percent sign.
                Case 38
                    ' Ampersand.
                Case 39
                    ' Apostrophe.
                Case 40
                    ' Opening parenthesis.
                Case 41
                    ' Closing parenthesis.
                Case 42
                    'Asterisk.
                Case 43
                    ' Plus sign.
                Case 44
                    ' Comma.
                Case 45
                    ' Hyphen or minus.
                Case 46
                    ' Period.
                Case 47
                    ' Forward slash.
                Case 48 To 57
                    ' Do nothing..
                Case 58
                    ' Colon.
                Case 59
                    ' Semicolon.
                Case 60
                    ' Less-than sign.
                Case 61
                    ' Equal sign.
                Case 62
                    ' Greater-than sign.
                Case 63
                    ' Question mark.
                Case 64
                    ' "at" symbol.
                Case 65 To 90
                    ' Do nothing..
                Case 91
                    ' Opening bracket.
                Case 92
                    ' Back slash.
                Case 93
                    ' Closing bracket.
                Case 94
                    ' Caret.
                Case 95
                    ' Underline.
                Case 96
                    ' Left quotation mark.
                Case 97 To 122
                    ' Do nothing..
                Case 123
                    ' Opening hinge.
                Case 124
                    ' Vertical pipe.
                Case 125
                    ' Closing hinge.
                Case 126
                    ' Tilde.
                Case Else
                    ' Example: a character whose Asc value is 127, or a control code such as 1,
                    ' lands here and is not treated as typed.
                    gbReplyIsKeyTyped = False
            End Select

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' After a key is released, the current undo entry's selection is brought in line with the box,
    ''' so undoing back to it restores the caret.
    ''' </summary>
    Private Sub rtbReply_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rtbReply.KeyUp
        Try
            'Shift + Enter..
            If (e.Shift = True And e.KeyCode = Keys.Enter) Then
                ' Shift+Enter was turned into a send in KeyDown. Clearing the typed flag here
                ' keeps it from carrying into the next text change.
                If gbReplyIsKeyTyped = True Then
                    gbReplyIsKeyTyped = False
                End If
            ElseIf replyUndoList.entry(replyUndoList.currentIndex).selLock = True Then

            Else
                Dim selectedTextLength As Integer
                Dim selectedTextStart As Integer

                ' Skipped while selLock is set. Otherwise start and length are copied separately,
                ' each only when it differs.
                selectedTextStart = rtbReply.SelectionStart
                selectedTextLength = rtbReply.SelectionLength

                If replyUndoList.entry(replyUndoList.currentIndex).selStart <> selectedTextStart Then
                    replyUndoList.entry(replyUndoList.currentIndex).selStart = selectedTextStart
                End If
                If replyUndoList.entry(replyUndoList.currentIndex).selLength <> selectedTextLength Then
                    replyUndoList.entry(replyUndoList.currentIndex).selLength = selectedTextLength
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Left press saves the caret start for the comparison in MouseUp. Right press opens the reply
    ''' box's popup menu and backs up any selection for TextChanged.
    ''' </summary>
    Private Sub rtbReply_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtbReply.MouseDown
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    ' MouseUp compares its own selection start with this value to tell a caret
                    ' move apart from a click in place.
                    giCursorPos = rtbReply.SelectionStart
                    giReplyCurrentKey = 0
                    giReplyPreviousKey = 0
                    ' Only the length is synced on a left press. The start is written on release
                    ' in MouseUp.
                    If replyUndoList.entry(replyUndoList.currentIndex).selLength <> rtbReply.SelectionLength Then
                        replyUndoList.entry(replyUndoList.currentIndex).selLength = rtbReply.SelectionLength
                    End If

                Case MouseButtons.Right
                    ' Focus is taken before the menu, and 2100 is the object code this handler
                    ' passes to PopupMenu. The same value in giTextBlockID marks the backup read
                    ' by rtbReply_TextChanged.
                    rtbReply.Focus()
                    giObjectID = 2100
                    PopupMenu(giObjectID)

                    Dim selectedTextStart As Integer = rtbReply.SelectionStart
                    Dim selectedTextLength As Integer = rtbReply.SelectionLength

                    ' A non-empty selection is backed up. Otherwise the backup and the block
                    ' marker are cleared, so a later change uses the live selection.
                    If selectedTextLength > 0 Then
                        giBackupSelStart = selectedTextStart
                        giBackupSelLength = selectedTextLength
                        giTextBlockID = 2100
                    Else
                        giBackupSelStart = 0
                        giBackupSelLength = 0
                        giTextBlockID = 0
                    End If

                    ' With selLock set, the backup above still happens, but the current entry's
                    ' selection is left alone.
                    If replyUndoList.entry(replyUndoList.currentIndex).selLock = True Then
                        Exit Sub
                    End If
                    If replyUndoList.entry(replyUndoList.currentIndex).selStart <> selectedTextStart Then
                        replyUndoList.entry(replyUndoList.currentIndex).selStart = selectedTextStart
                    End If
                    If replyUndoList.entry(replyUndoList.currentIndex).selLength <> selectedTextLength Then
                        replyUndoList.entry(replyUndoList.currentIndex).selLength = selectedTextLength
                    End If


            End Select

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' On left release, backs up the selection the same way as a right press. It then syncs it onto
    ''' the current entry unless selLock is set, and decides whether the click moved the caret.
    ''' </summary>
    Private Sub rtbReply_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtbReply.MouseUp
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    Dim selectedTextStart As Integer = rtbReply.SelectionStart
                    Dim selectedTextLength As Integer = rtbReply.SelectionLength


                    If selectedTextLength > 0 Then
                        giBackupSelStart = selectedTextStart
                        giBackupSelLength = selectedTextLength
                        giTextBlockID = 2100
                    Else
                        giBackupSelStart = 0
                        giBackupSelLength = 0
                        giTextBlockID = 0
                    End If

                    If replyUndoList.entry(replyUndoList.currentIndex).selLock = True Then
                    Else
                        If replyUndoList.entry(replyUndoList.currentIndex).selStart <> selectedTextStart Then
                            replyUndoList.entry(replyUndoList.currentIndex).selStart = selectedTextStart
                        End If
                        If replyUndoList.entry(replyUndoList.currentIndex).selLength <> selectedTextLength Then
                            replyUndoList.entry(replyUndoList.currentIndex).selLength = selectedTextLength
                        End If
                    End If

                    ' Example: press at 5 and release at 12 gives 5 <> 12, so the next change
                    ' opens a new undo entry and the key history is cleared. Pressing and
                    ' releasing at the same position exits without touching either.
                    If giCursorPos <> selectedTextStart Then
                        If gbReplyNewUndoEntry = False Then
                            gbReplyNewUndoEntry = True
                        End If
                        gbReplyIsKeyTyped = False
                        giReplyCurrentKey = 0
                        giReplyPreviousKey = 0

                    Else
                        Exit Sub

                    End If

                Case MouseButtons.Right
                    'Do nothing..

            End Select

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A right press on the sender list opens the popup menu with object code 2200. A left press
    ''' does nothing.
    ''' </summary>
    Private Sub lvwSenderList_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwSenderList.MouseDown
        Try
            Select Case e.Button
                Case MouseButtons.Left

                Case MouseButtons.Right
                    giObjectID = 2200
                    PopupMenu(giObjectID)

            End Select

        Catch ex As Exception
        End Try

    End Sub

    Private Sub lvwSenderList_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwSenderList.MouseUp
        Try
            Select Case e.Button
                Case MouseButtons.Left

                Case MouseButtons.Right

            End Select

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' A right press on the message display opens the popup menu with object code 2300. A left
    ''' press does nothing.
    ''' </summary>
    Private Sub rtbMsgDisp_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtbMsgDisp.MouseDown
        Try
            Select Case e.Button
                Case MouseButtons.Left

                Case MouseButtons.Right
                    giObjectID = 2300
                    PopupMenu(giObjectID)

            End Select

        Catch ex As Exception
        End Try

    End Sub

    Private Sub rtbMsgDisp_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtbMsgDisp.MouseUp
        Try
            Select Case e.Button
                Case MouseButtons.Left

                Case MouseButtons.Right

            End Select

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Each button's look is taken by index from its image list: 0 on press, 1 when the pointer
    ''' leaves, and 2 when it enters or is released. btnReply and btnClose use btn52x20.
    ''' </summary>
    Private Sub btnReply_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnReply.MouseDown
        btnReply.BackgroundImage = btn52x20.Images(0)

    End Sub

    Private Sub btnReply_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReply.MouseLeave
        btnReply.BackgroundImage = btn52x20.Images(1)

    End Sub

    Private Sub btnReply_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReply.MouseEnter
        btnReply.BackgroundImage = btn52x20.Images(2)


    End Sub

    Private Sub btnReply_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnReply.MouseUp
        btnReply.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnClose_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseDown
        btnClose.BackgroundImage = btn52x20.Images(0)

    End Sub

    Private Sub btnClose_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.MouseLeave
        btnClose.BackgroundImage = btn52x20.Images(1)

    End Sub

    Private Sub btnClose_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.MouseEnter
        btnClose.BackgroundImage = btn52x20.Images(2)

    End Sub

    ''' <summary>
    ''' Unlike the other buttons, btnClose sets no image on release.
    ''' </summary>
    Private Sub btnClose_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseUp
    End Sub

    ''' <summary>
    ''' btnSelectAll uses the same 0/1/2 index scheme, taken from btn58x20 instead of btn52x20.
    ''' </summary>
    Private Sub btnSelectAll_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSelectAll.MouseDown
        btnSelectAll.BackgroundImage = btn58x20.Images(0)

    End Sub

    Private Sub btnSelectAll_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.MouseLeave
        btnSelectAll.BackgroundImage = btn58x20.Images(1)

    End Sub

    Private Sub btnSelectAll_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.MouseEnter
        btnSelectAll.BackgroundImage = btn58x20.Images(2)

    End Sub

    Private Sub btnSelectAll_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSelectAll.MouseUp
        btnSelectAll.BackgroundImage = btn58x20.Images(2)

    End Sub

End Class
