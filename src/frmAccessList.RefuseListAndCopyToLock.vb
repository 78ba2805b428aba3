' Handles the refuse list's selection, select-all and arrow-key navigation, and copies or moves
' selected accept-list entries into the shared lock-out list. Selecting a single refuse entry
' splits its from and to addresses on dots into four edit boxes each, loads its host name and
' checks the radio button for its option value. A multiple selection blanks the editors, and an
' empty selection also disables them along with the action buttons. The click handlers share
' modAccessList.accessListBusy as a re-entrancy flag, clearing it on both the normal and the
' exception path. List view positions are used directly as indexes into the
' modAccessList.accessPrefs arrays, so the view order must match the array order.
Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

#Region " Private Methods "

    ''' <summary>
    ''' Fires on every selection change, including each one caused by the select-all loop. It fills
    ''' the refuse edit area only when exactly one row is selected, because the editors can show a
    ''' single entry. The editors and the delete, copy and move buttons stay enabled for any
    ''' non-empty selection and are disabled only when nothing is selected.
    ''' </summary>
    Private Sub lvwRefuseList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles lvwRefuseList.SelectedIndexChanged
        Try
            ' The count is read once, so the branches below see one consistent selection size even
            ' though they read SelectedIndices separately.
            Dim selectedCount As Integer = Me.lvwRefuseList.SelectedItems.Count

            Dim index As Integer, index2 As Integer

            ' See if any items are selected in this list control.
            If (selectedCount > 0) Then
                ' Test to see if one item in this list control is selected.
                If (selectedCount = 1) Then
                    ' Here, one item is selected.
                    ' Could be one item was selected and is still selected.
                    ' Could be current item was de-selected, then one item got selected.
                    index = Me.lvwRefuseList.SelectedIndices(0)

                    ' The list view row index is used as the refuseList index, so this relies on
                    ' the view rows being in the same order as accessPrefs.refuseList.
                    Dim ipAccItem As clsAccessList
                    ipAccItem = modAccessList.accessPrefs.refuseList(index)
                    Dim frIp As String, toIP As String, hostName As String, entryOpts As Integer
                    ' Each field is trimmed before parsing, so surrounding spaces never reach the
                    ' octet scan; a Nothing field would throw here and land in the Catch below.
                    frIp = String.Intern(ipAccItem.frIP.Trim)
                    toIP = String.Intern(ipAccItem.toIP.Trim)
                    hostName = String.Intern(ipAccItem.hostName.Trim)
                    entryOpts = ipAccItem.entryOpt
                    ' Only the copied field values are used from here on, so the local reference
                    ' to the list entry is dropped.
                    ipAccItem = Nothing

                    ' Each octet starts empty, so any octet the parse below cannot reach is shown
                    ' as a blank box rather than keeping the previous entry's text.
                    Dim frIP1 As String, frIP2 As String, frIP3 As String, frIP4 As String
                    frIP1 = String.Empty
                    frIP2 = String.Empty
                    frIP3 = String.Empty
                    frIP4 = String.Empty

                    ' An empty from-address leaves all four octet boxes blank.
                    If Not (String.Equals(frIp, String.Empty)) Then

                        ' index is the start of the current dotted segment and index2 the position
                        ' of the dot that ends it.
                        index = 0
                        index2 = frIp.IndexOf(".", index)

                        Dim partIP As String, tempByte As String, aChar As Integer

                        ' The first dot must come after position 0. With no dot (index2 = -1) or a
                        ' leading dot (index2 = 0), nothing is parsed and all four boxes stay
                        ' blank, so "10" alone shows no octets.
                        If (index2 > index) Then
                            partIP = frIp.Substring(index, (index2 - index))
                            For index = 0 To (partIP.Length - 1)
                                tempByte = partIP.Substring(index, 1)
                                aChar = Asc(tempByte)
                                ' Only the characters '#' (35), '*' (42) and the digits '0' to '9'
                                ' (48 to 57) are kept; anything else in the segment is dropped, so
                                ' "1x2" becomes "12".
                                Select Case aChar
                                    Case 35, 42
                                        ' Was 1 entire group of numbers (3).
                                        frIP1 = (frIP1 + tempByte)
                                    Case 48 To 57
                                        frIP1 = (frIP1 + tempByte)
                                End Select
                            Next index
                            ' The kept characters are cut to the first three, so "1234" shows as
                            ' "123" and "1*2*" shows as "1*2".
                            If (frIP1.Length > 3) Then
                                frIP1 = frIP1.Substring(0, 3)
                            End If

                            ' A later segment is parsed only if text follows the dot. For
                            ' "192.168." parsing stops after the second octet, leaving octets
                            ' three and four blank.
                            If (index2 < (frIp.Length - 1)) Then
                                ' The For loop above reused index as its counter, so index has to
                                ' be reset from index2 before the next IndexOf, or the search
                                ' would start in the wrong place.
                                index = (index2 + 1)
                                index2 = frIp.IndexOf(".", index)
                                ' An empty segment such as the one in "1..3.4" makes index2 equal
                                ' index, which stops the parse and leaves this octet and all later
                                ' octets blank.
                                If (index2 > index) Then
                                    partIP = frIp.Substring(index, (index2 - index))
                                    For index = 0 To (partIP.Length - 1)
                                        tempByte = partIP.Substring(index, 1)
                                        aChar = Asc(tempByte)
                                        Select Case aChar
                                            Case 35, 42
                                                ' Was 1 entire group of numbers (3).
                                                frIP2 = (frIP2 + tempByte)
                                            Case 48 To 57
                                                frIP2 = (frIP2 + tempByte)
                                        End Select
                                    Next index
                                    If (frIP2.Length > 3) Then
                                        frIP2 = frIP2.Substring(0, 3)
                                    End If

                                    If (index2 < (frIp.Length - 1)) Then
                                        index = (index2 + 1)
                                        index2 = frIp.IndexOf(".", index)
                                        If (index2 > index) Then
                                            partIP = frIp.Substring(index, (index2 - index))
                                            For index = 0 To (partIP.Length - 1)
                                                tempByte = partIP.Substring(index, 1)
                                                aChar = Asc(tempByte)
                                                Select Case aChar
                                                    Case 35, 42
                                                        ' Was 1 entire group of numbers (3).
                                                        frIP3 = (frIP3 + tempByte)
                                                    Case 48 To 57
                                                        frIP3 = (frIP3 + tempByte)
                                                End Select
                                            Next index
                                            If (frIP3.Length > 3) Then
                                                frIP3 = frIP3.Substring(0, 3)
                                            End If

                                            ' The fourth octet takes everything after the third
                                            ' dot, without searching for another dot. Any extra
                                            ' dots are simply filtered out, so "1.2.3.4.5" gives
                                            ' "45" for the fourth box.
                                            If (index2 < (frIp.Length - 1)) Then
                                                ' Worked example: "192.168.*.10" gives the boxes
                                                ' "192", "168", "*" and "10".
                                                partIP = frIp.Substring((index2 + 1), (frIp.Length - (index2 + 1)))
                                                For index = 0 To (partIP.Length - 1)
                                                    tempByte = partIP.Substring(index, 1)
                                                    aChar = Asc(tempByte)
                                                    Select Case aChar
                                                        Case 35, 42
                                                            ' Was 1 entire group of numbers (3).
                                                            frIP4 = (frIP4 + tempByte)
                                                        Case 48 To 57
                                                            frIP4 = (frIP4 + tempByte)
                                                    End Select
                                                Next index
                                                If (frIP4.Length > 3) Then
                                                    frIP4 = frIP4.Substring(0, 3)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' The boxes are written even when some octets are blank, which clears text
                    ' left over from a previously selected entry.
                    Me.tbxRefuseFrIP1.Text = frIP1
                    Me.tbxRefuseFrIP2.Text = frIP2
                    Me.tbxRefuseFrIP3.Text = frIP3
                    Me.tbxRefuseFrIP4.Text = frIP4

                    Dim toIP1 As String, toIP2 As String, toIP3 As String, toIP4 As String
                    toIP1 = String.Empty
                    toIP2 = String.Empty
                    toIP3 = String.Empty
                    toIP4 = String.Empty

                    ' The to-address uses the same dot walk as the from-address, but keeps only
                    ' the digits 48 to 57, so '#' and '*' never appear in the to-address boxes.
                    If Not (String.Equals(toIP, String.Empty)) Then

                        index = 0
                        index2 = toIP.IndexOf(".", index)

                        Dim partIP As String, tempByte As String, aChar As Integer

                        If (index2 > index) Then
                            partIP = toIP.Substring(index, (index2 - index))
                            For index = 0 To (partIP.Length - 1)
                                tempByte = partIP.Substring(index, 1)
                                aChar = Asc(tempByte)
                                ' Worked example: a to-address of "10.0.*.255" gives "10", "0", ""
                                ' and "255", because the '*' is discarded and that octet ends up
                                ' empty.
                                If (aChar >= 48) AndAlso (aChar <= 57) Then
                                    toIP1 = (toIP1 + tempByte)
                                End If
                            Next index
                            If (toIP1.Length > 3) Then
                                toIP1 = toIP1.Substring(0, 3)
                            End If

                            If (index2 < (toIP.Length - 1)) Then
                                index = (index2 + 1)
                                index2 = toIP.IndexOf(".", index)
                                If (index2 > index) Then
                                    partIP = toIP.Substring(index, (index2 - index))
                                    For index = 0 To (partIP.Length - 1)
                                        tempByte = partIP.Substring(index, 1)
                                        aChar = Asc(tempByte)
                                        If (aChar >= 48) AndAlso (aChar <= 57) Then
                                            toIP2 = (toIP2 + tempByte)
                                        End If
                                    Next index
                                    If (toIP2.Length > 3) Then
                                        toIP2 = toIP2.Substring(0, 3)
                                    End If

                                    If (index2 < (toIP.Length - 1)) Then
                                        index = (index2 + 1)
                                        index2 = toIP.IndexOf(".", index)
                                        If (index2 > index) Then
                                            partIP = toIP.Substring(index, (index2 - index))
                                            For index = 0 To (partIP.Length - 1)
                                                tempByte = partIP.Substring(index, 1)
                                                aChar = Asc(tempByte)
                                                If (aChar >= 48) AndAlso (aChar <= 57) Then
                                                    toIP3 = (toIP3 + tempByte)
                                                End If
                                            Next index
                                            If (toIP3.Length > 3) Then
                                                toIP3 = toIP3.Substring(0, 3)
                                            End If

                                            If (index2 < (toIP.Length - 1)) Then
                                                partIP = toIP.Substring((index2 + 1), (toIP.Length - (index2 + 1)))
                                                For index = 0 To (partIP.Length - 1)
                                                    tempByte = partIP.Substring(index, 1)
                                                    aChar = Asc(tempByte)
                                                    If (aChar >= 48) AndAlso (aChar <= 57) Then
                                                        toIP4 = (toIP4 + tempByte)
                                                    End If
                                                Next index
                                                If (toIP4.Length > 3) Then
                                                    toIP4 = toIP4.Substring(0, 3)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' As with the from-address, unreachable octets are written as empty strings,
                    ' which overwrites any previous entry's values.
                    Me.tbxRefuseToIP1.Text = toIP1
                    Me.tbxRefuseToIP2.Text = toIP2
                    Me.tbxRefuseToIP3.Text = toIP3
                    Me.tbxRefuseToIP4.Text = toIP4

                    Me.tbxRefuseHost.Text = hostName

                    ' The entryOpt value selects which radio button is checked: 0 IP, 1 host, 2 IP
                    ' or host, 3 IP and host.
                    Select Case entryOpts
                        Case 0
                            Me.radRefuseIP.Checked = True
                        Case 1
                            Me.radRefuseHost.Checked = True
                        Case 2
                            Me.radRefuseIPOrHost.Checked = True
                        Case 3
                            Me.radRefuseIPAndHost.Checked = True
                        ' Any other option value leaves all four radio buttons unchecked instead
                        ' of picking a default.
                        Case Else
                            Me.radRefuseIP.Checked = False
                            Me.radRefuseHost.Checked = False
                            Me.radRefuseIPOrHost.Checked = False
                            Me.radRefuseIPAndHost.Checked = False
                    End Select

                Else
                    ' Here, mult items are selected.
                    ' Display no info in edit UI since can only edit info of 1 currently selected item at a time.
                    Me.tbxRefuseFrIP1.Text = String.Empty
                    ' This branch clears the editors but does not disable them; the enabling block
                    ' below still runs because the selection is non-empty.
                    Me.tbxRefuseFrIP2.Text = String.Empty
                    Me.tbxRefuseFrIP3.Text = String.Empty
                    Me.tbxRefuseFrIP4.Text = String.Empty
                    Me.tbxRefuseToIP1.Text = String.Empty
                    Me.tbxRefuseToIP2.Text = String.Empty
                    Me.tbxRefuseToIP3.Text = String.Empty
                    Me.tbxRefuseToIP4.Text = String.Empty
                    Me.tbxRefuseHost.Text = String.Empty
                    Me.radRefuseIP.Checked = False
                    Me.radRefuseHost.Checked = False
                    Me.radRefuseIPOrHost.Checked = False
                    Me.radRefuseIPAndHost.Checked = False
                End If

                ' Reached for both single and multiple selections. Each control is written only
                ' when its Enabled state actually changes.
                If Not (Me.tbxRefuseFrIP1.Enabled) Then
                    Me.tbxRefuseFrIP1.Enabled = True
                End If
                If Not (Me.tbxRefuseFrIP2.Enabled) Then
                    Me.tbxRefuseFrIP2.Enabled = True
                End If
                If Not (Me.tbxRefuseFrIP3.Enabled) Then
                    Me.tbxRefuseFrIP3.Enabled = True
                End If
                If Not (Me.tbxRefuseFrIP4.Enabled) Then
                    Me.tbxRefuseFrIP4.Enabled = True
                End If
                If Not (Me.tbxRefuseToIP1.Enabled) Then
                    Me.tbxRefuseToIP1.Enabled = True
                End If
                If Not (Me.tbxRefuseToIP2.Enabled) Then
                    Me.tbxRefuseToIP2.Enabled = True
                End If
                If Not (Me.tbxRefuseToIP3.Enabled) Then
                    Me.tbxRefuseToIP3.Enabled = True
                End If
                If Not (Me.tbxRefuseToIP4.Enabled) Then
                    Me.tbxRefuseToIP4.Enabled = True
                End If
                If Not (Me.tbxRefuseHost.Enabled) Then
                    Me.tbxRefuseHost.Enabled = True
                End If
                If Not (Me.radRefuseIP.Enabled) Then
                    Me.radRefuseIP.Enabled = True
                End If
                If Not (Me.radRefuseHost.Enabled) Then
                    Me.radRefuseHost.Enabled = True
                End If
                If Not (Me.radRefuseIPOrHost.Enabled) Then
                    Me.radRefuseIPOrHost.Enabled = True
                End If
                If Not (Me.radRefuseIPAndHost.Enabled) Then
                    Me.radRefuseIPAndHost.Enabled = True
                End If
                If Not (Me.btnRefuseClear.Enabled) Then
                    Me.btnRefuseClear.Enabled = True
                End If
                If Not (Me.btnRefuseDel.Enabled) Then
                    Me.btnRefuseDel.Enabled = True
                End If
                If Not (Me.btnCopyToAccept.Enabled) Then
                    Me.btnCopyToAccept.Enabled = True
                End If
                If Not (Me.btnMoveToAccept.Enabled) Then
                    Me.btnMoveToAccept.Enabled = True
                End If
            Else
                ' No selected items, clear eval info.
                If (Me.tbxRefuseFrIP1.Enabled) Then
                    Me.tbxRefuseFrIP1.Enabled = False
                End If
                If (Me.tbxRefuseFrIP2.Enabled) Then
                    Me.tbxRefuseFrIP2.Enabled = False
                End If
                If (Me.tbxRefuseFrIP3.Enabled) Then
                    Me.tbxRefuseFrIP3.Enabled = False
                End If
                If (Me.tbxRefuseFrIP4.Enabled) Then
                    Me.tbxRefuseFrIP4.Enabled = False
                End If
                If (Me.tbxRefuseToIP1.Enabled) Then
                    Me.tbxRefuseToIP1.Enabled = False
                End If
                If (Me.tbxRefuseToIP2.Enabled) Then
                    Me.tbxRefuseToIP2.Enabled = False
                End If
                If (Me.tbxRefuseToIP3.Enabled) Then
                    Me.tbxRefuseToIP3.Enabled = False
                End If
                If (Me.tbxRefuseToIP4.Enabled) Then
                    Me.tbxRefuseToIP4.Enabled = False
                End If
                If (Me.tbxRefuseHost.Enabled) Then
                    Me.tbxRefuseHost.Enabled = False
                End If
                If (Me.radRefuseIP.Enabled) Then
                    Me.radRefuseIP.Enabled = False
                End If
                If (Me.radRefuseHost.Enabled) Then
                    Me.radRefuseHost.Enabled = False
                End If
                If (Me.radRefuseIPOrHost.Enabled) Then
                    Me.radRefuseIPOrHost.Enabled = False
                End If
                If (Me.radRefuseIPAndHost.Enabled) Then
                    Me.radRefuseIPAndHost.Enabled = False
                End If
                If (Me.btnRefuseClear.Enabled) Then
                    Me.btnRefuseClear.Enabled = False
                End If
                If (Me.btnRefuseDel.Enabled) Then
                    Me.btnRefuseDel.Enabled = False
                End If
                If (Me.btnCopyToAccept.Enabled) Then
                    Me.btnCopyToAccept.Enabled = False
                End If
                If (Me.btnMoveToAccept.Enabled) Then
                    Me.btnMoveToAccept.Enabled = False
                End If
                ' Clearing the text and radio buttons after disabling the controls makes sure no
                ' data from the last selection stays visible in the now inactive editors.
                Me.tbxRefuseFrIP1.Text = String.Empty
                Me.tbxRefuseFrIP2.Text = String.Empty
                Me.tbxRefuseFrIP3.Text = String.Empty
                Me.tbxRefuseFrIP4.Text = String.Empty
                Me.tbxRefuseToIP1.Text = String.Empty
                Me.tbxRefuseToIP2.Text = String.Empty
                Me.tbxRefuseToIP3.Text = String.Empty
                Me.tbxRefuseToIP4.Text = String.Empty
                Me.tbxRefuseHost.Text = String.Empty
                Me.radRefuseIP.Checked = False
                Me.radRefuseHost.Checked = False
                Me.radRefuseIPOrHost.Checked = False
                Me.radRefuseIPAndHost.Checked = False
            End If
        Catch excpt As Exception
            ' Errors are reported only when modMessenger.errMsgOn is set. The message is the text
            ' returned by modRegOps.Decrypt for a fixed string, followed by the exception message;
            ' otherwise the error is silently ignored.
            If (modMessenger.errMsgOn) Then
                Dim decryptInfo As String = Nothing
                MessageBox.Show((modRegOps.Decrypt("[kZclBzMI_hLVCj<Tsdd>yy]>uJNhCwPrc[w^nSmjmJxDViOZqehNgYsvhEsHalwU_IfQ\qvI;M>w>_g;p;cY<[Dmj@A]KFQk]a[",
                 String.Empty, String.Empty, decryptInfo) & excpt.Message))
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the Select All button state whenever the refuse list repaints, so the button
    ''' follows item additions and removals without each caller having to update it.
    ''' </summary>
    Private Sub lvwRefuseList_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) _
    Handles lvwRefuseList.Invalidated
        Try
            ' An empty list disables Select All, and any item enables it.
            If (Me.lvwRefuseList.Items.Count > 0) Then
                If Not (Me.btnRefuseSelectAll.Enabled) Then
                    Me.btnRefuseSelectAll.Enabled = True
                End If
            Else
                If (Me.btnRefuseSelectAll.Enabled) Then
                    Me.btnRefuseSelectAll.Enabled = False
                End If
            End If
        Catch excpt As Exception
            If (modMessenger.errMsgOn) Then
                Dim decryptInfo As String = Nothing
                MessageBox.Show((modRegOps.Decrypt("KdRYq>mO;>f?SeighuUE\b]SS[CId^?[yuGB=Tk^[dz\xwZAwEGGllD?;=U?j\z\Pn^f`xf>z\SBVLTRGrtU]]][", String.Empty,
                 String.Empty, decryptInfo) & excpt.Message))
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the selection: if every row is already selected it clears the selection, and
    ''' otherwise it selects the rows that are not yet selected.
    ''' </summary>
    Private Sub btnRefuseSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnRefuseSelectAll.Click
        Try
            ' Another access-list operation is running, so this click is dropped instead of
            ' queued.
            If (modAccessList.accessListBusy) Then
                Exit Sub
            End If
            ' The flag is set before any selection change, so handlers triggered by the changes
            ' below also see the list as busy.
            modAccessList.accessListBusy = True

            With Me.lvwRefuseList
                Dim max As Integer = .Items.Count
                Dim index As Integer
                If (max > 0) Then
                    ' Comparing the selected count with the item count decides the direction of
                    ' the toggle. With 5 rows and 5 selected it deselects; with 3 of 5 selected it
                    ' selects the other 2.
                    If (.SelectedItems.Count = max) Then
                        ' deselect all
                        .BeginUpdate()
                        .SelectedItems.Clear()
                        .EndUpdate()
                    Else
                        ' select all
                        .BeginUpdate()
                        ' Only rows that are not yet selected are set, so rows already selected
                        ' raise no extra selection change. BeginUpdate and EndUpdate keep the list
                        ' from redrawing for each row.
                        For index = 0 To (max - 1)
                            If Not (.Items.Item(index).Selected) Then
                                .Items.Item(index).Selected = True
                            End If
                        Next index
                        .EndUpdate()
                    End If
                End If
            End With
            ' The flag is cleared on both the normal and the exception path, so a failure here
            ' cannot leave the other handlers locked out for good.
            modAccessList.accessListBusy = False
        Catch excpt As Exception
            modAccessList.accessListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' The Left and Right arrow keys move focus between neighbouring buttons: Left goes to the
    ''' refuse delete button and Right to the copy-to-accept button. Focus stays put if the target
    ''' is disabled, and any exception is ignored.
    ''' </summary>
    Private Sub btnRefuseSelectAll_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles btnRefuseSelectAll.KeyDown
        Try
            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.Left
                    ' Marking the key as handled stops the arrow from also doing its default focus
                    ' or selection action.
                    e.Handled = True
                    If (Me.btnRefuseDel.Enabled) Then
                        Me.btnRefuseDel.Focus()
                    End If
                Case System.Windows.Forms.Keys.Right
                    e.Handled = True
                    If (Me.btnCopyToAccept.Enabled) Then
                        Me.btnCopyToAccept.Focus()
                    End If
            End Select
        Catch excpt As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills modAccessList.lockOutList with one new clsAccessList per selected accept row and then
    ''' calls modAccessList.AccessListUpdate; the accept list itself is not changed here.
    ''' </summary>
    Private Sub btnCopyToLock_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnCopyToLock.Click
        Try
            If (modAccessList.accessListBusy) Then
                Exit Sub
            End If
            modAccessList.accessListBusy = True

            ' The selection comes from the accept list view, not the refuse list, and each
            ' selected position is used as an index into accessPrefs.acceptList.
            Dim selCount As Integer = Me.lvwAcceptList.SelectedItems.Count

            Dim index As Integer

            If (selCount > 0) Then
                ' The array is sized to the selection, so 3 selected rows give indexes 0 to 2.
                Dim iAttr(selCount - 1) As clsAccessList

                ' lockOutList is pointed at the new array before it is filled, so writing
                ' lockOutList(index) fills this array and any previous lockOutList contents are
                ' replaced.
                modAccessList.lockOutList = iAttr

                For index = 0 To (selCount - 1)
                    ' Each selected accept entry is passed to the clsAccessList constructor to
                    ' build the lock-out element, with SelectedIndices(index) as the position in
                    ' acceptList.
                    modAccessList.lockOutList(index) _
                     = New clsAccessList(modAccessList.accessPrefs.acceptList(Me.lvwAcceptList.SelectedIndices(index)))
                Next index

                ' Called only when something was selected and lockOutList is fully built; with no
                ' selection, nothing is changed apart from the busy flag.
                modAccessList.AccessListUpdate()
            End If

            modAccessList.accessListBusy = False
        Catch excpt As Exception
            If (modMessenger.errMsgOn) Then
                Dim decryptInfo As String = Nothing
                MessageBox.Show((modRegOps.Decrypt("kxeaIw]Gwp`HMQjZ@gw@[Ncb@gNhPYViyiy?R<_G<;jjWAG>SC\Ddqsnnh>U\Olw?H?jSrSj\k;ui]f[", String.Empty,
                 String.Empty, decryptInfo) & excpt.Message))
            End If
            modAccessList.accessListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Left moves focus to the accept list's Select All button and Right to the move-to-lock
    ''' button, but only when the target is enabled; any exception is ignored.
    ''' </summary>
    Private Sub btnCopyToLock_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles btnCopyToLock.KeyDown
        Try
            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.Left
                    e.Handled = True
                    If (Me.btnAcceptSelectAll.Enabled) Then
                        Me.btnAcceptSelectAll.Focus()
                    End If
                Case System.Windows.Forms.Keys.Right
                    e.Handled = True
                    If (Me.btnMoveToLock.Enabled) Then
                        Me.btnMoveToLock.Focus()
                    End If
            End Select
        Catch excpt As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as copy, putting the selected accept rows into lockOutList, and also builds
    ''' acceptOnlyList from the rows that were not selected. It then empties accessPrefs.acceptList
    ''' and the accept list view and calls AccessListUpdate.
    ''' </summary>
    Private Sub btnMoveToLock_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnMoveToLock.Click
        Try
            If (modAccessList.accessListBusy) Then
                Exit Sub
            End If
            modAccessList.accessListBusy = True

            Dim selCount As Integer = Me.lvwAcceptList.SelectedItems.Count

            Dim index As Integer

            If (selCount > 0) Then
                ' lockOutList is built exactly as in the copy handler, before anything in the
                ' accept list is changed.
                Dim iAttr(selCount - 1) As clsAccessList

                modAccessList.lockOutList = iAttr

                For index = 0 To (selCount - 1)
                    modAccessList.lockOutList(index) _
                     = New clsAccessList(modAccessList.accessPrefs.acceptList(Me.lvwAcceptList.SelectedIndices(index)))
                Next index

                ' Starting at -1 lets the first kept entry land at position 0 after the increment.
                ' If every row was selected, nothing is kept and acceptOnlyList stays Nothing.
                index = -1
                modAccessList.acceptOnlyList = Nothing

                ' This filter reads lvwAcceptList.SelectedIndices, so it has to run before the
                ' list view items are cleared below. Worked example: with 5 accept entries and
                ' rows 1 and 3 selected, acceptOnlyList ends up holding entries 0, 2 and 4 at
                ' positions 0, 1 and 2.
                For count As Integer = 0 To (modAccessList.accessPrefs.acceptList.Length - 1)
                    If Not (Me.lvwAcceptList.SelectedIndices.Contains(count)) Then
                        index += 1
                        ' The array grows by one slot for each kept entry, and Preserve keeps the
                        ' entries already copied in.
                        ReDim Preserve modAccessList.acceptOnlyList(index)
                        modAccessList.acceptOnlyList(index) _
                         = New clsAccessList(modAccessList.accessPrefs.acceptList(count))
                    End If
                Next count

                ' The old accept array is dropped only after both lockOutList and acceptOnlyList
                ' have been built from it.
                modAccessList.accessPrefs.acceptList = Nothing

                ' The view is emptied here to match the dropped array, so its rows never point at
                ' entries that no longer exist.
                With Me.lvwAcceptList
                    .BeginUpdate()
                    .Items.Clear()
                    .EndUpdate()
                End With

                ' The update runs with lockOutList and acceptOnlyList filled and
                ' accessPrefs.acceptList set to Nothing.
                modAccessList.AccessListUpdate()

                ' If acceptList is still Nothing after the update, the accept editors are cleared
                ' and disabled, because no entry is left to edit.
                If (modAccessList.accessPrefs.acceptList Is Nothing) Then
                    If Not (String.Equals(Me.tbxAcceptFrIP1.Text, String.Empty)) Then
                        Me.tbxAcceptFrIP1.Text = String.Empty
                    End If
                    If Not (String.Equals(Me.tbxAcceptFrIP2.Text, String.Empty)) Then
                        Me.tbxAcceptFrIP2.Text = String.Empty
                    End If
                    If Not (String.Equals(Me.tbxAcceptFrIP3.Text, String.Empty)) Then
                        Me.tbxAcceptFrIP3.Text = String.Empty
                    End If
                    If Not (String.Equals(Me.tbxAcceptFrIP4.Text, String.Empty)) Then
                        Me.tbxAcceptFrIP4.Text = String.Empty
                    End If
                    If Not (String.Equals(Me.tbxAcceptToIP1.Text, String.Empty)) Then
                        Me.tbxAcceptToIP1.Text = String.Empty
                    End If
                    If Not (String.Equals(Me.tbxAcceptToIP2.Text, String.Empty)) Then
                        Me.tbxAcceptToIP2.Text = String.Empty
                    End If
                    If Not (String.Equals(Me.tbxAcceptToIP3.Text, String.Empty)) Then
                        Me.tbxAcceptToIP3.Text = String.Empty
                    End If
                    If Not (String.Equals(Me.tbxAcceptToIP4.Text, String.Empty)) Then
                        Me.tbxAcceptToIP4.Text = String.Empty
                    End If
                    If Not (String.Equals(Me.tbxAcceptHost.Text, String.Empty)) Then
                        Me.tbxAcceptHost.Text = String.Empty
                    End If
                    ' IP only is restored as the default match option before the option buttons
                    ' are disabled.
                    If Not (Me.radAcceptIP.Checked) Then
                        Me.radAcceptIP.Checked = True
                    End If
                    ' With no accept entries, the editing controls and the delete, copy and move
                    ' buttons are turned off, so none of them can act on an empty list.
                    If (Me.tbxAcceptFrIP1.Enabled) Then
                        Me.tbxAcceptFrIP1.Enabled = False
                    End If
                    If (Me.tbxAcceptFrIP2.Enabled) Then
                        Me.tbxAcceptFrIP2.Enabled = False
                    End If
                    If (Me.tbxAcceptFrIP3.Enabled) Then
                        Me.tbxAcceptFrIP3.Enabled = False
                    End If
                    If (Me.tbxAcceptFrIP4.Enabled) Then
                        Me.tbxAcceptFrIP4.Enabled = False
                    End If
                    If (Me.tbxAcceptToIP1.Enabled) Then
                        Me.tbxAcceptToIP1.Enabled = False
                    End If
                    If (Me.tbxAcceptToIP2.Enabled) Then
                        Me.tbxAcceptToIP2.Enabled = False
                    End If
                    If (Me.tbxAcceptToIP3.Enabled) Then
                        Me.tbxAcceptToIP3.Enabled = False
                    End If
                    If (Me.tbxAcceptToIP4.Enabled) Then
                        Me.tbxAcceptToIP4.Enabled = False
                    End If
                    If (Me.tbxAcceptHost.Enabled) Then
                        Me.tbxAcceptHost.Enabled = False
                    End If
                    If (Me.radAcceptIP.Enabled) Then
                        Me.radAcceptIP.Enabled = False
                    End If
                    If (Me.radAcceptHost.Enabled) Then
                        Me.radAcceptHost.Enabled = False
                    End If
                    If (Me.radAcceptIPOrHost.Enabled) Then
                        Me.radAcceptIPOrHost.Enabled = False
                    End If
                    If (Me.radAcceptIPAndHost.Enabled) Then
                        Me.radAcceptIPAndHost.Enabled = False
                    End If
                    If (Me.btnAcceptClear.Enabled) Then
                        Me.btnAcceptClear.Enabled = False
                    End If
                    If (Me.btnAcceptDel.Enabled) Then
                        Me.btnAcceptDel.Enabled = False
                    End If
                    If (Me.btnCopyToLock.Enabled) Then
                        Me.btnCopyToLock.Enabled = False
                    End If
                    If (Me.btnMoveToLock.Enabled) Then
                        Me.btnMoveToLock.Enabled = False
                    End If
                End If
            End If

            ' The flag is cleared on both the normal and the exception path, so a failed move does
            ' not block later copy, move or select-all clicks.
            modAccessList.accessListBusy = False
        Catch excpt As Exception
            If (modMessenger.errMsgOn) Then
                Dim decryptInfo As String = Nothing
                MessageBox.Show((modRegOps.Decrypt(";]XjqqWpie[lSOGgfXZOajohczCdbYQRd>idK[>CffTFNOhiY\PtYVACJVPH`iF^qw;oYHwvOD<s]];[", String.Empty,
                 String.Empty, decryptInfo) & excpt.Message))
            End If
            modAccessList.accessListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Left moves focus to the copy-to-lock button and Right to the OK button, but only when the
    ''' target is enabled; any exception is ignored.
    ''' </summary>
    Private Sub btnMoveToLock_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles btnMoveToLock.KeyDown
        Try
            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.Left
                    e.Handled = True
                    If (Me.btnCopyToLock.Enabled) Then
                        Me.btnCopyToLock.Focus()
                    End If
                Case System.Windows.Forms.Keys.Right
                    e.Handled = True
                    If (Me.btnOK.Enabled) Then
                        Me.btnOK.Focus()
                    End If
            End Select
        Catch excpt As Exception
        End Try
    End Sub

#End Region

End Class
