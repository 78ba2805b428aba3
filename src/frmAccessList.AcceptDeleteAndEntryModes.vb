' Handles the accept-list editing actions of the access-list form: deleting and clearing selected
' rows, setting each entry's mode (shown as "Use IP Only", "Use Host Name Only", "Use Either IP Or
' Host Name" or "Use Both IP And Host Name"), and arrow-key focus moves between buttons. Each row
' of lvwAcceptList mirrors the entry at the same index in accessPrefs.acceptList, so every handler
' maps selected row indices straight to array indices and relies on the two staying in step. The
' shared accessListBusy flag makes the updating handlers non-reentrant: each exits at once if the
' flag is set, sets it, and clears it on both the normal and the exception path, so control
' changes made by one handler, such as checking a radio button, do not trigger another handler's
' update. The entryOpt values 0 to 3 map to those four texts in the fourth column, and radRefuseIP
' applies mode 0 to lvwRefuseList and accessPrefs.refuseList the same way.
Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes every selected accept-list row by rebuilding accessPrefs.acceptList from the
    ''' unselected entries and repopulating the list view. It then selects the last remaining row
    ''' and loads it into the edit fields, or, if nothing remains, blanks and disables the editing
    ''' controls. Example: with five entries and rows 1 and 3 selected, entries 0, 2 and 4 are kept
    ''' and become new indices 0, 1 and 2.
    ''' </summary>
    Private Sub btnAcceptDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcceptDel.Click
        ' Holds copies of the surviving entries; it grows one slot per kept entry through ReDim
        ' Preserve and stays Nothing if every entry is selected.
        Dim accessListArr() As clsAccessList
        Dim j As Integer
        Dim m As Integer
        Dim n As Integer
        Dim z As Integer
        Dim o As Integer
        Dim p As Integer
        Dim lvi As ListViewItem
        Dim match As Boolean
        Dim ch1 As String
        Dim chr1 As String
        Dim i1 As String
        Dim i2 As String
        Dim i3 As Integer
        Dim i4 As String
        Dim o1 As String
        Dim o2 As String
        Dim o3 As String
        Dim o4 As String

        Try
            ' Re-entry guard: the radio-button and list changes made below raise other handlers,
            ' which see the flag and return without touching entryOpt.
            If (accessListBusy = True) Then
                Exit Sub
            Else : accessListBusy = True
            End If

            ' z is the number of selected rows; with none selected the handler changes nothing and
            ' only releases the flag.
            z = Me.lvwAcceptList.SelectedItems.Count

            If (z > 0) Then
                j = 0

                ' Each array index m is tested against every selected row index, relying on row m
                ' of the list view showing entry m of acceptList; the cost grows as entries times
                ' selected rows.
                For m = 0 To accessPrefs.acceptList.Length - 1
                    match = False

                    For n = 0 To z - 1
                        If (m = Me.lvwAcceptList.SelectedIndices(n)) Then
                            match = True
                            Exit For
                        End If
                    Next n

                    If (match = False) Then
                        ReDim Preserve accessListArr(j)
                        ' New objects are filled with trimmed copies of the kept fields.
                        accessListArr(j) = New clsAccessList
                        With accessPrefs.acceptList(m)
                            accessListArr(j).frIP = .frIP.Trim
                            accessListArr(j).toIP = .toIP.Trim
                            accessListArr(j).hostName = .hostName.Trim
                            accessListArr(j).entryOpt = .entryOpt
                        End With
                        j = j + 1
                    End If
                Next m

                ' The list view is emptied before the array is erased, so no row is left showing
                ' an entry that no longer exists.
                With Me.lvwAcceptList
                    .BeginUpdate()
                    .Items.Clear()
                    .EndUpdate()
                End With

                ' With no survivors (j = 0) the array is left as Nothing rather than as an empty
                ' array.
                Erase accessPrefs.acceptList

                If (j > 0) Then
                    ' An upper bound of j - 1 gives exactly j slots, one per kept entry, in their
                    ' original order.
                    ReDim accessPrefs.acceptList(j - 1)

                    For m = 0 To j - 1
                        accessPrefs.acceptList(m) = New clsAccessList

                        With accessPrefs.acceptList(m)
                            .frIP = accessListArr(m).frIP
                            .toIP = accessListArr(m).toIP
                            .hostName = accessListArr(m).hostName
                            .entryOpt = accessListArr(m).entryOpt

                            lvi = New ListViewItem(.frIP)
                            lvi.SubItems.Add(.toIP)
                            lvi.SubItems.Add(.hostName)

                            ' This is the same entryOpt-to-text mapping the mode handlers below
                            ' write; an out-of-range value leaves the fourth column empty.
                            Select Case accessPrefs.acceptList(m).entryOpt
                                Case 0
                                    ch1 = "Use IP Only"
                                Case 1
                                    ch1 = "Use Host Name Only"
                                Case 2
                                    ch1 = "Use Either IP Or Host Name"
                                Case 3
                                    ch1 = "Use Both IP And Host Name"
                                Case Else
                                    ch1 = String.Empty
                            End Select
                            lvi.SubItems.Add(ch1)

                            ' Each row is added inside its own BeginUpdate/EndUpdate pair.
                            With Me.lvwAcceptList
                                .BeginUpdate()
                                .Items.Add(lvi)
                                .EndUpdate()
                            End With

                        End With
                    Next m
                End If

                ' After the rebuild no row is selected, so the last row is selected explicitly; p
                ' is then the last index and points at the last acceptList entry.
                If (Me.lvwAcceptList.Items.Count > 0) Then
                    Me.lvwAcceptList.Items(Me.lvwAcceptList.Items.Count - 1).Selected = True
                    Me.lvwAcceptList.Focus()
                    p = Me.lvwAcceptList.SelectedIndices(0)

                    With accessPrefs.acceptList(p)
                        ' i1, i4 and i2 are the trimmed from-IP, to-IP and host name of that
                        ' entry, and i3 is its mode.
                        i1 = String.Intern(.frIP.Trim)
                        i4 = String.Intern(.toIP.Trim)
                        i2 = String.Intern(.hostName.Trim)
                        i3 = .entryOpt
                    End With

                    ' Each of o1 to o4 receives one dotted segment; segments that parsing never
                    ' reaches stay empty.
                    o1 = String.Empty
                    o2 = String.Empty
                    o3 = String.Empty
                    o4 = String.Empty

                    ' Splits the from-IP on dots into four boxes. Within a segment only '#', '*'
                    ' and digits (ASCII 35, 42, 48 to 57) are kept, and the result is cut to three
                    ' characters. The first three segments are read only when a dot follows them,
                    ' while the fourth takes the rest. Example: "1a234.5" gives "123" from "1234",
                    ' then stops because no dot follows "5", so the other three boxes stay empty.
                    If (String.Equals(i1, String.Empty) = False) Then
                        n = 0
                        o = i1.IndexOf(".", n)

                        ' o > n fails when there is no dot (o = -1) or the segment is empty (o =
                        ' n, as in ".5" or "1..2"); every later segment is then skipped too.
                        If (o > n) Then
                            chr1 = i1.Substring(n, o - n)

                            For m = 0 To chr1.Length - 1
                                ch1 = chr1.Substring(m, 1)

                                Select Case Asc(ch1)
                                    Case 35, 42, 48 To 57
                                        o1 = o1 + ch1
                                End Select
                            Next m

                            If (o1.Length > 3) Then o1 = o1.Substring(0, 3)

                            ' A trailing dot, with o at the last index, ends parsing and leaves
                            ' the remaining boxes empty.
                            If (o < i1.Length - 1) Then
                                n = o + 1
                                o = i1.IndexOf(".", n)

                                ' Trace for "192.168.*.1": the first dot at 3 gives "192", then n
                                ' = 4 and the dot at 7 give "168", then n = 8 and the dot at 9
                                ' give "*".
                                If (o > n) Then
                                    chr1 = i1.Substring(n, o - n)

                                    For m = 0 To chr1.Length - 1
                                        ch1 = chr1.Substring(m, 1)

                                        Select Case Asc(ch1)
                                            Case 35, 42, 48 To 57
                                                o2 = o2 + ch1
                                        End Select
                                    Next m

                                    If (o2.Length > 3) Then o2 = o2.Substring(0, 3)

                                    If (o < i1.Length - 1) Then
                                        n = o + 1
                                        o = i1.IndexOf(".", n)

                                        If (o > n) Then
                                            chr1 = i1.Substring(n, o - n)

                                            For m = 0 To chr1.Length - 1
                                                ch1 = chr1.Substring(m, 1)

                                                Select Case Asc(ch1)
                                                    Case 35, 42, 48 To 57
                                                        o3 = o3 + ch1
                                                End Select
                                            Next m

                                            If (o3.Length > 3) Then o3 = o3.Substring(0, 3)

                                            If (o < i1.Length - 1) Then
                                                ' The fourth segment has no closing dot and is
                                                ' everything after the third dot, of length
                                                ' i1.Length - o - 1; for "192.168.*.1" that is
                                                ' Substring(10, 1) = "1".
                                                chr1 = i1.Substring(o + 1, i1.Length - o - 1)

                                                For m = 0 To chr1.Length - 1
                                                    ch1 = chr1.Substring(m, 1)

                                                    Select Case Asc(ch1)
                                                        Case 35, 42, 48 To 57
                                                            o4 = o4 + ch1
                                                    End Select
                                                Next m

                                                If (o4.Length > 3) Then o4 = o4.Substring(0, 3)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Boxes are always overwritten, so segments that were not parsed replace any
                    ' earlier text with empty strings.
                    Me.tbxAcceptFrIP1.Text = o1
                    Me.tbxAcceptFrIP2.Text = o2
                    Me.tbxAcceptFrIP3.Text = o3
                    Me.tbxAcceptFrIP4.Text = o4

                    o1 = String.Empty
                    o2 = String.Empty
                    o3 = String.Empty
                    o4 = String.Empty

                    ' The to-IP goes through the same four-step walk but keeps digits only, so '#'
                    ' and '*' are dropped. Example: "10.0.*.9" fills the boxes with "10", "0", ""
                    ' and "9".
                    If (String.Equals(i4, String.Empty) = False) Then
                        n = 0
                        o = i4.IndexOf(".", n)

                        If (o > n) Then
                            chr1 = i4.Substring(n, o - n)

                            For m = 0 To chr1.Length - 1
                                ch1 = chr1.Substring(m, 1)

                                ' And evaluates both comparisons; together they accept only
                                ' character codes 48 through 57.
                                If (Asc(ch1) > 47 And Asc(ch1) < 58) Then _
                                    o1 = o1 + ch1
                            Next m

                            If (o1.Length > 3) Then o1 = o1.Substring(0, 3)

                            If (o < i4.Length - 1) Then
                                n = o + 1
                                o = i4.IndexOf(".", n)

                                If (o > n) Then
                                    chr1 = i4.Substring(n, o - n)

                                    For m = 0 To chr1.Length - 1
                                        ch1 = chr1.Substring(m, 1)

                                        If (Asc(ch1) > 47 And Asc(ch1) < 58) Then _
                                            o2 = o2 + ch1
                                    Next m

                                    If (o2.Length > 3) Then o2 = o2.Substring(0, 3)

                                    If (o < i4.Length - 1) Then
                                        n = o + 1
                                        o = i4.IndexOf(".", n)

                                        If (o > n) Then
                                            chr1 = i4.Substring(n, o - n)

                                            For m = 0 To chr1.Length - 1
                                                ch1 = chr1.Substring(m, 1)

                                                If (Asc(ch1) > 47 And Asc(ch1) < 58) Then _
                                                    o3 = o3 + ch1
                                            Next m

                                            If (o3.Length > 3) Then o3 = o3.Substring(0, 3)

                                            If (o < i4.Length - 1) Then
                                                chr1 = i4.Substring(o + 1, i4.Length - o - 1)

                                                For m = 0 To chr1.Length - 1
                                                    ch1 = chr1.Substring(m, 1)

                                                    If (Asc(ch1) > 47 And Asc(ch1) < 58) Then _
                                                        o4 = o4 + ch1
                                                Next m

                                                If (o4.Length > 3) Then o4 = o4.Substring(0, 3)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    Me.tbxAcceptToIP1.Text = o1
                    Me.tbxAcceptToIP2.Text = o2
                    Me.tbxAcceptToIP3.Text = o3
                    Me.tbxAcceptToIP4.Text = o4

                    Me.tbxAcceptHost.Text = i2

                    ' Setting Checked here raises the mode handlers, but accessListBusy is still
                    ' set, so they return without rewriting the entry's mode.
                    Select Case i3
                        Case 0
                            Me.radAcceptIP.Checked = True

                        Case 1
                            Me.radAcceptHost.Checked = True

                        Case 2
                            Me.radAcceptIPOrHost.Checked = True

                        Case 3
                            Me.radAcceptIPAndHost.Checked = True

                        ' An unknown mode leaves all four radio buttons unchecked.
                        Case Else
                            Me.radAcceptIP.Checked = False
                            Me.radAcceptHost.Checked = False
                            Me.radAcceptIPOrHost.Checked = False
                            Me.radAcceptIPAndHost.Checked = False
                    End Select
                Else
                    ' With no rows left, each field is blanked only if it is not already empty,
                    ' the IP-only radio button is restored, and the IP boxes, host box, radio
                    ' buttons and the clear, delete, btnCopyToLock and btnMoveToLock buttons are
                    ' disabled.
                    If (String.Equals(Me.tbxAcceptFrIP1.Text, String.Empty) = False) Then _
                        Me.tbxAcceptFrIP1.Text = String.Empty

                    If (String.Equals(Me.tbxAcceptFrIP2.Text, String.Empty) = False) Then _
                        Me.tbxAcceptFrIP2.Text = String.Empty

                    If (String.Equals(Me.tbxAcceptFrIP3.Text, String.Empty) = False) Then _
                        Me.tbxAcceptFrIP3.Text = String.Empty

                    If (String.Equals(Me.tbxAcceptFrIP4.Text, String.Empty) = False) Then _
                        Me.tbxAcceptFrIP4.Text = String.Empty

                    If (String.Equals(Me.tbxAcceptToIP1.Text, String.Empty) = False) Then _
                        Me.tbxAcceptToIP1.Text = String.Empty

                    If (String.Equals(Me.tbxAcceptToIP2.Text, String.Empty) = False) Then _
                        Me.tbxAcceptToIP2.Text = String.Empty

                    If (String.Equals(Me.tbxAcceptToIP3.Text, String.Empty) = False) Then _
                        Me.tbxAcceptToIP3.Text = String.Empty

                    If (String.Equals(Me.tbxAcceptToIP4.Text, String.Empty) = False) Then _
                        Me.tbxAcceptToIP4.Text = String.Empty

                    If (String.Equals(Me.tbxAcceptHost.Text, String.Empty) = False) Then _
                        Me.tbxAcceptHost.Text = String.Empty

                    ' Checked is set while the busy flag is on, so radAcceptIP_CheckedChanged
                    ' returns at once.
                    If (Me.radAcceptIP.Checked = False) Then Me.radAcceptIP.Checked = True

                    If (Me.tbxAcceptFrIP1.Enabled = True) Then Me.tbxAcceptFrIP1.Enabled = False
                    If (Me.tbxAcceptFrIP2.Enabled = True) Then Me.tbxAcceptFrIP2.Enabled = False
                    If (Me.tbxAcceptFrIP3.Enabled = True) Then Me.tbxAcceptFrIP3.Enabled = False
                    If (Me.tbxAcceptFrIP4.Enabled = True) Then Me.tbxAcceptFrIP4.Enabled = False

                    If (Me.tbxAcceptToIP1.Enabled = True) Then Me.tbxAcceptToIP1.Enabled = False
                    If (Me.tbxAcceptToIP2.Enabled = True) Then Me.tbxAcceptToIP2.Enabled = False
                    If (Me.tbxAcceptToIP3.Enabled = True) Then Me.tbxAcceptToIP3.Enabled = False
                    If (Me.tbxAcceptToIP4.Enabled = True) Then Me.tbxAcceptToIP4.Enabled = False

                    If (Me.tbxAcceptHost.Enabled = True) Then Me.tbxAcceptHost.Enabled = False

                    If (Me.radAcceptIP.Enabled = True) Then Me.radAcceptIP.Enabled = False
                    If (Me.radAcceptHost.Enabled = True) Then Me.radAcceptHost.Enabled = False
                    If (Me.radAcceptIPOrHost.Enabled = True) Then Me.radAcceptIPOrHost.Enabled = False
                    If (Me.radAcceptIPAndHost.Enabled = True) Then Me.radAcceptIPAndHost.Enabled = False

                    If (Me.btnAcceptClear.Enabled = True) Then Me.btnAcceptClear.Enabled = False
                    If (Me.btnAcceptDel.Enabled = True) Then Me.btnAcceptDel.Enabled = False
                    If (Me.btnCopyToLock.Enabled = True) Then Me.btnCopyToLock.Enabled = False
                    If (Me.btnMoveToLock.Enabled = True) Then Me.btnMoveToLock.Enabled = False
                End If

            End If
            ' Reached only when no exception occurred; on failure the Catch block resets the flag
            ' so later handlers are not locked out.
            accessListBusy = False

        Catch ex As Exception
            ' When errMsgOn is set, the exception text is shown after a prefix that Decrypt
            ' produces from the stored literal; the flag is cleared afterwards either way.
            If (errMsgOn = True) Then

                Dim encrKey As String, tempKey As String, chString As String
                encrKey = "DXouYpgwLLqN]@XGckvPukeW<jrWLt^bZMaIFWehJzNjCvKqkTWpI?zrKrE`bBLbJzriULGu=gk]N["
                tempKey = Decrypt(encrKey, String.Empty, String.Empty, chString)
                MessageBox.Show(tempKey + ex.Message)
            End If
            accessListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Left and Right arrows move focus to the neighbouring buttons, left to btnAcceptNew and right
    ''' to btnAcceptSelectAll. Handled stops the default arrow behaviour, and if the target is
    ''' disabled focus stays where it is. Any exception is ignored.
    ''' </summary>
    Private Sub btnAcceptDel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnAcceptDel.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Left
                    e.Handled = True
                    If (Me.btnAcceptNew.Enabled = True) Then Me.btnAcceptNew.Focus()

                Case Keys.Right
                    e.Handled = True
                    If (Me.btnAcceptSelectAll.Enabled = True) Then Me.btnAcceptSelectAll.Focus()
            End Select

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Blanks the selected rows in place instead of removing them: all four columns are emptied,
    ''' the matching acceptList entries get empty strings and entryOpt 0, and the edit fields are
    ''' cleared. The row count and order of both the list and the array are unchanged.
    ''' </summary>
    Private Sub btnAcceptClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcceptClear.Click
        Dim i As Integer
        Dim x As Integer
        Dim z As Integer
        Dim lvi As ListViewItem

        Try
            If (accessListBusy = True) Then
                Exit Sub
            Else : accessListBusy = True
            End If

            ' With no selection the handler only releases the busy flag.
            z = Me.lvwAcceptList.SelectedItems.Count

            If (z > 0) Then
                For i = 0 To z - 1
                    ' Row index x is used directly as the acceptList index, relying on the
                    ' one-to-one order of rows and entries.
                    x = Me.lvwAcceptList.SelectedIndices(i)
                    lvi = Me.lvwAcceptList.Items(x)
                    lvi.SubItems(0).Text = String.Empty
                    lvi.SubItems(1).Text = String.Empty
                    lvi.SubItems(2).Text = String.Empty
                    ' The mode column is blanked as well, while the stored mode is set to 0.
                    lvi.SubItems(3).Text = String.Empty

                    With accessPrefs.acceptList(x)
                        .frIP = String.Empty
                        .toIP = String.Empty
                        .hostName = String.Empty
                        .entryOpt = 0
                    End With

                    ' These field resets sit inside the loop, so they run once per selected row;
                    ' only the first pass has anything to change.
                    If (String.Equals(Me.tbxAcceptFrIP1.Text, String.Empty) = False) Then _
                        Me.tbxAcceptFrIP1.Text = String.Empty

                    If (String.Equals(Me.tbxAcceptFrIP2.Text, String.Empty) = False) Then _
                        Me.tbxAcceptFrIP2.Text = String.Empty

                    If (String.Equals(Me.tbxAcceptFrIP3.Text, String.Empty) = False) Then _
                        Me.tbxAcceptFrIP3.Text = String.Empty

                    If (String.Equals(Me.tbxAcceptFrIP4.Text, String.Empty) = False) Then _
                        Me.tbxAcceptFrIP4.Text = String.Empty

                    If (String.Equals(Me.tbxAcceptToIP1.Text, String.Empty) = False) Then _
                        Me.tbxAcceptToIP1.Text = String.Empty

                    If (String.Equals(Me.tbxAcceptToIP2.Text, String.Empty) = False) Then _
                        Me.tbxAcceptToIP2.Text = String.Empty

                    If (String.Equals(Me.tbxAcceptToIP3.Text, String.Empty) = False) Then _
                        Me.tbxAcceptToIP3.Text = String.Empty

                    If (String.Equals(Me.tbxAcceptToIP4.Text, String.Empty) = False) Then _
                        Me.tbxAcceptToIP4.Text = String.Empty

                    If (String.Equals(Me.tbxAcceptHost.Text, String.Empty) = False) Then _
                        Me.tbxAcceptHost.Text = String.Empty

                    ' Because accessListBusy is set, checking this button does not reach
                    ' radAcceptIP_CheckedChanged's update.
                    If (Me.radAcceptIP.Checked = False) Then Me.radAcceptIP.Checked = True
                Next i
            End If
            accessListBusy = False

        Catch ex As Exception
            ' Same error reporting as the delete handler, with the prefix decrypted from this
            ' handler's own literal, followed by the flag reset.
            If (errMsgOn = True) Then

                Dim encrKey As String, tempKey As String, chString As String
                encrKey = "W`bvtZC<NcOOeWmYxhr[BHBwiRtEou@vDT`gpiKlshUV<THiiMC;RWbrzUA_EnRlITvehYQNk;IFK]>[]"
                tempKey = Decrypt(encrKey, String.Empty, String.Empty, chString)
                MessageBox.Show(tempKey + ex.Message)
            End If
            accessListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Arrow navigation from the clear button goes left to the host-name box and right to
    ''' btnAcceptNew, each only when enabled; any exception is ignored.
    ''' </summary>
    Private Sub btnAcceptClear_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnAcceptClear.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Left
                    e.Handled = True
                    If (Me.tbxAcceptHost.Enabled = True) Then Me.tbxAcceptHost.Focus()

                Case Keys.Right
                    e.Handled = True
                    If (Me.btnAcceptNew.Enabled = True) Then Me.btnAcceptNew.Focus()
            End Select

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes mode 0 and the text "Use IP Only" into every selected accept row, in both acceptList
    ''' and the fourth column. CheckedChanged fires on the button that loses its check as well as on
    ''' the one that gains it, and the Checked test makes only the newly checked button act.
    ''' </summary>
    Private Sub radAcceptIP_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAcceptIP.CheckedChanged
        Dim i As Integer
        Dim x As Integer
        Dim y As Integer
        Try
            If (accessListBusy = True) Then
                Exit Sub
            Else : accessListBusy = True
            End If

            With Me.lvwAcceptList
                ' No update happens while the list is hidden or disabled; And evaluates both
                ' sides.
                If (.Visible = True And .Enabled = True) Then
                    y = .SelectedItems.Count

                    If (y > 0 And radAcceptIP.Checked = True) Then
                        For i = 0 To y - 1
                            x = .SelectedIndices(i)

                            ' Indices at or past the end of acceptList are skipped, so a list view
                            ' with more rows than the array cannot write out of range.
                            If (x < accessPrefs.acceptList.Length) Then
                                accessPrefs.acceptList(x).entryOpt = 0
                                .Items(x).SubItems(3).Text = "Use IP Only"
                            End If
                        Next i
                    End If
                End If
            End With
            accessListBusy = False

        Catch ex As Exception
            ' On failure the message is shown only when errMsgOn is set, and the flag is always
            ' released.
            If (errMsgOn = True) Then

                Dim encrKey As String, tempKey As String, chString As String
                encrKey = "gfuJbxGhz?aZNrtDbPONouCb;KqMK=zmLLADbAsNdifb>;hEc<DkAtMtBRPbWR;eKaBb^GoX=<>suarQbVHuz^][]"
                tempKey = Decrypt(encrKey, String.Empty, String.Empty, chString)
                MessageBox.Show(tempKey + ex.Message)
            End If
            accessListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of radAcceptIP_CheckedChanged that stores mode 1 with the text "Use Host Name
    ''' Only"; the text must match the mapping used when btnAcceptDel_Click rebuilds the rows.
    ''' </summary>
    Private Sub radAcceptHost_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAcceptHost.CheckedChanged
        Dim i As Integer
        Dim x As Integer
        Dim y As Integer
        Try
            If (accessListBusy = True) Then
                Exit Sub
            Else : accessListBusy = True
            End If

            With Me.lvwAcceptList
                If (.Visible = True And .Enabled = True) Then
                    y = .SelectedItems.Count

                    ' Only the button that has just become checked applies its mode, so unchecking
                    ' this button leaves entries alone.
                    If (y > 0 And radAcceptHost.Checked = True) Then
                        For i = 0 To y - 1
                            x = .SelectedIndices(i)

                            If (x < accessPrefs.acceptList.Length) Then
                                accessPrefs.acceptList(x).entryOpt = 1
                                .Items(x).SubItems(3).Text = "Use Host Name Only"
                            End If
                        Next i
                    End If
                End If
            End With
            accessListBusy = False

        Catch ex As Exception
            If (errMsgOn = True) Then

                Dim encrKey As String, tempKey As String, chString As String
                encrKey = "K\ilOW;T^BhMVD<L;o@^Q@MxcMZFGgtcLUFUtLYmAvyAD^R>d]kyVWd]Jsk=^nCDcIiYvUweb;yplTBtpWPZbNu@O]P["
                tempKey = Decrypt(encrKey, String.Empty, String.Empty, chString)
                MessageBox.Show(tempKey + ex.Message)
            End If
            accessListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart that stores mode 2 with "Use Either IP Or Host Name" for each selected row,
    ''' using the same guards on visibility, selection and array bounds.
    ''' </summary>
    Private Sub radAcceptIPOrHost_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAcceptIPOrHost.CheckedChanged
        Dim i As Integer
        Dim x As Integer
        Dim y As Integer
        Try
            If (accessListBusy = True) Then
                Exit Sub
            Else : accessListBusy = True
            End If

            With Me.lvwAcceptList
                If (.Visible = True And .Enabled = True) Then
                    y = .SelectedItems.Count

                    If (y > 0 And radAcceptIPOrHost.Checked = True) Then
                        For i = 0 To y - 1
                            x = .SelectedIndices(i)

                            If (x < accessPrefs.acceptList.Length) Then
                                accessPrefs.acceptList(x).entryOpt = 2
                                .Items(x).SubItems(3).Text = "Use Either IP Or Host Name"
                            End If
                        Next i
                    End If
                End If
            End With
            accessListBusy = False

        Catch ex As Exception
            If (errMsgOn = True) Then

                Dim encrKey As String, tempKey As String, chString As String
                encrKey = "sF<AlGWFJ?MvVjCxb?OtoVC=z\BNPdIScqo>C>^LXQCw>jU\]xazeRsrS_TFll`iJ[ybdl_a\vJFKPlMXK`?xgHCtIxei?j[]"
                tempKey = Decrypt(encrKey, String.Empty, String.Empty, chString)
                MessageBox.Show(tempKey + ex.Message)
            End If
            accessListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart that stores mode 3 with "Use Both IP And Host Name" for each selected row.
    ''' </summary>
    Private Sub radAcceptIPAndHost_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAcceptIPAndHost.CheckedChanged
        Dim i As Integer
        Dim x As Integer
        Dim y As Integer
        Try
            If (accessListBusy = True) Then
                Exit Sub
            Else : accessListBusy = True
            End If

            With Me.lvwAcceptList
                If (.Visible = True And .Enabled = True) Then
                    y = .SelectedItems.Count

                    If (y > 0 And radAcceptIPAndHost.Checked = True) Then
                        For i = 0 To y - 1
                            x = .SelectedIndices(i)

                            If (x < accessPrefs.acceptList.Length) Then
                                accessPrefs.acceptList(x).entryOpt = 3
                                .Items(x).SubItems(3).Text = "Use Both IP And Host Name"
                            End If
                        Next i
                    End If
                End If
            End With
            accessListBusy = False

        Catch ex As Exception
            If (errMsgOn = True) Then

                Dim encrKey As String, tempKey As String, chString As String
                encrKey = "SjHVDVNGdX@MAZfQwR]vFKnWeyM?BQOtkli[<qhhe^>kxH`>QQtabCygwBYxrFOab]oftrXCjl_KHDu>GeyGc`i?lv_v_tO]q["
                tempKey = Decrypt(encrKey, String.Empty, String.Empty, chString)
                MessageBox.Show(tempKey + ex.Message)
            End If
            accessListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Applies mode 0 to the refuse list, writing accessPrefs.refuseList and lvwRefuseList rather
    ''' than the accept list. It shares accessListBusy with the accept-list handlers, so an
    ''' accept-list update in progress also suppresses it.
    ''' </summary>
    Private Sub radRefuseIP_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radRefuseIP.CheckedChanged
        Dim i As Integer
        Dim x As Integer
        Dim y As Integer
        Try
            If (accessListBusy = True) Then
                Exit Sub
            Else : accessListBusy = True
            End If

            With Me.lvwRefuseList
                If (.Visible = True And .Enabled = True) Then
                    y = .SelectedItems.Count

                    If (y > 0 And radRefuseIP.Checked = True) Then
                        For i = 0 To y - 1
                            x = .SelectedIndices(i)

                            ' The bound is checked against refuseList, the array that
                            ' lvwRefuseList rows index into.
                            If (x < accessPrefs.refuseList.Length) Then
                                accessPrefs.refuseList(x).entryOpt = 0
                                .Items(x).SubItems(3).Text = "Use IP Only"
                            End If
                        Next i
                    End If
                End If
            End With
            accessListBusy = False

        Catch ex As Exception
            If (errMsgOn = True) Then

                Dim encrKey As String, tempKey As String, chString As String
                encrKey = "[Xep<ngjUh\zveEGbFqQKMPDAuXdBRrRXrpozKh@Ct=uSYygNfwvPZkhcMmS\FXRCDmHzfRRwJfycu;^tDQmguX[]"
                tempKey = Decrypt(encrKey, String.Empty, String.Empty, chString)
                MessageBox.Show(tempKey + ex.Message)
            End If
            accessListBusy = False
        End Try
    End Sub

End Class
