' Lays out the message display form's nested panels and sets up its context menus. The outer panel
' panListSelection is split vertically between panSelection and the reply group box, and
' panSelection is split horizontally between the sender list and message group boxes. Each split
' keeps its proportions when resized and can be dragged with the left mouse button: the MouseDown
' handlers record the start point that the MouseMove handlers measure from. Group box Resize
' handlers then fit their inner controls. PopupMenu reads the reply undo list built by
' InitUndoLists, so that list must exist before PopupMenu(2100) is called.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmMessageDisplay
	Inherits System.Windows.Forms.Form

    Private Sub panListSelection_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panListSelection.Resize
        ' Static flag that stops re-entry: if the size changes below make this handler run again,
        ' the nested call returns at once.
        Static isResizing As Boolean = False
        Try
            If isResizing = True Then Exit Sub
            isResizing = True
            ' Skipped while minimized so that the proportions are not recomputed from the
            ' minimized size.
            If Not Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                If Not (panSelection.Width = panListSelection.Width) Then
                    panSelection.Width = panListSelection.Width
                End If
                If Not (gbxReply.Width = panListSelection.Width) Then
                    gbxReply.Width = panListSelection.Width
                End If
                Dim iTmpHeight As Integer
                ' Keeps panSelection's share of the height. For example, heights 200 and 100 in a
                ' 403-pixel panel give 200/300 × 400 ≈ 266.67, rounded to 267 on assignment. If
                ' both heights are 0 the ratio is not a number, the conversion throws, and the
                ' Catch runs.
                iTmpHeight = ((panSelection.Height / (panSelection.Height + gbxReply.Height)) * (panListSelection.Height - 3))
                If iTmpHeight < 78 Then iTmpHeight = 78
                ' The upper limit is applied last, so in a panel shorter than 136 pixels it wins
                ' over the 78-pixel minimum.
                If iTmpHeight > panListSelection.Height - 58 Then iTmpHeight = panListSelection.Height - 58
                If Not (panSelection.Height = iTmpHeight) Then panSelection.Height = iTmpHeight
                ' The reply box gets whatever height is left below panSelection, minus a 3-pixel
                ' gap, clamped the same way.
                iTmpHeight = panListSelection.Height - (panSelection.Height + 3)
                If iTmpHeight < 55 Then iTmpHeight = 55
                If iTmpHeight > panListSelection.Height - 81 Then iTmpHeight = panListSelection.Height - 81
                If Not (gbxReply.Height = iTmpHeight) Then gbxReply.Height = iTmpHeight
                If Not (gbxReply.Top = panSelection.Height + 3) Then gbxReply.Top = panSelection.Height + 3
            End If
            isResizing = False
        Catch excep As System.Exception
            If errMsgOn Then
                MessageBox.Show(Decrypt("e>smHb?cgZVXQV<gDQWUo\rrlybUQklukrumYS?Tb\jRyks^s`zo\k[ZYTqLIgya_FwLiUuQYrbVE\MNTV<^cW<]N[", String.Empty, String.Empty, Nothing) & excep.Message)
            End If
            ' The flag is cleared here too, or every later resize would return early.
            isResizing = False
        End Try
    End Sub

    Private Sub panListSelection_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panListSelection.MouseMove
        Try
            ' Drags the horizontal split. The distance moved since the last recorded Y is added to
            ' panSelection's height.
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                If Not (msgDispPanListY = e.Y) Then
                    Dim iChangeY As Integer
                    If msgDispPanListY > e.Y Then
                        ' Both branches give e.Y minus the stored Y, for example a press at 200
                        ' and a move to 210 give +10.
                        iChangeY = -System.Math.Abs(msgDispPanListY - e.Y)
                    Else
                        iChangeY = System.Math.Abs(msgDispPanListY - e.Y)
                    End If
                    ' Uses the same limits as the Resize handler, so a drag can't push either part
                    ' below its minimum. A move that would break a limit is ignored as a whole.
                    If ((panSelection.Height + iChangeY) >= 78) And ((panSelection.Height + iChangeY) <= (panListSelection.Height - 58)) Then
                        panSelection.Height = panSelection.Height + iChangeY
                        Dim iTmpHeight As Integer
                        iTmpHeight = (panListSelection.Height - panSelection.Height) - 3
                        If (iTmpHeight >= 55) And (iTmpHeight <= (panListSelection.Height - 81)) Then
                            If Not gbxReply.Height = iTmpHeight Then gbxReply.Height = iTmpHeight
                            If Not (gbxReply.Top = panSelection.Height + 3) Then gbxReply.Top = panSelection.Height + 3
                        End If
                        ' Changing panSelection's height also raises its Resize event, which
                        ' relays out the two columns inside it.
                        panListSelection.Refresh()
                    End If
                    ' Updated even when the move was rejected, so the next delta is measured from
                    ' the current pointer position.
                    msgDispPanListY = e.Y
                End If
            End If
        Catch excep As System.Exception
            If errMsgOn Then
                MessageBox.Show(Decrypt("CsLlcNWAkNisbVLLtOIvpmSUbH]`So=cYyMhK^twdtr@vKgN>XBU[bD;iUffFAgKbjU[mu_]G[", String.Empty, String.Empty, Nothing) & excep.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Records where a left-button drag starts, the reference point for panListSelection_MouseMove.
    ''' </summary>
    Private Sub panListSelection_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panListSelection.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            msgDispPanListY = e.Y
        End If
    End Sub

    ''' <summary>
    ''' Does for the width what panListSelection_Resize does for the height: both group boxes take
    ''' the panel's full height, and the width is split in proportion with an 8-pixel gap.
    ''' </summary>
    Private Sub panSelection_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panSelection.Resize
        Static isResizing As Boolean = False
        Try
            If isResizing = True Then Exit Sub
            isResizing = True
            If Not Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                If Not (gbxSenderList.Height = panSelection.Height) Then
                    gbxSenderList.Height = panSelection.Height
                End If
                If Not (gbxMsgDisp.Height = panSelection.Height) Then
                    gbxMsgDisp.Height = panSelection.Height
                End If
                Dim iTmpWidth As Integer
                ' For example, widths 150 and 300 in a 458-pixel panel give 150/450 × 450 = 150.
                ' The sender list is then limited to the range 103 to panel width − 161.
                iTmpWidth = CInt(gbxSenderList.Width / (gbxSenderList.Width + gbxMsgDisp.Width) * (panSelection.Width - 8))
                If iTmpWidth < 103 Then iTmpWidth = 103
                If iTmpWidth > panSelection.Width - 161 Then iTmpWidth = panSelection.Width - 161
                If Not (gbxSenderList.Width = iTmpWidth) Then gbxSenderList.Width = iTmpWidth
                ' The message box gets the rest after the sender list and the 8-pixel gap, and
                ' starts right after that gap.
                iTmpWidth = panSelection.Width - (gbxSenderList.Width + 8)
                If iTmpWidth < 153 Then iTmpWidth = 153
                If iTmpWidth > panSelection.Width - 111 Then iTmpWidth = panSelection.Width - 111
                If Not (gbxMsgDisp.Width = iTmpWidth) Then gbxMsgDisp.Width = iTmpWidth
                If Not (gbxMsgDisp.Left = gbxSenderList.Width + 8) Then gbxMsgDisp.Left = gbxSenderList.Width + 8
            End If
            isResizing = False
        Catch excep As System.Exception
            If errMsgOn Then
                MessageBox.Show(Decrypt("KrNbYVZhJZFDsUBxA]BuIgCi?Xod@LTzfG;DIqNr[RBr=BW;avgTmFEefUXpuo?WQ>VUa@MRz]v]S[", String.Empty, String.Empty, Nothing) & excep.Message)
            End If
            isResizing = False
        End Try
    End Sub

    ''' <summary>
    ''' Drags the vertical split. The X distance since the last recorded point is added to the
    ''' sender list width, within the same limits as panSelection_Resize.
    ''' </summary>
    Private Sub panSelection_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panSelection.MouseMove
        Try
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                If Not (msgDispPanSelX = e.X) Then
                    Dim iChangeX As Integer
                    If msgDispPanSelX > e.X Then
                        iChangeX = -System.Math.Abs(msgDispPanSelX - e.X)
                    Else
                        iChangeX = System.Math.Abs(msgDispPanSelX - e.X)
                    End If
                    If ((gbxSenderList.Width + iChangeX) >= 103) And ((gbxSenderList.Width + iChangeX) <= (panSelection.Width - 161)) Then
                        gbxSenderList.Width = gbxSenderList.Width + iChangeX
                        Dim iTmpWidth As Integer
                        iTmpWidth = panSelection.Width - (gbxSenderList.Width + 8)
                        If (iTmpWidth >= 153) And (iTmpWidth <= (panSelection.Width - 111)) Then
                            If Not gbxMsgDisp.Width = iTmpWidth Then gbxMsgDisp.Width = iTmpWidth
                            If Not (gbxMsgDisp.Left = gbxSenderList.Width + 8) Then gbxMsgDisp.Left = gbxSenderList.Width + 8
                        End If
                        panSelection.Refresh()
                    End If
                    ' Stored even after a rejected move, as in the vertical drag.
                    msgDispPanSelX = e.X
                End If
            End If
        Catch excep As System.Exception
            If errMsgOn Then
                MessageBox.Show(Decrypt("kpx`<\Q_VAtGKsTtkqMVLI?ytINmSqaoWGFByQ?]<@ynKP=VoUPi`HvN^VuckCDe\NBWv?zo_w\wgzN]][", String.Empty, String.Empty, Nothing) & excep.Message)
            End If
        End Try
    End Sub

    Private Sub panSelection_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panSelection.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            msgDispPanSelX = e.X
        End If
    End Sub

    ''' <summary>
    ''' Keeps the reply text box inset by 17 pixels in width and 36 in height. The word wrap check
    ''' box stays 87 pixels from the right edge.
    ''' </summary>
    Private Sub gbxReply_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbxReply.Resize
        Try
            If Not (rtbReply.Width = gbxReply.Width - 17) Then rtbReply.Width = gbxReply.Width - 17
            If Not (rtbReply.Height = gbxReply.Height - 36) Then rtbReply.Height = gbxReply.Height - 36
            If Not (cbxReplyWordWrap.Left = gbxReply.Width - 87) Then cbxReplyWordWrap.Left = gbxReply.Width - 87
        Catch excep As System.Exception
            If errMsgOn Then
                MessageBox.Show(Decrypt(";po<lvtTFSdCWROC=KZUpAghKYjhIALG=WjaEXg>JID^xjSn>ZIBEFISatrd>hBi[ygnJDM[]", String.Empty, String.Empty, Nothing) & excep.Message)
            End If
        End Try
    End Sub

	Private Sub gbxSenderList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbxSenderList.Resize
        Try
            ' The list is 62 pixels shorter than its box, leaving room below for the Select All
            ' button, which sits 29 pixels above the box's bottom.
            If Not (lvwSenderList.Width = gbxSenderList.Width - 17) Then lvwSenderList.Width = gbxSenderList.Width - 17
            If Not (lvwSenderList.Height = gbxSenderList.Height - 62) Then lvwSenderList.Height = gbxSenderList.Height - 62
            If Not (btnSelectAll.Top = gbxSenderList.Height - 29) Then btnSelectAll.Top = gbxSenderList.Height - 29
        Catch excep As System.Exception
            If errMsgOn Then
                MessageBox.Show(Decrypt(";zw]RREZdi`VntnsgDC]`LEkgv[yl\uLv<fZm\KiTSMsnjFuAd^n<O@BPTr;k\VGO_nvsMB@MpBNK]@[", String.Empty, String.Empty, Nothing) & excep.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same fitting as gbxReply_Resize, but with a 37-pixel height inset.
    ''' </summary>
    Private Sub gbxMsgDisp_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbxMsgDisp.Resize
        Try
            If Not (rtbMsgDisp.Width = gbxMsgDisp.Width - 17) Then rtbMsgDisp.Width = gbxMsgDisp.Width - 17
            If Not (rtbMsgDisp.Height = gbxMsgDisp.Height - 37) Then rtbMsgDisp.Height = gbxMsgDisp.Height - 37
            If Not (cbxMsgDispWordWrap.Left = gbxMsgDisp.Width - 87) Then cbxMsgDispWordWrap.Left = gbxMsgDisp.Width - 87
        Catch excep As System.Exception
            If errMsgOn Then
                MessageBox.Show(Decrypt("kH^Z\fMhRw_JTENKPkIs@^vn=_DEApdWnSLDauobmrEkLLBY=vW`Ys[ANnWtihGJ^GsKKhvPg]J[", String.Empty, String.Empty, Nothing) & excep.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Counts ticks up to 3. Only after that is a pending typing start flag cleared, so the flag
    ''' lasts at least three ticks after the counter is reset.
    ''' </summary>
    Private Sub tmrMain_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMain.Tick
        Try
            If giTypingTime < 3 Then
                giTypingTime = giTypingTime + 1
            Else
                If gbTypingStart Then
                    gbTypingStart = False
                    If Not giTypingID = 0 Then
                    End If
                End If
            End If
        Catch excep As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Resets the reply undo history to one empty entry at index 0 when called with no argument or
    ''' with 2100, the same ID PopupMenu uses for the reply box.
    ''' </summary>
    Private Sub InitUndoLists(Optional ByVal iListID As Integer = 0)
        If iListID = 0 OrElse iListID = 2100 Then
            replyUndoList = New clsUndoList
            replyUndoList.entry = New UndoEntry(0) {}
            With replyUndoList
                .entry(0) = New UndoEntry
                With .entry(0)
                    .textStr = String.Empty
                    .selStart = 0
                    .selLength = 0
                    .replaceStrPos = 0
                    .replaceStrLen = 0
                End With
                .currentIndex = 0
            End With
        End If
    End Sub

    Private Sub PopupMenu(ByVal iPopupID As Integer)
        'Open a popup menu and enable/disable menu items
        Try
            ' The ID picks the menu: 2100 reply box, 2200 sender list, 2300 message view. Any
            ' other value changes nothing. An exception, such as a missing undo list, is caught
            ' silently.
            Select Case iPopupID
                Case 2100 'Reply Message
                    ' Undo needs an entry before the current one, and Redo needs one after it.
                    ' Right after InitUndoLists, currentIndex is 0, so Undo is disabled.
                    If replyUndoList.currentIndex > 0 Then
                        If Not mniEditUndo.Enabled Then mniEditUndo.Enabled = True
                    Else
                        If mniEditUndo.Enabled Then mniEditUndo.Enabled = False
                    End If
                    If replyUndoList.currentIndex < replyUndoList.length - 1 Then
                        If Not mniEditRedo.Enabled Then mniEditRedo.Enabled = True
                    Else
                        If mniEditRedo.Enabled Then mniEditRedo.Enabled = False
                    End If
                    ' Paste follows the program's own gsCopyBuffer, not the system clipboard.
                    If String.Equals(gsCopyBuffer, String.Empty) Then
                        If mniEditPaste.Enabled Then mniEditPaste.Enabled = False
                    Else
                        If Not mniEditPaste.Enabled Then mniEditPaste.Enabled = True
                    End If
                    ' Whitespace-only text counts as empty, which disables every editing item
                    ' except Undo, Redo and Paste.
                    If String.Equals(rtbReply.Text.Trim, String.Empty) Then
                        If mniEditCut.Enabled Then mniEditCut.Enabled = False
                        If mniEditCopy.Enabled Then mniEditCopy.Enabled = False
                        If mniEditDelete.Enabled Then mniEditDelete.Enabled = False
                        If mniEditSelectAll.Enabled Then mniEditSelectAll.Enabled = False
                    Else
                        If rtbReply.SelectionLength > 0 Then
                            If Not mniEditCut.Enabled Then mniEditCut.Enabled = True
                        Else
                            If mniEditCut.Enabled Then mniEditCut.Enabled = False
                        End If
                        ' Copy, Delete and Select All need only text to exist, but Cut also needs
                        ' a selection.
                        If Not mniEditCopy.Enabled Then mniEditCopy.Enabled = True
                        If Not mniEditDelete.Enabled Then mniEditDelete.Enabled = True
                        If Not mniEditSelectAll.Enabled Then mniEditSelectAll.Enabled = True
                    End If
                Case 2200 'Sender List
                    ' List actions are allowed whenever the list has at least one item, whether or
                    ' not one is selected.
                    If lvwSenderList.Items.Count > 0 Then
                        If Not mniListAddToAccept.Enabled Then mniListAddToAccept.Enabled = True
                        If Not mniListAddToRefuse.Enabled Then mniListAddToRefuse.Enabled = True
                        If Not mniListCopy.Enabled Then mniListCopy.Enabled = True
                        If Not mniListSaveAs.Enabled Then mniListSaveAs.Enabled = True
                    Else
                        If mniListAddToAccept.Enabled Then mniListAddToAccept.Enabled = False
                        If mniListAddToRefuse.Enabled Then mniListAddToRefuse.Enabled = False
                        If mniListCopy.Enabled Then mniListCopy.Enabled = False
                        If mniListSaveAs.Enabled Then mniListSaveAs.Enabled = False
                    End If
                Case 2300 'Main Message
                    ' Whitespace-only message text disables Select All, Copy and Save As.
                    If String.Equals(rtbMsgDisp.Text.Trim, String.Empty) Then
                        If mniMainSelectAll.Enabled Then mniMainSelectAll.Enabled = False
                        If mniMainCopy.Enabled Then mniMainCopy.Enabled = False
                        If mniMainSaveAs.Enabled Then mniMainSaveAs.Enabled = False
                    Else
                        If Not mniMainSelectAll.Enabled Then mniMainSelectAll.Enabled = True
                        If Not mniMainCopy.Enabled Then mniMainCopy.Enabled = True
                        If Not mniMainSaveAs.Enabled Then mniMainSaveAs.Enabled = True
                    End If
            End Select
        Catch excep As System.Exception
        End Try
    End Sub
End Class
