' Handles the access-list form's refuse-list match modes, the enable checkboxes for both lists,
' and selection on the accept list. The three refuse radio handlers write a numeric mode into
' accessPrefs.refuseList for each selected row and mirror it as text in that row's fourth column,
' all guarded by the shared accessListBusy flag. Selecting one accept-list row splits its stored
' from and to addresses into four boxes each and checks the radio for its mode; with no selection
' the editors are cleared and disabled. Select-all toggles full selection, and the list's
' Invalidated event keeps that button enabled only while rows exist.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Color
Imports System.Windows.Forms

Imports Simple_Instant_Messenger.modTypes
Imports Simple_Instant_Messenger.modShareDeclarations
Imports Simple_Instant_Messenger.modGeneral
Imports Simple_Instant_Messenger.modRegOps
Imports Simple_Instant_Messenger.modSIMPLEDeclarations
Imports Simple_Instant_Messenger.modConsoleOps
Imports Simple_Instant_Messenger.modMessenger
Imports Simple_Instant_Messenger.modAccessList

Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

#Region " CODE "

#Region " Refuse List Event Handlers "

    ''' <summary>
    ''' Sets match mode 1 on every selected refuse row. CheckedChanged fires both when this radio is
    ''' checked and when it is unchecked, so the work runs only on the checked transition.
    ''' </summary>
    Private Sub radRefuseHost_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radRefuseHost.CheckedChanged
        Try
            ' Leaves at once while accessListBusy is set, so a change that arrives during another
            ' access-list operation holding the flag does nothing. The flag is set here and
            ' cleared on both the normal and error paths, so it cannot stay stuck after an
            ' exception inside the loop.
            If accessListBusy = True Then Exit Sub
            accessListBusy = True
            With lvwRefuseList
                ' Edits happen only when the list is shown and enabled. Otherwise a radio change
                ' made while the list is hidden or disabled leaves the stored modes alone.
                If .Visible = True Then
                    If .Enabled = True Then
                        Dim listCnt As Integer = .SelectedItems.Count
                        Dim listIndx As Integer
                        Dim selIndx As Integer
                        If listCnt > 0 Then
                            ' All selected rows get the same mode. For example, with rows 0 and 2
                            ' selected, both refuseList(0) and refuseList(2) receive entryOpt 1,
                            ' and row 1 keeps its old value.
                            If radRefuseHost.Checked = True Then
                                For listIndx = 0 To listCnt - 1 Step 1
                                    selIndx = .SelectedIndices(listIndx)
                                    ' Row indices are used directly as refuseList indices, so the
                                    ' list rows and array elements must stay in the same order.
                                    ' The check skips a row whose index is past the array's end
                                    ' rather than throwing.
                                    If selIndx < accessPrefs.refuseList.Length Then
                                        accessPrefs.refuseList(selIndx).entryOpt = 1
                                        ' Column 3 (the fourth column) is the visible copy of
                                        ' entryOpt. Its text must be kept in step with the mode
                                        ' number set just above, because the row text is not
                                        ' re-read from the array here.
                                        .Items(selIndx).SubItems(3).Text = "Use Host Name Only"
                                    End If
                                Next listIndx
                            End If
                        End If
                    End If
                End If
            End With
            ' Clearing the flag on the success path lets the next radio or list change run.
            accessListBusy = False
        Catch ex As Exception
            Dim decOut As String = Nothing
            ' Errors are shown only when errMsgOn is set. The message is the Decrypt result of the
            ' literal with the exception text appended, and decOut is passed in only because
            ' Decrypt needs it.
            If errMsgOn = True Then MessageBox.Show(Decrypt("kYKWbY[ZuDFRCzwFxPBMcsUBDoHo_QUEEuKWNKBPb[n`XG>i^oowwd`^u=yIToxhBaoanFGX=ymnHv]rzBN=uFvFP]k[", String.Empty, String.Empty, decOut) & ex.Message)
            accessListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the host-only handler, but it stores mode 2 and its matching column text.
    ''' </summary>
    Private Sub radRefuseIPOrHost_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radRefuseIPOrHost.CheckedChanged
        Try
            If accessListBusy = True Then Exit Sub
            accessListBusy = True
            With lvwRefuseList
                If .Visible = True Then
                    If .Enabled = True Then
                        Dim listCnt As Integer = .SelectedItems.Count
                        Dim listIndx As Integer
                        Dim selIndx As Integer
                        If listCnt > 0 Then
                            If radRefuseIPOrHost.Checked = True Then
                                For listIndx = 0 To listCnt - 1 Step 1
                                    selIndx = .SelectedIndices(listIndx)
                                    If selIndx < accessPrefs.refuseList.Length Then
                                        ' Mode 2 here corresponds to radAcceptIPOrHost in the
                                        ' accept-list loader below, which maps entryOpt 2 to that
                                        ' radio.
                                        accessPrefs.refuseList(selIndx).entryOpt = 2
                                        .Items(selIndx).SubItems(3).Text = "Use Either IP Or Host Name"
                                    End If
                                Next listIndx
                            End If
                        End If
                    End If
                End If
            End With
            accessListBusy = False
        Catch ex As Exception
            Dim decOut As String = Nothing
            If errMsgOn = True Then MessageBox.Show(Decrypt("O`nocnbSkwtRB^fT`e@SnLt^VrlfMFryqU[wCDlWPPTBd>uzU>k^w_ynmfnh=zgeQMEUziibzM@qqxuVXta<AApBw^eXbtG[]", String.Empty, String.Empty, decOut) & ex.Message)
            accessListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Same flow again, storing mode 3 and its text. Of the four modes (0 to 3) that the accept
    ''' loader handles, this region covers only 1 to 3.
    ''' </summary>
    Private Sub radRefuseIPAndHost_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radRefuseIPAndHost.CheckedChanged
        Try
            If accessListBusy = True Then Exit Sub
            accessListBusy = True
            With lvwRefuseList
                If .Visible = True Then
                    If .Enabled = True Then
                        Dim listCnt As Integer = .SelectedItems.Count
                        Dim listIndx As Integer
                        Dim selIndx As Integer
                        If listCnt > 0 Then
                            If radRefuseIPAndHost.Checked = True Then
                                For listIndx = 0 To listCnt - 1 Step 1
                                    selIndx = .SelectedIndices(listIndx)
                                    If selIndx < accessPrefs.refuseList.Length Then
                                        ' Mode 3 is also what the accept loader maps to its
                                        ' IP-and-host radio.
                                        accessPrefs.refuseList(selIndx).entryOpt = 3
                                        .Items(selIndx).SubItems(3).Text = "Use Both IP And Host Name"
                                    End If
                                Next listIndx
                            End If
                        End If
                    End If
                End If
            End With
            accessListBusy = False
        Catch ex As Exception
            Dim decOut As String = Nothing
            If errMsgOn = True Then MessageBox.Show(Decrypt(">Tx>FdPPPZghR^yhauErbn?hIVODqs]RHXEr>HjrL^?J;tluejhECRe`JIrwPL@egjgaD;aZ?]gsr@oFZ=RkL>GCl^HXTdR]>[", String.Empty, String.Empty, decOut) & ex.Message)
            accessListBusy = False
        End Try
    End Sub

#End Region

#Region " Enable Checkbox Event Handlers "

    ''' <summary>
    ''' Copies the checkbox state straight into the preferences, with no busy guard. Setting Checked
    ''' from code therefore changes acceptListEnable too.
    ''' </summary>
    Private Sub cbxEnableAccept_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxEnableAccept.CheckedChanged
        accessPrefs.acceptListEnable = cbxEnableAccept.Checked
    End Sub

    ''' <summary>
    ''' Refuse-list counterpart of the handler above, writing refuseListEnable.
    ''' </summary>
    Private Sub cbxEnableRefuse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxEnableRefuse.CheckedChanged
        accessPrefs.refuseListEnable = cbxEnableRefuse.Checked
    End Sub

#End Region

#Region " Accept ListView Event Handlers "

    ''' <summary>
    ''' Rebuilds the accept-list editor from the current selection. The from and to addresses are
    ''' stored as dotted strings and split into four boxes each, and entryOpt picks the radio. Each
    ''' selection change recomputes everything, so no editor state carries over from the previous
    ''' row.
    ''' </summary>
    Private Sub lvwAcceptList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwAcceptList.SelectedIndexChanged
        Try
            Dim txtToIPVal, hstNameVal As String
            Dim selIndx, entryTypeVal As Integer
            Dim cntrlIndex As Integer
            Dim ipPart, txtIPVal As String
            Dim dChar As Integer
            Dim strtIndex, endIndex As Integer
            Dim ip1Temp, ip2Temp, ip3Temp, ip4Temp As String
            With lvwAcceptList
                Dim selCnt As Integer = .SelectedItems.Count
                ' Three cases: none selected clears and disables; exactly one loads that entry;
                ' more than one clears the fields but, through the selCnt > 0 block below, leaves
                ' the editors and buttons enabled.
                Select Case selCnt
                    ' Disabling is guarded by an Enabled test so properties that already hold the
                    ' target value are not written again.
                    Case 0
                        If tbxAcceptFrIP1.Enabled = True Then tbxAcceptFrIP1.Enabled = False
                        If tbxAcceptFrIP2.Enabled = True Then tbxAcceptFrIP2.Enabled = False
                        If tbxAcceptFrIP3.Enabled = True Then tbxAcceptFrIP3.Enabled = False
                        If tbxAcceptFrIP4.Enabled = True Then tbxAcceptFrIP4.Enabled = False
                        If tbxAcceptToIP1.Enabled = True Then tbxAcceptToIP1.Enabled = False
                        If tbxAcceptToIP2.Enabled = True Then tbxAcceptToIP2.Enabled = False
                        If tbxAcceptToIP3.Enabled = True Then tbxAcceptToIP3.Enabled = False
                        If tbxAcceptToIP4.Enabled = True Then tbxAcceptToIP4.Enabled = False
                        If tbxAcceptHost.Enabled = True Then tbxAcceptHost.Enabled = False
                        If radAcceptIP.Enabled = True Then radAcceptIP.Enabled = False
                        If radAcceptHost.Enabled = True Then radAcceptHost.Enabled = False
                        If radAcceptIPOrHost.Enabled = True Then radAcceptIPOrHost.Enabled = False
                        If radAcceptIPAndHost.Enabled = True Then radAcceptIPAndHost.Enabled = False
                        If btnAcceptClear.Enabled = True Then btnAcceptClear.Enabled = False
                        If btnAcceptDel.Enabled = True Then btnAcceptDel.Enabled = False
                        If btnCopyToLock.Enabled = True Then btnCopyToLock.Enabled = False
                        If btnMoveToLock.Enabled = True Then btnMoveToLock.Enabled = False
                        tbxAcceptFrIP1.Text = String.Empty
                        tbxAcceptFrIP2.Text = String.Empty
                        tbxAcceptFrIP3.Text = String.Empty
                        tbxAcceptFrIP4.Text = String.Empty
                        tbxAcceptToIP1.Text = String.Empty
                        tbxAcceptToIP2.Text = String.Empty
                        tbxAcceptToIP3.Text = String.Empty
                        tbxAcceptToIP4.Text = String.Empty
                        tbxAcceptHost.Text = String.Empty
                        radAcceptIP.Checked = False
                        radAcceptHost.Checked = False
                        radAcceptIPOrHost.Checked = False
                        radAcceptIPAndHost.Checked = False
                    ' The selected row index is used directly as the acceptList index, so list
                    ' rows and array entries must share the same order.
                    Case 1
                        selIndx = .SelectedIndices(0)
                        Dim frIPTemp As String
                        ' Values are trimmed so surrounding spaces do not end up in the first or
                        ' last address group.
                        With accessPrefs.acceptList(selIndx)
                            frIPTemp = .frIP.Trim
                            txtToIPVal = .toIP.Trim
                            hstNameVal = .hostName.Trim
                            entryTypeVal = .entryOpt
                        End With
                        ip1Temp = String.Empty
                        ip2Temp = String.Empty
                        ip3Temp = String.Empty
                        ip4Temp = String.Empty
                        ' An empty stored address leaves all four boxes empty.
                        If String.Equals(frIPTemp, String.Empty) = False Then
                            strtIndex = 0
                            ' Each group is only taken when a dot follows it past the start
                            ' position. For example, ".5.6.7" finds its first dot at index 0,
                            ' which fails endIndex > strtIndex, so all four boxes stay empty.
                            endIndex = frIPTemp.IndexOf(".", strtIndex)
                            If endIndex > strtIndex Then
                                txtIPVal = frIPTemp.Substring(strtIndex, (endIndex - strtIndex))
                                For cntrlIndex = 0 To txtIPVal.Length - 1 Step 1
                                    ipPart = txtIPVal.Substring(cntrlIndex, 1)
                                    dChar = Asc(ipPart)
                                    ' Asc gives the character code. Codes 42 ('*') and 35 ('#')
                                    ' fall through to be kept, digits 48 to 57 are kept, and
                                    ' anything else is skipped. So "1a2" yields "12" and "1*"
                                    ' yields "1*".
                                    Select Case dChar
                                        Case 42, 35
                                        Case Else
                                            If dChar < 48 Or dChar > 57 Then Continue For
                                    End Select
                                    ip1Temp &= ipPart
                                Next cntrlIndex
                                ' Groups are cut to three characters, so "1234" shows as "123".
                                If ip1Temp.Length > 3 Then ip1Temp = ip1Temp.Substring(0, 3)
                                ' Later groups are read only when text remains after the last dot
                                ' found.
                                If endIndex < (frIPTemp.Length - 1) Then
                                    strtIndex = endIndex + 1
                                    endIndex = frIPTemp.IndexOf(".", strtIndex)
                                    If endIndex > strtIndex Then
                                        txtIPVal = frIPTemp.Substring(strtIndex, (endIndex - strtIndex))
                                        For cntrlIndex = 0 To txtIPVal.Length - 1 Step 1
                                            ipPart = txtIPVal.Substring(cntrlIndex, 1)
                                            dChar = Asc(ipPart)
                                            Select Case dChar
                                                Case 42, 35
                                                Case Else
                                                    If dChar < 48 Or dChar > 57 Then Continue For
                                            End Select
                                            ip2Temp &= ipPart
                                        Next cntrlIndex
                                        If ip2Temp.Length > 3 Then ip2Temp = ip2Temp.Substring(0, 3)
                                        If endIndex < (frIPTemp.Length - 1) Then
                                            strtIndex = endIndex + 1
                                            endIndex = frIPTemp.IndexOf(".", strtIndex)
                                            If endIndex > strtIndex Then
                                                txtIPVal = frIPTemp.Substring(strtIndex, (endIndex - strtIndex))
                                                For cntrlIndex = 0 To txtIPVal.Length - 1 Step 1
                                                    ipPart = txtIPVal.Substring(cntrlIndex, 1)
                                                    dChar = Asc(ipPart)
                                                    Select Case dChar
                                                        Case 42, 35
                                                        Case Else
                                                            If dChar < 48 Or dChar > 57 Then Continue For
                                                    End Select
                                                    ip3Temp &= ipPart
                                                Next cntrlIndex
                                                If ip3Temp.Length > 3 Then ip3Temp = ip3Temp.Substring(0, 3)
                                                If endIndex < (frIPTemp.Length - 1) Then
                                                    txtIPVal = frIPTemp.Substring((endIndex + 1), ((frIPTemp.Length - 1) - (endIndex + 1)) + 1)
                                                    For cntrlIndex = 0 To txtIPVal.Length - 1 Step 1
                                                        ipPart = txtIPVal.Substring(cntrlIndex, 1)
                                                        dChar = Asc(ipPart)
                                                        Select Case dChar
                                                            Case 42, 35
                                                            Case Else
                                                                If dChar < 48 Or dChar > 57 Then Continue For
                                                        End Select
                                                        ip4Temp &= ipPart
                                                    Next cntrlIndex
                                                    If ip4Temp.Length > 3 Then ip4Temp = ip4Temp.Substring(0, 3)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' The from boxes are filled only after all four groups are parsed. Any
                        ' group the parser could not reach stays empty.
                        tbxAcceptFrIP1.Text = ip1Temp
                        tbxAcceptFrIP2.Text = ip2Temp
                        tbxAcceptFrIP3.Text = ip3Temp
                        tbxAcceptFrIP4.Text = ip4Temp
                        ' The temporaries are reset so the to-address parse does not append onto
                        ' the from-address groups.
                        ip1Temp = String.Empty
                        ip2Temp = String.Empty
                        ip3Temp = String.Empty
                        ip4Temp = String.Empty
                        ' The to address uses the same dot-splitting steps as the from address.
                        If String.Equals(txtToIPVal, String.Empty) = False Then
                            strtIndex = 0
                            endIndex = txtToIPVal.IndexOf(".", strtIndex)
                            If endIndex > strtIndex Then
                                txtIPVal = txtToIPVal.Substring(strtIndex, (endIndex - strtIndex))
                                For cntrlIndex = 0 To txtIPVal.Length - 1 Step 1
                                    ipPart = txtIPVal.Substring(cntrlIndex, 1)
                                    dChar = Asc(ipPart)
                                    ' Unlike the from address, only digits 48 to 57 are kept here,
                                    ' so '*' and '#' are dropped. For example, "10.*.0.1" shows
                                    ' 10, empty, 0 and 1.
                                    Select Case dChar
                                        Case 48 To 57
                                            ip1Temp &= ipPart
                                        Case Else
                                    End Select
                                Next cntrlIndex
                                If ip1Temp.Length > 3 Then ip1Temp = ip1Temp.Substring(0, 3)
                                If endIndex < (txtToIPVal.Length - 1) Then
                                    strtIndex = endIndex + 1
                                    endIndex = txtToIPVal.IndexOf(".", strtIndex)
                                    If endIndex > strtIndex Then
                                        txtIPVal = txtToIPVal.Substring(strtIndex, (endIndex - strtIndex))
                                        For cntrlIndex = 0 To txtIPVal.Length - 1 Step 1
                                            ipPart = txtIPVal.Substring(cntrlIndex, 1)
                                            dChar = Asc(ipPart)
                                            Select Case dChar
                                                Case 48 To 57
                                                    ip2Temp &= ipPart
                                                Case Else
                                            End Select
                                        Next cntrlIndex
                                        If ip2Temp.Length > 3 Then ip2Temp = ip2Temp.Substring(0, 3)
                                        If endIndex < (txtToIPVal.Length - 1) Then
                                            strtIndex = endIndex + 1
                                            endIndex = txtToIPVal.IndexOf(".", strtIndex)
                                            If endIndex > strtIndex Then
                                                txtIPVal = txtToIPVal.Substring(strtIndex, (endIndex - strtIndex))
                                                For cntrlIndex = 0 To txtIPVal.Length - 1 Step 1
                                                    ipPart = txtIPVal.Substring(cntrlIndex, 1)
                                                    dChar = Asc(ipPart)
                                                    Select Case dChar
                                                        Case 48 To 57
                                                            ip3Temp &= ipPart
                                                        Case Else
                                                    End Select
                                                Next cntrlIndex
                                                If ip3Temp.Length > 3 Then ip3Temp = ip3Temp.Substring(0, 3)
                                                If endIndex < (txtToIPVal.Length - 1) Then
                                                    ' The fourth group is again the remainder after the
                                                    ' third dot, measured the same way as for the from
                                                    ' address.
                                                    txtIPVal = txtToIPVal.Substring((endIndex + 1), ((txtToIPVal.Length - 1) - (endIndex + 1)) + 1)
                                                    For cntrlIndex = 0 To txtIPVal.Length - 1 Step 1
                                                        ipPart = txtIPVal.Substring(cntrlIndex, 1)
                                                        dChar = Asc(ipPart)
                                                        Select Case dChar
                                                            Case 48 To 57
                                                                ip4Temp &= ipPart
                                                            Case Else
                                                        End Select
                                                    Next cntrlIndex
                                                    If ip4Temp.Length > 3 Then ip4Temp = ip4Temp.Substring(0, 3)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        tbxAcceptToIP1.Text = ip1Temp
                        tbxAcceptToIP2.Text = ip2Temp
                        tbxAcceptToIP3.Text = ip3Temp
                        tbxAcceptToIP4.Text = ip4Temp
                        tbxAcceptHost.Text = hstNameVal
                        ' entryOpt 0 to 3 each select one radio. Because the four radios form one
                        ' group, checking one clears the others.
                        Select Case entryTypeVal
                            Case 0
                                radAcceptIP.Checked = True
                            Case 1
                                radAcceptHost.Checked = True
                            Case 2
                                radAcceptIPOrHost.Checked = True
                            Case 3
                                radAcceptIPAndHost.Checked = True
                            ' Any other stored value leaves all four radios unchecked.
                            Case Else
                                radAcceptIP.Checked = False
                                radAcceptHost.Checked = False
                                radAcceptIPOrHost.Checked = False
                                radAcceptIPAndHost.Checked = False
                        End Select
                    ' More than one row is selected. Fields are blanked because no single entry's
                    ' values can be shown.
                    Case Else
                        tbxAcceptFrIP1.Text = String.Empty
                        tbxAcceptFrIP2.Text = String.Empty
                        tbxAcceptFrIP3.Text = String.Empty
                        tbxAcceptFrIP4.Text = String.Empty
                        tbxAcceptToIP1.Text = String.Empty
                        tbxAcceptToIP2.Text = String.Empty
                        tbxAcceptToIP3.Text = String.Empty
                        tbxAcceptToIP4.Text = String.Empty
                        tbxAcceptHost.Text = String.Empty
                        radAcceptIP.Checked = False
                        radAcceptHost.Checked = False
                        radAcceptIPOrHost.Checked = False
                        radAcceptIPAndHost.Checked = False
                End Select
                ' Runs for both single and multiple selection. The editors and buttons are enabled
                ' here after the Select Case has filled or cleared them.
                If selCnt > 0 Then
                    If tbxAcceptFrIP1.Enabled = False Then tbxAcceptFrIP1.Enabled = True
                    If tbxAcceptFrIP2.Enabled = False Then tbxAcceptFrIP2.Enabled = True
                    If tbxAcceptFrIP3.Enabled = False Then tbxAcceptFrIP3.Enabled = True
                    If tbxAcceptFrIP4.Enabled = False Then tbxAcceptFrIP4.Enabled = True
                    If tbxAcceptToIP1.Enabled = False Then tbxAcceptToIP1.Enabled = True
                    If tbxAcceptToIP2.Enabled = False Then tbxAcceptToIP2.Enabled = True
                    If tbxAcceptToIP3.Enabled = False Then tbxAcceptToIP3.Enabled = True
                    If tbxAcceptToIP4.Enabled = False Then tbxAcceptToIP4.Enabled = True
                    If tbxAcceptHost.Enabled = False Then tbxAcceptHost.Enabled = True
                    If radAcceptIP.Enabled = False Then radAcceptIP.Enabled = True
                    If radAcceptHost.Enabled = False Then radAcceptHost.Enabled = True
                    If radAcceptIPOrHost.Enabled = False Then radAcceptIPOrHost.Enabled = True
                    If radAcceptIPAndHost.Enabled = False Then radAcceptIPAndHost.Enabled = True
                    If btnAcceptClear.Enabled = False Then btnAcceptClear.Enabled = True
                    If btnAcceptDel.Enabled = False Then btnAcceptDel.Enabled = True
                    If btnCopyToLock.Enabled = False Then btnCopyToLock.Enabled = True
                    If btnMoveToLock.Enabled = False Then btnMoveToLock.Enabled = True
                End If
            End With
        Catch ex As Exception
            Dim decOut As String = Nothing
            If errMsgOn = True Then MessageBox.Show(Decrypt("KfadblIFhn<?KoQjBnnODRJkc;]XFPrWwYtOJ<<DtIMDff]xlMZRH=\\I\f_XuI`U\fGoQgCjzghhh]bfyX=J`Gjw?fiCRSMB]Q[", String.Empty, String.Empty, decOut) & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every invalidation of the list, such as adding or removing rows. It enables
    ''' select-all only when at least one row exists.
    ''' </summary>
    Private Sub lvwAcceptList_Invalidated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles lvwAcceptList.Invalidated
        Try
            If lvwAcceptList.Items.Count > 0 Then
                If btnAcceptSelectAll.Enabled = False Then
                    btnAcceptSelectAll.Enabled = True
                End If
            Else
                If btnAcceptSelectAll.Enabled = True Then
                    btnAcceptSelectAll.Enabled = False
                End If
            End If
        Catch ex As Exception
            Dim decOut As String = Nothing
            If errMsgOn = True Then MessageBox.Show(Decrypt(";eyCUedUdwLZR@fzRCfCjSCQsRlSBTHy]WOgWwdFS=BeksbYs^Nz^vf\;PipmdlWzCiPssCWhqkwwOyf>xx\c][[", String.Empty, String.Empty, decOut) & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Acts as a toggle. If every row is already selected it deselects all; otherwise it selects
    ''' each unselected row. An empty list does nothing.
    ''' </summary>
    Private Sub btnAcceptSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcceptSelectAll.Click
        Try
            Dim cntrlIndx As Integer
            Dim selIndx As Integer
            With lvwAcceptList
                selIndx = .Items.Count
                If selIndx > 0 Then
                    ' Comparing the selected count with the item count decides the toggle. For
                    ' example, with 5 rows and 5 selected the selection is cleared, and with 5
                    ' rows and 3 selected the remaining 2 are selected.
                    If .SelectedItems.Count = selIndx Then
                        .BeginUpdate()
                        .SelectedItems.Clear()
                        .EndUpdate()
                    Else
                        ' BeginUpdate and EndUpdate wrap the loop so the list repaints once, not
                        ' once per row.
                        .BeginUpdate()
                        For cntrlIndx = 0 To selIndx - 1 Step 1
                            ' Only unselected rows are set, so rows that were already selected are
                            ' not written again.
                            If .Items(cntrlIndx).Selected = False Then
                                .Items(cntrlIndx).Selected = True
                            End If
                        Next cntrlIndx
                        .EndUpdate()
                    End If
                End If
            End With
        Catch ex As Exception
            Dim decOut As String = Nothing
            If errMsgOn = True Then MessageBox.Show(Decrypt("eDEvBo?>iktHursk>JdIsFq[dQ;>ruhzhv^rFrqlyM;eiAxswHAeVl?J=[sVI@U^[XgGKDGZ@h;]Z@]ST@k]][", String.Empty, String.Empty, decOut) & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Arrow keys move focus between buttons: Left goes to the delete button and Right goes to the
    ''' copy-to-lock button, each only if it is enabled. Exceptions here are swallowed without any
    ''' message.
    ''' </summary>
    Private Sub btnAcceptSelectAll_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnAcceptSelectAll.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Left
                    ' Marking the key handled stops the default arrow handling, so the focus
                    ' change made here is the one that takes effect.
                    e.Handled = True
                    If btnAcceptDel.Enabled = True Then btnAcceptDel.Focus()
                Case Keys.Right
                    e.Handled = True
                    If btnCopyToLock.Enabled = True Then btnCopyToLock.Focus()
            End Select
        Catch ex As Exception
        End Try
    End Sub

#End Region

#End Region

End Class
