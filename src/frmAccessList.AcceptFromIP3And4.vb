' Edits the third and fourth parts of the "from" address for a row of the accept list, keeping the
' text boxes, the list view rows and accessPrefs.acceptList in step. KeyPress filters characters
' to digits, control keys, '*' and '#', blocks leading zeros and moves focus between parts, while
' KeyDown moves focus on separator and arrow keys. TextChanged normalizes the octet text, joins
' all four parts with dots and stores the result in the single selected row and its array entry.
' With several rows selected, KeyPress writes every selected row instead. Part 3 hands focus
' forward to part 4 and back to part 2; part 4 hands it forward to tbxAcceptToIP1 and back to part
' 3.
Option Strict On
Option Explicit On 

Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every change to the third part, including changes this handler makes itself. It acts
    ''' only when exactly one row is selected: it normalizes the octet text, then writes the joined
    ''' address into the matching acceptList entry and list row.
    ''' </summary>
    Private Sub tbxAcceptFrIP3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxAcceptFrIP3.TextChanged
        Dim decInfo As String
        Try
            If lvwAcceptList.SelectedItems.Count = 1 Then
                ' All four parts are read fresh and trimmed. Only part 3 is normalized here; the
                ' other parts are joined as they stand.
                Dim frIP1 As String = tbxAcceptFrIP1.Text.Trim()
                Dim frIP2 As String = tbxAcceptFrIP2.Text.Trim()
                Dim frIP3 As String = tbxAcceptFrIP3.Text.Trim()
                Dim frIP4 As String = tbxAcceptFrIP4.Text.Trim()

                If IsNumeric(frIP3) Then
                    Dim tmp As Integer
                    ' A positive value is rewritten when it has a leading zero or exceeds 255. For
                    ' example, "007" gives CInt 7 and starts with "0", so it becomes "7"; "300" is
                    ' clamped to "255".
                    If CInt(frIP3) > 0 Then
                        tmp = CInt(frIP3)
                        If StrComp(frIP3.Substring(0, 1), "0") = 0 OrElse tmp < 0 OrElse tmp > 255 Then
                            If tmp < 0 Then tmp = 0
                            If tmp > 255 Then tmp = 255
                            ' Assigning Text raises TextChanged again. The nested run sees
                            ' already-normalized text, takes no rewrite branch and stores the
                            ' address, so the outer run's equality checks below find nothing left
                            ' to change.
                            frIP3 = tmp.ToString()
                            With tbxAcceptFrIP3
                                .Text = frIP3
                                .SelectionLength = 0
                                ' The caret goes to the end so further typing continues after the
                                ' rewritten digits.
                                .SelectionStart = .TextLength
                            End With
                        End If
                    ElseIf frIP3.Trim().Length > 1 Then
                        tmp = CInt(frIP3)
                        frIP3 = tmp.ToString()
                        With tbxAcceptFrIP3
                            .Text = frIP3
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                ElseIf frIP3.IndexOf("*", 0) >= 0 OrElse frIP3.IndexOf("#", 0) >= 0 Then
                    Select Case frIP3.Length
                        Case 2
                            If String.Equals(frIP3.Substring(0, 1), "0") Then
                                frIP3 = frIP3.Substring(1, 1)
                            End If

                            With tbxAcceptFrIP3
                                .Text = frIP3
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        Case 3
                            If String.Equals(frIP3.Substring(0, 2), "00") Then
                                frIP3 = frIP3.Substring(2, 1)
                            ElseIf String.Equals(frIP3.Substring(0, 1), "0") Then
                                frIP3 = frIP3.Substring(1, 2)
                            End If

                            With tbxAcceptFrIP3
                                .Text = frIP3
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                    End Select
                ElseIf frIP3.Length > 0 Then
                    frIP3 = "0"
                    With tbxAcceptFrIP3
                        .Text = frIP3
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                    End With
                End If

                Dim tmpIP As String = String.Intern(String.Concat(frIP1, ".", frIP2, ".", frIP3, ".", frIP4))
                ' When all four parts are empty the join is just "...". That case is stored as an
                ' empty address instead.
                If String.Equals(tmpIP, "...") Then tmpIP = String.Empty
                Dim idx As Integer = lvwAcceptList.SelectedIndices(0)
                ' A row whose index lies past the end of acceptList is not written. Otherwise,
                ' list rows and array entries are matched by index.
                If idx < accessPrefs.acceptList.Length Then
                    ' Comparing before assigning avoids rewriting equal values during the
                    ' re-entrant runs described above.
                    If Not String.Equals(accessPrefs.acceptList(idx).frIP, tmpIP) Then
                        accessPrefs.acceptList(idx).frIP = tmpIP
                    End If
                    If Not String.Equals(lvwAcceptList.Items(idx).SubItems(0).Text, tmpIP) Then
                        lvwAcceptList.Items(idx).SubItems(0).Text = tmpIP
                    End If
                End If

                ' Focus auto-advances to part 4, with its text selected so the next keystroke
                ' replaces it. This happens after three characters, or after a lone "0", which
                ' cannot be extended without a leading zero.
                If tbxAcceptFrIP3.TextLength = 3 OrElse String.Equals(tbxAcceptFrIP3.Text.Trim(), "0") Then
                    With tbxAcceptFrIP4
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                End If
            End If
        Catch exc As Exception
            ' The error is shown only when errMsgOn is set. It is the Decrypt result followed by
            ' the exception message.
            If errMsgOn Then MessageBox.Show(Decrypt("WeT?azXFUw_jUl@grgPFevcd<nQmQ]eceDvBLh>SChJEwSpBe=\ogZmp[qMpWEKvkUdgMPRnjZCwUBhGzkOE>zd[]", String.Empty, String.Empty, decInfo) & exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enter, Tab, Space and both period keys act as a separator that moves on to part 4. The arrow
    ''' keys cross into the neighbouring part only when the caret sits at the edge of the text.
    ''' </summary>
    Private Sub tbxAcceptFrIP3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxAcceptFrIP3.KeyDown
        ' Any exception ends this handler without a message, unlike TextChanged.
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    ' Marking the key handled keeps it from also acting on this box.
                    e.Handled = True
                    With tbxAcceptFrIP4
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With

                Case Keys.Left
                    ' Left at caret 0 moves to part 2 with the caret at its end, so leftward
                    ' movement continues across the boundary.
                    If tbxAcceptFrIP3.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxAcceptFrIP2
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If

                Case Keys.Right
                    ' Right at the end of the text moves to part 4 with the caret at its start.
                    If tbxAcceptFrIP3.SelectionStart = tbxAcceptFrIP3.TextLength Then
                        e.Handled = True
                        With tbxAcceptFrIP4
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = 0
                                .Focus()
                            End If
                        End With
                    End If
            End Select
        Catch exc As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Screens each typed character before it reaches the box, and handles the zero key, backspace
    ''' on an empty box and edits to several selected rows.
    ''' </summary>
    Private Sub tbxAcceptFrIP3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxAcceptFrIP3.KeyPress
        Try
            ' Once the text holds '*', a second '*' is rejected, but digits, control characters
            ' and '#' still pass. Without '*', a '*' is also accepted. Letters and other
            ' punctuation are always swallowed.
            If tbxAcceptFrIP3.TextLength > 0 AndAlso tbxAcceptFrIP3.Text.IndexOf("*", 0) >= 0 Then
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) _
                        AndAlso Not String.Equals(e.KeyChar, "#") Then
                    e.Handled = True
                    Exit Sub
                End If
            ElseIf Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) _
                        AndAlso Not String.Equals(e.KeyChar, "#") AndAlso Not String.Equals(e.KeyChar, "*") Then
                e.Handled = True
                Exit Sub
            End If

            ' This branch handles the zero key on numeric text. If the value is positive, the key
            ' is swallowed only when the caret is at 0 and the text is not fully selected, so "5"
            ' cannot become "05". Typing over a full selection instead moves focus on to part 4
            ' without swallowing the key.
            If tbxAcceptFrIP3.TextLength > 0 AndAlso String.Equals(e.KeyChar, "0") AndAlso IsNumeric(tbxAcceptFrIP3.Text) Then
                If CInt(tbxAcceptFrIP3.Text) > 0 Then
                    If tbxAcceptFrIP3.SelectionLength < tbxAcceptFrIP3.TextLength Then
                        If tbxAcceptFrIP3.SelectionStart = 0 Then
                            e.Handled = True
                            Exit Sub
                        End If
                    Else
                        With tbxAcceptFrIP4
                            If .Visible AndAlso .Enabled Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Else
                    ' The current value is zero, so another zero is swallowed and focus advances.
                    ' As a result, "00" is never typed here.
                    e.Handled = True
                    With tbxAcceptFrIP4
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                End If
            End If

            ' Backspace, character code 8, in an empty box steps back to part 2 with the caret at
            ' its end.
            If Asc(e.KeyChar) = 8 AndAlso tbxAcceptFrIP3.TextLength = 0 Then
                With tbxAcceptFrIP2
                    If .Visible AndAlso .Enabled Then
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                        .Focus()
                    End If
                End With
                Exit Sub
            End If

            ' KeyPress fires before the typed character reaches Text. So with several rows
            ' selected, every selected row gets the address as it will stand after this key.
            ' TextChanged handles a single selection only, so multi-row edits are written only
            ' here.
            Dim selIp As Integer = lvwAcceptList.SelectedItems.Count
            ' A single selection is left to TextChanged, so this write happens only for two or
            ' more rows.
            If selIp > 1 Then
                Dim tmpIp1 As String = tbxAcceptFrIP1.Text.Trim()
                Dim tmpIp2 As String = tbxAcceptFrIP2.Text.Trim()
                ' Only part 3 takes the pending keystroke into account; parts 1, 2 and 4 are read
                ' as their current text.
                Dim tmpIp3 As String = TextAfterKey(tbxAcceptFrIP3, e.KeyChar).Trim()
                Dim tmpIp4 As String = tbxAcceptFrIP4.Text.Trim()
                ' The address is built from trimmed text without the octet normalization that
                ' TextChanged applies.
                Dim tmpIP As String = String.Intern(String.Concat(tmpIp1, ".", tmpIp2, ".", tmpIp3, ".", tmpIp4))
                If String.Equals(tmpIP, "...") Then tmpIP = String.Empty
                ' Each selected index is bounds-checked against acceptList separately, so rows
                ' past the array's end are skipped while the rest are still written.
                For i As Integer = 0 To selIp - 1
                    Dim idx As Integer = lvwAcceptList.SelectedIndices(i)
                    If idx < accessPrefs.acceptList.Length Then
                        If Not String.Equals(accessPrefs.acceptList(idx).frIP, tmpIP) Then
                            accessPrefs.acceptList(idx).frIP = tmpIP
                        End If
                        If Not String.Equals(lvwAcceptList.Items(idx).SubItems(0).Text, tmpIP) Then
                            lvwAcceptList.Items(idx).SubItems(0).Text = tmpIP
                        End If
                    End If
                Next i
            End If
        Catch exc As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies the same normalization and single-row write as for part 3, but to part 4. The joined
    ''' address takes parts 1 to 3 as they stand.
    ''' </summary>
    Private Sub tbxAcceptFrIP4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxAcceptFrIP4.TextChanged
        Dim decInfo As String
        Try
            If lvwAcceptList.SelectedItems.Count = 1 Then
                Dim frIP1 As String = tbxAcceptFrIP1.Text.Trim()
                Dim frIP2 As String = tbxAcceptFrIP2.Text.Trim()
                Dim frIP3 As String = tbxAcceptFrIP3.Text.Trim()
                Dim frIP4 As String = tbxAcceptFrIP4.Text.Trim()

                If IsNumeric(frIP4) Then
                    Dim tmp As Integer
                    ' For example, "09" becomes "9" and "256" is clamped to "255".
                    If CInt(frIP4) > 0 Then
                        tmp = CInt(frIP4)
                        If StrComp(frIP4.Substring(0, 1), "0") = 0 OrElse tmp < 0 OrElse tmp > 255 Then
                            If tmp < 0 Then tmp = 0
                            If tmp > 255 Then tmp = 255
                            ' Assigning Text re-enters this handler, as with part 3; the nested
                            ' run stores the normalized address.
                            frIP4 = tmp.ToString()
                            With tbxAcceptFrIP4
                                .Text = frIP4
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        End If
                    ElseIf frIP4.Trim().Length > 1 Then
                        tmp = CInt(frIP4)
                        frIP4 = tmp.ToString()
                        With tbxAcceptFrIP4
                            .Text = frIP4
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                ElseIf frIP4.IndexOf("*", 0) >= 0 OrElse frIP4.IndexOf("#", 0) >= 0 Then
                    Select Case frIP4.Length
                        Case 2
                            If String.Equals(frIP4.Substring(0, 1), "0") Then
                                frIP4 = frIP4.Substring(1, 1)
                            End If

                            With tbxAcceptFrIP4
                                .Text = frIP4
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        Case 3
                            If String.Equals(frIP4.Substring(0, 2), "00") Then
                                frIP4 = frIP4.Substring(2, 1)
                            ElseIf String.Equals(frIP4.Substring(0, 1), "0") Then
                                frIP4 = frIP4.Substring(1, 2)
                            End If

                            With tbxAcceptFrIP4
                                .Text = frIP4
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                    End Select
                ElseIf frIP4.Length > 0 Then
                    frIP4 = "0"
                    With tbxAcceptFrIP4
                        .Text = frIP4
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                    End With
                End If

                ' Empty parts still leave their dots in the address, and four empty parts are
                ' stored as an empty address.
                Dim tmpIP As String = String.Intern(String.Concat(frIP1, ".", frIP2, ".", frIP3, ".", frIP4))
                If String.Equals(tmpIP, "...") Then tmpIP = String.Empty
                Dim idx As Integer = lvwAcceptList.SelectedIndices(0)
                ' Rows past the end of acceptList are not written.
                If idx < accessPrefs.acceptList.Length Then
                    If Not String.Equals(accessPrefs.acceptList(idx).frIP, tmpIP) Then
                        accessPrefs.acceptList(idx).frIP = tmpIP
                    End If
                    If Not String.Equals(lvwAcceptList.Items(idx).SubItems(0).Text, tmpIP) Then
                        lvwAcceptList.Items(idx).SubItems(0).Text = tmpIP
                    End If
                End If

                ' Unlike part 3, a lone "0" does not advance focus here. Only three characters
                ' move focus on to tbxAcceptToIP1.
                If tbxAcceptFrIP4.TextLength = 3 Then
                    With tbxAcceptToIP1
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                End If
            End If
        Catch exc As Exception
            ' The error is shown only when errMsgOn is set, with the exception message appended.
            If errMsgOn Then MessageBox.Show(Decrypt("WWFxIXmalPXlagJrflp_=Tw=\HRkz`AnSG`bRkIIuMZkNEY>]cKbviG^AP\O;JCu<AJOhonQQzTqSHQ?_Xp<ReV[]", String.Empty, String.Empty, decInfo) & exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Separator keys move to tbxAcceptToIP1 with its text selected. Left at caret 0 returns to
    ''' part 3, and Right at the end moves to the start of tbxAcceptToIP1.
    ''' </summary>
    Private Sub tbxAcceptFrIP4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxAcceptFrIP4.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True
                    With tbxAcceptToIP1
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With

                Case Keys.Left
                    ' The caret lands at the end of part 3 so moving left continues smoothly.
                    If tbxAcceptFrIP4.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxAcceptFrIP3
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If

                Case Keys.Right
                    ' Right only crosses when the caret is already past the last character.
                    If tbxAcceptFrIP4.SelectionStart = tbxAcceptFrIP4.TextLength Then
                        e.Handled = True
                        With tbxAcceptToIP1
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = 0
                                .Focus()
                            End If
                        End With
                    End If

            End Select
        Catch exc As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the same character filtering and zero handling as part 3, except that forward moves go
    ''' to tbxAcceptToIP1 and backspace returns to part 3.
    ''' </summary>
    Private Sub tbxAcceptFrIP4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxAcceptFrIP4.KeyPress
        Try
            ' A second '*' is refused once one is present; '#' and digits stay allowed.
            If tbxAcceptFrIP4.TextLength > 0 AndAlso tbxAcceptFrIP4.Text.IndexOf("*", 0) >= 0 Then
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) _
                        AndAlso Not String.Equals(e.KeyChar, "#") Then
                    e.Handled = True
                    Exit Sub
                End If
            ElseIf Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) _
                        AndAlso Not String.Equals(e.KeyChar, "#") AndAlso Not String.Equals(e.KeyChar, "*") Then
                e.Handled = True
                Exit Sub
            End If

            ' For example, with "12" and the caret at 0, a typed zero is swallowed; with "0"
            ' already present, another zero is swallowed and focus advances to tbxAcceptToIP1.
            If tbxAcceptFrIP4.TextLength > 0 AndAlso String.Equals(e.KeyChar, "0") AndAlso IsNumeric(tbxAcceptFrIP4.Text) Then
                If CInt(tbxAcceptFrIP4.Text) > 0 Then
                    If tbxAcceptFrIP4.SelectionLength < tbxAcceptFrIP4.TextLength Then
                        If tbxAcceptFrIP4.SelectionStart = 0 Then
                            e.Handled = True
                            Exit Sub
                        End If
                    Else
                        With tbxAcceptToIP1
                            If .Visible AndAlso .Enabled Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Else
                    e.Handled = True
                    With tbxAcceptToIP1
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                End If
            End If

            ' Backspace in an empty box moves to part 3 with the caret at its end.
            If Asc(e.KeyChar) = 8 AndAlso tbxAcceptFrIP4.TextLength = 0 Then
                With tbxAcceptFrIP3
                    If .Visible AndAlso .Enabled Then
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                        .Focus()
                    End If
                End With
                Exit Sub
            End If

            ' As in the third part, the multi-row write uses the text as it will stand after this keystroke.
            Dim selIp As Integer = lvwAcceptList.SelectedItems.Count
            ' With two or more rows selected, every one of them receives the address built here.
            If selIp > 1 Then
                Dim tmpIp1 As String = tbxAcceptFrIP1.Text.Trim()
                Dim tmpIp2 As String = tbxAcceptFrIP2.Text.Trim()
                Dim tmpIp3 As String = tbxAcceptFrIP3.Text.Trim()
                ' Only part 4 uses the pending keystroke; parts 1 to 3 are read as current trimmed
                ' text with no normalization.
                Dim tmpIp4 As String = TextAfterKey(tbxAcceptFrIP4, e.KeyChar).Trim()
                Dim tmpIP As String = String.Intern(String.Concat(tmpIp1, ".", tmpIp2, ".", tmpIp3, ".", tmpIp4))
                If String.Equals(tmpIP, "...") Then tmpIP = String.Empty
                ' Each selected index is checked against acceptList's length before its entry and
                ' list row are written.
                For i As Integer = 0 To selIp - 1
                    Dim idx As Integer = lvwAcceptList.SelectedIndices(i)
                    If idx < accessPrefs.acceptList.Length Then
                        If Not String.Equals(accessPrefs.acceptList(idx).frIP, tmpIP) Then
                            accessPrefs.acceptList(idx).frIP = tmpIP
                        End If
                        If Not String.Equals(lvwAcceptList.Items(idx).SubItems(0).Text, tmpIP) Then
                            lvwAcceptList.Items(idx).SubItems(0).Text = tmpIP
                        End If
                    End If
                Next i
            End If
        Catch exc As Exception

        End Try
    End Sub

End Class
