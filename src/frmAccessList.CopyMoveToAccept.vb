' Copies or moves the selected rows of the refuse list into the accept-only list, and lets the
' arrow keys step focus along the transfer buttons. Both click handlers set accessListBusy while
' they run, build acceptOnlyList from the selected rows of lvwRefuseList, and then call
' AccessListUpdate. The move handler also builds lockOutList from the rows left unselected. Before
' the update it empties accessPrefs.refuseList and the list view. If refuseList is still Nothing
' afterwards, it resets and disables the refuse editing controls. Left and Right move focus in the
' order btnRefuseSelectAll, btnCopyToAccept, btnMoveToAccept, btnOK.
Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

    Private Sub btnCopyToAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyToAccept.Click

        Dim decryptInfo As String = Nothing

        Try

            ' A click that arrives while a transfer is running returns at once and changes no
            ' list. The flag is cleared on both the normal path and the error path.
            If accessListBusy Then Exit Sub
            accessListBusy = True

            Dim countAccept As Integer = lvwRefuseList.SelectedItems.Count

            If countAccept > 0 Then
                ' ReDim makes acceptOnlyList exactly as long as the selection and drops its old
                ' contents, so three selected rows fill indices 0 to 2. If no rows are selected,
                ' nothing is staged and AccessListUpdate is not called.
                ReDim acceptOnlyList(countAccept - 1)
                Dim x As Integer
                For x = 0 To countAccept - 1
                    ' SelectedIndices(x) is a row position in the list view and is used directly
                    ' as an index into accessPrefs.refuseList. The rows must therefore stay in the
                    ' same order as that array.
                    acceptOnlyList(x) = New clsAccessList(accessPrefs.refuseList(lvwRefuseList.SelectedIndices(x)))
                Next
                AccessListUpdate()
            End If

            accessListBusy = False
        Catch ex As Exception
            ' The message shown is the Decrypt result followed by the exception text. It appears
            ' only when errMsgOn is set.
            If errMsgOn Then MessageBox.Show(Decrypt("CMXFzH`uzXPWylPo\aZNSf`lw^jqvgPbLV?oScOe;gQJaD=I`Dbq@FGETISWNuqNuhCvieCkHr^MrQK]A[", String.Empty, String.Empty, decryptInfo) & ex.Message)
            accessListBusy = False
        End Try

    End Sub

    Private Sub btnCopyToAccept_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnCopyToAccept.KeyDown
        Try

            ' The key is marked handled even when the target button is disabled. In that case
            ' focus simply stays where it is.
            Select Case e.KeyCode
                Case Keys.Left
                    e.Handled = True
                    If btnRefuseSelectAll.Enabled Then
                        btnRefuseSelectAll.Focus()
                        Exit Sub
                    End If

                Case Keys.Right
                    e.Handled = True
                    If btnMoveToAccept.Enabled Then
                        btnMoveToAccept.Focus()
                        Exit Sub
                    End If
            End Select


        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnMoveToAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveToAccept.Click

        Dim decryptInfo As String = Nothing

        Try

            If accessListBusy Then Exit Sub
            accessListBusy = True

            Dim countAccept As Integer = lvwRefuseList.SelectedItems.Count

            If countAccept > 0 Then
                ReDim acceptOnlyList(countAccept - 1)
                Dim x As Integer
                For x = 0 To countAccept - 1
                    acceptOnlyList(x) = New clsAccessList(accessPrefs.refuseList(lvwRefuseList.SelectedIndices(x)))
                Next

                'Create list of those remaining
                Dim z As Integer = -1
                ' z holds the last filled index and starts at -1, so the first kept entry lands at
                ' 0. With five entries and rows 1 and 3 selected, lockOutList holds entries 0, 2
                ' and 4 at indices 0 to 2. If every row is selected, lockOutList stays Nothing.
                lockOutList = Nothing
                For y As Integer = 0 To accessPrefs.refuseList.Length - 1
                    ' This selection check has to run before Items.Clear below, because clearing
                    ' the rows also empties SelectedIndices.
                    If Not lvwRefuseList.SelectedIndices.Contains(y) Then
                        z += 1
                        ReDim Preserve lockOutList(z)
                        lockOutList(z) = New clsAccessList(accessPrefs.refuseList(y))
                    End If
                Next

                ' Both the array and the rows are emptied before AccessListUpdate runs.
                ' BeginUpdate and EndUpdate hold back repainting while the rows are cleared.
                accessPrefs.refuseList = Nothing
                With lvwRefuseList
                    .BeginUpdate()
                    .Items.Clear()
                    .EndUpdate()
                End With
                AccessListUpdate()

                ' A refuseList that is still Nothing leaves nothing to edit. So the fields are
                ' blanked, IP mode is selected again, and the editing and transfer controls are
                ' disabled. Each line writes a property only when its current value differs.
                If accessPrefs.refuseList Is Nothing Then
                    If Not tbxRefuseFrIP1.Text = String.Empty Then tbxRefuseFrIP1.Text = String.Empty
                    If Not tbxRefuseFrIP2.Text = String.Empty Then tbxRefuseFrIP2.Text = String.Empty
                    If Not tbxRefuseFrIP3.Text = String.Empty Then tbxRefuseFrIP3.Text = String.Empty
                    If Not tbxRefuseFrIP4.Text = String.Empty Then tbxRefuseFrIP4.Text = String.Empty
                    If Not tbxRefuseToIP1.Text = String.Empty Then tbxRefuseToIP1.Text = String.Empty
                    If Not tbxRefuseToIP2.Text = String.Empty Then tbxRefuseToIP2.Text = String.Empty
                    If Not tbxRefuseToIP3.Text = String.Empty Then tbxRefuseToIP3.Text = String.Empty
                    If Not tbxRefuseToIP4.Text = String.Empty Then tbxRefuseToIP4.Text = String.Empty
                    If Not tbxRefuseHost.Text = String.Empty Then tbxRefuseHost.Text = String.Empty
                    If Not radRefuseIP.Checked Then radRefuseIP.Checked = True

                    If tbxRefuseFrIP1.Enabled Then tbxRefuseFrIP1.Enabled = False
                    If tbxRefuseFrIP2.Enabled Then tbxRefuseFrIP2.Enabled = False
                    If tbxRefuseFrIP3.Enabled Then tbxRefuseFrIP3.Enabled = False
                    If tbxRefuseFrIP4.Enabled Then tbxRefuseFrIP4.Enabled = False
                    If tbxRefuseToIP1.Enabled Then tbxRefuseToIP1.Enabled = False
                    If tbxRefuseToIP2.Enabled Then tbxRefuseToIP2.Enabled = False
                    If tbxRefuseToIP3.Enabled Then tbxRefuseToIP3.Enabled = False
                    If tbxRefuseToIP4.Enabled Then tbxRefuseToIP4.Enabled = False
                    If tbxRefuseHost.Enabled Then tbxRefuseHost.Enabled = False
                    If radRefuseIP.Enabled Then radRefuseIP.Enabled = False
                    If radRefuseHost.Enabled Then radRefuseHost.Enabled = False
                    If radRefuseIPOrHost.Enabled Then radRefuseIPOrHost.Enabled = False
                    If radRefuseIPAndHost.Enabled Then radRefuseIPAndHost.Enabled = False
                    If btnRefuseClear.Enabled Then btnRefuseClear.Enabled = False
                    If btnRefuseDel.Enabled Then btnRefuseDel.Enabled = False
                    If btnCopyToAccept.Enabled Then btnCopyToAccept.Enabled = False
                    If btnMoveToAccept.Enabled Then btnMoveToAccept.Enabled = False
                End If

            End If

            accessListBusy = False

        Catch ex As Exception
            ' This follows the same pattern as the copy handler: the Decrypt result plus the
            ' exception text, shown only when errMsgOn is set.
            If errMsgOn Then MessageBox.Show(Decrypt("TTsr`vLnQek[b;OefRghxh=T;lw@qvfBCLrGnIdRJkYyOMQzShCqKIVyWug;g;vq^bOgG`=fhot=tQD]][", String.Empty, String.Empty, decryptInfo) & ex.Message)
            accessListBusy = False
        End Try

    End Sub

    Private Sub btnMoveToAccept_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnMoveToAccept.KeyDown
        Try

            ' From the move button, Left returns focus to the copy button and Right goes on to
            ' btnOK, if those buttons are enabled.
            Select Case e.KeyCode
                Case Keys.Left
                    e.Handled = True
                    If btnCopyToAccept.Enabled Then
                        btnCopyToAccept.Focus()
                        Exit Sub
                    End If

                Case Keys.Right
                    e.Handled = True
                    If btnOK.Enabled Then
                        btnOK.Focus()
                        Exit Sub
                    End If
            End Select


        Catch ex As Exception

        End Try
    End Sub

End Class
