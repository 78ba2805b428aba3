' Sets up and tears down the access list window, which shows two matching list views of address
' and host entries: one for accepted entries and one for refused entries. The load handler keeps
' the form hidden while it does its work. It styles the buttons from image lists read out of
' another form's resources, restores the saved window geometry and panel widths, and fills every
' caption through Decrypt. It then builds four columns per list in a saved order and copies the
' entries held in accessPrefs into rows. The closing handler writes column positions and widths,
' the panel width and the window geometry back into the same shared variables the load handler
' reads. The two handlers therefore must agree on four columns per list and on which field each
' column holds.
Option Strict Off
Option Explicit On 

Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Resources

Partial Friend Class frmAccessList
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Runs before the form is first shown. Its Finally block hides the flash window on every exit
	''' path, including the early return when no preferences exist and any exception.
	''' </summary>
	Private Sub frmAccessList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim fldChk As Boolean
        Dim entryCount, fldCtr1, fldCtr2 As Integer
		Dim flashFrm As ResourceManager
        Dim lvwAcceptListItem As ListViewItem
        Dim frIPStr, toIPStr As String
        Dim hostString, entryString As String
        Dim radIPStr As String
        Dim radHostStr As String
        Dim radIPOrHostStr As String
        Dim radIPAndHostStr As String
        Dim labFrIPStr, labToIPStr, labOptionStr As String
        Dim btnStr As String
        Dim decryptMsg As String
        Dim errDecryptMsg As String
		
		Try
			
			' Keeps the form hidden until columns and rows are filled. It is made visible again
			' near the end of the Try block, and only when loading reaches that point without an
			' exception.
			Me.Visible = False
			' The button image streams come from the resources of frmFlash, not this form, so the
			' keys read below must exist in that form's resources.
			flashFrm = New ResourceManager(GetType(frmFlash))
			
            With btn52x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(52, 20)
                .ImageStream = CType(flashFrm.GetObject("btn52x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = System.Drawing.Color.Transparent
            End With
            
            With btn58x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(58, 20)
                .ImageStream = DirectCast(flashFrm.GetObject("btn58x20.ImageStream"), Global.System.Windows.Forms.ImageListStreamer)
                .TransparentColor = System.Drawing.Color.Transparent
            End With

            ' Every 52-pixel button gets Item(1), the second image in the stream, as its
            ' background.
            With btn52x20.Images
                btnOK.BackgroundImage = .Item(1)
                btnCancel.BackgroundImage = .Item(1)
                btnAcceptClear.BackgroundImage = .Item(1)
                btnRefuseClear.BackgroundImage = .Item(1)
                btnAcceptNew.BackgroundImage = .Item(1)
                btnRefuseNew.BackgroundImage = .Item(1)
                btnAcceptDel.BackgroundImage = .Item(1)
                btnRefuseDel.BackgroundImage = .Item(1)

                btnCopyToLock.BackgroundImage = .Item(1)
                btnCopyToAccept.BackgroundImage = .Item(1)
                btnMoveToLock.BackgroundImage = .Item(1)
                btnMoveToAccept.BackgroundImage = .Item(1)
            End With
            

            ' The two wider select-all buttons take the second image of the 58 by 20 list instead.
            btnAcceptSelectAll.BackgroundImage = Me.btn58x20.Images(1)
            btnRefuseSelectAll.BackgroundImage = Me.btn58x20.Images(1)

            ' No access prefs loaded so just exit quietly.
            If accessPrefs Is Nothing Then
                ' Returns with button images set but no captions, columns or rows. The Finally
                ' block still runs and hides the flash window.
                Exit Sub
            End If

            ' Let's restore the Access List window position...
            Me.Width = accListWidth
            Me.Height = accListHeight

			' A negative saved left edge re-centres the window horizontally on the primary
			' screen's working area. For example, a 1920-pixel area and an 800-pixel form give
			' (1920 - 800) \ 2 = 560. Non-negative saved values are used unchanged.
			If accListLeft < 0 AndAlso accListLeft <= Me.Width Then
				accListLeft = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) \ 2
			End If
			' Applies the same rule vertically, centring against the working area height when the
			' saved top edge is negative.
			If accListTop < 0 AndAlso accListTop <= Me.Height Then
				accListTop = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) \ 2
			End If
			Me.Left = accListLeft
			Me.Top = accListTop

            ' Clamps the saved accept panel width to at least 338 and at most the form width minus
            ' 369. The upper check runs second, so it wins when the form is narrower than 707
            ' pixels. Example: a 1000-pixel form with a saved width of 700 has a limit of 631, so
            ' the panel becomes 631.
            entryCount = accessListWidth
            If entryCount < 338 Then entryCount = 338
            If entryCount > (Me.Width - 369) Then entryCount = (Me.Width - 369)
            If gbxAcceptList.Width <> entryCount Then gbxAcceptList.Width = entryCount

            ' Places the refuse panel 14 pixels to the right of the accept panel. It then gives
            ' that panel the remaining form width less 31, using the same clamp. Continuing the
            ' example, 1000 - (631 + 31) = 338, which is already within range.
            If gbxRefuseList.Left <> (gbxAcceptList.Width + 14) Then gbxRefuseList.Left = gbxAcceptList.Width + 14
            entryCount = Me.Width - (gbxAcceptList.Width + 31)
            If entryCount < 338 Then entryCount = 338
            If entryCount > (Me.Width - 369) Then entryCount = (Me.Width - 369)
            If gbxRefuseList.Width <> entryCount Then gbxRefuseList.Width = entryCount

            ' Keeps the refuse enable checkbox aligned with the refuse panel's left edge after the
            ' panel moves.
            If cbxEnableRefuse.Left <> gbxRefuseList.Left Then cbxEnableRefuse.Left = gbxRefuseList.Left

            ' Header and label strings are decrypted once into locals because both list panels
            ' reuse them.
            Me.Text = Decrypt("cGWO[<nRffF]ED;c^CV;uPh\rqMXmryaswUH_WoSC?e[]", String.Empty, String.Empty, decryptMsg)
            frIPStr = Decrypt("[CCBuap[EBTM]Ki[LTOLFxknZ];[", String.Empty, String.Empty, decryptMsg)
            toIPStr = Decrypt("CJ=Z=HcvyUiH[`nEWT]R`[@[]", String.Empty, String.Empty, decryptMsg)
            hostString = Decrypt("^HFkTfAbScfM;vHkSpllLlPfSHm]z[", String.Empty, String.Empty, decryptMsg)
            entryString = Decrypt(";FhNLCyC?TmwP^hYuRP?klQiYpzZJ]O[", String.Empty, String.Empty, decryptMsg)

            ' These four option strings serve as radio button captions on both panels. They are
            ' also the text placed in each row's entry type cell further down.
            radIPStr = Decrypt("kakEDBDHFBMzKdyD\AubOTZgt=fNIcI[]", String.Empty, String.Empty, decryptMsg)
            radHostStr = Decrypt(">GWmURacyNzAvIZBz<r>DEvRe>[d?R<<KS\TpyD]v[", String.Empty, String.Empty, decryptMsg)
            radIPOrHostStr = Decrypt("C_\PWNZm>bydR[g?ND]XBSjdpHkioPO;=ZgKVExJuVTA^m@igOK[]", String.Empty, String.Empty, decryptMsg)
            radIPAndHostStr = Decrypt("K>OJBqijb]rkBr[yCYFBY;_Ax\f^ozlvIX=oJtHqbC_`aFf;l]j[", String.Empty, String.Empty, decryptMsg)
            labFrIPStr = Decrypt("AnzTVRZ<YRigg_guC_vM@\]^rXCPbEIDYVj]>[", String.Empty, String.Empty, decryptMsg)
            labToIPStr = Decrypt("[@noVjnporCMGrPjetHD>fRWAsU\Ym@?q]_[", String.Empty, String.Empty, decryptMsg)
            labOptionStr = Decrypt("UKZh<O_IvnRyEHtz`LtV`<c\kdJDawIGCTdn?q>ZaG`Ys]a<RDT]V[", String.Empty, String.Empty, decryptMsg)

            btnOK.Text = Decrypt("kYqVmQGSDAEcHD`FXGm[]", String.Empty, String.Empty, decryptMsg)
            btnCancel.Text = Decrypt("CII=i`TL>onS<==Zbk@wWgP]a[", String.Empty, String.Empty, decryptMsg)
            ' btnStr is reused for each pair of matching accept and refuse buttons, so each shared
            ' caption is decrypted only once.
            btnStr = Decrypt("o`QjGMquQHKS]Ig<PSfIF@w[]", String.Empty, String.Empty, decryptMsg)
            btnAcceptClear.Text = btnStr
            btnRefuseClear.Text = btnStr
            btnStr = Decrypt("YmTURJyFTAEfr>FcpDX]K[", String.Empty, String.Empty, decryptMsg)
            btnAcceptNew.Text = btnStr
            btnRefuseNew.Text = btnStr
            btnStr = Decrypt("EkEv>Ef]RD?@OF;QLPvQsCN]T[", String.Empty, String.Empty, decryptMsg)
            btnAcceptDel.Text = btnStr
            btnRefuseDel.Text = btnStr
            btnStr = Decrypt("[s<P<Pgd@YXJwRDQc>P^n]Y[", String.Empty, String.Empty, decryptMsg)
            btnCopyToLock.Text = btnStr
            btnCopyToAccept.Text = btnStr
            btnStr = Decrypt("kxcjDLfXL>UMmyTqYFeuA]R[", String.Empty, String.Empty, decryptMsg)
            btnMoveToLock.Text = btnStr
            btnMoveToAccept.Text = btnStr
            btnStr = Decrypt("kg`zuSbv>zcKy\pVjOLKSENNsVyXb]j[", String.Empty, String.Empty, decryptMsg)
            btnAcceptSelectAll.Text = btnStr
            btnRefuseSelectAll.Text = btnStr

            labAcceptList.Text = Decrypt("KRGtoofyPAS?jB\]V=WkgsIrZe;[Xp^=SeZnP]D[", String.Empty, String.Empty, decryptMsg)
            labAcceptFrIP.Text = labFrIPStr
            labAcceptToIP.Text = labToIPStr
            labAcceptHost.Text = hostString
            labAcceptOption.Text = labOptionStr

            radAcceptIP.Text = radIPStr
            radAcceptHost.Text = radHostStr
            radAcceptIPOrHost.Text = radIPOrHostStr
            radAcceptIPAndHost.Text = radIPAndHostStr

            cbxEnableAccept.Text = Decrypt("KsJPRWxD]HtApQqV`Sb;RFjje>@qK^DAT\a]MImuzDUahm@[]", String.Empty, String.Empty, decryptMsg)

            labRefuseList.Text = Decrypt("K]GmLWcAQvDTh<Z_eaMhxjRNojDUYG]Ld]a[", String.Empty, String.Empty, decryptMsg)
            labRefuseFrIP.Text = labFrIPStr
            labRefuseToIP.Text = labToIPStr
            labRefuseHost.Text = hostString
            labRefuseOption.Text = labOptionStr

            radRefuseIP.Text = radIPStr
            radRefuseHost.Text = radHostStr
            radRefuseIPOrHost.Text = radIPOrHostStr
            radRefuseIPAndHost.Text = radIPAndHostStr

            cbxEnableRefuse.Text = Decrypt("[azHyuDC<CuJLDsP\MB>McYHufQNwbdTvI_TmrQ=FQv[]", String.Empty, String.Empty, decryptMsg)

            cbxEnableAccept.Checked = accessPrefs.acceptListEnable
            cbxEnableRefuse.Checked = accessPrefs.refuseListEnable

            ' Load in the Column Index and Column Width for both controls.
            ' If any of the saved Array positions are less than 0 or greater than 3,
            ' use the default setting for the entire Array.

            '***************************************************************************
            '* Lets check that we've got valid Column Array Index Positions.
            '***************************************************************************
            fldChk = True
            ' The saved column positions are used only when each lies within 0 to 3 and no two
            ' share a value, which together make them an ordering of the four positions. Otherwise
            ' fldChk turns False and the default order is used for this list.
            If accFrIPIndex < 0 Or accFrIPIndex > 3 Or _
            accToIPIndex < 0 Or accToIPIndex > 3 Or _
            accHostIndex < 0 Or accHostIndex > 3 Or _
            accTypeIndex < 0 Or accTypeIndex > 3 Then
                fldChk = False
            Else
                ' We need to check that several Column positions are not set to the same index.
                For fldCtr1 = 0 To 3
                    ' For position fldCtr1, this counts how many of the four fields claim it; a
                    ' count above 1 means a duplicate. Since all four values are already in range,
                    ' distinct values fill each position exactly once.
                    fldCtr2 = 0
                    If accFrIPIndex = fldCtr1 Then fldCtr2 += 1
                    If accToIPIndex = fldCtr1 Then fldCtr2 += 1
                    If accHostIndex = fldCtr1 Then fldCtr2 += 1
                    If accTypeIndex = fldCtr1 Then fldCtr2 += 1
                    If fldCtr2 > 1 Then
                        fldChk = False
                        Exit For
                    End If
                Next
            End If

            '***************************************************************************
            '* Let's insert the Columns into the listview controls in the index Array order.
            '***************************************************************************
            If fldChk = True Then
                ' Walks positions 0 to 3 and adds whichever field holds each position, so columns
                ' are added in saved order. Example: From 2, To 0, Host 1 and Type 3 give To IP,
                ' Host Name, From IP, Entry Type.
                For fldCtr1 = 0 To 3
                    If accFrIPIndex = fldCtr1 Then
                        lvwAcceptList.Columns.Add(frIPStr, accFrIPWidth, HorizontalAlignment.Left)
                    End If
                    If accToIPIndex = fldCtr1 Then
                        lvwAcceptList.Columns.Add(toIPStr, accToIPWidth, HorizontalAlignment.Left)
                    End If
                    If accHostIndex = fldCtr1 Then
                        lvwAcceptList.Columns.Add(hostString, accHostWidth, HorizontalAlignment.Left)
                    End If
                    If accTypeIndex = fldCtr1 Then
                        lvwAcceptList.Columns.Add(entryString, accTypeWidth, HorizontalAlignment.Left)
                    End If
                Next
            Else
                ' Falls back to From IP, To IP, Host Name, Entry Type while still using the saved
                ' widths. Either branch adds exactly four columns, which the closing handler reads
                ' back by index.
                With lvwAcceptList.Columns
                    .Add(frIPStr, accFrIPWidth, HorizontalAlignment.Left)
                    .Add(toIPStr, accToIPWidth, HorizontalAlignment.Left)
                    .Add(hostString, accHostWidth, HorizontalAlignment.Left)
                    .Add(entryString, accTypeWidth, HorizontalAlignment.Left)
                End With
            End If
            '***************************************************************************

            '***************************************************************************
            '* Lets check again that we've got valid Column Array Index Positions.
            '***************************************************************************
            fldChk = True
            ' Validates the refuse list separately from the accept list. One list can fall back to
            ' the default order while the other keeps its saved order.
            If refFrIPIndex < 0 Or refFrIPIndex > 3 Or _
            refToIPIndex < 0 Or refToIPIndex > 3 Or _
            refHostIndex < 0 Or refHostIndex > 3 Or _
            refTypeIndex < 0 Or refTypeIndex > 3 Then
                fldChk = False
            Else
                ' We need to check that several Column positions are not set to the same index.
                For fldCtr1 = 0 To 3
                    fldCtr2 = 0
                    If refFrIPIndex = fldCtr1 Then fldCtr2 += 1
                    If refToIPIndex = fldCtr1 Then fldCtr2 += 1
                    If refHostIndex = fldCtr1 Then fldCtr2 += 1
                    If refTypeIndex = fldCtr1 Then fldCtr2 += 1
                    If fldCtr2 > 1 Then
                        fldChk = False
                        Exit For
                    End If
                Next
            End If

            '***************************************************************************
            '* Repeat this for the Refuse listview control.
            '***************************************************************************
            If fldChk = True Then
                For fldCtr1 = 0 To 3
                    If refFrIPIndex = fldCtr1 Then
                        lvwRefuseList.Columns.Add(frIPStr, refFrIPWidth, HorizontalAlignment.Left)
                    End If
                    If refToIPIndex = fldCtr1 Then
                        lvwRefuseList.Columns.Add(toIPStr, refToIPWidth, HorizontalAlignment.Left)
                    End If
                    If refHostIndex = fldCtr1 Then
                        lvwRefuseList.Columns.Add(hostString, refHostWidth, HorizontalAlignment.Left)
                    End If
                    If refTypeIndex = fldCtr1 Then
                        lvwRefuseList.Columns.Add(entryString, refTypeWidth, HorizontalAlignment.Left)
                    End If
                Next
            Else
                With lvwRefuseList.Columns
                    .Add(frIPStr, refFrIPWidth, HorizontalAlignment.Left)
                    .Add(toIPStr, refToIPWidth, HorizontalAlignment.Left)
                    .Add(hostString, refHostWidth, HorizontalAlignment.Left)
                    .Add(entryString, refTypeWidth, HorizontalAlignment.Left)
                End With
            End If
            '***************************************************************************

            lvwAcceptList.Items.Clear()
            ' Now let's load in any saved settings...
            If accessPrefs.acceptList Is Nothing = False Then
                ' Each stored entry becomes one row. The From IP is the item text, and the To IP,
                ' host name and entry type follow as sub-items in that order.
                entryCount = accessPrefs.acceptList.Length
                If entryCount > 0 Then
                    For fldCtr1 = 0 To (entryCount - 1)
                        With accessPrefs.acceptList(fldCtr1)
                            ' A user's From and To IP cannot be unDefined.
                            ' Also, I originally saved them as "..." so the listview didn't
                            ' look quite so empty. In other words, I hacked a flaw.
                            If String.Equals(.frIP, "...") Then
                                .frIP = String.Empty
                            End If
                            If String.Equals(.toIP, "...") Then
                                .toIP = String.Empty
                            End If
                            ' A new item is created for every entry, so no ListViewItem is added
                            ' twice.
                            lvwAcceptListItem = New ListViewItem(.frIP)
                            ' Add the To IP
                            lvwAcceptListItem.SubItems.Add(.toIP)
                            ' Add the Host Name.
                            lvwAcceptListItem.SubItems.Add(.hostName)
                        End With

                        ' Add the entry type.
                        Select Case accessPrefs.acceptList(fldCtr1).entryOpt
                            ' entryOpt values 0 to 3 select the matching option string. Any other
                            ' value gives an empty cell, so every row still carries four cells.
                            Case 0 ' IP
                                lvwAcceptListItem.SubItems.Add(radIPStr)
                            Case 1 ' Host
                                lvwAcceptListItem.SubItems.Add(radHostStr)
                            Case 2 ' IP OR Host
                                lvwAcceptListItem.SubItems.Add(radIPOrHostStr)
                            Case 3 ' IP AND Host
                                lvwAcceptListItem.SubItems.Add(radIPAndHostStr)
                            Case Else
                                lvwAcceptListItem.SubItems.Add(String.Empty)
                        End Select
                        ' Add the listview item...
                        With lvwAcceptList
                            ' BeginUpdate and EndUpdate wrap each single add rather than the whole
                            ' loop.
                            .BeginUpdate()
                            .Items.Add(lvwAcceptListItem)
                            .EndUpdate()
                        End With
                    Next
                End If
            End If

            ' Runs AccessListUpdate after the saved accept rows are in place, and only when
            ' acceptOnlyList exists. It is called again after the refuse rows when lockOutList
            ' exists, so it can run twice in one load.
            If acceptOnlyList Is Nothing = False Then
                AccessListUpdate()
            End If

            ' On initial opening of the Accept Only list, set the first item selected.
            If accessPrefs.acceptList Is Nothing = False Then
                ' Selecting the first row here is what lets the accept delete button be enabled
                ' further down.
                If lvwAcceptList.Items.Count > 0 Then lvwAcceptList.Items(0).Selected = True
            End If

            lvwRefuseList.Items.Clear()
            ' Now let's load in any saved settings...
			If accessPrefs.refuseList Is Nothing = False Then
                entryCount = accessPrefs.refuseList.Length
				If entryCount > 0 Then
                    For fldCtr1 = 0 To (entryCount - 1)
                        With accessPrefs.refuseList(fldCtr1)
                            ' A user's From and To IP cannot be unDefined.
                            ' Also, I originally saved them as "..." so the listview didn't
                            ' look quite so empty. In other words, I hacked a flaw.
                            If String.Equals(.frIP, "...") Then
                                .frIP = String.Empty
                            End If
                            If String.Equals(.toIP, "...") Then
                                .toIP = String.Empty
                            End If
                            ' The refuse rows reuse the lvwAcceptListItem variable only as scratch
                            ' space. Each refuse entry still gets its own new item, added to
                            ' lvwRefuseList.
                            lvwAcceptListItem = New ListViewItem(.frIP)
                            ' Add the To IP
                            lvwAcceptListItem.SubItems.Add(.toIP)
                            ' Add the Host Name.
                            lvwAcceptListItem.SubItems.Add(.hostName)
                        End With

                        ' Add the entry type.
                        Select Case accessPrefs.refuseList(fldCtr1).entryOpt
                            Case 0 ' IP
                                lvwAcceptListItem.SubItems.Add(radIPStr)
                            Case 1 ' Host
                                lvwAcceptListItem.SubItems.Add(radHostStr)
                            Case 2 ' IP OR Host
                                lvwAcceptListItem.SubItems.Add(radIPOrHostStr)
                            Case 3 ' IP AND Host
                                lvwAcceptListItem.SubItems.Add(radIPAndHostStr)
                            Case Else
                                lvwAcceptListItem.SubItems.Add(String.Empty)
                        End Select
                        ' Add the listview item...
                        With lvwRefuseList
                            .BeginUpdate()
                            .Items.Add(lvwAcceptListItem)
                            .EndUpdate()
                        End With
                    Next
                End If
            End If

            ' Same call as after the accept rows, here guarded by lockOutList.
            If lockOutList Is Nothing = False Then
                AccessListUpdate()
            End If

            ' On initial opening of the Refuse list, set the first item selected.
            If accessPrefs.refuseList Is Nothing = False Then
                If lvwRefuseList.Items.Count > 0 Then lvwRefuseList.Items(0).Selected = True
            End If

            ' Both delete buttons start disabled. Each is enabled only if its list has a selected
            ' row, which after the first-row selection above means the list holds at least one
            ' entry.
            btnAcceptDel.Enabled = False
            btnRefuseDel.Enabled = False

			' If there is an item selected in the ListView...
			If lvwAcceptList.SelectedItems.Count > 0 Then btnAcceptDel.Enabled = True
			If lvwRefuseList.SelectedItems.Count > 0 Then btnRefuseDel.Enabled = True

            ' Shows the form only after every column and row is in place, then repaints it at
            ' once.
            Me.Visible = True
            Me.Refresh()

			Exit Sub
        Catch ex As Exception
            ' The error text is shown only when errMsgOn is set. winAccList is cleared either way,
            ' and the form stays hidden because Visible is not restored on this path.
            If errMsgOn Then
                MessageBox.Show(Decrypt("U;k=PrSuYsbEXkrkEVSQme>uDMzIt>DonXz_bE\yi[RHagB`r^pThm>Mt>a_`_<q_nhxI>cim?_]T[", String.Empty, String.Empty, errDecryptMsg) & ex.Message)
            End If
            winAccList = Nothing
        Finally
            ' Hides the flash window after success, the early return or a failure alike.
            If winFlash IsNot Nothing Then
                If winFlash.Visible Then
                    winFlash.Visible = False
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the form closes and never cancels the close. It copies the current column
    ''' positions and widths, the accept panel width and the window bounds into the shared variables
    ''' the load handler reads on the next open.
    ''' </summary>
    Private Sub frmAccessList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim colSel As String
        Dim I, minColWidth As Integer
        Dim errDecryptMsg As String

        Try
            ' Widths of 3 or less are saved as 3, so a column shrunk to nothing reopens narrow but
            ' present. For example, width 0 saves 3 and width 120 saves 120.
            minColWidth = 3
            ' We only need to save the Column Index and Column Width for both controls.
            For I = 0 To 3
                colSel = String.Intern(lvwAcceptList.Columns(I).Text)
                If colSel = "From IP" Then
                    accFrIPIndex = I
                    If lvwAcceptList.Columns(I).Width > minColWidth Then
                        accFrIPWidth = lvwAcceptList.Columns(I).Width
                    Else
                        accFrIPWidth = minColWidth
                    End If
                ElseIf colSel = "To IP" Then
                    accToIPIndex = I
                    If lvwAcceptList.Columns(I).Width > minColWidth Then
                        accToIPWidth = lvwAcceptList.Columns(I).Width
                    Else
                        accToIPWidth = minColWidth
                    End If
                ElseIf colSel = "Host Name" Then
                    accHostIndex = I
                    If lvwAcceptList.Columns(I).Width > minColWidth Then
                        accHostWidth = lvwAcceptList.Columns(I).Width
                    Else
                        accHostWidth = minColWidth
                    End If
                ElseIf colSel = "Entry Type" Then
                    accTypeIndex = I
                    If lvwAcceptList.Columns(I).Width > minColWidth Then
                        accTypeWidth = lvwAcceptList.Columns(I).Width
                    Else
                        accTypeWidth = minColWidth
                    End If
                End If
                ' Do the same for the Refuse listview control.
                colSel = String.Intern(lvwRefuseList.Columns(I).Text)
                If colSel = "From IP" Then
                    refFrIPIndex = I
                    If lvwRefuseList.Columns(I).Width > minColWidth Then
                        refFrIPWidth = lvwRefuseList.Columns(I).Width
                    Else
                        refFrIPWidth = minColWidth
                    End If
                ElseIf colSel = "To IP" Then
                    refToIPIndex = I
                    If lvwRefuseList.Columns(I).Width > minColWidth Then
                        refToIPWidth = lvwRefuseList.Columns(I).Width
                    Else
                        refToIPWidth = minColWidth
                    End If
                ElseIf colSel = "Host Name" Then
                    refHostIndex = I
                    If lvwRefuseList.Columns(I).Width > minColWidth Then
                        refHostWidth = lvwRefuseList.Columns(I).Width
                    Else
                        refHostWidth = minColWidth
                    End If
                ElseIf colSel = "Entry Type" Then
                    refTypeIndex = I
                    If lvwRefuseList.Columns(I).Width > minColWidth Then
                        refTypeWidth = lvwRefuseList.Columns(I).Width
                    Else
                        refTypeWidth = minColWidth
                    End If
                End If
            Next

            ' Since the listview controls are identical, the Accept column control width
            ' is the same as the Refuse column control.
            accessListWidth = gbxAcceptList.Width

            ' Save the position and width and Height of this form.
            If Me.WindowState = FormWindowState.Normal Then
                accListLeft = Me.Left
                accListTop = Me.Top
            Else
                accListLeft = 0
                accListTop = 0
            End If
            ' A minimised form saves its size from RestoreBounds. Normal and maximised forms save
            ' their current Width and Height.
            If Me.WindowState = FormWindowState.Minimized Then
                accListWidth = Me.RestoreBounds.Width
                accListHeight = Me.RestoreBounds.Height
            Else
                accListWidth = Me.Width
                accListHeight = Me.Height
            End If

            ' Clears the shared reference to this window whether saving succeeds or fails.
            winAccList = Nothing
        Catch ex As Exception
            If errMsgOn Then
                MessageBox.Show(Decrypt("X`@KO@O`WiHSKi[SqaOGoMpSZQ>q\p_?RWstXeuYtS=`R[tEFs[dHD?BIx?QrxQ_HliKSVa?HFm`;ds]s[", String.Empty, String.Empty, errDecryptMsg) & ex.Message)
            End If
            winAccList = Nothing
        Finally
            ' Forces a garbage collection after every close attempt, including failed ones.
            GC.Collect()
        End Try
    End Sub

End Class
