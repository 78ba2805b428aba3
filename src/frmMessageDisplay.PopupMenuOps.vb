' Routes the Edit commands from the main menu and the popup menus into one dispatcher,
' PopupMenuOps. It picks the target control by giObjectID (2100 reply box, 2200 sender list, 2300
' message display) and the action by a mode number. Reply box edits rebuild rtbReply.Text by
' splicing strings, then patch the selection saved in the current replyUndoList entry; undo and
' redo move replyUndoList.currentIndex and restore the saved text and selection. Copy, cut and
' paste go through gsCopyBuffer rather than the Windows clipboard. Sender list commands either
' rebuild acceptOnlyList or lockOutList after a Yes from MsgWin, or export rows as text lines.
#Region " Imported Namespaces "
Imports System
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
#End Region

Partial Friend Class frmMessageDisplay
    Inherits System.Windows.Forms.Form

#Region " Contstants and Variables "
#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Each menu handler passes only a mode number, so giObjectID must already name the target
    ''' control when a menu item is clicked. A mode that does not belong to that target falls
    ''' through to Case Else and does nothing; for example, mode 91 from the main menu while
    ''' giObjectID is 2100 has no effect.
    ''' </summary>
    Private Sub PopupMenuOps(ByVal iOpMode As Integer)
        ' Passed as the last argument to every Decrypt call in the sender list and Save As
        ' branches.
        Dim strDecryptErr As String
        Try
            ' The outer Select chooses the control and the inner Select chooses the action. Codes
            ' 1 to 7 act on rtbReply, 11 to 14 on lvwSenderList, and 91, 93 and 94 on rtbMsgDisp.
            Select Case giObjectID
                Case 2100 ' frmMessage (textbox fields)
                    Select Case iOpMode
                        Case 1 ' undo
                            Dim stackEntry As UndoEntry
                            ' The flag stays True for the whole time rtbReply.Text and the
                            ' selection are being restored, and it is cleared after the restore
                            ' finishes.
                            gbReplyUndoRedoOps = True ' flag UndoRedo operation

                            ' Undo needs at least one earlier entry; at index 0 nothing is
                            ' restored.
                            If replyUndoList.currentIndex > 0 Then
                                ' When lastReplyUndoEntry is set, the first undo does not step
                                ' back. It clears the flag and reshows the entry already at
                                ' currentIndex. For example, with currentIndex 3 and the flag
                                ' True, the first undo shows entry 3 and the next undo shows entry
                                ' 2.
                                If lastReplyUndoEntry Then
                                    lastReplyUndoEntry = False
                                Else
                                    replyUndoList.currentIndex -= 1
                                End If

                                Dim stackPtr As Integer = replyUndoList.currentIndex
                                ' The text and caret are restored only when GetUndoElement reports
                                ' success for that index. On False, currentIndex has already moved
                                ' but the box is left unchanged.
                                If replyUndoList.GetUndoElement(stackEntry, stackPtr) Then
                                    With rtbReply
                                        .Text = stackEntry.textStr
                                        .SelectionStart = stackEntry.selStart
                                        .SelectionLength = stackEntry.selLength
                                    End With
                                End If
                            End If

                            ' This is reached whether or not an entry was restored.
                            gbReplyUndoRedoOps = False ' Unflag UndoRedo operation
                        Case 2 ' redo
                            Dim stackEntry As UndoEntry
                            gbReplyUndoRedoOps = True ' flag UndoRedo operation

                            ' Valid indexes run from 0 to length - 1, so redo may only advance
                            ' while a later entry exists. For example, with length 4, index 2
                            ' moves to 3 and shows entry 3; at index 3 redo does nothing.
                            Dim stackLen As Integer = replyUndoList.length
                            If replyUndoList.currentIndex < stackLen - 1 Then
                                replyUndoList.currentIndex += 1
                                Dim stackPtr As Integer = replyUndoList.currentIndex
                                ' The same restore steps as undo, applied to the entry after the
                                ' one shown before.
                                If replyUndoList.GetUndoElement(stackEntry, stackPtr) Then
                                    With rtbReply
                                        .Text = stackEntry.textStr
                                        .SelectionStart = stackEntry.selStart
                                        .SelectionLength = stackEntry.selLength
                                    End With
                                End If
                            End If

                            gbReplyUndoRedoOps = False ' Unflag UndoRedo operation
                        ' Cut works only on a non-empty box with a non-empty selection. It copies
                        ' the selected text into gsCopyBuffer, rebuilds the text without it, and
                        ' leaves the caret where the selection began.
                        Case 3 ' cut
                            Dim replyTextContent As String = rtbReply.Text
                            If Not String.Equals(replyTextContent, String.Empty) Then
                                Dim selStartPtr As Integer = rtbReply.SelectionStart
                                Dim selLen As Integer = rtbReply.SelectionLength

                                ' With no selection, cut does nothing at all, and gsCopyBuffer
                                ' keeps its old value.
                                If selLen > 0 Then
                                    Dim selectedTextStr As String = rtbReply.Text. _
                                     Substring(rtbReply.SelectionStart, rtbReply. _
                                     SelectionLength)

                                    gsCopyBuffer = selectedTextStr
                                    Dim preStr As String
                                    Dim postStr As String

                                    ' Substring(0, 0) would also give an empty string. The
                                    ' explicit branch just makes the prefix empty when the
                                    ' selection starts at the beginning.
                                    If selStartPtr > 0 Then
                                        preStr = replyTextContent.Substring(0, selStartPtr)
                                    Else
                                        preStr = String.Empty
                                    End If

                                    ' postStrChkPosn is the first index after the selection. The
                                    ' suffix exists only when that index is inside the text; for
                                    ' example, with "abcdef", start 2 and length 2, it is 4, so
                                    ' postStr is "ef".
                                    Dim postStrChkPosn As Integer = selStartPtr + selLen
                                    Dim textLen As Integer = replyTextContent.Length

                                    If postStrChkPosn < textLen Then
                                        postStr = replyTextContent.Substring(postStrChkPosn, textLen - postStrChkPosn)
                                    Else
                                        postStr = String.Empty
                                    End If

                                    ' Continuing the example, "ab" & "ef" gives "abef", and the
                                    ' caret is set back to index 2.
                                    replyTextContent = preStr & postStr

                                    ' Assigning Text resets the box's selection, so SelectionStart
                                    ' is set again straight after, to where the removed text was.
                                    rtbReply.Text = replyTextContent
                                    rtbReply.SelectionStart = selStartPtr

                                    ' The current undo entry is corrected to match the caret after
                                    ' the cut, so a later undo or redo that lands on this entry
                                    ' places the caret where the cut left it rather than restoring
                                    ' the old selection.
                                    If Not replyUndoList.entry(replyUndoList.currentIndex).selStart = selStartPtr Then
                                        replyUndoList.entry(replyUndoList.currentIndex).selStart = selStartPtr
                                    End If

                                    ' Selection length is zeroed in the undo entry because the cut
                                    ' text no longer exists.
                                    replyUndoList.entry(replyUndoList.currentIndex).selLength = 0

                                End If
                            End If
                        ' Copy leaves the box unchanged and writes only gsCopyBuffer. An empty box
                        ' leaves the buffer untouched.
                        Case 4 ' copy
                            Dim replyTextContent As String = rtbReply.Text
                            If Not String.Equals(replyTextContent, String.Empty) Then
                                Dim selStartPtr As Integer = rtbReply.SelectionStart
                                Dim selLen As Integer = rtbReply.SelectionLength

                                ' With a selection, only the selected span is copied.
                                If selLen > 0 Then
                                    gsCopyBuffer = replyTextContent.Substring(selStartPtr, selLen)
                                Else
                                    ' With no selection, the whole text is copied instead of
                                    ' nothing.
                                    gsCopyBuffer = rtbReply.Text
                                End If
                            End If
                        ' Paste replaces the current selection, or inserts at the caret when
                        ' nothing is selected, using the text in gsCopyBuffer. The caret then goes
                        ' just after the inserted text.
                        Case 5 ' paste
                            Dim replyTextContent As String = rtbReply.Text
                            Dim selStartPtr As Integer = rtbReply.SelectionStart
                            Dim selLen As Integer = rtbReply.SelectionLength
                            Dim rtbContent As String = rtbReply.Text

                            ' An empty buffer makes paste do nothing, so the box and the undo
                            ' entry stay as they were.
                            If Not String.Equals(gsCopyBuffer, string.Empty) Then
                                Dim preStr As String
                                Dim postStr As String

                                If selStartPtr > 0 Then
                                    preStr = replyTextContent.Substring(0, selStartPtr)
                                Else
                                    preStr = String.Empty
                                End If

                                ' The suffix starts after the selected span, so any selected text
                                ' is dropped and replaced by the buffer contents.
                                Dim postStrChkPosn As Integer = selStartPtr + selLen
                                Dim textLen As Integer = replyTextContent.Length

                                If postStrChkPosn < textLen Then
                                    postStr = replyTextContent.Substring(postStrChkPosn, textLen - postStrChkPosn)
                                Else
                                    postStr = String.Empty
                                End If

                                ' For example, with "hello", the caret at 5, no selection and a
                                ' buffer of " world", the prefix is "hello", the suffix is empty,
                                ' and the result is "hello world".
                                replyTextContent = preStr & gsCopyBuffer & postStr

                                rtbReply.Text = replyTextContent

                                ' The caret lands after the pasted text; in the example, 5 + 6 =
                                ' 11, the end of "hello world".
                                Dim selPosn As Integer = selStartPtr + gsCopyBuffer.Length
                                rtbReply.SelectionStart = selPosn

                                ' The current undo entry's caret is synced to the new position,
                                ' and its selection length is cleared.
                                If Not replyUndoList.entry(replyUndoList.currentIndex).selStart = selPosn Then
                                    replyUndoList.entry(replyUndoList.currentIndex).selStart = selPosn
                                End If

                                replyUndoList.entry(replyUndoList.currentIndex).selLength = 0

                            End If
                        ' Delete removes the selection without touching gsCopyBuffer. With no
                        ' selection it clears the whole box rather than a single character.
                        Case 6 ' Delete
                            Dim replyTextContent As String = rtbReply.Text
                            If Not String.Equals(replyTextContent, string.Empty) Then
                                 Dim selStartPtr As Integer = rtbReply.SelectionStart
                                 Dim selLen As Integer = rtbReply.SelectionLength

                                ' This uses the same prefix/suffix splice as cut, minus the buffer
                                ' write; selectedTextStr is built here but is not stored anywhere.
                                If selLen > 0 Then
                                    Dim selectedTextStr As String = replyTextContent.Substring(selStartPtr, selLen)
                                    Dim preStr As String
                                    Dim postStr As String

                                    If selStartPtr > 0 Then
                                        preStr = replyTextContent.Substring(0, selStartPtr)
                                    Else
                                        preStr = String.Empty
                                    End If

                                    Dim postStrChkPosn As Integer = selStartPtr + selLen
                                    Dim textLen As Integer = replyTextContent.Length

                                    If postStrChkPosn < textLen Then
                                        postStr = replyTextContent.Substring(postStrChkPosn, textLen - postStrChkPosn)
                                    Else
                                        postStr = String.Empty
                                    End If

                                    replyTextContent = preStr & postStr

                                    rtbReply.Text = replyTextContent
                                    rtbReply.SelectionStart = selStartPtr

                                    If Not replyUndoList.entry(replyUndoList.currentIndex).selStart = selStartPtr Then
                                        replyUndoList.entry(replyUndoList.currentIndex).selStart = selStartPtr
                                    End If

                                    replyUndoList.entry(replyUndoList.currentIndex).selLength = 0
                                Else
                                    ' The empty-selection path also resets the current undo
                                    ' entry's caret and selection to 0, matching the empty box.
                                    rtbReply.Text = String.Empty
                                    replyUndoList.entry(replyUndoList.currentIndex).selStart = 0
                                    replyUndoList.entry(replyUndoList.currentIndex).selLength = 0
                                End If
                            End If
                        ' Select all stops at the last character that is not whitespace. For
                        ' example, with "abc" followed by two spaces and a line break, the trimmed
                        ' length is 3, so only "abc" is selected.
                        Case 7
                            ' select all
                            If rtbReply.SelectionLength <> rtbReply.Text.TrimEnd().Length Then
                                ' The reselect is skipped when the selection length already equals
                                ' the trimmed length, even if the selection starts elsewhere.
                                rtbReply.SelectionStart = 0
                                rtbReply.SelectionLength = rtbReply.Text.TrimEnd().Length
                            End If
                    End Select

                    ' Every reply box action returns keyboard focus to rtbReply after the command
                    ' runs. Focus is tried only when the box is both enabled and visible.
                    If rtbReply.Enabled AndAlso rtbReply.Visible Then
                        rtbReply.Focus()
                    End If
                ' Sender list commands act on the selected rows only when some, but not all, rows
                ' are selected. With no selection, or every row selected, they act on every row.
                Case 2200 ' frmAccessControl
                    Select Case iOpMode
                        ' Adding to the accept list asks for confirmation through MsgWin first. On
                        ' Yes it replaces acceptOnlyList with one entry per chosen row, then
                        ' refreshes the access list window.
                        Case 11 ' Add to Accept List
                            Dim itemCount As Integer = lvwSenderList.Items.Count
                            Dim selItemCount As Integer = lvwSenderList.SelectedItems.Count

                            ' An empty list skips the whole command, with no prompt.
                            If itemCount > 0 Then
                                If selItemCount > 0 AndAlso selItemCount < itemCount Then
                                    ' The caption and message text are stored encoded and decoded
                                    ' with Decrypt at run time. The first decoded value goes to
                                    ' MsgWin as its second argument, and the later pieces are
                                    ' joined into the message body.
                                    Dim strCrypt As String = "Ky]]VuLCcIBgcRkLZUAejYdJ`Wi`Wr]evnLaKNOuhObPBYV[]"
                                    Dim strPassword As String = Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr)
                                    Dim strMsg As New StringBuilder()
                                    ' The singular or plural wording is chosen by the selection
                                    ' count. Both forms end with the same closing line after a
                                    ' line break.
                                    If selItemCount = 1 Then
                                        strCrypt = "qkyRS\F[nFsd_nhVaDVxqiIKO]sX>wq;?fVhLH]RfVqK]EI\cM@YBKLdVjBRX]" & _
                                            ">okktyE=sBO>JP\fK=NBRqkp;=mof]Q["
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                        strCrypt = "cAEbagsOKqFCDqkI_?sNTFhGjLeW;oCooC_xYXhkGDCwEp;uQ\YWMAz@Nd" & _
                                            "esMXHf?NCU<JdKfkuKzP_bXUj<fAHW>?WzG[l]F["
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                        strMsg.Append(vbCrLf)
                                        strCrypt = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                    Else
                                        strCrypt = "\whxgnlBtZBBZcXosPucbK\Ir\qqhWWe?d^tBLP;?UZDsGIz[\p\J@daWr" & _
                                            "yhjzVwjMe\Z`;Or_C\xggx?_\tCuto_YAmKbRAbyR];["
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                        strCrypt = "@=D=`JYFAmcj\dF_u;=IAmjXF`^;o@dJd^tlQ]boyKROHfCYQ@_KkqrllutX" & _
                                            "aETdtKGDwBx]pWwfZZuO?oC^tHF>rjfJXVI]u["
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                        strMsg.Append(vbCrLf)
                                        strCrypt = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                    End If
                                    ' Arguments 4, 4 select the prompt style, and the return value
                                    ' is compared with DialogResult.Yes to decide whether to
                                    ' proceed.
                                    Dim intAnswer As Integer = MsgWin(strMsg.ToString(), strPassword, 4, 4)
                                    strMsg = Nothing
                                    ' The list is built only when MsgWin returns Yes. Any other
                                    ' answer leaves acceptOnlyList as it was.
                                    If intAnswer = DialogResult.Yes Then
                                        Dim index As Integer
                                        ' ReDim without Preserve discards every earlier entry.
                                        ' Afterwards the accept list holds exactly the confirmed
                                        ' rows, with indexes 0 to selItemCount - 1.
                                        ReDim acceptOnlyList(selItemCount - 1)
                                        For index = 0 To selItemCount - 1
                                            ' Each slot is a fresh clsAccessList, because ReDim
                                            ' leaves object slots set to Nothing.
                                            acceptOnlyList(index) = New clsAccessList()
                                            Dim userName As String
                                            Dim hostName As String
                                            Dim senderIPAddr As String
                                            ' The columns are read by position: sub-item 1 becomes
                                            ' hostName and sub-item 2 becomes the from-address.
                                            ' Each row therefore needs at least three sub-items,
                                            ' or the indexer throws and the Catch ends the
                                            ' command.
                                            With lvwSenderList.SelectedItems(index)
                                                userName = .SubItems(0).Text
                                                hostName = .SubItems(1).Text
                                                senderIPAddr = .SubItems(2).Text
                                            End With
                                            ' Each entry is written with entryOpt 0, frIP set to
                                            ' the row's address, and toIP left empty.
                                            With acceptOnlyList(index)
                                                .entryOpt = 0
                                                .frIP = senderIPAddr
                                                .toIP = string.Empty
                                                .hostName = hostName
                                            End With
                                        Next index
                                        ' When winAccList does not exist yet, AccessListEdit is
                                        ' called before AccessListUpdate. When it already exists,
                                        ' only the update runs.
                                        If winAccList Is Nothing Then
                                            AccessListEdit()
                                            AccessListUpdate()
                                        Else
                                            AccessListUpdate()
                                        End If
                                    End If
                                Else
                                    ' This is the all-rows branch: it covers no selection, or
                                    ' every row selected. It uses its own encoded caption and
                                    ' message, again worded by row count.
                                    Dim strCrypt As String = "kk_p?RysgvKymGngr[Cmdn<`^jVDOGrIXXbkiObtauTsNa\[]"
                                    Dim strPassword As String = Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr)
                                    Dim strMsg As New StringBuilder()
                                    If itemCount = 1 Then
                                        strCrypt = "wTLxOovXwqb`yiu<mmKRzxil;=ElyMYypX?\VOfOZmxHZTHD`MDhgxEIvC[xY" & _
                                           "fTTpzFLvosT@jkBCtt]yZJF[[YbVKeYo@I]^["
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                    Else
                                        strCrypt = ";^qSebiyeSDPxu;xMvxuwOY@NaxI^mdZg\JOP=Xjj`<uhv_CoG_XslNZozynZS" & _
                                            "PwVZFVAVK@ItWKDqJw<p?]FJ@>_LiBUoSWa\elYHisk]d["
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                    End If
                                    ' The shared tail of the message is appended after either
                                    ' wording, followed by a line break and the same closing line
                                    ' used in the selected-rows prompt.
                                    strCrypt = "V]tQnJFiHe@YH\zIFiaMdjRi^niVq\SpdLlT]jfB?ZSxSqvjoUyPZuxnLact`\AAFW?_X" & _
                                        "BdDuL=KmC?@^pnKtgnxDTFhvCf]l["
                                    strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                    strMsg.Append(vbCrLf)
                                    strCrypt = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                    strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                    Dim intAnswer As Integer = MsgWin(strMsg.ToString(), strPassword, 4, 4)
                                    strMsg = Nothing
                                    If intAnswer = DialogResult.Yes Then
                                        Dim index As Integer
                                        ' The list is sized to every row in lvwSenderList,
                                        ' replacing its old contents.
                                        ReDim acceptOnlyList(itemCount - 1)
                                        For index = 0 To itemCount - 1
                                            acceptOnlyList(index) = New clsAccessList()
                                            Dim userName As String
                                            Dim hostName As String
                                            Dim senderIPAddr As String
                                            ' Rows are read from Items rather than SelectedItems,
                                            ' in list order.
                                            With lvwSenderList.Items(index)
                                                userName = .SubItems(0).Text
                                                hostName = .SubItems(1).Text
                                                senderIPAddr = .SubItems(2).Text
                                            End With
                                            With acceptOnlyList(index)
                                                .entryOpt = 0
                                                .frIP = senderIPAddr
                                                .toIP = String.Empty
                                                .hostName = hostName
                                            End With
                                        Next index

                                        If winAccList Is Nothing Then
                                            AccessListEdit()
                                            AccessListUpdate()
                                        Else
                                            AccessListUpdate()
                                        End If
                                    End If
                                End If
                            End If
                            ' onlineListPopupBusy is cleared after the accept command finishes,
                            ' whatever the user answered and however many rows the list had.
                            onlineListPopupBusy = False
                        ' This mirrors the accept command but fills lockOutList, with its own
                        ' encoded prompt text. The same rule picks selected rows versus all rows.
                        Case 12 ' Add to Refuse List
                            Dim itemCount As Integer = lvwSenderList.Items.Count
                            Dim selItemCount As Integer = lvwSenderList.SelectedItems.Count

                            If itemCount > 0 Then
                                ' The selected-rows branch applies only when at least one row is
                                ' selected and fewer than all rows are.
                                If selItemCount > 0 AndAlso selItemCount < itemCount Then
                                    Dim strCrypt As String = ";dmuj@Vvxx]dj;WOnauSMgsQ[I<ODYbiLMRTOr`geku[]"
                                    Dim strPassword As String = Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr)
                                    Dim strMsg As New StringBuilder()
                                    If selItemCount = 1 Then
                                        strCrypt = "dzkEMyzrvP?YCv?eweT@Dc`;tc>OzUhvxRwnKgbXyI^yyLmmWO@wi?Pwa;_wK" & _
                                            "SW;?HO_nYGzQwQy;FKacLNTBWE]f["
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                        strCrypt = "UlLeuVn=>Xh`FPOyrwMpyEICMZw=yMXEGtBm=SezxSZApIaud[pQ`iWSgc^L" & _
                                            "XGzVuoDWMGAgOi`viWObBVnfrXi]NLhc[YJ]@["
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                        strMsg.Append(vbCrLf)
                                        strCrypt = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                    Else
                                        strCrypt = "A@RzGj>JcsnTtfWOMRzMCYTPpGmKJE[p>YFiqifeDmyzq\[AA?TdC;TS<BZ`" & _
                                            "irSYdg`now<xPYX]\\Er]XvxbfkzzCqnyRe]>["
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                        strCrypt = "KGJacS;`vjYbDbQlUqvaAGp`jpezdB`KRPsHMUPogVLcBAjqFXK;Gd^NCqO>ZO" & _
                                            "xNnKVoOmBnAjt;AWRTUmVu[mko`vc]ych]>["
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                        strMsg.Append(vbCrLf)
                                        strCrypt = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                    End If
                                    Dim intAnswer As Integer = MsgWin(strMsg.ToString(), strPassword, 4, 4)
                                    strMsg = Nothing
                                    ' The refuse list is rebuilt only when MsgWin returns Yes.
                                    If intAnswer = DialogResult.Yes Then
                                        Dim index As Integer
                                        ' lockOutList is replaced wholesale, with no Preserve, by
                                        ' the confirmed selected rows.
                                        ReDim lockOutList(selItemCount - 1)
                                        For index = 0 To selItemCount - 1
                                            lockOutList(index) = New clsAccessList()
                                            Dim userName As String
                                            Dim hostName As String
                                            Dim senderIPAddr As String
                                            With lvwSenderList.SelectedItems(index)
                                                userName = .SubItems(0).Text
                                                hostName = .SubItems(1).Text
                                                senderIPAddr = .SubItems(2).Text
                                            End With
                                            With lockOutList(index)
                                                .entryOpt = 0
                                                .frIP = senderIPAddr
                                                .toIP = string.Empty
                                                .hostName = hostName
                                            End With
                                        Next index
                                        ' The access list window is refreshed the same way as
                                        ' after an accept: it is created first through
                                        ' AccessListEdit when winAccList is Nothing.
                                        If winAccList Is Nothing Then
                                            AccessListEdit()
                                            AccessListUpdate()
                                        Else
                                            AccessListUpdate()
                                        End If
                                    End If
                                Else
                                    ' This is the all-rows prompt for the refuse list, worded
                                    ' singular or plural by the total row count.
                                    Dim strCrypt As String = "kz=uyXjBIe[b_TCG>rKiNhKC=JbHiRy[Hf;]ytV>Rz][]"
                                    Dim strPassword As String = Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr)
                                    Dim strMsg As New StringBuilder()
                                    If itemCount = 1 Then
                                        strCrypt = "hqkOrMboE`miBuWnheFRMZI>oG@FFLmhnOHjrkuE=gY?[xjVAsA;_\KGftnwt" & _
                                            "cuj?tEJc>NixNTmWp\UOEmYiKqg]rm];["
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))

                                    Else
                                        strCrypt = ";STK=lb`YApxQnbYvYCSpNRk`Ekd_;n@[KKaaWIsA<SOKQsJjiz@pKaGgMJJ=" & _
                                            "KaDZzySGzsJ[qbZ=bjHJt@?L[aZShG;F^eXnOarg]F["
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                    End If
                                    strCrypt = "lIU];M;>\B<jbaJg;KfKsOnjwyvkLjHm^xQgD<hewuAD>;nM>zHNcrdjCN=>EP" & _
                                        "NLlH@NxXgXgWOOfCFQP_@YJfvTCe`MNwq]V["
                                    strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                    strMsg.Append(vbCrLf)
                                    strCrypt = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                    strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                    Dim intAnswer As Integer = MsgWin(strMsg.ToString(), strPassword, 4, 4)
                                    strMsg = Nothing
                                    If intAnswer = DialogResult.Yes Then
                                        Dim index As Integer
                                        ' On Yes, lockOutList gets one entry per row in the list,
                                        ' built from the same columns as the accept list.
                                        ReDim lockOutList(itemCount - 1)
                                        For index = 0 To itemCount - 1
                                            lockOutList(index) = New clsAccessList()
                                            Dim userName As String
                                            Dim hostName As String
                                            Dim senderIPAddr As String
                                            With lvwSenderList.Items(index)
                                                userName = .SubItems(0).Text
                                                hostName = .SubItems(1).Text
                                                senderIPAddr = .SubItems(2).Text
                                            End With
                                            With lockOutList(index)
                                                .entryOpt = 0
                                                .frIP = senderIPAddr
                                                .toIP = string.Empty
                                                .hostName = hostName
                                            End With
                                        Next index
                                        If winAccList Is Nothing Then
                                            AccessListEdit()
                                            AccessListUpdate()
                                        Else
                                            AccessListUpdate()
                                        End If
                                    End If
                                End If
                            End If
                        ' Each exported row is its sub-item texts joined by ", " and ended with
                        ' "." and a line break. For example, a row with cells "alpha", "beta",
                        ' "gamma" becomes "alpha, beta, gamma." followed by CRLF.
                        Case 13 ' Copy
                            Dim strMsg As New StringBuilder()
                            Dim itemCount As Integer = lvwSenderList.Items.Count
                            Dim selItemCount As Integer = lvwSenderList.SelectedItems.Count
                            If itemCount > 0 Then
                                ' The row selection follows the same rule as the list commands:
                                ' only a partial selection limits the export to the selected rows.
                                If selItemCount > 0 AndAlso selItemCount < itemCount Then
                                    For item As Integer = 0 To selItemCount - 1
                                        Dim subItemCount As Integer = lvwSenderList.SelectedItems(item).SubItems.Count
                                        ' Rows with no sub-items add nothing, not even an empty
                                        ' line.
                                        If subItemCount > 0 Then
                                            For subitem As Integer = 0 To subItemCount - 1
                                                With lvwSenderList.SelectedItems(item).SubItems(subitem)
                                                    If subitem > 0 Then
                                                        strMsg.Append(", ")
                                                    End If
                                                    strMsg.Append(.Text)
                                                End With
                                            Next subitem
                                            ' The line ending is added once per row, after its
                                            ' last cell.
                                            strMsg.Append("." & vbCrLf)
                                        End If
                                    Next item
                                Else
                                    ' Unlike the list commands above, Copy makes no confirmation
                                    ' prompt.
                                    For item As Integer = 0 To itemCount - 1
                                        Dim subItemCount As Integer = lvwSenderList.Items(item).SubItems.Count
                                        If subItemCount > 0 Then
                                            For subitem As Integer = 0 To subItemCount - 1
                                                With lvwSenderList.Items(item).SubItems(subitem)
                                                    If subitem > 0 Then
                                                        strMsg.Append(", ")
                                                    End If
                                                    strMsg.Append(.Text)
                                                End With
                                            Next subitem
                                            strMsg.Append("." & vbCrLf)
                                        End If
                                    Next item
                                End If
                            End If

                            ' gsCopyBuffer is overwritten only when some text was produced, so an
                            ' empty list leaves the earlier contents.
                            If strMsg.Length > 0 Then
                                gsCopyBuffer = strMsg.ToString()
                            End If
                        ' This builds exactly the same row text as Copy, then offers a save dialog
                        ' instead of writing the buffer.
                        Case 14 ' Save As
                            Dim strMsg As New StringBuilder()
                            Dim itemCount As Integer = lvwSenderList.Items.Count
                            Dim selItemCount As Integer = lvwSenderList.SelectedItems.Count
                            If itemCount > 0 Then
                                If selItemCount > 0 AndAlso selItemCount < itemCount Then
                                    For item As Integer = 0 To selItemCount - 1
                                        Dim subItemCount As Integer = lvwSenderList.SelectedItems(item).SubItems.Count
                                        If subItemCount > 0 Then
                                            For subitem As Integer = 0 To subItemCount - 1
                                                With lvwSenderList.SelectedItems(item).SubItems(subitem)
                                                    If subitem > 0 Then
                                                        strMsg.Append(", ")
                                                    End If
                                                    strMsg.Append(.Text)
                                                End With
                                            Next subitem
                                            strMsg.Append("." & vbCrLf)
                                        End If
                                    Next item
                                Else
                                    For item As Integer = 0 To itemCount - 1
                                        Dim subItemCount As Integer = lvwSenderList.Items(item).SubItems.Count
                                        If subItemCount > 0 Then
                                            For subitem As Integer = 0 To subItemCount - 1
                                                With lvwSenderList.Items(item).SubItems(subitem)
                                                    If subitem > 0 Then
                                                        strMsg.Append(", ")
                                                    End If
                                                    strMsg.Append(.Text)
                                                End With
                                            Next subitem
                                            strMsg.Append("." & vbCrLf)
                                        End If
                                    Next item
                                End If
                            End If
                            ' The file dialog is not shown at all when there is nothing to save.
                            If strMsg.Length > 0 Then
                                ' Save As
                                Using saveFDlog As New SaveFileDialog()
                                With saveFDlog
                                    ' With OverwritePrompt the dialog asks before replacing an
                                    ' existing file. AddExtension with DefaultExt appends ".txt"
                                    ' when the user types a name without an extension.
                                    .OverwritePrompt = True
                                    .AddExtension = True
                                    .DefaultExt = ".txt"
                                    .Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
                                    .FilterIndex = 1
                                    .ValidateNames = True
                                End With
                                ' do it
                                If saveFDlog.ShowDialog() = DialogResult.OK Then
                                    ' CreateFile reports failure by returning False. The user then
                                    ' sees an error built from encoded text, with MsgWin style
                                    ' arguments 0, 4 and the result ignored.
                                    If Not CreateFile(saveFDlog.FileName, strMsg.ToString()) Then
                                        Dim strCrypt As string = "wx[PYnHnVKlu_budQpEPl=nQTJ;d[yHCAxj?nfbaY@ROvLs[]"
                                        Dim strPassword As String = Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr)
                                        strMsg = New StringBuilder()
                                        strCrypt = "oP>vTMF<lXyp[FZUdozTd]bHfwaYPhAztBEGBopARKUYxRaUHL`=O\@[]"
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                        MsgWin(strMsg.ToString(), strPassword, 0, 4)
                                    End If
                                End If
                                End Using
                                strMsg = Nothing
                            End If
                        Case Else
                    End Select
                ' The message display commands read from rtbMsgDisp and never change its text.
                Case 2300 ' frmMessageDisplay
                    Select Case iOpMode
                        Case 91 ' Copy
                            ' The whitespace-only check stops a blank display from overwriting
                            ' gsCopyBuffer, but a non-blank text is copied untrimmed.
                            If rtbMsgDisp.Text.Trim().Length > 0 Then
                                ' With no selection, the whole text is copied.
                                If rtbMsgDisp.SelectionLength > 0 Then
                                    gsCopyBuffer = rtbMsgDisp.SelectedText
                                Else
                                    gsCopyBuffer = rtbMsgDisp.Text
                                End If
                            End If
                        ' The saved text is the selection if there is one, otherwise the whole
                        ' display text.
                        Case 93 ' Save As
                            Dim strMsg As New StringBuilder()
                            ' Unlike Copy, this does no trimming, so a display holding only
                            ' whitespace still opens the save dialog.
                            If rtbMsgDisp.SelectionLength > 0 Then
                                strMsg.Append(rtbMsgDisp.SelectedText)
                            Else
                                strMsg.Append(rtbMsgDisp.Text)
                            End If
                            ' Only a completely empty display skips the dialog.
                            If strMsg.Length > 0 Then
                                ' Save As
                                Using saveFDlog As New SaveFileDialog()
                                With saveFDlog
                                    .OverwritePrompt = True
                                    .AddExtension = True
                                    .DefaultExt = ".txt"
                                    .Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
                                    .FilterIndex = 1
                                    .ValidateNames = True
                                End With
                                ' do it
                                If saveFDlog.ShowDialog() = DialogResult.OK Then
                                    ' The failure message uses the same encoded caption as the
                                    ' sender list Save As, with its own encoded body text.
                                    If Not CreateFile(saveFDlog.FileName, strMsg.ToString()) Then
                                        Dim strCrypt As string = "wx[PYnHnVKlu_budQpEPl=nQTJ;d[yHCAxj?nfbaY@ROvLs[]"
                                        Dim strPassword As String = Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr)
                                        strMsg = New StringBuilder()
                                        strCrypt = "ohcdyYyRU>WkVYa^`GBgtb]>gZCkJmNq>nZP]hYaspQ^CPtNFK[mDbf[]"
                                        strMsg.Append(Decrypt(strCrypt, String.Empty, String.Empty, strDecryptErr))
                                        MsgWin(strMsg.ToString(), strPassword, 0, 4)
                                    End If
                                End If
                                End Using
                                strMsg = Nothing
                            End If
                        ' This uses the same trimmed select-all rule as mode 7, applied to
                        ' rtbMsgDisp.
                        Case 94 ' select all
                            ' Trailing whitespace stays unselected, and the selection is left
                            ' alone when its length already matches.
                            If rtbMsgDisp.SelectionLength <> rtbMsgDisp.Text.TrimEnd().Length Then
                                rtbMsgDisp.SelectionStart = 0
                                rtbMsgDisp.SelectionLength = rtbMsgDisp.Text.TrimEnd().Length
                            End If
                        Case Else
                    End Select
                Case Else
            End Select
        Catch ex As Exception
            ' Every exception from any target and mode is swallowed here with no action. A failure
            ' part-way through, such as a Substring index out of range, leaves the controls and
            ' lists in whatever state they had reached.
            Select Case giObjectID
                Case 2100 ' frmMessage (textbox fields)
                    Select Case iOpMode
                        Case 1 ' undo
                            ' Do nothing
                        Case 2 ' redo
                            ' Do nothing
                        Case 3 ' cut
                            ' Do nothing
                        Case 4 ' copy
                            ' Do nothing
                        Case 5 ' paste
                            ' Do nothing
                        Case 6 ' Delete
                            ' Do nothing
                        Case 7
                            ' Do nothing
                        Case Else
                    End Select
                Case 2200 ' frmAccessControl
                    Select Case iOpMode
                        Case 11 ' Add to Accept List
                            ' Do nothing
                        Case 12 ' Add to Refuse List
                            ' Do nothing
                        Case 13 ' Copy
                            ' Do nothing
                        Case 14 ' Save As
                            ' Do nothing
                        Case Else
                    End Select
                Case 2300 ' frmMessageDisplay
                    Select Case iOpMode
                        Case 91 ' Copy
                            ' Do nothing
                        Case 93 ' Save As
                            ' Do nothing
                        Case 94 ' Select All
                            ' Do nothing
                        Case Else
                    End Select
                Case Else
            End Select
        End Try
    End Sub
#End Region

#Region " Main Menu Events "
    ' Edit Menu Item Events
    Private Sub mniMainCopy_Click(ByVal sender As Object, ByVal e As EventArgs) _
     Handles mniMainCopy.Click
        ' Main menu Copy maps to mode 91, the rtbMsgDisp copy, so it acts only while giObjectID is
        ' 2300.
        PopupMenuOps(91)
    End Sub

    Private Sub mniMainSaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) _
     Handles mniMainSaveAs.Click
        ' Mode 93 saves the display's selection, or its whole text, to a file.
        PopupMenuOps(93)
    End Sub

    Private Sub mniMainSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) _
     Handles mniMainSelectAll.Click
        ' Mode 94 selects the display text up to its last non-whitespace character.
        PopupMenuOps(94)
    End Sub

#End Region

#Region " Popup Menu Events "
    ' Reply Edit Menu Item Events
    Private Sub mniEditUndo_Click(ByVal sender As Object, ByVal e As EventArgs) _
     Handles mniEditUndo.Click
        ' The reply edit items send modes 1 to 7, which act only while giObjectID is 2100.
        PopupMenuOps(1)
    End Sub

    Private Sub mniEditRedo_Click(ByVal sender As Object, ByVal e As EventArgs) _
     Handles mniEditRedo.Click
        ' Mode 2 steps forward through replyUndoList.
        PopupMenuOps(2)
    End Sub

    Private Sub mniEditCut_Click(ByVal sender As Object, ByVal e As EventArgs) _
     Handles mniEditCut.Click
        ' Mode 3 moves the selected reply text into gsCopyBuffer.
        PopupMenuOps(3)
    End Sub

    Private Sub mniEditCopy_Click(ByVal sender As Object, ByVal e As EventArgs) _
     Handles mniEditCopy.Click
        ' Mode 4 copies the selection, or the whole reply when nothing is selected.
        PopupMenuOps(4)
    End Sub

    Private Sub mniEditPaste_Click(ByVal sender As Object, ByVal e As EventArgs) _
     Handles mniEditPaste.Click
        ' Mode 5 inserts gsCopyBuffer at the caret, replacing any selection.
        PopupMenuOps(5)
    End Sub

    Private Sub mniEditDelete_Click(ByVal sender As Object, ByVal e As EventArgs) _
     Handles mniEditDelete.Click
        ' Mode 6 removes the selection, or clears the whole reply when nothing is selected.
        PopupMenuOps(6)
    End Sub

    Private Sub mniEditSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) _
     Handles mniEditSelectAll.Click
        ' Mode 7 selects the reply up to its last non-whitespace character.
        PopupMenuOps(7)
    End Sub

    ' Sender List Menu Item Events
    Private Sub mniListAddToAccept_Click(ByVal sender As Object, ByVal e As EventArgs) _
     Handles mniListAddToAccept.Click
        ' The sender list items send modes 11 to 14, which act only while giObjectID is 2200.
        PopupMenuOps(11)
    End Sub

    Private Sub mniListAddToRefuse_Click(ByVal sender As Object, ByVal e As EventArgs) _
     Handles mniListAddToRefuse.Click
        ' Mode 12 rebuilds lockOutList after a confirmation.
        PopupMenuOps(12)
    End Sub

    Private Sub mniListCopy_Click(ByVal sender As Object, ByVal e As EventArgs) _
     Handles mniListCopy.Click
        ' Mode 13 puts the chosen rows into gsCopyBuffer as comma-separated lines.
        PopupMenuOps(13)
    End Sub

    Private Sub mniListSaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) _
     Handles mniListSaveAs.Click
        ' Mode 14 writes the same row lines to a file the user picks.
        PopupMenuOps(14)
    End Sub

#End Region

End Class
