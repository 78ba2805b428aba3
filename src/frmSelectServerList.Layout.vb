' Keeps the server-list form's nested panels and controls sized to the window, and gives its image
' buttons pressed, normal and hover backgrounds. Resizing cascades down a chain. The
' panServerListSetup handler clamps that panel and resizes panServerListEdit. That change raises
' panServerListEdit's handler, which splits its width between gbxServerList and gbxSelectedServer.
' Each group box's own Resize handler then places its children at fixed offsets from its right and
' bottom edges. A left-button drag on panServerListEdit moves the split between the two boxes,
' using panSvrListEditX, shared by MouseDown and MouseMove, as the last seen X. Layout errors are
' shown in a message box only when errMsgOn is True.
Partial Friend Class frmSelectServerList
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " Event Declares "
#End Region

#Region " System Events "
    ''' <summary>
    ''' Clamps panServerListSetup to the form and to a 506 by 333 minimum, then places the bottom
    ''' strip of labels and buttons. It only shrinks the panel when it overflows the form (form
    ''' width minus 8, height minus 34) and the form is at least 514 by 367. Because 514 - 8 = 506
    ''' and 367 - 34 = 333, a shrink never goes below the minimum. For example, a form 800 wide with
    ''' a 900-wide panel gives a panel 792 wide.
    ''' </summary>
    Private Sub panServerListSetup_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panServerListSetup.Resize

        ' Static, so the flag persists between calls. Setting the panel's Width or Height below
        ' raises this same Resize event again, and the flag makes that nested call return at once
        ' instead of redoing the layout recursively.
        Static inRoutine As Boolean

        Try
            If inRoutine = True Then
                Exit Sub
            Else
                inRoutine = True
            End If

            ' Skips layout while minimized, so the minimized window's size is never used to shrink
            ' the panel.
            If Me.WindowState <> FormWindowState.Minimized Then

                'setup server panel position and height/width
                If panServerListSetup.Width > (Me.Width - 8) Then
                    If Me.Width >= 514 Then
                        'shrink panel
                        panServerListSetup.Width = Me.Width - 8
                    End If
                End If

                If panServerListSetup.Height > (Me.Height - 34) Then
                    If Me.Height >= 367 Then
                        'shrink panel
                        panServerListSetup.Height = Me.Height - 34
                    End If
                End If

                ' These floors apply even when the form is smaller, so on a small form the panel
                ' keeps its minimum size and extends past the form's edge.
                If panServerListSetup.Width < 506 Then
                    panServerListSetup.Width = 506
                End If

                If panServerListSetup.Height < 333 Then
                    panServerListSetup.Height = 333
                End If

                'reposition and resize controls within
                'instruction and select
                If labSim.Width <> panServerListSetup.Width - 19 Then
                    labSim.Width = panServerListSetup.Width - 19
                End If

                'edit server panel
                If panServerListEdit.Width <> panServerListSetup.Width - 17 Then
                    ' Changing panServerListEdit's size raises panServerListEdit_Resize, which
                    ' redistributes the two group boxes inside it.
                    panServerListEdit.Width = panServerListSetup.Width - 17
                End If

                If panServerListEdit.Height <> panServerListSetup.Height - 80 Then
                    panServerListEdit.Height = panServerListSetup.Height - 80
                End If

                'controls

                If labConnectionError.Top <> panServerListSetup.Height - 48 Then
                    ' The bottom strip is measured up from the panel's bottom edge. With a
                    ' 333-high panel, the error label sits at 285, the counts at 305 and OK/Cancel
                    ' at 303. The Left of OK and Cancel is set in gbxServerList_Resize instead.
                    labConnectionError.Top = panServerListSetup.Height - 48
                End If

                If labConnectionError.Width <> panServerListSetup.Width - 15 Then
                    labConnectionError.Width = panServerListSetup.Width - 15
                End If

                If labServerCount.Top <> panServerListSetup.Height - 28 Then
                    labServerCount.Top = panServerListSetup.Height - 28
                End If

                If labListCount.Top <> panServerListSetup.Height - 28 Then
                    labListCount.Top = panServerListSetup.Height - 28
                End If

                If btnCancel.Top <> panServerListSetup.Height - 30 Then
                    btnCancel.Top = panServerListSetup.Height - 30
                End If

                If btnOK.Top <> panServerListSetup.Height - 30 Then
                    btnOK.Top = panServerListSetup.Height - 30
                End If

            End If
        Catch ex As Exception
            ' The message text comes from modRegOps.Decrypt with the exception's message appended.
            ' When errMsgOn is False the exception is swallowed silently.
            If errMsgOn = True Then
                Dim decryptErr As String
                MessageBox.Show(modRegOps.Decrypt("KU<vvJcJTOsYfoiElfk^Hxo]jCmBJhSxzyFlNBfvy_k\@`DAeKHX`nBSfEgpXWqd]EnXIrueIt`PehiqIyIw`UZPxbhFi]G[", String.Empty, String.Empty, decryptErr) & ex.Message)
            End If
        Finally
            ' Runs on both normal exit and error, so the guard never stays set and blocks later
            ' resizes.
            inRoutine = False
        End Try

    End Sub

    ''' <summary>
    ''' Splits panServerListEdit's width between the two group boxes, keeping their current ratio,
    ''' with a 7-pixel gap, and makes both boxes fill the panel's height. Example: both boxes are
    ''' 300 and the panel is 707. The ratio 0.5 times 700 gives a list of 350, and the other box
    ''' gets 707 - 357 = 350, placed at Left 357.
    ''' </summary>
    Private Sub panServerListEdit_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panServerListEdit.Resize

        Static inRoutine As Boolean

        Try
            If inRoutine = True Then
                Exit Sub
            Else
                inRoutine = True
            End If

            If Me.WindowState <> FormWindowState.Minimized Then

                'size and locations
                Dim tmp As Integer

                With panServerListEdit
                    ' VB's "/" divides as Double, so the ratio is not truncated to zero. The
                    ' product is rounded when it is stored in the Integer.
                    tmp = (gbxServerList.Width / (gbxServerList.Width + gbxSelectedServer.Width)) * (.Width - 7)
                    If tmp < 241 Then tmp = 241
                    ' The upper clamp leaves 248, which is 241 plus the 7 gap, for the other box.
                    ' It is applied after the lower clamp, so on a panel narrower than 489 it wins
                    ' and the width drops below 241.
                    If tmp > .Width - 248 Then tmp = .Width - 248
                    If gbxServerList.Width <> tmp Then
                        gbxServerList.Width = tmp
                    End If

                    ' The selected-server box takes whatever width remains after the list box and
                    ' the gap, clamped the same way.
                    tmp = (.Width - (gbxServerList.Width + 7))
                    If tmp < 241 Then tmp = 241
                    If tmp > .Width - 248 Then tmp = .Width - 248
                    If gbxSelectedServer.Width <> tmp Then
                        gbxSelectedServer.Width = tmp
                    End If

                    If gbxSelectedServer.Left <> gbxServerList.Width + 7 Then
                        gbxSelectedServer.Left = gbxServerList.Width + 7
                    End If

                    If gbxServerList.Height <> .Height Then
                        gbxServerList.Height = .Height
                    End If
                    If gbxSelectedServer.Height <> .Height Then
                        gbxSelectedServer.Height = .Height
                    End If

                End With

            End If
        Catch ex As Exception
            If errMsgOn = True Then
                Dim decryptErr As String
                MessageBox.Show(modRegOps.Decrypt("t>ZlPb\ULyCht>SB<m@\DDPrpFAaSmFoRVlhlc;H=szhocYkA@aLRDxVNDNG=mySjR<BL_rznN\HYRainBkePkm^`[O][[", String.Empty, String.Empty, decryptErr) & ex.Message)
            End If
        Finally
            inRoutine = False
        End Try

    End Sub

    ''' <summary>
    ''' Dragging with the left button moves the divider. The signed horizontal movement since the
    ''' last recorded X is added to gbxServerList's width, and gbxSelectedServer takes the remainder
    ''' and shifts to sit 7 pixels past it.
    ''' </summary>
    Private Sub panServerListEdit_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panServerListEdit.MouseMove

        Try
            If e.Button = MouseButtons.Left Then
                If panSvrListEditX <> e.X Then
                    'alter location and size accordingly
                    Dim tmp As Integer

                    ' Both branches produce e.X minus panSvrListEditX. For example, a last X of
                    ' 400 and a current X of 390 give -10, and the list box narrows by 10.
                    If panSvrListEditX > e.X Then
                        'changing width
                        tmp = (0 - Math.Abs(panSvrListEditX - e.X))
                    Else
                        tmp = Math.Abs(panSvrListEditX - e.X)
                    End If

                    Dim tmpGBXserverList As Integer
                    ' A move that would push the list box below 241 or past the panel width minus
                    ' 248 is ignored. panSvrListEditX is still updated at the end, so the rejected
                    ' movement is dropped rather than built up for later.
                    If (gbxServerList.Width + tmp >= 241) Then
                        If (gbxServerList.Width + tmp <= panServerListEdit.Width - 248) Then
                            With gbxServerList
                                .Width = gbxServerList.Width + tmp
                                tmpGBXserverList = panServerListEdit.Width - (gbxServerList.Width + 7)
                                If tmpGBXserverList >= 241 Then
                                    If tmpGBXserverList <= panServerListEdit.Width - 248 Then
                                        If gbxSelectedServer.Width <> tmpGBXserverList Then
                                            gbxSelectedServer.Width = tmpGBXserverList
                                        End If
                                        If gbxSelectedServer.Left <> gbxServerList.Width + 7 Then
                                            gbxSelectedServer.Left = gbxServerList.Width + 7
                                        End If
                                    End If
                                End If

                                ' Forces an immediate repaint so the divider visibly follows the
                                ' pointer during the drag.
                                panServerListEdit.Refresh()
                            End With
                        End If
                    End If
                    ' Storing the current X makes each MouseMove apply only the movement since the
                    ' previous event.
                    panSvrListEditX = e.X
                End If
            End If
        Catch ex As Exception
            If errMsgOn = True Then
                Dim decryptErr As String
                MessageBox.Show(modRegOps.Decrypt("]CttE_StV?ARvdLDSSyLSEKCU[Mi?jQWA@je^dZne`TPjuG_[x?s`IqD;AIPRARTZc?;fB<onhxu=\gMda>>[DrupQoi=HO]y[", String.Empty, String.Empty, decryptErr) & ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Records where the drag starts, so the first MouseMove measures its movement from this point.
    ''' </summary>
    Private Sub panServerListEdit_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panServerListEdit.MouseDown

        If e.Button = MouseButtons.Left Then
            panSvrListEditX = e.X
        End If

    End Sub

    ''' <summary>
    ''' Fits the list box to the group box, leaving 18 of width and 54 of height, and right-aligns
    ''' four buttons 30 above the bottom edge, 57 pixels apart. For a width of 350 the buttons are
    ''' at Left 117, 174, 231 and 288.
    ''' </summary>
    Private Sub gbxServerList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbxServerList.Resize

        Try
            If Me.WindowState <> FormWindowState.Minimized Then

                With gbxServerList
                    If lbxServerList.Width <> .Width - 18 Then
                        lbxServerList.Width = .Width - 18
                    End If

                    If lbxServerList.Height <> .Height - 54 Then
                        lbxServerList.Height = .Height - 54
                    End If

                    If btnDelete.Left <> .Width - 233 Then
                        btnDelete.Left = .Width - 233
                    End If

                    If btnDelete.Top <> .Height - 30 Then
                        btnDelete.Top = .Height - 30
                    End If

                    If btnCheck.Left <> .Width - 176 Then
                        btnCheck.Left = .Width - 176
                    End If
                    If btnCheck.Top <> .Height - 30 Then
                        btnCheck.Top = .Height - 30
                    End If

                    If btnCopy.Left <> .Width - 119 Then
                        btnCopy.Left = .Width - 119
                    End If

                    If btnCopy.Top <> .Height - 30 Then
                        btnCopy.Top = .Height - 30
                    End If

                    If btnNew.Left <> .Width - 62 Then
                        btnNew.Left = .Width - 62
                    End If

                    If btnNew.Top <> .Height - 30 Then
                        btnNew.Top = .Height - 30
                    End If

                    ' OK and Cancel get their Top from panServerListSetup but their Left from this
                    ' box's width, so moving the divider also moves them sideways.
                    If btnCancel.Left <> .Width - 44 Then
                        btnCancel.Left = .Width - 44
                    End If

                    If btnOK.Left <> .Width + 14 Then
                        btnOK.Left = .Width + 14
                    End If

                End With

            End If
        Catch ex As Exception
            If errMsgOn = True Then
                Dim decryptErr As String
                MessageBox.Show(modRegOps.Decrypt("kV_H[jplvGeiylvtbNOfEQhYzILXOMMvgyJswj^IOnpDLagG;Z]h]LM[KR\V^najmKnB]VU@rkyw_lMA=_uTQPr[]", String.Empty, String.Empty, decryptErr) & ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Stacks the server name, login, password and IP/port fields up from the group box's bottom
    ''' edge at fixed offsets, and lets rtbInstruction take the height that remains. For a height of
    ''' 333 the instruction box is 150 high, the server name label sits at 166 and the IP boxes at
    ''' 302.
    ''' </summary>
    Private Sub gbxSelectedServer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbxSelectedServer.Resize

        Try
            If Me.WindowState <> FormWindowState.Minimized Then

                With gbxSelectedServer
                    If rtbInstruction.Width <> .Width - 18 Then
                        rtbInstruction.Width = .Width - 18
                    End If

                    ' The 183 reserved here covers everything placed below it, down to the IP row
                    ' 31 above the bottom edge.
                    If rtbInstruction.Height <> .Height - 183 Then
                        rtbInstruction.Height = .Height - 183
                    End If

                    If labServerName.Top <> .Height - 167 Then
                        labServerName.Top = .Height - 167
                    End If
                    ' Labels are made 16 narrower than the group box and text boxes 18 narrower.
                    If labServerName.Width <> .Width - 16 Then
                        labServerName.Width = .Width - 16
                    End If

                    If tbxServerName.Top <> .Height - 151 Then
                        tbxServerName.Top = .Height - 151
                    End If
                    If tbxServerName.Width <> .Width - 18 Then
                        tbxServerName.Width = .Width - 18
                    End If

                    If labLoginName.Top <> .Height - 127 Then
                        labLoginName.Top = .Height - 127
                    End If
                    If labLoginName.Width <> .Width - 16 Then
                        labLoginName.Width = .Width - 16
                    End If

                    If tbxLoginName.Top <> .Height - 111 Then
                        tbxLoginName.Top = .Height - 111
                    End If
                    If tbxLoginName.Width <> .Width - 18 Then
                        tbxLoginName.Width = .Width - 18
                    End If

                    If labLoginPass.Top <> .Height - 87 Then
                        labLoginPass.Top = .Height - 87
                    End If
                    If labLoginPass.Width <> .Width - 16 Then
                        labLoginPass.Width = .Width - 16
                    End If

                    If tbxLoginPass.Top <> .Height - 71 Then
                        tbxLoginPass.Top = .Height - 71
                    End If
                    If tbxLoginPass.Width <> .Width - 18 Then
                        tbxLoginPass.Width = .Width - 18
                    End If

                    If labServerIP.Top <> .Height - 47 Then
                        labServerIP.Top = .Height - 47
                    End If
                    If labServerPort.Top <> .Height - 47 Then
                        labServerPort.Top = .Height - 47
                    End If

                    If tbxIP1.Top <> .Height - 31 Then
                        tbxIP1.Top = .Height - 31
                    End If
                    ' The dot labels sit 4 pixels lower (27 against 31) than the IP text boxes
                    ' beside them.
                    If labIPdot1.Top <> .Height - 27 Then
                        labIPdot1.Top = .Height - 27
                    End If
                    If tbxIP2.Top <> .Height - 31 Then
                        tbxIP2.Top = .Height - 31
                    End If
                    If labIPdot2.Top <> .Height - 27 Then
                        labIPdot2.Top = .Height - 27
                    End If

                    If tbxIP3.Top <> .Height - 31 Then
                        tbxIP3.Top = .Height - 31
                    End If
                    If labIPdot3.Top <> .Height - 27 Then
                        labIPdot3.Top = .Height - 27
                    End If
                    If tbxIP4.Top <> .Height - 31 Then
                        tbxIP4.Top = .Height - 31
                    End If
                    If tbxServerPort.Top <> .Height - 31 Then
                        tbxServerPort.Top = .Height - 31
                    End If

                End With

            End If
        Catch ex As Exception
            If errMsgOn = True Then
                Dim decryptErr As String
                MessageBox.Show(modRegOps.Decrypt("llkVESGuJ[PdXGLe^OpLndFIA[R>nN]GarjUVgvLmvznnUuh@urgJ<sLYfJ<JX\WHFqFQXRu;XTA`=wfkjyKNw_WE\h]m[", String.Empty, String.Empty, decryptErr) & ex.Message)
            End If
        End Try

    End Sub

#End Region

#Region " Control Events "
    ''' <summary>
    ''' Every image button uses btn52x20 the same way: index 0 on mouse down, 1 on mouse leave and 2
    ''' on mouse enter.
    ''' </summary>
    Private Sub btnOK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseDown
        btnOK.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnOK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseLeave
        btnOK.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnOK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseEnter
        btnOK.BackgroundImage = btn52x20.Images(2)
    End Sub

    ''' <summary>
    ''' With no handler body, OK keeps its pressed image after release until the pointer leaves or
    ''' re-enters.
    ''' </summary>
    Private Sub btnOK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseUp
    End Sub

    Private Sub btnCancel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseDown
        btnCancel.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnCancel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.MouseLeave
        btnCancel.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnCancel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.MouseEnter
        btnCancel.BackgroundImage = btn52x20.Images(2)
    End Sub

    ''' <summary>
    ''' As with OK, Cancel shows its pressed image after release until a leave or enter event
    ''' changes it.
    ''' </summary>
    Private Sub btnCancel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseUp
    End Sub

    Private Sub btnDelete_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDelete.MouseDown
        btnDelete.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnDelete_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.MouseLeave
        btnDelete.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnDelete_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.MouseEnter
        btnDelete.BackgroundImage = btn52x20.Images(2)
    End Sub

    ''' <summary>
    ''' Restores image 2 on release, since the pointer is still over the button. Check, Copy and New
    ''' do the same.
    ''' </summary>
    Private Sub btnDelete_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDelete.MouseUp
        btnDelete.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnCheck_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCheck.MouseDown
        btnCheck.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnCheck_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheck.MouseLeave
        btnCheck.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnCheck_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheck.MouseEnter
        btnCheck.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnCheck_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCheck.MouseUp
        btnCheck.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnCopy_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCopy.MouseDown
        btnCopy.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnCopy_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopy.MouseLeave
        btnCopy.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnCopy_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopy.MouseEnter
        btnCopy.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnCopy_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCopy.MouseUp
        btnCopy.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnNew_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnNew.MouseDown
        btnNew.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnNew_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.MouseLeave
        btnNew.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnNew_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.MouseEnter
        btnNew.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnNew_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnNew.MouseUp
        btnNew.BackgroundImage = btn52x20.Images(2)
    End Sub
#End Region

End Class
