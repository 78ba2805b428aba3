' Runs every context-menu command of the messenger form in one procedure, choosing first by the
' global giObjectID, which names the control the menu was opened on, and then by the numeric
' iOpMode of the chosen item. Text commands edit rtbMsgInput or rtbMsgDisp directly and pass text
' through the shared string gsCopyBuffer. The undo and redo steps walk msgInputUndoList and patch
' its current entry after each edit. List commands turn list view rows into comma-separated lines
' for copying or for saving through CreateFile, or they fill acceptOnlyList or lockOutList before
' calling AccessListEdit and AccessListUpdate. Online list commands take turns through the
' form-wide onlineListPopupBusy flag, and clearing that list can rebuild it from client
' connections and send OnlineListRequest messages over open connections.
Option Explicit On 

Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Net.Sockets
Imports System.Media.SoundPlayer
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports sim = Simple_Instant_Messenger
Imports smc = Simple_Instant_Messenger.modCommon

Partial Friend Class frmMessenger
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caller must set giObjectID to the control that raised the menu before calling, because
    ''' the target is read from that global and not passed in; iOpMode only picks the command for
    ''' that control. An iOpMode with no matching Case falls through and does nothing. Every
    ''' exception from a command is caught at the bottom, where most cases have an empty branch, so
    ''' a command that throws keeps whatever changes it had already made and shows no message.
    ''' </summary>
    Private Sub PopupMenuOps(ByVal iOpMode As Integer)
        ' GetUndoElement fills this entry during undo and redo. Its text and selection are applied
        ' to rtbMsgInput only when that call returns True, so a failed lookup leaves the box as it
        ' was, although the index has already moved.
        Dim tempUndoEntry As UndoEntry
        ' Spin counter for the busy-wait loops in the online list cases. It is a Long because the
        ' cap it is compared with, 10000000000, is larger than the Integer maximum of 2147483647.
        ' It starts at zero on every call, and each call runs at most one of those loops, because
        ' only one Case branch runs.
        Dim iOverflow As Long
        Dim decryptErr As String
        Try
            'condition 
            Select Case giObjectID
                ' Commands 1 to 7 act on the message input box. Each one ends by giving focus back
                ' to rtbMsgInput if it is enabled and visible, even when the command changed
                ' nothing.
                Case sim.elementID.msgInputRichTextBox
                    Select Case iOpMode
                        Case 1 'undo message input
                            ' The flag is set before the text and selection are restored and
                            ' cleared after. Any handler that runs synchronously while
                            ' rtbMsgInput.Text changes can read it and tell a restore apart from a
                            ' user edit.
                            gbMsgInputUndoRedoOps = True
                            ' Undo stops at index 0, because no entry comes before the first one.
                            ' With currentIndex 0 the command only toggles gbMsgInputUndoRedoOps
                            ' and leaves the box unchanged.
                            If (msgInputUndoList.currentIndex > 0) Then
                                ' When lastMsgUndoEntry is set, the first undo does not move the
                                ' index. It only clears the flag and restores the entry already at
                                ' currentIndex. Example: with currentIndex 3 and the flag set, the
                                ' first undo restores entry 3 and the second restores entry 2.
                                ' With the flag clear, the first undo goes straight to entry 2.
                                If (lastMsgUndoEntry) Then
                                    lastMsgUndoEntry = False
                                Else
                                    msgInputUndoList.currentIndex -= 1
                                End If
                                ' The index has already been changed at this point, so if
                                ' GetUndoElement returns False the box keeps its text but the list
                                ' position has still moved by one.
                                If msgInputUndoList.GetUndoElement(tempUndoEntry, msgInputUndoList.currentIndex) Then
                                    With rtbMsgInput
                                        ' The text is assigned before the selection because
                                        ' replacing a RichTextBox's text resets the caret. Setting
                                        ' SelectionStart and SelectionLength first would undo
                                        ' them.
                                        .Text = tempUndoEntry.textStr
                                        .SelectionStart = tempUndoEntry.selStart
                                        .SelectionLength = tempUndoEntry.selLength
                                    End With
                                End If
                            End If
                            gbMsgInputUndoRedoOps = False
                        Case 2 'redo message input
                            gbMsgInputUndoRedoOps = True
                            ' Redo moves forward only while a later entry exists. With length 5
                            ' the last valid index is 4, so at currentIndex 4 redo does nothing.
                            ' Redo neither reads nor changes lastMsgUndoEntry, so that flag only
                            ' affects the undo path.
                            If (msgInputUndoList.currentIndex < (msgInputUndoList.length - 1)) Then
                                msgInputUndoList.currentIndex += 1
                                ' Same restore order as undo: the text first, then SelectionStart
                                ' and SelectionLength, so that the saved caret and selection
                                ' survive the text replacement.
                                If (msgInputUndoList.GetUndoElement(tempUndoEntry, msgInputUndoList.currentIndex)) Then
                                    With rtbMsgInput
                                        .Text = tempUndoEntry.textStr
                                        .SelectionStart = tempUndoEntry.selStart
                                        .SelectionLength = tempUndoEntry.selLength
                                    End With
                                End If
                            End If
                            gbMsgInputUndoRedoOps = False
                        ' Cut rebuilds the text from the parts before and after the selection
                        ' instead of using the control's own cut. The removed part goes into
                        ' gsCopyBuffer; the code makes no Clipboard call.
                        Case 3 'cut message input
                            Dim msgInputStr As String = rtbMsgInput.Text
                            ' An empty box makes cut do nothing at all, and gsCopyBuffer keeps its
                            ' earlier contents.
                            If (Not String.Equals(msgInputStr, String.Empty)) Then
                                Dim beginPos As Integer = rtbMsgInput.SelectionStart
                                Dim cutLen As Integer = rtbMsgInput.SelectionLength
                                Dim beginStrPart1 As String
                                Dim beginStrPart2 As String
                                ' With no selection, cut also does nothing. Unlike copy, it does
                                ' not fall back to the whole text.
                                If (cutLen > 0) Then
                                    ' Worked example: text "Hello World" with SelectionStart 5 and
                                    ' SelectionLength 6 puts " World" into gsCopyBuffer. The part
                                    ' before is "Hello", endPos is 11, which equals the length, so
                                    ' the part after is empty. The box becomes "Hello" with the
                                    ' caret at 5.
                                    gsCopyBuffer = rtbMsgInput.Text.Substring( _
                                        rtbMsgInput.SelectionStart, rtbMsgInput.SelectionLength)
                                    ' Substring(0, 0) would also return an empty string; the check
                                    ' just makes the empty prefix explicit when the selection
                                    ' starts at the first character.
                                    If (beginPos > 0) Then
                                        beginStrPart1 = msgInputStr.Substring(0, beginPos)
                                    Else
                                        beginStrPart1 = String.Empty
                                    End If
                                    Dim endPos As Integer = (beginPos + cutLen)
                                    Dim msgInputStrLen As Integer = msgInputStr.Length
                                    ' The tail exists only when the selection ends before the last
                                    ' character. When endPos equals the length, Substring would be
                                    ' asked for zero characters, and the branch uses String.Empty
                                    ' instead.
                                    If (endPos < msgInputStrLen) Then
                                        beginStrPart2 = msgInputStr.Substring(endPos, msgInputStrLen - endPos)
                                    Else
                                        beginStrPart2 = String.Empty
                                    End If
                                    Dim sbTemp As New StringBuilder
                                    sbTemp.Append(beginStrPart1)
                                    sbTemp.Append(beginStrPart2)
                                    rtbMsgInput.Text = sbTemp.ToString()
                                    sbTemp = Nothing
                                    ' The caret goes back to where the selection began, which is
                                    ' where the removed text used to start.
                                    rtbMsgInput.SelectionStart = beginPos
                                    ' The current undo entry is changed in place to match the
                                    ' caret left by the cut, with nothing selected. No new entry
                                    ' is added here. A later undo or redo that lands on this index
                                    ' restores the caret at beginPos and not the selection that
                                    ' was cut.
                                    If (msgInputUndoList.entry(msgInputUndoList.currentIndex).selStart <> beginPos) Then
                                        msgInputUndoList.entry(msgInputUndoList.currentIndex).selStart = beginPos
                                    End If
                                    msgInputUndoList.entry(msgInputUndoList.currentIndex).selLength = 0
                                End If
                                msgInputStr = String.Empty
                            End If
                        ' Copy differs from cut when nothing is selected: it copies the whole text
                        ' of the box. An empty box leaves gsCopyBuffer unchanged. The text itself
                        ' is never changed, so no undo entry is touched.
                        Case 4 'copy message input
                            Dim msgInputStr As String = rtbMsgInput.Text
                            If (Not String.Equals(msgInputStr, String.Empty)) Then
                                Dim beginPos As Integer = rtbMsgInput.SelectionStart
                                Dim cutLen As Integer = rtbMsgInput.SelectionLength
                                If (cutLen > 0) Then
                                    gsCopyBuffer = msgInputStr.Substring(beginPos, cutLen)
                                Else
                                    gsCopyBuffer = rtbMsgInput.Text
                                End If
                            End If
                        ' Paste replaces the current selection with gsCopyBuffer, or inserts at
                        ' the caret when SelectionLength is 0. It works on an empty box: beginPos
                        ' is 0 and both surrounding parts come out empty.
                        Case 5 'paste message input
                            Dim msgInputStr As String = rtbMsgInput.Text
                            Dim beginPos As Integer = rtbMsgInput.SelectionStart
                            Dim cutLen As Integer = rtbMsgInput.SelectionLength
                            Dim lastPasteStr As String = rtbMsgInput.Text
                            ' An empty gsCopyBuffer makes paste do nothing, so the box and the
                            ' undo entry stay as they were.
                            If (Not String.Equals(gsCopyBuffer, String.Empty)) Then
                                Dim beginStrPart1 As String
                                Dim beginStrPart2 As String
                                If (beginPos > 0) Then
                                    beginStrPart1 = msgInputStr.Substring(0, beginPos)
                                Else
                                    beginStrPart1 = String.Empty
                                End If
                                ' endPos first marks the end of the selection being replaced, so
                                ' the tail begins after it. It is reused below for the caret
                                ' position after the insert.
                                Dim endPos As Integer = (beginPos + cutLen)
                                Dim msgInputStrLen As Integer = msgInputStr.Length
                                If (endPos < msgInputStrLen) Then
                                    beginStrPart2 = msgInputStr.Substring(endPos, msgInputStrLen - endPos)
                                Else
                                    beginStrPart2 = String.Empty
                                End If
                                Dim sbTemp As New StringBuilder
                                sbTemp.Append(beginStrPart1)
                                sbTemp.Append(gsCopyBuffer)
                                sbTemp.Append(beginStrPart2)
                                ' Worked example: text "abcdef" with SelectionStart 2,
                                ' SelectionLength 2 and gsCopyBuffer "XYZ" gives "ab" + "XYZ" +
                                ' "ef" = "abXYZef". The selected "cd" is dropped.
                                rtbMsgInput.Text = sbTemp.ToString()
                                sbTemp = Nothing
                                ' The caret lands just after the inserted text: in the example
                                ' above it is 2 + 3 = 5, between "Z" and "e". That same value is
                                ' written into the current undo entry with a zero selection
                                ' length.
                                endPos = (beginPos + gsCopyBuffer.Length)
                                rtbMsgInput.SelectionStart = endPos
                                If (msgInputUndoList.entry(msgInputUndoList.currentIndex).selStart <> endPos) Then
                                    msgInputUndoList.entry(msgInputUndoList.currentIndex).selStart = endPos
                                End If
                                msgInputUndoList.entry(msgInputUndoList.currentIndex).selLength = 0
                            End If
                            msgInputStr = String.Empty
                        ' Delete removes the selection without touching gsCopyBuffer. When nothing
                        ' is selected it empties the whole box instead of removing one character.
                        Case 6 'delete from message input
                            Dim msgInputStr As String = rtbMsgInput.Text
                            If (Not String.Equals(msgInputStr, String.Empty)) Then
                                Dim beginPos As Integer = rtbMsgInput.SelectionStart
                                Dim cutLen As Integer = rtbMsgInput.SelectionLength
                                Dim beginStrPart1 As String
                                Dim beginStrPart2 As String
                                If (cutLen > 0) Then
                                    ' The deleted text is taken out here, but only the two
                                    ' surrounding parts build the new text.
                                    Dim delStr As String = msgInputStr.Substring(beginPos, cutLen)
                                    If (beginPos > 0) Then
                                        beginStrPart1 = msgInputStr.Substring(0, beginPos)
                                    Else
                                        beginStrPart1 = String.Empty
                                    End If
                                    Dim endPos As Integer = (beginPos + cutLen)
                                    Dim msgInputStrLen As Integer = msgInputStr.Length
                                    If (endPos < msgInputStrLen) Then
                                        beginStrPart2 = msgInputStr.Substring(endPos, msgInputStrLen - endPos)
                                    Else
                                        beginStrPart2 = String.Empty
                                    End If
                                    Dim sbTemp As New StringBuilder
                                    sbTemp.Append(beginStrPart1)
                                    sbTemp.Append(beginStrPart2)
                                    rtbMsgInput.Text = sbTemp.ToString()
                                    sbTemp = Nothing
                                    ' As with cut, the caret returns to the start of the removed
                                    ' range, and the current undo entry gets that caret with
                                    ' selection length 0.
                                    rtbMsgInput.SelectionStart = beginPos
                                    If (msgInputUndoList.entry(msgInputUndoList.currentIndex).selStart <> beginPos) Then
                                        msgInputUndoList.entry(msgInputUndoList.currentIndex).selStart = beginPos
                                    End If
                                    msgInputUndoList.entry(msgInputUndoList.currentIndex).selLength = 0
                                Else
                                    ' With no selection, the whole message box is cleared and the
                                    ' current undo entry is reset to caret 0 with nothing
                                    ' selected.
                                    rtbMsgInput.Text = String.Empty
                                    msgInputUndoList.entry(msgInputUndoList.currentIndex).selStart = 0
                                    msgInputUndoList.entry(msgInputUndoList.currentIndex).selLength = 0
                                End If
                                msgInputStr = String.Empty
                            End If
                        Case 7 'select all message input
                            ' Select all covers the text without trailing whitespace. Example: "hi
                            ' " followed by a line break has length 5, and TrimEnd gives 2, so
                            ' only "hi" is selected. When the selection length already equals that
                            ' trimmed length, nothing is changed.
                            If (rtbMsgInput.SelectionLength <> rtbMsgInput.Text.TrimEnd.Length) Then
                                rtbMsgInput.SelectionStart = 0
                                rtbMsgInput.SelectionLength = rtbMsgInput.Text.TrimEnd.Length
                            End If
                    End Select
                    ' Focus returns to the input box after every message-input command, as long as
                    ' the box can accept it.
                    If (rtbMsgInput.Enabled AndAlso rtbMsgInput.Visible) Then
                        rtbMsgInput.Focus()
                    End If
                ' Commands 91 to 95 act on the read-only conversation display. Only 92 and 95 move
                ' focus back to the input box.
                Case sim.elementID.msgDispRichTextBox
                    Select Case iOpMode
                        Case 91
                            ' Copy takes the selected text only. With nothing selected,
                            ' gsCopyBuffer keeps its earlier contents; this command has no
                            ' whole-text fallback.
                            If (rtbMsgDisp.SelectionLength > 0) Then
                                gsCopyBuffer = rtbMsgDisp.SelectedText
                            End If
                        Case 92
                            ' Clearing the display asks first. The heading and both body lines of
                            ' the question come from Decrypt, with a line break between the body
                            ' parts.
                            Dim MsgStr As String = "euwusCXujkbm^BNb;]XEonyfee>]xsESsT?UN@<Xfoh]@["
                            Dim signatureStr As String = Decrypt(MsgStr, String.Empty, String.Empty, decryptErr)
                            Dim sbSrc As New System.Text.StringBuilder
                            MsgStr = ";LeNlFBdPmz@z^agiWOmgMoQWv;zlHBxWVBJwsPJwGKQl`i]=BaOsbcoW<D^zMe=OLl;SOn;t]L["
                            sbSrc.Append(Decrypt(MsgStr, String.Empty, String.Empty, decryptErr))
                            sbSrc.Append(vbNewLine)
                            MsgStr = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                            sbSrc.Append(Decrypt(MsgStr, String.Empty, String.Empty, decryptErr))
                            ' The number MsgWin returns decides the outcome. This procedure asks
                            ' every confirmation with the arguments 4, 4, and reports save
                            ' failures with 0, 4.
                            Dim resp As Integer = MsgWin(sbSrc.ToString(), signatureStr, 4, 4)
                            sbSrc = Nothing
                            ' Only a reply of 6 clears the display. Any other reply leaves it as
                            ' it was.
                            If (resp = 6) Then
                                rtbMsgDisp.Text = String.Empty
                            End If
                            ' Focus goes back to the input box whatever the reply was.
                            If (rtbMsgInput.Enabled AndAlso rtbMsgInput.Visible) Then
                                rtbMsgInput.Focus()
                            End If
                        ' Saving writes the selected text if there is a selection, otherwise the
                        ' whole display. When both are empty, no dialog opens.
                        Case 93
                            Dim sbDispStr As New StringBuilder
                            If (rtbMsgDisp.SelectionLength > 0) Then
                                sbDispStr.Append(rtbMsgDisp.SelectedText)
                            Else
                                sbDispStr.Append(rtbMsgDisp.Text)
                            End If
                            If (sbDispStr.Length > 0) Then
                                ' OverwritePrompt asks before replacing an existing file.
                                ' AddExtension with DefaultExt appends .txt when the typed name
                                ' has no extension. FilterIndex is 1-based, so the text filter is
                                ' preselected.
                                Dim saveFileDlg As New System.Windows.Forms.SaveFileDialog()
                                With saveFileDlg
                                    .OverwritePrompt = True
                                    .AddExtension = True
                                    .DefaultExt = ".txt"
                                    .Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
                                    .FilterIndex = 1
                                    .ValidateNames = True
                                End With
                                ' Cancelling the dialog ends the command quietly. Only a confirmed
                                ' name goes to CreateFile.
                                If (saveFileDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                                    ' CreateFile takes the chosen path and the text and returns a
                                    ' Boolean. A False result opens a notice built from a
                                    ' decrypted heading and body.
                                    If (Not CreateFile(saveFileDlg.FileName, sbDispStr.ToString())) Then
                                        Dim sbSrc As New StringBuilder
                                        Dim MsgStr As String = "?BcO=Cs\TkGKVZZc\aETFvheDkBr?Lr=<tCOXQmY\H]Yrw`[]"
                                        Dim signatureStr As String = Decrypt(MsgStr, String.Empty, String.Empty, decryptErr)
                                        MsgStr = "OToTgsReVXKArC^ikyHLjm]CUp@Fba<mciHpX[]D;=iGJfLlNXDx=Vm[]"
                                        sbSrc.Append(Decrypt(MsgStr, String.Empty, String.Empty, decryptErr))
                                        MsgWin(sbSrc.ToString(), signatureStr, 0, 4)
                                    End If
                                End If
                                sbDispStr = Nothing
                            End If
                        Case 94
                            ' Same trimmed select-all rule as the input box: trailing whitespace
                            ' stays unselected, and nothing changes when the selection already has
                            ' that length.
                            If (rtbMsgDisp.SelectionLength <> rtbMsgDisp.Text.TrimEnd.Length) Then
                                rtbMsgDisp.SelectionStart = 0
                                rtbMsgDisp.SelectionLength = rtbMsgDisp.Text.TrimEnd.Length
                            End If
                        Case 95
                            'select display limit
                            Dim setDispLimitForm = New frmSetDispLimit
                            With setDispLimitForm
                                ' The display-limit form opens modally, centred on the screen.
                                ' This code does nothing with the dialog's result, and it disposes
                                ' the form afterwards, because a form shown with ShowDialog is not
                                ' disposed when it closes.
                                .StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
                                If (.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                                    'ok
                                End If
                                'dispose
                                If (Not setDispLimitForm Is Nothing) Then
                                    setDispLimitForm.Dispose()
                                    setDispLimitForm = Nothing
                                End If
                            End With
                            'set focus
                            If (rtbMsgInput.Enabled AndAlso rtbMsgInput.Visible) Then
                                rtbMsgInput.Focus()
                            End If
                    End Select
                ' One StringBuilder serves both the copy and the save command here, since both
                ' build the same text from the status rows.
                Case sim.elementID.statusListView
                    Dim sbTemp As New StringBuilder
                    Select Case iOpMode
                        ' Copy turns rows into text: the subitems of each row are joined with ", "
                        ' and each row ends with "." and a line break. Example: a row with
                        ' subitems "A" and "B" gives "A, B." and a new line.
                        Case 91
                            Dim iItemIndex As Integer
                            Dim iSubItemIndex As Integer
                            Dim iItems As Integer = lvwStatusDisp.Items.Count
                            Dim iSelItems As Integer = lvwStatusDisp.SelectedItems.Count
                            Dim iSubItems As Integer
                            If (iItems > 0) Then
                                ' Only a partial selection limits the output to the selected rows.
                                ' No selection and a full selection both produce every row.
                                ' Example: with 3 rows, 2 selected gives 2 lines, and 0 or 3
                                ' selected gives all 3.
                                If (iSelItems > 0 AndAlso iSelItems < iItems) Then
                                    For iItemIndex = 0 To (iSelItems - 1)
                                        ' A row with no subitems adds nothing, not even the ending
                                        ' "." and line break.
                                        iSubItems = lvwStatusDisp.SelectedItems(iItemIndex).SubItems.Count
                                        If (iSubItems > 0) Then
                                            For iSubItemIndex = 0 To (iSubItems - 1)
                                                With lvwStatusDisp.SelectedItems(iItemIndex).SubItems(iSubItemIndex)
                                                    If (iSubItemIndex > 0) Then
                                                        sbTemp.Append(", ")
                                                    End If
                                                    sbTemp.Append(.Text)
                                                End With
                                            Next
                                            sbTemp.Append(("." & vbNewLine))
                                        End If
                                    Next
                                Else
                                    For iItemIndex = 0 To (iItems - 1)
                                        iSubItems = lvwStatusDisp.Items(iItemIndex).SubItems.Count
                                        If (iSubItems > 0) Then
                                            For iSubItemIndex = 0 To (iSubItems - 1)
                                                With lvwStatusDisp.Items(iItemIndex).SubItems(iSubItemIndex)
                                                    If (iSubItemIndex > 0) Then
                                                        sbTemp.Append(", ")
                                                    End If
                                                    sbTemp.Append(.Text)
                                                End With
                                            Next
                                            sbTemp.Append(("." & vbNewLine))
                                        End If
                                    Next
                                End If
                                ' gsCopyBuffer is overwritten only when some text was built, so an
                                ' empty list or rows with no subitems leave the earlier buffer
                                ' contents in place.
                                If (sbTemp.Length > 0) Then
                                    gsCopyBuffer = sbTemp.ToString
                                End If
                            End If
                        ' Clearing the status list asks first. Only a reply of 6 removes the rows,
                        ' and focus goes back to the input box either way.
                        Case 92
                            Dim MsgStr As String = ";XZ>EkMYxGCiGn`lywXh>QxQ]vD`>mSgA?EbhDylv`A[]"
                            Dim signatureStr As String = Decrypt(MsgStr, String.Empty, String.Empty, decryptErr)
                            Dim sbSrc As New System.Text.StringBuilder
                            MsgStr = "SysTNP<fiELLUjQGYkOap[SILLZ^\XEo\L>d]dAmxAMtE>f^idEKMynV;gWjv=\Y=Yo>?cn]O["
                            sbSrc.Append(Decrypt(MsgStr, String.Empty, String.Empty, decryptErr))
                            sbSrc.Append(vbNewLine)
                            MsgStr = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                            sbSrc.Append(Decrypt(MsgStr, String.Empty, String.Empty, decryptErr))
                            Dim resp As Integer = MsgWin(sbSrc.ToString(), signatureStr, 4, 4)
                            sbSrc = Nothing
                            If (resp = 6) Then
                                ' Items.Clear removes every row at once; the row text is not
                                ' copied anywhere first.
                                lvwStatusDisp.Items.Clear()
                            End If
                            If (rtbMsgInput.Enabled AndAlso rtbMsgInput.Visible) Then
                                rtbMsgInput.Focus()
                            End If
                        ' Save builds the same text as the copy command above, with the same rule
                        ' for partial selections, then offers a save dialog only when that text is
                        ' not empty.
                        Case 93
                            Dim iItemIndex As Integer
                            Dim iSubItemIndex As Integer
                            Dim iItems As Integer = lvwStatusDisp.Items.Count
                            Dim iSelItems As Integer = lvwStatusDisp.SelectedItems.Count
                            Dim iSubItems As Integer
                            If (iItems > 0) Then
                                If (iSelItems > 0 AndAlso iSelItems < iItems) Then
                                    For iItemIndex = 0 To (iSelItems - 1)
                                        iSubItems = lvwStatusDisp.SelectedItems(iItemIndex).SubItems.Count
                                        If (iSubItems > 0) Then
                                            For iSubItemIndex = 0 To (iSubItems - 1)
                                                With lvwStatusDisp.SelectedItems(iItemIndex).SubItems(iSubItemIndex)
                                                    If (iSubItemIndex > 0) Then
                                                        sbTemp.Append(", ")
                                                    End If
                                                    sbTemp.Append(.Text)
                                                End With
                                            Next
                                            sbTemp.Append(("." & vbNewLine))
                                        End If
                                    Next
                                Else
                                    For iItemIndex = 0 To (iItems - 1)
                                        iSubItems = lvwStatusDisp.Items(iItemIndex).SubItems.Count
                                        If (iSubItems > 0) Then
                                            For iSubItemIndex = 0 To (iSubItems - 1)
                                                With lvwStatusDisp.Items(iItemIndex).SubItems(iSubItemIndex)
                                                    If (iSubItemIndex > 0) Then
                                                        sbTemp.Append(", ")
                                                    End If
                                                    sbTemp.Append(.Text)
                                                End With
                                            Next
                                            sbTemp.Append(("." & vbNewLine))
                                        End If
                                    Next
                                End If
                                If (sbTemp.Length > 0) Then
                                    Dim saveFileDlg As New System.Windows.Forms.SaveFileDialog()
                                    With saveFileDlg
                                        .OverwritePrompt = True
                                        .AddExtension = True
                                        .DefaultExt = ".txt"
                                        .Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
                                        .FilterIndex = 1
                                        .ValidateNames = True
                                    End With
                                    If (saveFileDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                                        ' A False result from CreateFile brings up the failure
                                        ' notice; a cancelled dialog shows nothing.
                                        If (Not CreateFile(saveFileDlg.FileName, sbTemp.ToString())) Then
                                            Dim sbSrc As New StringBuilder
                                            Dim MsgStr As String = "O]tZut[eKnOiiHA\>imuPChk]NOUOUBUP]eklKJVEaZ<Sl?[]"
                                            Dim signatureStr As String = Decrypt(MsgStr, String.Empty, String.Empty, decryptErr)
                                            MsgStr = "sYzkQDg@kUEDfC@NyHQQGOQhWqhKiuU]Gm<m`QXAvtAM=aXXnN@XCXC[]"
                                            sbSrc.Append(Decrypt(MsgStr, String.Empty, String.Empty, decryptErr))
                                            MsgWin(sbSrc.ToString(), signatureStr, 0, 4)
                                        End If
                                    End If
                                    sbTemp = Nothing
                                End If
                            End If
                        ' Select all works as a toggle here. If every row is already selected it
                        ' clears the selection; otherwise it selects each row not yet selected. An
                        ' empty list is left alone.
                        Case 94
                            With lvwStatusDisp
                                If (.Items.Count > 0) Then
                                    If (.Items.Count = .SelectedItems.Count) Then
                                        ' BeginUpdate and EndUpdate wrap the selection changes so
                                        ' the list view redraws once at the end and not after each
                                        ' row.
                                        .BeginUpdate()
                                        .SelectedItems.Clear()
                                        .EndUpdate()
                                    Else
                                        .BeginUpdate()
                                        Dim iIndex As Integer
                                        For iIndex = 0 To (.Items.Count - 1)
                                            If (Not .Items(iIndex).Selected) Then
                                                .Items(iIndex).Selected = True
                                            End If
                                        Next
                                        .EndUpdate()
                                    End If
                                End If
                            End With
                        ' Same display-limit dialog as the display box command, but numbered 96
                        ' for this control.
                        Case 96
                            'select display limit
                            Dim setDispLimitForm = New frmSetDispLimit
                            With setDispLimitForm
                                .StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
                                If (.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                                    'ok
                                End If
                                'dispose
                                If (Not setDispLimitForm Is Nothing) Then
                                    setDispLimitForm.Dispose()
                                    setDispLimitForm = Nothing
                                End If
                            End With
                            'set focus
                            If (rtbMsgInput.Enabled AndAlso rtbMsgInput.Visible) Then
                                rtbMsgInput.Focus()
                            End If
                    End Select
                ' Copies the server information label into gsCopyBuffer as it is shown, even when
                ' it is empty.
                Case sim.elementID.serverInfoStatusLabel
                    Select Case iOpMode
                        Case 91
                            gsCopyBuffer = labServerInfo.Text
                    End Select
                Case sim.elementID.chatListView
                    Select Case iOpMode
                        ' Turns chat list rows into an accept-only access list. The columns used
                        ' are fixed: subitem 1 is the host name and subitem 2 is the IP address,
                        ' with no adjustment for the view mode.
                        Case 11 'accept only
                            '  checks
                            Dim iIndex As Integer
                            Dim iItems As Integer
                            Dim iSelItems As Integer
                            Dim str As String
                            Dim hostNameSt As String
                            Dim ipAddrSt As String
                            iItems = lvwChatList.Items.Count
                            iSelItems = lvwChatList.SelectedItems.Count
                            ' An empty chat list ends the command with no dialog.
                            If (iItems > 0) Then
                                '  header
                                If (iSelItems > 0 AndAlso iSelItems < iItems) Then
                                    '  accept ops on one or more selected IP addresses?
                                    str = "Ky]]VuLCcIBgcRkLZUAejYdJ`Wi`Wr]evnLaKNOuhObPBYV[]"
                                    Dim msgHead As String = Decrypt(str, String.Empty, String.Empty, decryptErr)
                                    '  info
                                    Dim sbSrc As New System.Text.StringBuilder
                                    ' The question has a singular form for one row and a plural
                                    ' form for more. Both add the same final decrypted line after
                                    ' a line break.
                                    If (iSelItems = 1) Then
                                        str = "qkyRS\F[nFsd_nhVaDVxqiIKO]sX>wq;?fVhLH]RfVqK]EI\cM@YBKLdVjBRX]>okktyE=sBO>JP\fK=NBRqkp;=mof]Q["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        str = "cAEbagsOKqFCDqkI_?sNTFhGjLeW;oCooC_xYXhkGDCwEp;uQ\YWMAz@NdesMXHf?NCU<JdKfkuKzP_bXUj<fAHW>?WzG[l]F["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        sbSrc.Append(vbNewLine)
                                        str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    Else
                                        str = "\whxgnlBtZBBZcXosPucbK\Ir\qqhWWe?d^tBLP;?UZDsGIz[\p\J@daWryhjzVwjMe\Z`;Or_C\xggx?_\tCuto_YAmKbRAbyR];["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        str = "@=D=`JYFAmcj\dF_u;=IAmjXF`^;o@dJd^tlQ]boyKROHfCYQ@_KkqrllutXaETdtKGDwBx]pWwfZZuO?oC^tHF>rjfJXVI]u["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        sbSrc.Append(vbNewLine)
                                        str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    End If
                                    Dim resp As Integer = MsgWin(sbSrc.ToString(), msgHead, 4, 4)
                                    sbSrc = Nothing
                                    If (resp = 6) Then
                                        ' A new array sized to the selection replaces any earlier
                                        ' acceptOnlyList. Earlier entries are dropped, not merged.
                                        ' The entries follow SelectedItems order, one per row, so
                                        ' repeated rows give repeated entries.
                                        acceptOnlyList = New clsAccessList(iSelItems - 1) {}
                                        For iIndex = 0 To (iSelItems - 1)
                                            acceptOnlyList(iIndex) = New clsAccessList()
                                            With lvwChatList.SelectedItems(iIndex)
                                                str = .SubItems(0).Text
                                                hostNameSt = .SubItems(1).Text
                                                ipAddrSt = .SubItems(2).Text
                                            End With
                                            ' Each entry holds one address in frIP, with toIP left
                                            ' empty and entryOpt 0, plus the host name taken from
                                            ' the row.
                                            With acceptOnlyList(iIndex)
                                                .entryOpt = 0
                                                .frIP = ipAddrSt
                                                .toIP = String.Empty
                                                .hostName = hostNameSt
                                            End With
                                        Next
                                        ' When winAccList is Nothing, AccessListEdit runs before
                                        ' AccessListUpdate. Otherwise only AccessListUpdate runs.
                                        If (winAccList Is Nothing) Then
                                            AccessListEdit()
                                            AccessListUpdate()
                                        Else
                                            AccessListUpdate()
                                        End If
                                    End If
                                Else
                                    '  accept ops on one or more IP addresses shown in list view?
                                    str = "kk_p?RysgvKymGngr[Cmdn<`^jVDOGrIXXbkiObtauTsNa\[]"
                                    Dim msgHead As String = Decrypt(str, String.Empty, String.Empty, decryptErr)
                                    '  info
                                    Dim sbSrc As New System.Text.StringBuilder
                                    ' The all-rows question has only a singular or plural opening,
                                    ' followed by a shared sentence, a line break and the shared
                                    ' final line.
                                    If (iItems = 1) Then
                                        str = "wTLxOovXwqb`yiu<mmKRzxil;=ElyMYypX?\VOfOZmxHZTHD`MDhgxEIvC[xYfTTpzFLvosT@jkBCtt]yZJF[[YbVKeYo@I]^["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    Else
                                        str = ";^qSebiyeSDPxu;xMvxuwOY@NaxI^mdZg\JOP=Xjj`<uhv_CoG_XslNZozynZSPwVZFVAVK@ItWKDqJw<p?]FJ@>_LiBUoSWa\elYHisk]d["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    End If
                                    str = "V]tQnJFiHe@YH\zIFiaMdjRi^niVq\SpdLlT]jfB?ZSxSqvjoUyPZuxnLact`\AAFW?_XBdDuL=KmC?@^pnKtgnxDTFhvCf]l["
                                    sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    sbSrc.Append(vbNewLine)
                                    str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                    sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    Dim resp As Integer = MsgWin(sbSrc.ToString(), msgHead, 4, 4)
                                    sbSrc = Nothing
                                    If (resp = 6) Then
                                        ' The array is sized to every row in the list, iItems
                                        ' entries in display order, and it again replaces the
                                        ' previous acceptOnlyList entirely.
                                        acceptOnlyList = New clsAccessList(iItems - 1) {}
                                        For iIndex = 0 To (iItems - 1)
                                            acceptOnlyList(iIndex) = New clsAccessList()
                                            With lvwChatList.Items(iIndex)
                                                str = .SubItems(0).Text
                                                hostNameSt = .SubItems(1).Text
                                                ipAddrSt = .SubItems(2).Text
                                            End With
                                            With acceptOnlyList(iIndex)
                                                .entryOpt = 0
                                                .frIP = ipAddrSt
                                                .toIP = String.Empty
                                                .hostName = hostNameSt
                                            End With
                                        Next
                                        If (winAccList Is Nothing) Then
                                            AccessListEdit()
                                            AccessListUpdate()
                                        Else
                                            AccessListUpdate()
                                        End If
                                    End If
                                End If
                            End If
                            ' The shared online list flag is cleared when this chat list command
                            ' ends, even though this command never waits for it or sets it.
                            onlineListPopupBusy = False
                        ' Lock out mirrors accept only step for step, with its own decrypted
                        ' texts. The entries go into lockOutList, which is replaced in the same
                        ' way, and the same edit and update calls follow.
                        Case 12 'lock out
                            '  checks
                            Dim iIndex As Integer
                            Dim iItems As Integer
                            Dim iSelItems As Integer
                            Dim str As String
                            Dim hostNameSt As String
                            Dim ipAddrSt As String
                            iItems = lvwChatList.Items.Count
                            iSelItems = lvwChatList.SelectedItems.Count
                            If (iItems > 0) Then
                                '  header
                                If (iSelItems > 0 AndAlso iSelItems < iItems) Then
                                    '  lock out ops on one or more selected IP addresses?
                                    str = ";dmuj@Vvxx]dj;WOnauSMgsQ[I<ODYbiLMRTOr`geku[]"
                                    Dim msgHead As String = Decrypt(str, String.Empty, String.Empty, decryptErr)
                                    '  info
                                    Dim sbSrc As New System.Text.StringBuilder
                                    If (iSelItems = 1) Then
                                        str = "dzkEMyzrvP?YCv?eweT@Dc`;tc>OzUhvxRwnKgbXyI^yyLmmWO@wi?Pwa;_wKSW;?HO_nYGzQwQy;FKacLNTBWE]f["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        str = "UlLeuVn=>Xh`FPOyrwMpyEICMZw=yMXEGtBm=SezxSZApIaud[pQ`iWSgc^LXGzVuoDWMGAgOi`viWObBVnfrXi]NLhc[YJ]@["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        sbSrc.Append(vbNewLine)
                                        str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    Else
                                        str = "A@RzGj>JcsnTtfWOMRzMCYTPpGmKJE[p>YFiqifeDmyzq\[AA?TdC;TS<BZ`irSYdg`now<xPYX]\\Er]XvxbfkzzCqnyRe]>["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        str = "KGJacS;`vjYbDbQlUqvaAGp`jpezdB`KRPsHMUPogVLcBAjqFXK;Gd^NCqO>ZOxNnKVoOmBnAjt;AWRTUmVu[mko`vc]ych]>["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        sbSrc.Append(vbNewLine)
                                        str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    End If
                                    Dim resp As Integer = MsgWin(sbSrc.ToString(), msgHead, 4, 4)
                                    sbSrc = Nothing
                                    If (resp = 6) Then
                                        ' One lockOutList entry per selected row, in SelectedItems
                                        ' order. The host name comes from subitem 1 and the
                                        ' address from subitem 2, and toIP is left empty.
                                        lockOutList = New clsAccessList(iSelItems - 1) {}
                                        For iIndex = 0 To (iSelItems - 1)
                                            lockOutList(iIndex) = New clsAccessList()
                                            With lvwChatList.SelectedItems(iIndex)
                                                str = .SubItems(0).Text
                                                hostNameSt = .SubItems(1).Text
                                                ipAddrSt = .SubItems(2).Text
                                            End With
                                            With lockOutList(iIndex)
                                                .entryOpt = 0
                                                .frIP = ipAddrSt
                                                .toIP = String.Empty
                                                .hostName = hostNameSt
                                            End With
                                        Next
                                        If (winAccList Is Nothing) Then
                                            AccessListEdit()
                                            AccessListUpdate()
                                        Else
                                            AccessListUpdate()
                                        End If
                                    End If
                                Else
                                    '  lock out ops on one or more IP addresses shown in list view?
                                    str = "kz=uyXjBIe[b_TCG>rKiNhKC=JbHiRy[Hf;]ytV>Rz][]"
                                    Dim msgHead As String = Decrypt(str, String.Empty, String.Empty, decryptErr)
                                    '  info
                                    Dim sbSrc As New System.Text.StringBuilder
                                    If (iItems = 1) Then
                                        str = "hqkOrMboE`miBuWnheFRMZI>oG@FFLmhnOHjrkuE=gY?[xjVAsA;_\KGftnwtcuj?tEJc>NixNTmWp\UOEmYiKqg]rm];["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    Else
                                        str = ";STK=lb`YApxQnbYvYCSpNRk`Ekd_;n@[KKaaWIsA<SOKQsJjiz@pKaGgMJJ=KaDZzySGzsJ[qbZ=bjHJt@?L[aZShG;F^eXnOarg]F["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    End If
                                    str = "lIU];M;>\B<jbaJg;KfKsOnjwyvkLjHm^xQgD<hewuAD>;nM>zHNcrdjCN=>EPNLlH@NxXgXgWOOfCFQP_@YJfvTCe`MNwq]V["
                                    sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    sbSrc.Append(vbNewLine)
                                    str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                    sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    Dim resp As Integer = MsgWin(sbSrc.ToString(), msgHead, 4, 4)
                                    sbSrc = Nothing
                                    If (resp = 6) Then
                                        ' Every row of the chat list goes into a fresh lockOutList
                                        ' sized to iItems, replacing whatever it held before.
                                        lockOutList = New clsAccessList(iItems - 1) {}
                                        For iIndex = 0 To (iItems - 1)
                                            lockOutList(iIndex) = New clsAccessList()
                                            With lvwChatList.Items(iIndex)
                                                str = .SubItems(0).Text
                                                hostNameSt = .SubItems(1).Text
                                                ipAddrSt = .SubItems(2).Text
                                            End With
                                            With lockOutList(iIndex)
                                                .entryOpt = 0
                                                .frIP = ipAddrSt
                                                .toIP = String.Empty
                                                .hostName = hostNameSt
                                            End With
                                        Next
                                        If (winAccList Is Nothing) Then
                                            AccessListEdit()
                                            AccessListUpdate()
                                        Else
                                            AccessListUpdate()
                                        End If
                                    End If
                                End If
                            End If
                        ' Copies chat list rows with the same format and selection rule as the
                        ' status list: subitems joined by ", ", each row ending with "." and a
                        ' line break, and a partial selection limiting the output to the selected
                        ' rows.
                        Case 13 'copy selected items
                            Dim sbTemp As New StringBuilder
                            Dim iItemIndex As Integer
                            Dim iSubItemIndex As Integer
                            Dim iItems As Integer = lvwChatList.Items.Count
                            Dim iSelItems As Integer = lvwChatList.SelectedItems.Count
                            Dim iSubItems As Integer
                            If (iItems > 0) Then
                                If (iSelItems > 0 AndAlso iSelItems < iItems) Then
                                    For iItemIndex = 0 To (iSelItems - 1)
                                        iSubItems = lvwChatList.SelectedItems(iItemIndex).SubItems.Count
                                        If (iSubItems > 0) Then
                                            For iSubItemIndex = 0 To (iSubItems - 1)
                                                With lvwChatList.SelectedItems(iItemIndex).SubItems(iSubItemIndex)
                                                    If (iSubItemIndex > 0) Then
                                                        sbTemp.Append(", ")
                                                    End If
                                                    sbTemp.Append(.Text)
                                                End With
                                            Next
                                            sbTemp.Append(("." & vbNewLine))
                                        End If
                                    Next
                                Else
                                    For iItemIndex = 0 To (iItems - 1)
                                        iSubItems = lvwChatList.Items(iItemIndex).SubItems.Count
                                        If (iSubItems > 0) Then
                                            For iSubItemIndex = 0 To (iSubItems - 1)
                                                With lvwChatList.Items(iItemIndex).SubItems(iSubItemIndex)
                                                    If (iSubItemIndex > 0) Then
                                                        sbTemp.Append(", ")
                                                    End If
                                                    sbTemp.Append(.Text)
                                                End With
                                            Next
                                            sbTemp.Append(("." & vbNewLine))
                                        End If
                                    Next
                                End If
                                If (sbTemp.Length > 0) Then
                                    gsCopyBuffer = sbTemp.ToString
                                End If
                            End If
                        ' Saves the same row text that the chat list copy command builds. The
                        ' dialog opens only when that text is not empty, and a False result from
                        ' CreateFile gets its own decrypted notice.
                        Case 14 'save selected items to file
                            Dim sbTemp As New StringBuilder
                            Dim iItemIndex As Integer
                            Dim iSubItemIndex As Integer
                            Dim iItems As Integer = lvwChatList.Items.Count
                            Dim iSelItems As Integer = lvwChatList.SelectedItems.Count
                            Dim iSubItems As Integer
                            If (iItems > 0) Then
                                If (iSelItems > 0 AndAlso iSelItems < iItems) Then
                                    For iItemIndex = 0 To (iSelItems - 1)
                                        iSubItems = lvwChatList.SelectedItems(iItemIndex).SubItems.Count
                                        If (iSubItems > 0) Then
                                            For iSubItemIndex = 0 To (iSubItems - 1)
                                                With lvwChatList.SelectedItems(iItemIndex).SubItems(iSubItemIndex)
                                                    If (iSubItemIndex > 0) Then
                                                        sbTemp.Append(", ")
                                                    End If
                                                    sbTemp.Append(.Text)
                                                End With
                                            Next
                                            sbTemp.Append(("." & vbNewLine))
                                        End If
                                    Next
                                Else
                                    For iItemIndex = 0 To (iItems - 1)
                                        iSubItems = lvwChatList.Items(iItemIndex).SubItems.Count
                                        If (iSubItems > 0) Then
                                            For iSubItemIndex = 0 To (iSubItems - 1)
                                                With lvwChatList.Items(iItemIndex).SubItems(iSubItemIndex)
                                                    If (iSubItemIndex > 0) Then
                                                        sbTemp.Append(", ")
                                                    End If
                                                    sbTemp.Append(.Text)
                                                End With
                                            Next
                                            sbTemp.Append(("." & vbNewLine))
                                        End If
                                    Next
                                End If
                                If (sbTemp.Length > 0) Then
                                    Dim saveFileDlg As New System.Windows.Forms.SaveFileDialog()
                                    With saveFileDlg
                                        .OverwritePrompt = True
                                        .AddExtension = True
                                        .DefaultExt = ".txt"
                                        .Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
                                        .FilterIndex = 1
                                        .ValidateNames = True
                                    End With
                                    If (saveFileDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                                        If (Not CreateFile(saveFileDlg.FileName, sbTemp.ToString())) Then
                                            Dim sbSrc As New StringBuilder
                                            Dim MsgStr As String = "gP?[DKi?B>VAyMunuCoggHz>Js\C=@uQQUXjsyaG;>WjmyI[]"
                                            Dim signatureStr As String = Decrypt(MsgStr, String.Empty, String.Empty, decryptErr)
                                            MsgStr = "cay<u>oEnmhxCRzIp?hC<wtOSp<\jx;XVDgiIBl;q\fAtl>aHHLa^FA[]"
                                            sbSrc.Append(Decrypt(MsgStr, String.Empty, String.Empty, decryptErr))
                                            MsgWin(sbSrc.ToString(), signatureStr, 0, 4)
                                        End If
                                    End If
                                    sbTemp = Nothing
                                End If
                            End If
                        ' Clearing the chat list asks first. On a reply of 6 it releases both
                        ' chatList and activeChatList, then empties the list view. Other replies
                        ' change nothing.
                        Case 17 'clear
                            Dim str As String = "^vIrtlf_MKwvTbV=zgmACgTVtEr@[tLyy;C]@["
                            Dim signatureStr As String = Decrypt(str, String.Empty, String.Empty, decryptErr)
                            Dim sbSrc As New System.Text.StringBuilder
                            str = "[OTumR\kem_YtdqqKy_wpiNW]mUy]KdaG_SB\lP;VC[FY>JvkEIUYbr?W`UOYUglbg=Uy^E[]"
                            sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                            sbSrc.Append(vbNewLine)
                            str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                            sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                            Dim resp As Integer = MsgWin(sbSrc.ToString(), signatureStr, 4, 4)
                            sbSrc = Nothing
                            If (resp = 6) Then
                                chatList = Nothing
                                activeChatList = Nothing
                                With lvwChatList
                                    .BeginUpdate()
                                    .Items.Clear()
                                    .EndUpdate()
                                End With
                            End If
                    End Select
                ' Commands here act on the online list. Every command that changes entries or
                ' starts a send or read first waits for onlineListPopupBusy, then sets it, and
                ' clears it at the end. The catch block clears it as well, so an exception does
                ' not leave it set.
                Case sim.elementID.onlineListView
                    Select Case iOpMode
                        Case 11 'chat list - accept only
                            '  wait for other context menu ops on online list to finish
                            While (onlineListPopupBusy)
                                ' The wait loop only counts. It does not sleep or process
                                ' messages, so it ends either when onlineListPopupBusy is cleared
                                ' from elsewhere or when iOverflow reaches 10000000000. At that
                                ' point the flag is forced clear and the command goes ahead
                                ' anyway.
                                iOverflow += 1
                                'just in case (hopefully this won't happen)
                                If (iOverflow = 10000000000) Then
                                    onlineListPopupBusy = False
                                    Exit While
                                End If
                            End While
                            '  block other ops while doing this
                            onlineListPopupBusy = True
                            '  checks
                            Dim iIndex As Integer
                            Dim iItems As Integer
                            Dim iSelItems As Integer
                            Dim iNameCol As Integer
                            Dim hostNameSt As String
                            Dim ipAddrSt As String
                            iItems = lvwOnlineList.Items.Count
                            iSelItems = lvwOnlineList.SelectedItems.Count
                            If (iItems > 0) Then
                                '  only use chat list?
                                '  adjust for certain view modes 
                                If (chatListOnly = True) Then  'Feb 28, 2005
                                    ' In chatListOnly mode the data columns start one subitem
                                    ' later. The clear-note command treats subitem 0 as the note
                                    ' column. iNameCol shifts every column index used below.
                                    iNameCol = 1
                                Else
                                    iNameCol = 0
                                End If
                                '  header
                                If (iSelItems > 0 AndAlso iSelItems < iItems) Then
                                    '  accept ops on one or more selected items?
                                    Dim str As String = "Ky]]VuLCcIBgcRkLZUAejYdJ`Wi`Wr]evnLaKNOuhObPBYV[]"
                                    ' The selected-rows question here reuses the same decrypted
                                    ' texts as the chat list accept command, so both menus ask the
                                    ' same thing.
                                    Dim msgHead As String = Decrypt(str, String.Empty, String.Empty, decryptErr)
                                    '  info
                                    Dim sbSrc As New System.Text.StringBuilder
                                    If (iSelItems = 1) Then
                                        str = "qkyRS\F[nFsd_nhVaDVxqiIKO]sX>wq;?fVhLH]RfVqK]EI\cM@YBKLdVjBRX]>okktyE=sBO>JP\fK=NBRqkp;=mof]Q["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        str = "cAEbagsOKqFCDqkI_?sNTFhGjLeW;oCooC_xYXhkGDCwEp;uQ\YWMAz@NdesMXHf?NCU<JdKfkuKzP_bXUj<fAHW>?WzG[l]F["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        sbSrc.Append(vbNewLine)
                                        str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    Else
                                        str = "\whxgnlBtZBBZcXosPucbK\Ir\qqhWWe?d^tBLP;?UZDsGIz[\p\J@daWryhjzVwjMe\Z`;Or_C\xggx?_\tCuto_YAmKbRAbyR];["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        str = "@=D=`JYFAmcj\dF_u;=IAmjXF`^;o@dJd^tlQ]boyKROHfCYQ@_KkqrllutXaETdtKGDwBx]pWwfZZuO?oC^tHF>rjfJXVI]u["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        sbSrc.Append(vbNewLine)
                                        str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    End If
                                    Dim resp As Integer = MsgWin(sbSrc.ToString(), msgHead, 4, 4)
                                    sbSrc = Nothing
                                    If (resp = 6) Then
                                        acceptOnlyList = New clsAccessList(iSelItems - 1) {}
                                        For iIndex = 0 To (iSelItems - 1)
                                            acceptOnlyList(iIndex) = New clsAccessList()
                                            With lvwOnlineList.SelectedItems(iIndex)
                                                ' Columns are read relative to iNameCol. Example: in
                                                ' chatListOnly mode iNameCol is 1, so subitems 2 and
                                                ' 3 give the host name and IP; otherwise subitems 1
                                                ' and 2 give them. Subitem iNameCol itself is read
                                                ' but not stored.
                                                str = .SubItems(iNameCol).Text
                                                hostNameSt = .SubItems(iNameCol + 1).Text
                                                ipAddrSt = .SubItems(iNameCol + 2).Text
                                            End With
                                            With acceptOnlyList(iIndex)
                                                .entryOpt = 0
                                                .frIP = ipAddrSt
                                                .toIP = String.Empty
                                                .hostName = hostNameSt
                                            End With
                                        Next
                                        ' Same handover as the chat list: AccessListEdit runs
                                        ' first only when winAccList is Nothing, then
                                        ' AccessListUpdate runs in both cases.
                                        If (winAccList Is Nothing) Then
                                            AccessListEdit()
                                            AccessListUpdate()
                                        Else
                                            AccessListUpdate()
                                        End If
                                    End If
                                Else
                                    '  accept ops on one or more IP addresses shown in list view?
                                    Dim str As String = "kk_p?RysgvKymGngr[Cmdn<`^jVDOGrIXXbkiObtauTsNa\[]"
                                    Dim msgHead As String = Decrypt(str, String.Empty, String.Empty, decryptErr)
                                    '  info
                                    Dim sbSrc As New System.Text.StringBuilder
                                    If (iItems = 1) Then
                                        ' Unlike the chat list version, the all-rows question here
                                        ' uses its own singular and plural opening texts, followed
                                        ' by the same shared sentence and final line.
                                        str = "Or?ndyNUMoeQCpB?;U@JmeLajzqY_IlEMv?=YR^QPEw@E\@<u@wb;jpPKjgW`q=?Ua\?hKNpraBTI@Kp_ZWo];xkHbUrMcbjcaj[]"
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    Else
                                        str = "KT`z[k>\QaP>WpIxInJ@B[Gkx>UBEv^zrCx@H=QysvNzzhv?A;mXfyCpmlX=PMjpNi^=KUgYd?QDSsCCzEp[r_FMG<Jj^oQMakzEpFscZFt]H["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    End If
                                    str = "V]tQnJFiHe@YH\zIFiaMdjRi^niVq\SpdLlT]jfB?ZSxSqvjoUyPZuxnLact`\AAFW?_XBdDuL=KmC?@^pnKtgnxDTFhvCf]l["
                                    sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    sbSrc.Append(vbNewLine)
                                    str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                    sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    Dim resp As Integer = MsgWin(sbSrc.ToString(), msgHead, 4, 4)
                                    sbSrc = Nothing
                                    If (resp = 6) Then
                                        ' Every online row becomes one acceptOnlyList entry, using
                                        ' the same column offsets as the selected-rows branch, and
                                        ' the new array replaces the old one.
                                        acceptOnlyList = New clsAccessList(iItems - 1) {}
                                        For iIndex = 0 To (iItems - 1)
                                            acceptOnlyList(iIndex) = New clsAccessList()
                                            With lvwOnlineList.Items(iIndex)
                                                str = .SubItems(iNameCol).Text
                                                hostNameSt = .SubItems(iNameCol + 1).Text
                                                ipAddrSt = .SubItems(iNameCol + 2).Text
                                            End With
                                            With acceptOnlyList(iIndex)
                                                .entryOpt = 0
                                                .frIP = ipAddrSt
                                                .toIP = String.Empty
                                                .hostName = hostNameSt
                                            End With
                                        Next
                                        If (winAccList Is Nothing) Then
                                            AccessListEdit()
                                            AccessListUpdate()
                                        Else
                                            AccessListUpdate()
                                        End If
                                    End If
                                End If
                            End If
                            onlineListPopupBusy = False
                        ' Lock out for the online list follows the accept command: the same wait
                        ' and set of the busy flag, the same iNameCol offsets, and a fresh
                        ' lockOutList built from either the partial selection or every row.
                        Case 12 'chat list - lock out
                            '  wait for other context menu ops on online list to finish
                            While (onlineListPopupBusy)
                                iOverflow += 1
                                'just in case (hopefully this won't happen)
                                If (iOverflow = 10000000000) Then
                                    onlineListPopupBusy = False
                                    Exit While
                                End If
                            End While
                            '  block other ops while doing this
                            onlineListPopupBusy = True
                            '  checks
                            Dim iIndex As Integer
                            Dim iItems As Integer
                            Dim iSelItems As Integer
                            Dim iNameCol As Integer
                            Dim hostNameSt As String
                            Dim ipAddrSt As String
                            iItems = lvwOnlineList.Items.Count
                            iSelItems = lvwOnlineList.SelectedItems.Count
                            If (iItems > 0) Then
                                '  only use chat list?
                                '  adjust for certain view modes 
                                If (chatListOnly = True) Then  'Feb 28, 2005
                                    iNameCol = 1
                                Else
                                    iNameCol = 0
                                End If
                                '  header
                                If (iSelItems > 0 AndAlso iSelItems < iItems) Then
                                    '  lock out ops on one or more selected items?
                                    Dim str As String = ";dmuj@Vvxx]dj;WOnauSMgsQ[I<ODYbiLMRTOr`geku[]"
                                    Dim msgHead As String = Decrypt(str, String.Empty, String.Empty, decryptErr)
                                    '  info
                                    Dim sbSrc As New System.Text.StringBuilder
                                    If (iSelItems = 1) Then
                                        str = "dzkEMyzrvP?YCv?eweT@Dc`;tc>OzUhvxRwnKgbXyI^yyLmmWO@wi?Pwa;_wKSW;?HO_nYGzQwQy;FKacLNTBWE]f["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        str = "UlLeuVn=>Xh`FPOyrwMpyEICMZw=yMXEGtBm=SezxSZApIaud[pQ`iWSgc^LXGzVuoDWMGAgOi`viWObBVnfrXi]NLhc[YJ]@["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        sbSrc.Append(vbNewLine)
                                        str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    Else
                                        str = "A@RzGj>JcsnTtfWOMRzMCYTPpGmKJE[p>YFiqifeDmyzq\[AA?TdC;TS<BZ`irSYdg`now<xPYX]\\Er]XvxbfkzzCqnyRe]>["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        str = "KGJacS;`vjYbDbQlUqvaAGp`jpezdB`KRPsHMUPogVLcBAjqFXK;Gd^NCqO>ZOxNnKVoOmBnAjt;AWRTUmVu[mko`vc]ych]>["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        sbSrc.Append(vbNewLine)
                                        str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    End If
                                    Dim resp As Integer = MsgWin(sbSrc.ToString(), msgHead, 4, 4)
                                    sbSrc = Nothing
                                    If (resp = 6) Then
                                        ' One lockOutList entry per selected online row. IP and
                                        ' host come from iNameCol + 2 and iNameCol + 1, and toIP
                                        ' stays empty.
                                        lockOutList = New clsAccessList(iSelItems - 1) {}
                                        For iIndex = 0 To (iSelItems - 1)
                                            lockOutList(iIndex) = New clsAccessList()
                                            With lvwOnlineList.SelectedItems(iIndex)
                                                str = .SubItems(iNameCol).Text
                                                hostNameSt = .SubItems(iNameCol + 1).Text
                                                ipAddrSt = .SubItems(iNameCol + 2).Text
                                            End With
                                            With lockOutList(iIndex)
                                                .entryOpt = 0
                                                .frIP = ipAddrSt
                                                .toIP = String.Empty
                                                .hostName = hostNameSt
                                            End With
                                        Next
                                        If (winAccList Is Nothing) Then
                                            AccessListEdit()
                                            AccessListUpdate()
                                        Else
                                            AccessListUpdate()
                                        End If
                                    End If
                                Else
                                    '  lock out ops on one or more IP addresses shown in list view?
                                    Dim str As String = "kz=uyXjBIe[b_TCG>rKiNhKC=JbHiRy[Hf;]ytV>Rz][]"
                                    Dim msgHead As String = Decrypt(str, String.Empty, String.Empty, decryptErr)
                                    '  info
                                    Dim sbSrc As New System.Text.StringBuilder
                                    If (iItems = 1) Then
                                        ' The all-rows lock out question has its own singular and
                                        ' plural opening texts, different from the accept
                                        ' command's, followed by the shared sentence and final
                                        ' line.
                                        str = "KdzgDVfp]mvJrHsaiqAr>nr_;PI>mzMYnBB``L`IHYelngZ]MS\IgroboUtdKCrBN>l`>jKEQlMJhcLvRgW?j]O?DdK^H_S[]"
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    Else
                                        str = "PNqZ=ObS@fvCKpur_wajORSejFl_lfX]PE[mezWOQ?n\nacGQXHCY?efMa=bRsQv\;jEYqthwRmtPjCNGY<Mfs^L\nXfm=HN?Xrq?=r]B["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    End If
                                    str = "lIU];M;>\B<jbaJg;KfKsOnjwyvkLjHm^xQgD<hewuAD>;nM>zHNcrdjCN=>EPNLlH@NxXgXgWOOfCFQP_@YJfvTCe`MNwq]V["
                                    sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    sbSrc.Append(vbNewLine)
                                    str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                    sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    Dim resp As Integer = MsgWin(sbSrc.ToString(), msgHead, 4, 4)
                                    sbSrc = Nothing
                                    If (resp = 6) Then
                                        lockOutList = New clsAccessList(iItems - 1) {}
                                        For iIndex = 0 To (iItems - 1)
                                            lockOutList(iIndex) = New clsAccessList()
                                            With lvwOnlineList.Items(iIndex)
                                                str = .SubItems(iNameCol).Text
                                                hostNameSt = .SubItems(iNameCol + 1).Text
                                                ipAddrSt = .SubItems(iNameCol + 2).Text
                                            End With
                                            With lockOutList(iIndex)
                                                .entryOpt = 0
                                                .frIP = ipAddrSt
                                                .toIP = String.Empty
                                                .hostName = hostNameSt
                                            End With
                                        Next
                                        If (winAccList Is Nothing) Then
                                            AccessListEdit()
                                            AccessListUpdate()
                                        Else
                                            AccessListUpdate()
                                        End If
                                    End If
                                End If
                            End If
                            ' Clearing the flag here lets the next online list command that is
                            ' waiting go ahead.
                            onlineListPopupBusy = False
                        ' Copy does not take the busy flag, because it only reads the list view
                        ' and writes gsCopyBuffer.
                        Case 13 'chat list - copy selected items
                            '  only use chat list?
                            '  adjust for certain view modes 
                            Dim iNameCol As Integer
                            If (chatListOnly = True) Then  'Feb 28, 2005
                                iNameCol = 1
                            Else
                                iNameCol = 0
                            End If
                            Dim sbTemp As New StringBuilder
                            Dim iItemIndex As Integer
                            Dim iSubItemIndex As Integer
                            Dim iItems As Integer = lvwOnlineList.Items.Count
                            Dim iSelItems As Integer = lvwOnlineList.SelectedItems.Count
                            Dim iSubItems As Integer
                            If (iItems > 0) Then
                                If (iSelItems > 0 AndAlso iSelItems < iItems) Then
                                    For iItemIndex = 0 To (iSelItems - 1)
                                        iSubItems = lvwOnlineList.SelectedItems(iItemIndex).SubItems.Count
                                        If (iSubItems > 0) Then
                                            ' Output starts at iNameCol, so in chatListOnly mode
                                            ' subitem 0 is left out.
                                            For iSubItemIndex = iNameCol To (iSubItems - 1)
                                                With lvwOnlineList.SelectedItems(iItemIndex).SubItems(iSubItemIndex)
                                                    ' The separator test counts from iNameCol, so the
                                                    ' first column written never gets a leading ", ".
                                                    ' Example: subitems [x, name, host, ip] with
                                                    ' iNameCol 1 give "name, host, ip." and not ", name,
                                                    ' host, ip.".
                                                    If ((iSubItemIndex - iNameCol) > 0) Then '  Feb 28, 2005
                                                        sbTemp.Append(", ")
                                                    End If
                                                    sbTemp.Append(.Text)
                                                End With
                                            Next
                                            sbTemp.Append(("." & vbNewLine))
                                        End If
                                    Next
                                Else
                                    For iItemIndex = 0 To (iItems - 1)
                                        iSubItems = lvwOnlineList.Items(iItemIndex).SubItems.Count
                                        If (iSubItems > 0) Then
                                            For iSubItemIndex = iNameCol To (iSubItems - 1)
                                                With lvwOnlineList.Items(iItemIndex).SubItems(iSubItemIndex)
                                                    If ((iSubItemIndex - iNameCol) > 0) Then '  Feb 28, 2005
                                                        sbTemp.Append(", ")
                                                    End If
                                                    sbTemp.Append(.Text)
                                                End With
                                            Next
                                            sbTemp.Append(("." & vbNewLine))
                                        End If
                                    Next
                                End If
                                If (sbTemp.Length > 0) Then
                                    gsCopyBuffer = sbTemp.ToString
                                End If
                            End If
                        ' Save builds the same text as the online list copy command, skipping the
                        ' columns before iNameCol, and writes it through CreateFile. Like copy, it
                        ' does not wait for or set the busy flag.
                        Case 14 'chat list - save selected items to file
                            '  only use chat list?
                            '  adjust for certain view modes 
                            Dim iNameCol As Integer
                            If (chatListOnly = True) Then  'Feb 28, 2005
                                iNameCol = 1
                            Else
                                iNameCol = 0
                            End If
                            Dim sbTemp As New StringBuilder
                            Dim iItemIndex As Integer
                            Dim iSubItemIndex As Integer
                            Dim iItems As Integer = lvwOnlineList.Items.Count
                            Dim iSelItems As Integer = lvwOnlineList.SelectedItems.Count
                            Dim iSubItems As Integer
                            If (iItems > 0) Then
                                If (iSelItems > 0 AndAlso iSelItems < iItems) Then
                                    For iItemIndex = 0 To (iSelItems - 1)
                                        iSubItems = lvwOnlineList.SelectedItems(iItemIndex).SubItems.Count
                                        If (iSubItems > 0) Then
                                            For iSubItemIndex = iNameCol To (iSubItems - 1)
                                                With lvwOnlineList.SelectedItems(iItemIndex).SubItems(iSubItemIndex)
                                                    If ((iSubItemIndex - iNameCol) > 0) Then '  Feb 28, 2005
                                                        sbTemp.Append(", ")
                                                    End If
                                                    sbTemp.Append(.Text)
                                                End With
                                            Next
                                            sbTemp.Append(("." & vbNewLine))
                                        End If
                                    Next
                                Else
                                    For iItemIndex = 0 To (iItems - 1)
                                        iSubItems = lvwOnlineList.Items(iItemIndex).SubItems.Count
                                        If (iSubItems > 0) Then
                                            For iSubItemIndex = iNameCol To (iSubItems - 1)
                                                With lvwOnlineList.Items(iItemIndex).SubItems(iSubItemIndex)
                                                    If ((iSubItemIndex - iNameCol) > 0) Then '  Feb 28, 2005
                                                        sbTemp.Append(", ")
                                                    End If
                                                    sbTemp.Append(.Text)
                                                End With
                                            Next
                                            sbTemp.Append(("." & vbNewLine))
                                        End If
                                    Next
                                End If
                                If (sbTemp.Length > 0) Then
                                    Dim saveFileDlg As New System.Windows.Forms.SaveFileDialog()
                                    With saveFileDlg
                                        .OverwritePrompt = True
                                        .AddExtension = True
                                        .DefaultExt = ".txt"
                                        .Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
                                        .FilterIndex = 1
                                        .ValidateNames = True
                                    End With
                                    If (saveFileDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                                        ' A False result from CreateFile shows a failure notice
                                        ' whose decrypted texts differ from those of the chat list
                                        ' save.
                                        If (Not CreateFile(saveFileDlg.FileName, sbTemp.ToString())) Then
                                            Dim sbSrc As New StringBuilder
                                            Dim MsgStr As String = "cOmfynoAIxBzUnk@uB=It<trZjr]OXu`buOLGTBjDLqImBn[]"
                                            Dim signatureStr As String = Decrypt(MsgStr, String.Empty, String.Empty, decryptErr)
                                            MsgStr = "s>x_?bHroLHWTHYSJ>?rGdjgZZfDbuf@ZNDF_S]dtOmHADoJP<YnvSx[]"
                                            sbSrc.Append(Decrypt(MsgStr, String.Empty, String.Empty, decryptErr))
                                            MsgWin(sbSrc.ToString(), signatureStr, 0, 4)
                                        End If
                                    End If
                                    sbTemp = Nothing
                                End If
                            End If
                        ' Remove deletes rows from both the list view and the onlineList array. A
                        ' partial selection removes only the selected rows, while no selection or
                        ' a full selection, after its own question, clears both completely.
                        Case 15 'chat list - remove
                            '  wait for other context menu ops on online list to finish
                            While (onlineListPopupBusy)
                                iOverflow += 1
                                'just in case (hopefully this won't happen)
                                If (iOverflow = 10000000000) Then
                                    onlineListPopupBusy = False
                                    Exit While
                                End If
                            End While
                            '  block other ops while doing this
                            onlineListPopupBusy = True
                            '  checks
                            Dim iIndex As Integer
                            Dim iItems As Integer
                            Dim iSelItems As Integer
                            Dim iSubItems As Integer
                            Dim iNameCol As Integer
                            Dim curItem As System.Windows.Forms.ListViewItem
                            Dim hostNameSt As String
                            Dim ipAddrSt As String
                            Dim serverNameSt As String
                            Dim serverHostNameSt As String
                            Dim connectToIPSt As String
                            Dim idName As String
                            Dim hostName As String
                            Dim ipAddress As String
                            Dim serverName As String
                            Dim serverHostName As String
                            Dim connectToIP As String
                            iItems = lvwOnlineList.Items.Count
                            iSelItems = lvwOnlineList.SelectedItems.Count
                            If (iItems > 0) Then
                                '  only use chat list?
                                '  adjust for certain view modes 
                                If (chatListOnly = True) Then  'Feb 28, 2005
                                    iNameCol = 1
                                Else
                                    iNameCol = 0
                                End If
                                If (iSelItems > 0 AndAlso iSelItems < iItems) Then
                                    '  remove selected items?
                                    Dim str As String = "\;;S]bsuhp[Xt@vKHDHAlvoxjAKeR\>ADaLA]XBYrDfFaQ;]\["
                                    Dim msgHead As String = Decrypt(str, String.Empty, String.Empty, decryptErr)
                                    '  info
                                    Dim sbSrc As New System.Text.StringBuilder
                                    If (iSelItems = 1) Then
                                        ' For a single selected row the question is built from
                                        ' three decrypted sentences and the shared final line; the
                                        ' plural form uses three different sentences.
                                        str = ";NRBoqn=^VBQHSJn`QwvoFziHEGBhqCQf^\P=^>yNMo=>ZvBvgmy_?e`_[iWiXszCiGwQ;be@b`LSDzAW@\wKeauVpZ[]"
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        str = "?OAhOWQ>iTZw[\VfHf?CPKtC]Od`BWaxXn>`EngwwL_>g>IZtYc[j<ERERuDUH;jwyAuqZQX?iVHj<^f`QK=vpZ]<=@[]"
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        str = "JftyGRrhLzuO[Zux^oowcTcse\?WS>Ul@<=AJMWPQ^xNJrrkvwSMuowD\wqv?^pkkvsIloetT[@o>ZCtMeTwe@yVn_vRM@W]q["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        sbSrc.Append(vbNewLine)
                                        str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    Else
                                        str = ";@^OQ[HIVuS;GlLyYhICAViqtJoqOuKDaR<OsxJNkOMzFej?rs>Lt^FN;mLU`qR_<PV<ij;@L;bS@OE@gnOMT`cKJ\xVf]a["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        str = "rJFEW]pJcU?XJ;`IfwS^jgrySUJwZTfW?KLzUzK_uLxnTwrZbgqk<bFUVamuifJuuDlw[]FDrzqME_@eaC\BPi_iHNgltvvjPyE]`["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        str = "DJBVElDL;YSWN?\IzJ`]OO=eFnHqnQKWHf`IDXsP@M?`ckqyyHfO=@<s;REd<czz<F[]>MQYFPYOmYyVBf]KOwJAFdltWcO]y["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                        sbSrc.Append(vbNewLine)
                                        str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    End If
                                    Dim resp As Integer = MsgWin(sbSrc.ToString(), msgHead, 4, 4)
                                    sbSrc = Nothing
                                    If (resp = 6) Then
                                        ' The loop always takes the last selected row. Removing it
                                        ' shrinks SelectedItems by one, and iSelItems is lowered
                                        ' to match, so the index stays valid until the count
                                        ' reaches zero.
                                        Do
                                            curItem = lvwOnlineList.SelectedItems(iSelItems - 1)
                                            With curItem
                                                str = .SubItems(iNameCol).Text
                                                hostNameSt = .SubItems(iNameCol + 1).Text
                                                ipAddrSt = .SubItems(iNameCol + 2).Text
                                                '  Feb 5, 2005
                                                serverNameSt = .SubItems(iNameCol + 3).Text
                                                ' Six columns identify a row: the name at iNameCol
                                                ' and five more after it, ending with the connect-to
                                                ' IP at iNameCol + 5. All six are read before the
                                                ' row is removed.
                                                serverHostNameSt = .SubItems(iNameCol + 4).Text
                                                connectToIPSt = .SubItems(iNameCol + 5).Text
                                            End With
                                            '  remove from listview
                                            With lvwOnlineList
                                                .BeginUpdate()
                                                ' The row leaves the list view before the array is
                                                ' searched, so the list view and onlineList are
                                                ' changed one row at a time in the same pass.
                                                .Items.Remove(curItem)
                                                .EndUpdate()
                                            End With
                                            '    remove from onlineList
                                            If (Not onlineList Is Nothing) Then
                                                ' A one-entry onlineList is dropped whole, without
                                                ' comparing its fields, on the assumption that it
                                                ' holds the row just removed.
                                                If (onlineList.Length = 1) Then
                                                    onlineList = Nothing
                                                Else
                                                    ' iSubItems is the write position for the entries
                                                    ' that stay while iIndex scans the whole array.
                                                    ' Entries are compacted in place.
                                                    iSubItems = 0
                                                    For iIndex = 0 To (onlineList.Length - 1)
                                                        With onlineList(iIndex)
                                                            idName = .name
                                                            hostName = .hostName
                                                            ipAddress = .IP.ToString
                                                            serverName = .serverName
                                                            serverHostName = .serverHostName
                                                            connectToIP = .connectToIP.ToString()
                                                        End With
                                                        ' An entry stays if any of the six fields differs.
                                                        ' Names and host names are compared after ToLower,
                                                        ' so "Bob" matches "bob", while both IP strings must
                                                        ' match exactly. Every entry equal on all six fields
                                                        ' is removed, not just the first.
                                                        If (Not String.Equals(str.ToLower, idName.ToLower) OrElse _
                                                           Not String.Equals(hostNameSt.ToLower, hostName.ToLower) OrElse _
                                                           Not String.Equals(ipAddrSt, ipAddress) OrElse _
                                                           Not String.Equals(serverNameSt.ToLower, serverName.ToLower) OrElse _
                                                           Not String.Equals(serverHostNameSt.ToLower, serverHostName.ToLower) OrElse _
                                                           Not String.Equals(connectToIPSt, connectToIP)) Then
                                                            ' Worked example: four entries with only index 1
                                                            ' matching. Index 0 stays where it is (write
                                                            ' position goes to 1), index 1 is skipped, index 2
                                                            ' moves to 1 and index 3 moves to 2. The write
                                                            ' position ends at 3.
                                                            If (iSubItems < iIndex) Then
                                                                onlineList(iSubItems) = onlineList(iIndex)
                                                            End If
                                                            iSubItems += 1
                                                        End If
                                                    Next
                                                    ' ReDim Preserve shrinks the array to the entries
                                                    ' that stay, 0 to 2 in the example above. When no
                                                    ' entry stays, onlineList becomes Nothing instead of
                                                    ' an empty array.
                                                    If (iSubItems > 0) Then
                                                        If (iSubItems < onlineList.Length) Then
                                                            '  shrink
                                                            ReDim Preserve onlineList(0 To iSubItems - 1)
                                                        End If
                                                    Else
                                                        onlineList = Nothing
                                                    End If
                                                End If
                                            End If
                                            ' The row count goes down once per pass whether or not
                                            ' a matching array entry was found.
                                            iSelItems -= 1
                                        Loop Until (iSelItems = 0)
                                    End If
                                Else
                                    '  remove item(s) listed in list view?
                                    Dim str As String = "\;;S]bsuhp[Xt@vKHDHAlvoxjAKeR\>ADaLA]XBYrDfFaQ;]\["
                                    Dim msgHead As String = Decrypt(str, String.Empty, String.Empty, decryptErr)
                                    '  info
                                    Dim sbSrc As New System.Text.StringBuilder
                                    str = "o<nqvo\mcK\;kVupI<PjHFIlWT@@mSbZtnM`wh>D<YRkS@qae=``ypPwVOjm`[uyedJxxVgs[uM<Z@fklyf_lxNzdVh]SUQ[]"
                                    sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    str = "z_IRg>daniPyFa@Nhx=otAfSSWC?[RFc^CNG@LaW]soB=_<j=HCBqHxc]dEU]^gnMVIEJDEuIeCjsNL[rzE@dLdv_aP][["
                                    sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    str = "rWVo;TTnUdr?kx<FBOGQYOQTZ[aCD@mwimMFykDTGjaW\AYjg\LksZ[s?<e=e<WfRxD`asHiXcN]<qRGqAnTxpq]=;tJEhs]G["
                                    sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    sbSrc.Append(vbNewLine)
                                    str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                    sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                    Dim resp As Integer = MsgWin(sbSrc.ToString(), msgHead, 4, 4)
                                    sbSrc = Nothing
                                    If (resp = 6) Then
                                        ' Removing all rows releases onlineList and empties the
                                        ' list view in one step, with no field-by-field matching.
                                        onlineList = Nothing
                                        With lvwOnlineList
                                            .BeginUpdate()
                                            .Items.Clear()
                                            .EndUpdate()
                                        End With
                                    End If
                                End If
                            End If
                            onlineListPopupBusy = False
                        ' Clear empties the online list and then makes it current again: in server
                        ' mode it rebuilds the list from the connected clients and tells the
                        ' others; in client mode it asks the connected servers.
                        Case 16 'chat list - clear
                            '  wait for other context menu ops on online list to finish
                            While (onlineListPopupBusy)
                                iOverflow += 1
                                'just in case (hopefully this won't happen)
                                If (iOverflow = 10000000000) Then
                                    onlineListPopupBusy = False
                                    Exit While
                                End If
                            End While
                            '  block other ops while doing this
                            onlineListPopupBusy = True
                            '  info
                            Dim str As String = "[eDDA[bB`hpoKhsIhlZTj?ZV;_MxhiNdikvsYXLwz]Z["
                            Dim msgHead As String = Decrypt(str, String.Empty, String.Empty, decryptErr)
                            Dim sbSrc As New System.Text.StringBuilder
                            ' The confirmation text depends on serverMode, with three decrypted
                            ' sentences for each mode and the shared final line.
                            If (serverMode) Then
                                str = "PzzkFXbcx`ejl^a>JNIAWTWuB>gVFYx;PRqimJaQs\Axd\wiO=ng`x>bbPD]?YN[sbVw]ei=ME=Nj_AkEDCyX`Gn>NhjIEe>s\EPA?cZGAMIY?xavwosi_Fv\irxpRALyU=gEAM]s["
                                sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                str = "_P?`;?PCQxpExv=[vNaZr=ZE_iZVJq^iPYq=FNy@Nto?HujZsJT_SQzgxd]^u^wJwxSc@;Eb^GnBjSQtUyT\sisy^Qk?zPbUuZEpQTVLjFNF<`g<@?hsdltIR=sWx?zTgOtAoxP[]"
                                sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                str = "KD?\iTFB^^Y?uYe`lrYSkyv\TyjuCcJKgxLtmja;SWht[>csiMimYGg?j^xkYNRQRlMfqfG;vKXwGxxrfOoD>L?oFCgGkuOgrZxPBBNqicNTUkqfED^HZjWMDq?G?DNDY_bCuOI;o]C["
                                sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                sbSrc.Append(vbNewLine)
                                str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                            Else
                                str = "CP=YXiE@uggWQi^Hs>?J_?yEjzMg<J?ZD@dqVMxEDxQa\NXgkcch^_ZXT?oUh\KAZl]okPRO>lrbsUP<DPPSrtUyO^mdonOzVP`weWdrGzv_aq^>uGo^tUPXt@dJbw`]Q^Fe_Vv[]"
                                sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                str = "KUOQFBFdOIjl\DsrUvyFDjf?iEFUTGFGwOLObnQZCVEG=zdSDjOC[VNI<rqok^HnLd?Ksp_mugg^TIw;WFJQIk>vzolEreKb[^qMk@fJDdPmWimnEEAANd=SSlq^^X_<iy=ryx=YR]>["
                                sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                str = "xBSSuLvVn[QB\OuhiOC>UhXSL`MOPlQB[Di>ubztPDmNTF<<zJ>LRhYjdYpHQFqZLo@rx;TI\<L[weP`LvxoEAgrslu]X["
                                sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                                sbSrc.Append(vbNewLine)
                                str = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                sbSrc.Append(Decrypt(str, String.Empty, String.Empty, decryptErr))
                            End If
                            Dim resp As Integer = MsgWin(sbSrc.ToString(), msgHead, 4, 4)
                            sbSrc = Nothing
                            ' Only a reply of 6 goes ahead. Any other reply leaves the list and
                            ' the connections as they were and just clears the busy flag.
                            If (resp = 6) Then
                                onlineList = Nothing
                                With lvwOnlineList
                                    .BeginUpdate()
                                    .Items.Clear()
                                    .EndUpdate()
                                End With
                                Dim iIndex As Integer
                                ' In server mode a slot counts only when it exists, has a
                                ' connectID, lies within disconnectClient and is not marked for
                                ' disconnection. The bounds test comes before
                                ' disconnectClient(iIndex), and AndAlso stops at the first failing
                                ' test, so a short disconnectClient array never gets an
                                ' out-of-range index.
                                If (serverMode) Then
                                    '  build online list from client connection
                                    '  status data
                                    Dim iSubItems As Integer = 0
                                    '  scan client connections
                                    For iIndex = 0 To (clientConnection.Length - 1)
                                        '  cell occupied?
                                        If (Not clientConnection(iIndex) Is Nothing AndAlso _
                                            iIndex < disconnectClient.Length AndAlso _
                                            Not clientConnection(iIndex).connectID Is Nothing AndAlso _
                                            Not disconnectClient(iIndex)) Then
                                            '  running as client?
                                            With clientConnection(iIndex).connectID
                                                ' Connections whose connectID has runAsServer set
                                                ' are other servers and are left out of the online
                                                ' list; they are sent updates below.
                                                If (Not .runAsServer) Then
                                                    '  allowed?
                                                    If (AccessListCheckOK(serverPrefs, .hostName, .IP.ToString())) Then
                                                        ' The array grows by one slot for each accepted
                                                        ' client, and iSubItems is both the new top index
                                                        ' and the count. Clients that fail AccessListCheckOK
                                                        ' with serverPrefs are left out.
                                                        ReDim Preserve onlineList(0 To iSubItems)
                                                        onlineList(iSubItems) = New ID(clientConnection(iIndex).connectID)
                                                        iSubItems += 1
                                                    End If
                                                End If
                                            End With
                                        End If
                                    Next
                                    '  display updated online list
                                    If (Not onlineList Is Nothing) Then
                                        ' The display only refreshes when at least one client was
                                        ' added. If none were, onlineList stays Nothing and the
                                        ' list view stays empty from the clear above.
                                        args(0) = onlineList
                                        Try
                                            ' Invoke runs the display delegate on the thread that
                                            ' owns the form. Any exception it raises is caught
                                            ' here and ignored, so the sends below still happen.
                                            Me.Invoke(dlmOnlineListDisplay, args)
                                        Catch exc1 As Exception
                                        End Try
                                    End If
                                    '  send updates to clients
                                    For iIndex = 0 To (clientConnection.Length - 1)
                                        '  cell occupied?
                                        If (Not clientConnection(iIndex) Is Nothing AndAlso _
                                            iIndex < disconnectClient.Length AndAlso _
                                            Not clientConnection(iIndex).connectID Is Nothing AndAlso _
                                            Not disconnectClient(iIndex) AndAlso _
                                            clientConnection(iIndex).connectID.runAsServer) Then
                                            '  stream connected?
                                            If (Not clientConnection(iIndex).socketStream Is Nothing) Then
                                                '  send online list from client (typically due to access list change)
                                                Try
                                                    ' Each connection that runs as a server and has a
                                                    ' socketStream gets its own OnlineListRequest. The
                                                    ' message object is stored in that connection's
                                                    ' sendMsg before being written.
                                                    With clientConnection(iIndex)
                                                        '  build message
                                                        .sendMsg = New InstantMessage(.connectID, MessageType.OnlineListRequest)
                                                        ' Server mode sets localUpdate and attaches
                                                        ' serverPrefs. The client-mode send below attaches
                                                        ' clientPrefs and does not set localUpdate.
                                                        .sendMsg.msgOnlineListRequest.localUpdate = True
                                                        .sendMsg.msgOnlineListRequest.userPrefs = serverPrefs
                                                        '  send message
                                                        .netWriter.Write(.sendMsg.GetMsgStr())
                                                        .netWriter.Flush()
                                                    End With
                                                Catch exc1 As Exception
                                                    ' Send errors are shown only when errMsgOn is set;
                                                    ' the message box shows a decrypted prefix followed
                                                    ' by the exception's own message. Otherwise the
                                                    ' failure is silent.
                                                    If (errMsgOn) Then
                                                        '  inform user
                                                        Dim errMsgStr As String = "Fy`JD_ULhSzTiyN?h_FjH`qPlBPOyHJ@ShxmXG;P]zqAAk_@lySAMTPTzJgrmiqWJs`rv>?u=zz]A["
                                                        Dim errDecrypt As String
                                                        Dim msgHead1 As String = Decrypt(errMsgStr, String.Empty, String.Empty, errDecrypt)
                                                        MessageBox.Show(msgHead1 & exc1.Message)
                                                    End If
                                                End Try
                                            End If
                                        End If
                                    Next
                                    '  send updates to other servers
                                    '  refresh other servers (server mode)
                                    If (Not serverConnection Is Nothing) Then
                                        ' Every serverConnection slot with a connectID and an open
                                        ' socketStream gets the same server-mode request, with
                                        ' localUpdate set and serverPrefs attached.
                                        For iIndex = 0 To (serverConnection.Length - 1)
                                            '  connection exists?
                                            If (Not serverConnection(iIndex) Is Nothing AndAlso _
                                                Not serverConnection(iIndex).connectID Is Nothing AndAlso _
                                                Not serverConnection(iIndex).socketStream Is Nothing) Then
                                                '  send online list from client (typically due to access list change)
                                                Try
                                                    With serverConnection(iIndex)
                                                        '  build message
                                                        .sendMsg = New InstantMessage(.connectID, MessageType.OnlineListRequest)
                                                        .sendMsg.msgOnlineListRequest.localUpdate = True
                                                        .sendMsg.msgOnlineListRequest.userPrefs = serverPrefs
                                                        '  send message
                                                        .netWriter.Write(.sendMsg.GetMsgStr())
                                                        .netWriter.Flush()
                                                    End With
                                                Catch exc1 As Exception
                                                    If (errMsgOn) Then
                                                        '  inform user
                                                        Dim errMsgStr As String = "Fy`JD_ULhSzTiyN?h_FjH`qPlBPOyHJ@ShxmXG;P]zqAAk_@lySAMTPTzJgrmiqWJs`rv>?u=zz]A["
                                                        Dim errDecrypt As String
                                                        Dim msgHead1 As String = Decrypt(errMsgStr, String.Empty, String.Empty, errDecrypt)
                                                        MessageBox.Show(msgHead1 & exc1.Message)
                                                    End If
                                                End Try
                                            End If
                                        Next
                                    End If
                                Else
                                    '  refresh other servers (client mode)
                                    If (Not serverConnection Is Nothing) Then
                                        ' In client mode no list is rebuilt locally. Each
                                        ' connected server gets an OnlineListRequest carrying
                                        ' clientPrefs, and the online list stays empty until a
                                        ' reply fills it through code elsewhere.
                                        For iIndex = 0 To (serverConnection.Length - 1)
                                            '  connection exists?
                                            If (Not serverConnection(iIndex) Is Nothing AndAlso _
                                                Not serverConnection(iIndex).connectID Is Nothing AndAlso _
                                                Not serverConnection(iIndex).socketStream Is Nothing) Then
                                                '  send online list from client (typically due to access list change)
                                                Try
                                                    With serverConnection(iIndex)
                                                        '  build message
                                                        .sendMsg = New InstantMessage(.connectID, MessageType.OnlineListRequest)
                                                        .sendMsg.msgOnlineListRequest.userPrefs = clientPrefs
                                                        '  send message
                                                        .netWriter.Write(.sendMsg.GetMsgStr())
                                                        .netWriter.Flush()
                                                    End With
                                                Catch exc1 As Exception
                                                    If (errMsgOn) Then
                                                        '  inform user
                                                        Dim errMsgStr As String = "Fy`JD_ULhSzTiyN?h_FjH`qPlBPOyHJ@ShxmXG;P]zqAAk_@lySAMTPTzJgrmiqWJs`rv>?u=zz]A["
                                                        Dim errDecrypt As String
                                                        Dim msgHead1 As String = Decrypt(errMsgStr, String.Empty, String.Empty, errDecrypt)
                                                        MessageBox.Show(msgHead1 & exc1.Message)
                                                    End If
                                                End Try
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                            onlineListPopupBusy = False
                        ' Send takes the busy flag and disables mniListSendMsg for the length of
                        ' SendMessageDirect, so the item cannot be chosen again while the send
                        ' runs. The catch block enables it again if the send throws.
                        Case 21 'popup menu send message
                            '  wait for other context menu ops on online list to finish
                            While (onlineListPopupBusy)
                                iOverflow += 1
                                'just in case (hopefully this won't happen)
                                If (iOverflow = 10000000000) Then
                                    onlineListPopupBusy = False
                                    Exit While
                                End If
                            End While
                            '  block other ops while doing this
                            onlineListPopupBusy = True
                            Me.mniListSendMsg.Enabled = False
                            SendMessageDirect()
                            Me.mniListSendMsg.Enabled = True
                            onlineListPopupBusy = False
                        Case 22 'popup menu receive message
                            '  wait for other context menu ops on online list to finish
                            While (onlineListPopupBusy)
                                iOverflow += 1
                                'just in case (hopefully this won't happen)
                                If (iOverflow = 10000000000) Then
                                    onlineListPopupBusy = False
                                    Exit While
                                End If
                            End While
                            '  block other ops while doing this
                            onlineListPopupBusy = True
                            ' Reading a message runs under the busy flag, so no other online list
                            ' command can start until ReadMessage returns.
                            ReadMessage()
                            onlineListPopupBusy = False
                        ' Clear note works only in chatListOnly mode with a non-empty list and an
                        ' existing onlineList. Otherwise it does nothing except take and release
                        ' the busy flag.
                        Case 23 'popup menu clear note
                            '  wait for other context menu ops on online list to finish
                            While (onlineListPopupBusy)
                                iOverflow += 1
                                'just in case (hopefully this won't happen)
                                If (iOverflow = 10000000000) Then
                                    onlineListPopupBusy = False
                                    Exit While
                                End If
                            End While
                            '  block other ops while doing this
                            onlineListPopupBusy = True
                            '  checks
                            Dim iIndex As Integer
                            Dim iItems As Integer
                            Dim iSelItems As Integer
                            Dim iSubItems As Integer
                            Dim curItem As System.Windows.Forms.ListViewItem
                            Dim str As String
                            Dim hostNameSt As String
                            Dim ipAddrSt As String
                            Dim serverNameSt As String
                            Dim serverHostNameSt As String
                            Dim connectToIPSt As String
                            Dim idName As String
                            Dim hostName As String
                            Dim iPAddress As String
                            Dim serverName As String
                            Dim serverHostName As String
                            Dim connectToIP As String
                            iItems = lvwOnlineList.Items.Count
                            iSelItems = lvwOnlineList.SelectedItems.Count
                            If (Not onlineList Is Nothing AndAlso _
                                iItems > 0 AndAlso _
                                chatListOnly) Then
                                ' A partial selection clears the notes of the selected rows only.
                                ' No selection or a full selection clears every note. This test
                                ' uses not-equal where the other commands use less-than; both mean
                                ' the same here, because the selected count can never exceed the
                                ' row count.
                                If (iSelItems > 0 AndAlso iSelItems <> iItems) Then
                                    '  clear note for selected entries
                                    For iIndex = 0 To (iSelItems - 1)
                                        '  clear from list view
                                        With lvwOnlineList
                                            ' A row's note cell is written only when it is not
                                            ' already empty, which avoids redrawing rows that need
                                            ' no change.
                                            If (Not String.Equals( _
                                                .SelectedItems(iIndex).SubItems(0).Text, String.Empty)) Then
                                                .BeginUpdate()
                                                .SelectedItems(iIndex).SubItems(0).Text = String.Empty
                                                .EndUpdate()
                                            End If
                                        End With
                                        '  clear from onlineList
                                        curItem = lvwOnlineList.SelectedItems(iIndex)
                                        With curItem
                                            ' The fixed indexes 1 to 6 match the chatListOnly
                                            ' layout guaranteed by the check above: the note sits
                                            ' in subitem 0 and the six identifying fields follow
                                            ' it.
                                            str = .SubItems(1).Text
                                            hostNameSt = .SubItems(2).Text
                                            ipAddrSt = .SubItems(3).Text
                                            '  Feb 5, 2005
                                            serverNameSt = .SubItems(4).Text
                                            serverHostNameSt = .SubItems(5).Text
                                            connectToIPSt = .SubItems(6).Text
                                        End With
                                        For iSubItems = 0 To (onlineList.Length - 1)
                                            With onlineList(iSubItems)
                                                idName = .name
                                                hostName = .hostName
                                                iPAddress = .IP.ToString
                                                serverName = .serverName
                                                serverHostName = .serverHostName
                                                connectToIP = .connectToIP.ToString()
                                            End With
                                            ' Unlike remove, every field here must match exactly,
                                            ' including letter case. A row whose name differs from
                                            ' its array entry only in case finds no match and
                                            ' keeps its note in onlineList.
                                            If (String.Equals(str, idName) AndAlso _
                                               String.Equals(hostNameSt, hostName) AndAlso _
                                               String.Equals(ipAddrSt, iPAddress) AndAlso _
                                               String.Equals(serverNameSt, serverName) AndAlso _
                                               String.Equals(serverHostNameSt, serverHostName) AndAlso _
                                               String.Equals(connectToIPSt, connectToIP)) Then
                                                ' Only the first matching entry loses its note. Exit
                                                ' For stops the search, so a second identical entry
                                                ' keeps its note.
                                                onlineList(iSubItems).note = String.Empty
                                                Exit For
                                            End If
                                        Next
                                    Next
                                Else
                                    '  clear note for all entries
                                    With lvwOnlineList
                                        '  clear list view entries
                                        For iIndex = 0 To (iItems - 1)
                                            ' Clearing all notes resets every non-empty note cell
                                            ' in the list view inside its own BeginUpdate and
                                            ' EndUpdate pair.
                                            If (Not String.Equals( _
                                                .Items(iIndex).SubItems(0).Text, String.Empty)) Then
                                                .BeginUpdate()
                                                .Items(iIndex).SubItems(0).Text = String.Empty
                                                .EndUpdate()
                                            End If
                                        Next
                                    End With
                                    '  clear all entries from onlineList
                                    For iIndex = 0 To (onlineList.Length - 1)
                                        ' Every onlineList entry with a non-empty note is reset.
                                        ' Because this runs over the whole array, entries that
                                        ' have no row in the list view are cleared too.
                                        If (Not String.Equals(onlineList(iIndex).note, String.Empty)) Then
                                            onlineList(iIndex).note = String.Empty
                                        End If
                                    Next
                                End If
                            End If
                            onlineListPopupBusy = False
                    End Select
                ' Copies the host identity label into gsCopyBuffer as it is shown.
                Case sim.elementID.hostNameStatusLabel
                    Select Case iOpMode
                        Case 91
                            gsCopyBuffer = labHostID.Text
                    End Select
            End Select
        Catch exc As Exception
            ' Exceptions are matched to the same control and command as the failed call, but most
            ' branches are empty, so the error is dropped without a message and partial edits
            ' stay.
            Select Case giObjectID
                Case sim.elementID.msgInputRichTextBox
                    Select Case iOpMode
                        Case 1 'undo message input
                        Case 2 'redo message input
                        Case 3 'cut message input
                        Case 4 'copy message input
                        Case 5 'paste message input
                        Case 6 'delete from message input
                        Case 7 'select all message input
                    End Select
                Case sim.elementID.msgDispRichTextBox
                    Select Case iOpMode
                        Case 91
                        Case 92
                        Case 93
                        Case 94
                        Case 95
                    End Select
                Case sim.elementID.statusListView
                    Select Case iOpMode
                        Case 91
                        Case 92
                        Case 93
                        Case 94
                        Case 96
                    End Select
                Case sim.elementID.serverInfoStatusLabel
                    Select Case iOpMode
                        Case 91
                    End Select
                Case sim.elementID.chatListView
                    Select Case iOpMode
                        Case 11 'accept only
                        Case 12 'lock out
                        Case 13 'copy selected items
                        Case 14 'save selected items to file
                        Case 17 'clear
                    End Select
                Case sim.elementID.onlineListView
                    Select Case iOpMode
                        Case 11 'chat list - accept
                        Case 12 'chat list - lock out
                        Case 21 'popup menu send message
                            ' A throw inside the send command would otherwise leave mniListSendMsg
                            ' disabled, so it is enabled again here.
                            Me.mniListSendMsg.Enabled = True
                        Case 22 'popup menu receive message
                        Case 23 'popup menu clear note
                        Case 31
                        Case 41
                    End Select
                    ' Any exception from an online list command clears onlineListPopupBusy, so
                    ' later commands do not wait for a flag that no running command will clear.
                    onlineListPopupBusy = False
                Case sim.elementID.hostNameStatusLabel
                    Select Case iOpMode
                        Case 91
                            ' The host label copy is tried again here. If the label text can be
                            ' read this time, gsCopyBuffer gets it.
                            gsCopyBuffer = labHostID.Text
                    End Select
            End Select
        End Try
    End Sub

End Class
