' Keeps the messenger form's nested panels, group boxes and controls laid out as their containers
' resize, and lets the user drag two internal splitters. Resizing cascades: panSel splits its
' height between panStatus on top and panList below, each of those sizes its own group boxes, and
' their Resize handlers in turn size the list views, labels and buttons inside. A left-button drag
' on panSel or panList stores the pointer position in panSelY or panListX on MouseDown, and
' MouseMove shifts the split by the pointer's movement within fixed minimums. Layout is skipped
' while the form is minimized. On an exception, a handler shows the text returned by Decrypt plus
' the exception message only when errMsgOn is True.
Option Strict On
Option Explicit On

Partial Friend Class frmMessenger
	Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------------------
    '                                   Add smaller bits
    '------------------------------------------------------------------------------------------------

    Private Sub gbxMsgInput_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbxMsgInput.Resize
        ' Positions the input box's children against the group box's right and bottom edges. The
        ' word-wrap check box and send button keep fixed offsets from the right, and the text box
        ' fills the width less 18 and the height less 61. The date, clock and send button sit near
        ' the bottom.
        Try
            If Me.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
                If cbxMsgInputWordWrap.Left <> (gbxMsgInput.Width - 86) Then cbxMsgInputWordWrap.Left = (gbxMsgInput.Width - 86)
                If rtbMsgInput.Width <> (gbxMsgInput.Width - 18) Then rtbMsgInput.Width = (gbxMsgInput.Width - 18)
                If rtbMsgInput.Height <> (gbxMsgInput.Height - 61) Then rtbMsgInput.Height = (gbxMsgInput.Height - 61)
                If labDate.Top <> (gbxMsgInput.Height - 27) Then labDate.Top = gbxMsgInput.Height - 27
                If labClock.Top <> (gbxMsgInput.Height - 27) Then labClock.Top = gbxMsgInput.Height - 27
                If btnSend.Left <> (gbxMsgInput.Width - 67) Then btnSend.Left = (gbxMsgInput.Width - 67)
                If btnSend.Top <> (gbxMsgInput.Height - 28) Then btnSend.Top = gbxMsgInput.Height - 28

                ' Hides the date and clock as the box narrows, keyed on the send button's new left
                ' edge. Example: a group box 300 wide puts btnSend.Left at 233, which is above 184
                ' but not above 260, so the date stays shown and the clock is hidden. At 250 wide
                ' (Left 183) both are hidden.
                If btnSend.Left > 260 Then
                    If CBool(labDate.Visible = False) Then labDate.Visible = True
                    If CBool(labClock.Visible = False) Then labClock.Visible = True
                ElseIf btnSend.Left > 184 Then
                    If CBool(labDate.Visible = False) Then labDate.Visible = True
                    If CBool(labClock.Visible = True) Then labClock.Visible = False
                Else
                    If CBool(labDate.Visible = True) Then labDate.Visible = False
                    If CBool(labClock.Visible = True) Then labClock.Visible = False
                End If
            End If
        Catch exfin_resize As Exception
            ' When errMsgOn is not True the exception is swallowed, and the layout stays as far as
            ' it got before the failure.
            If errMsgOn = True Then MessageBox.Show(Decrypt("_u<>?ypRt`]iubGinWvEWvgVvmH;bsGrsbkTZgFY?nXFaD?fyJVNNQWebdqwTenC\rsQPsd@eCg[]", "", "", Nothing) & exfin_resize.Message)
        End Try
    End Sub

    Private Sub panSel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panSel.Paint
        'Pretty irrelevant - it's for the panel_sel splitter
    End Sub

    Private Sub panSel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panSel.Resize
        ' Static flag that persists across calls. It blocks re-entry because this handler writes
        ' panSel's own Width and Height, which raises Resize again while the first call is still
        ' running.
        Static blnPanResizerUsage As Boolean = False

        Try
            If blnPanResizerUsage Then Exit Sub
            blnPanResizerUsage = True

            If Me.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
                Dim intPanStatusHeight As Integer
                Dim intPanListHeight As Integer

                'Set minimum panel sizes
                If panSel.Width < 289 Then panSel.Width = 289
                ' 309 is the smallest height that fits both panels: 205 for the status panel, 3
                ' for the gap between them and 101 for the list panel.
                If panSel.Height < 309 Then panSel.Height = 309

                'Set top and other panel
                If panStatus.Width <> panSel.Width Then
                    ' Both child panels always span panSel's full width. Changing their size
                    ' raises their own Resize handlers, which lay out their contents.
                    panStatus.Width = panSel.Width
                    panList.Width = panSel.Width
                End If

                'Set top panel's height
                intPanStatusHeight = CInt((panStatus.Height / (panStatus.Height + panList.Height)) * (panSel.Height - 3))
                ' The status panel keeps its current share of the height, and CInt rounds the
                ' result to a whole pixel. Example: status 300 and list 200 in a panSel 503 high
                ' give 300/500 × 500 = 300. The result is clamped to 205..panSel.Height − 104,
                ' which leaves room for the 101-pixel list minimum plus the 3-pixel gap.
                If intPanStatusHeight < 205 Then intPanStatusHeight = 205
                If intPanStatusHeight > (panSel.Height - 104) Then intPanStatusHeight = panSel.Height - 104
                If panStatus.Height <> intPanStatusHeight Then panStatus.Height = intPanStatusHeight

                'Set bottom panel's height
                intPanListHeight = panSel.Height - (panStatus.Height + 3)
                ' The list panel gets whatever height remains below the status panel and the
                ' 3-pixel gap, clamped to 101..panSel.Height − 208. Continuing the example, 503 −
                ' 303 = 200, within 101..295. At the 309 minimum both ranges collapse to a single
                ' value, giving 205 and 101.
                If intPanListHeight < 101 Then intPanListHeight = 101
                If intPanListHeight > (panSel.Height - 208) Then intPanListHeight = panSel.Height - 208
                If panList.Height <> intPanListHeight Then panList.Height = intPanListHeight
                'Set bottom panel's top
                If panList.Top <> (panStatus.Height + 3) Then panList.Top = panStatus.Height + 3
            End If

            ' The flag is cleared on the normal path and again in the Catch, so one failed layout
            ' does not lock out every later resize.
            blnPanResizerUsage = False
        Catch exfin_resize As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt("YPGOdDDHyUhHzByv;aEGS>Ul;OxGHsi\[w;N_lxComyLaD@@jUsgjjJHhBPStcmcPhm]n[", "", "", Nothing) & exfin_resize.Message)
            blnPanResizerUsage = False
        End Try
    End Sub

    ''' <summary>
    ''' Drags the horizontal splitter between panStatus and panList. It compares against panSelY,
    ''' set by panSel_MouseDown when the left button went down; e.Y is relative to panSel.
    ''' </summary>
    Private Sub panSel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panSel.MouseMove
        Dim intDiff As Integer, intNewHeight As Integer

        Try
            ' Only a left-button drag moves the splitter; hovering or other buttons do nothing.
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                If panSelY <> e.Y Then
                    'Find the height difference
                    If panSelY > e.Y Then
                        ' Both branches amount to intDiff = e.Y − panSelY, signed. Moving from Y
                        ' 10 to Y 4 gives −6, which shrinks the status panel by 6.
                        intDiff = -(Math.Abs(panSelY - e.Y))
                    Else
                        intDiff = Math.Abs(panSelY - e.Y)
                    End If

                    'Make sure height is within panel limits
                    If (panStatus.Height + intDiff) >= 205 AndAlso (panStatus.Height + intDiff) <= panSel.Height - 104 Then
                        'Change Status panel's height
                        panStatus.Height += intDiff

                        'Change List panel's height
                        intNewHeight = panSel.Height - (panStatus.Height + 3)
                        ' The move is applied only if the status panel stays within
                        ' 205..panSel.Height − 104. The list panel then takes the remaining height
                        ' less the 3-pixel gap and moves just below the status panel, but only
                        ' when that height falls in 101..panSel.Height − 208.
                        If intNewHeight >= 101 AndAlso intNewHeight <= panSel.Height - 208 Then
                            If panList.Height <> intNewHeight Then panList.Height = intNewHeight
                            If panList.Top <> (panStatus.Height + 3) Then panList.Top = panStatus.Height + 3
                        End If

                        'Refresh form
                        panSel.Refresh()
                    End If

                    ' The baseline advances on every move, even when the limits rejected the
                    ' change, so each step is measured from the last pointer position rather than
                    ' from where the drag began.
                    panSelY = e.Y
                End If
            End If
        Catch exfin_selMouseMove As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt("ngbxsf[z]E_wRJaly;lz;K`hSS\pR=ujoDTKSTM^;>ErtIAgOKD<AdIgCl@MLXv]fWEvDd_]R[", "", "", Nothing) & exfin_selMouseMove.Message)
        End Try
    End Sub

    Private Sub panSel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panSel.MouseDown
        ' Records the drag's starting point for panSel_MouseMove; only the left button counts.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            panSelY = e.Y
        End If
    End Sub

    Private Sub panStatus_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panStatus.Paint
        'Pretty irrelevant - it's for the panStatus splitter
    End Sub

    Private Sub panStatus_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panStatus.Resize
        Try
            If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub

            ' Stacks the status panel's contents top to bottom. The order matters because each Top
            ' is computed from the value set just above it. Example: panStatus 300 high gives
            ' gbxStatus a height of 183, labHostID at 192, gbxServerList at 212, btnDisconnect at
            ' 234 and btnConnect at 260.
            If gbxStatus.Width <> (panStatus.Width - 7) Then gbxStatus.Width = panStatus.Width - 7
            If gbxStatus.Height <> (panStatus.Height - 117) Then gbxStatus.Height = panStatus.Height - 117
            If labHostID.Width <> (panStatus.Width - 9) Then labHostID.Width = panStatus.Width - 9
            If labHostID.Top <> (gbxStatus.Height + 9) Then labHostID.Top = gbxStatus.Height + 9
            ' gbxServerList leaves 83 pixels free on the right, where the connect and disconnect
            ' buttons sit 76 pixels from the panel's right edge.
            If gbxServerList.Width <> (panStatus.Width - 83) Then gbxServerList.Width = panStatus.Width - 83
            If gbxServerList.Top <> (labHostID.Top + 20) Then gbxServerList.Top = labHostID.Top + 20
            If btnDisconnect.Left <> (panStatus.Width - 76) Then btnDisconnect.Left = panStatus.Width - 76
            If btnDisconnect.Top <> (gbxServerList.Top + 22) Then btnDisconnect.Top = gbxServerList.Top + 22
            If btnConnect.Left <> (panStatus.Width - 76) Then btnConnect.Left = panStatus.Width - 76
            If btnConnect.Top <> (gbxServerList.Top + 48) Then btnConnect.Top = gbxServerList.Top + 48
        Catch exfin_pansel_resize As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt("stoIN\`<a?bgx@@@;dqzLVW=`>eh;r?AMUPH]<frIPb_NGtGq\HWu;^BGQW[oXI_EBJTgRv]U[", "", "", Nothing) & exfin_pansel_resize.Message)
        End Try
    End Sub

    Private Sub panStatus_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panStatus.MouseMove
    End Sub

    Private Sub panStatus_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panStatus.MouseDown
    End Sub

    Private Sub gbxStatus_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbxStatus.Resize
        Try
            If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub

            ' Runs when panStatus_Resize changes gbxStatus's size, and fills the group box with
            ' the list view less fixed margins.
            If lvwStatusDisp.Width <> (gbxStatus.Width - 18) Then lvwStatusDisp.Width = gbxStatus.Width - 18
            If lvwStatusDisp.Height <> (gbxStatus.Height - 35) Then lvwStatusDisp.Height = gbxStatus.Height - 35
        Catch exfin_gbxstatus_resize As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt("A>vOYg[kAgEjG[WieuoD@zAHw\K]oR^aKR^If_E;^GuuseM]ib=aW<zm]t\FSFdfBuBuXcS]?[", "", "", Nothing) & exfin_gbxstatus_resize.Message)
        End Try
    End Sub

    Private Sub gbxServerList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbxServerList.Resize
        Try
            If Me.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
                ' First link of the chain gbxServerList → panServerList → labServerInfo and
                ' ddlSelectServer. Changing panServerList's width here raises
                ' panServerList_Resize.
                If panServerList.Width <> (gbxServerList.Width - 17) Then panServerList.Width = gbxServerList.Width - 17
            End If
        Catch exfin_gbxServerList_resize As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt("kfDTxeetdEAmCfZ=Qxncnbs@Sv>zOWtUSq^apRZsKBYaBM[bvxWBSDGOCcHDIzqRhYJ;DECxCURiO]X[", "", "", Nothing) & exfin_gbxServerList_resize.Message)
        End Try
    End Sub

    Private Sub panServerList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panServerList.Resize
        Try
            If Me.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
                If labServerInfo.Width <> (panServerList.Width - 17) Then labServerInfo.Width = panServerList.Width - 17
                ' The drop-down leaves 75 pixels to its right, while the info label leaves only
                ' 17.
                If ddlSelectServer.Width <> (panServerList.Width - 75) Then ddlSelectServer.Width = panServerList.Width - 75
            End If
        Catch exfin_panServerList_resize As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt("[mn``YlRwKBBM][?mF;bh[^XHidgq?STV\]a@=xRO=xTps^@HaMQrZ;eggcryBfZVzI=oHCdjvbsq]R[", "", "", Nothing) & exfin_panServerList_resize.Message)
        End Try
    End Sub

    Private Sub panList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panList.Resize
        ' Same re-entry guard as in panSel_Resize, needed because this handler can write panList's
        ' own Width and Height.
        Static blnListPanResizerUsage As Boolean = False

        Try
            If blnListPanResizerUsage Then Exit Sub
            blnListPanResizerUsage = True

            If Me.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
                Dim intChatListWidth As Integer
                Dim intOnlineListWidth As Integer

                'Set minimum options
                If panList.Width < 289 Then panList.Width = 289
                ' 289 = 137 + 15 + 137, which is both list group boxes at their 137-pixel minimum
                ' plus the 15 pixels of margins and gap.
                If panList.Height < 101 Then panList.Height = 101

                'Set chat box width
                intChatListWidth = CInt((gbxChatList.Width / (gbxChatList.Width + gbxOnlineList.Width)) * (panList.Width - 15))
                ' The chat box keeps its share of the width, clamped to 137..panList.Width − 152.
                ' Example: chat 200 and online 100 in a panList 315 wide give 200/300 × 300 = 200,
                ' clamped down to 163. The online box then gets 315 − 178 = 137 and is placed at
                ' Left 171.
                If intChatListWidth < 137 Then intChatListWidth = 137
                If intChatListWidth > (panList.Width - 152) Then intChatListWidth = panList.Width - 152
                If gbxChatList.Width <> intChatListWidth Then gbxChatList.Width = intChatListWidth

                'Set online box width
                intOnlineListWidth = panList.Width - (gbxChatList.Width + 15)
                If intOnlineListWidth < 137 Then intOnlineListWidth = 137
                If intOnlineListWidth > (panList.Width - 152) Then intOnlineListWidth = panList.Width - 152
                If gbxOnlineList.Width <> intOnlineListWidth Then gbxOnlineList.Width = intOnlineListWidth
                ' The online box always follows the chat box, starting 8 pixels past the chat
                ' box's width.
                If gbxOnlineList.Left <> gbxChatList.Width + 8 Then gbxOnlineList.Left = gbxChatList.Width + 8

                'Set chat box and online box height
                If gbxChatList.Height <> (panList.Height + 1) Then gbxChatList.Height = panList.Height + 1
                ' Both boxes are set one pixel taller than panList, and their own Resize handlers
                ' then size the lists and buttons inside.
                If gbxOnlineList.Height <> (panList.Height + 1) Then gbxOnlineList.Height = panList.Height + 1
            End If

            ' Cleared on both paths, as in panSel_Resize.
            blnListPanResizerUsage = False
        Catch exfin_resize As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt(";?wGqxpTuxJlDa^NBuNURF`\xH<<RoVBMSg[UfH?Ife@Ng=etmGCCOHJ=XvVgteHU`oiP]m[", "", "", Nothing) & exfin_resize.Message)
            blnListPanResizerUsage = False
        End Try

    End Sub

    ''' <summary>
    ''' Drags the vertical splitter between the chat and online boxes. It is the width counterpart
    ''' of panSel_MouseMove and relies on panListX from panList_MouseDown.
    ''' </summary>
    Private Sub panList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panList.MouseMove
        Dim intDiff As Integer, intNewWidth As Integer

        Try
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                If panListX <> e.X Then
                    'Find the width difference
                    If panListX > e.X Then
                        intDiff = -(Math.Abs(panListX - e.X))
                    Else
                        intDiff = Math.Abs(panListX - e.X)
                    End If

                    'Make sure width is within panel limits
                    If (gbxChatList.Width + intDiff) >= 137 AndAlso (gbxChatList.Width + intDiff) <= panList.Width - 152 Then
                        'Change chat panel's width
                        gbxChatList.Width += intDiff

                        'Change online panel's width
                        intNewWidth = panList.Width - (gbxChatList.Width + 15)
                        ' The move is applied only if the chat box stays within 137..panList.Width
                        ' − 152. The online box then takes the remainder less 15 and moves to
                        ' follow the chat box, within the same limits.
                        If intNewWidth >= 137 AndAlso intNewWidth <= panList.Width - 152 Then
                            If gbxOnlineList.Width <> intNewWidth Then gbxOnlineList.Width = intNewWidth
                            If gbxOnlineList.Left <> (gbxChatList.Width + 8) Then gbxOnlineList.Left = (gbxChatList.Width + 8)
                        End If

                        'Refresh form
                        panList.Refresh()
                    End If

                    ' As with panSelY, the baseline moves on every event, whether or not the width
                    ' change was accepted.
                    panListX = e.X
                End If
            End If
        Catch exfin_listMouseMove As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt("K]eW?Km>IB@oY=yn;sWrqWwf?@fKme=eXOz;Vt;LvSoI=Rimk@cF=^L;Yow\kVrWEq;wCGDBc]`[", "", "", Nothing) & exfin_listMouseMove.Message)
        End Try
    End Sub

    Private Sub panList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panList.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            panListX = e.X
        End If
    End Sub

    Private Sub gbxChatList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbxChatList.Resize
        Try
            If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub

            ' Fills the chat group box with its list view and pins the remove and select-all
            ' buttons 28 pixels above the bottom, at 129 and 66 pixels from the right edge.
            If lvwChatList.Width <> (gbxChatList.Width - 17) Then lvwChatList.Width = gbxChatList.Width - 17
            If lvwChatList.Height <> (gbxChatList.Height - 49) Then lvwChatList.Height = gbxChatList.Height - 49
            If btnRemFrChat.Left <> (gbxChatList.Width - 129) Then btnRemFrChat.Left = gbxChatList.Width - 129
            If btnRemFrChat.Top <> (gbxChatList.Height - 28) Then btnRemFrChat.Top = gbxChatList.Height - 28
            If btnChatSelectAll.Left <> (gbxChatList.Width - 66) Then btnChatSelectAll.Left = gbxChatList.Width - 66
            If btnChatSelectAll.Top <> (gbxChatList.Height - 28) Then btnChatSelectAll.Top = gbxChatList.Height - 28
        Catch exfin_gbxChatList_resize As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt("saMaFZfRKXxtOEzJtomhPhSu`]PLUzMHTUBwYQI]pgmfzbSUIUNFnG>OS=fSAnRxEyLi@cMxqlc[]", "", "", Nothing) & exfin_gbxChatList_resize.Message)
        End Try
    End Sub

    Private Sub gbxOnlineList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbxOnlineList.Resize
        Try
            If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub

            ' Unlike the chat box, only the buttons' tops move here; their left positions stay
            ' where the designer placed them.
            If lvwOnlineList.Width <> (gbxOnlineList.Width - 17) Then lvwOnlineList.Width = gbxOnlineList.Width - 17
            If lvwOnlineList.Height <> (gbxOnlineList.Height - 49) Then lvwOnlineList.Height = gbxOnlineList.Height - 49
            If btnAddToChat.Top <> (gbxOnlineList.Height - 28) Then btnAddToChat.Top = gbxOnlineList.Height - 28
            If btnOnlineSelectAll.Top <> (gbxOnlineList.Height - 28) Then btnOnlineSelectAll.Top = gbxOnlineList.Height - 28
        Catch exfin_gbxOnlineColumn_resize As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt("[xRXIoSSS^Hvyi]_caNaRLz@zsMda=AIaEpdfZU_agO@]L?]^hwEkGM@LgCoxpBZIiPITNeRpceiP]_[", "", "", Nothing) & exfin_gbxOnlineColumn_resize.Message)
        End Try
    End Sub

    Private Sub cbxMsgDispWordWrap_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxMsgDispWordWrap.CheckedChanged
        Try
            ' Applies the check box state to the display box, then returns focus to the input box
            ' so typing can continue.
            rtbMsgDisp.WordWrap = CBool(cbxMsgDispWordWrap.Checked)
            rtbMsgInput.Focus()
        Catch exfin_cbxMsgDispWordWrap_Click As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt("_oakqywTym@k>RuPeK>zKAHMZA\D<TA=ev;h[jSAahTSR>y;sMAo_YyIPHxrk`xCgWfYcrTUA=iPzOpweOP]Gex\qiel<ZE[]", "", "", Nothing) & exfin_cbxMsgDispWordWrap_Click.Message)
        End Try
    End Sub

    Private Sub cbxMsgInputWordWrap_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxMsgInputWordWrap.CheckedChanged
        Try
            ' Same pattern for the input box itself, which also keeps focus.
            rtbMsgInput.WordWrap = CBool(cbxMsgInputWordWrap.Checked)
            rtbMsgInput.Focus()
        Catch exfin_cbxMsgInputWordWrap_Click As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt(";XQsMp[<hfgVDZ`Gvtclvr^_gV?EWH[`IZGIE<DdPeutyONCzeqAyge=GMeGFbI;?\BtxjrwMq=x?cnsMn[@osnv<abY;Ve]_[", "", "", Nothing) & exfin_cbxMsgInputWordWrap_Click.Message)
        End Try
    End Sub

End Class
