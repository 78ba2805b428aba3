' Turns the first two parts of a dotted "accept from" address into canonical form as they are
' typed into four text boxes, and stores the joined address. Each box's KeyPress filters keys.
' When several list rows are selected, KeyPress writes the address to every selected row as it
' will read after the key, using TextAfterKey to predict the box's text. TextChanged rewrites its
' box into canonical form and writes the address to the single selected row. Both paths keep
' accessPrefs.acceptList and the rows of lvwAcceptList matched by index, so row n of the list view
' shows entry n's frIP, while KeyDown moves focus between boxes on separator and arrow keys.
Partial Friend Class frmAccessList
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Setting .Text inside this handler raises TextChanged again before the first pass finishes.
    ''' For numeric input the nested pass finds nothing left to rewrite, so it only writes the same
    ''' address once more.
    ''' </summary>
    Private Sub tbxAcceptFrIP1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxAcceptFrIP1.TextChanged
        Dim origVal As Integer
        Dim fromStringToColorReturnValue As Integer
        Dim listIndex As Integer
        Dim frIP1 As String
        Dim frIP2 As String
        Dim frIP3 As String
        Dim frIP4 As String
        Dim iP As String
        Try
            ' With no row selected there is nothing to update. With several rows selected,
            ' KeyPress has already written the address to each of them, so this handler leaves
            ' them alone.
            If lvwAcceptList.SelectedItems.Count <> 1 Then
                Exit Sub
            End If

            ' All four boxes are read, not just this one, because the stored value is the whole
            ' joined address.
            frIP1 = tbxAcceptFrIP1.Text.Trim
            frIP2 = tbxAcceptFrIP2.Text.Trim
            frIP3 = tbxAcceptFrIP3.Text.Trim
            frIP4 = tbxAcceptFrIP4.Text.Trim


            'UPGRADE_WARNING: IsNumeric has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            If IsNumeric(frIP1) Then
                ' A non-zero value is rewritten when it has a leading zero or lies outside 0 to
                ' 255: "07" becomes "7", "300" becomes "255", and "-4" is raised to "0".
                If CInt(frIP1) <> 0 Then
                    origVal = CType(frIP1, Integer)
                    If String.Equals(frIP1.Substring(0, 1), "0") OrElse origVal < 0 OrElse origVal > 255 Then
                        If origVal < 0 Then
                            origVal = 0
                        End If
                        If origVal > 255 Then
                            origVal = 255
                        End If
                        frIP1 = origVal.ToString
                        With tbxAcceptFrIP1
                            .Text = frIP1
                            .SelectionLength = 0
                            ' Putting the caret at the end after replacing the text lets typing
                            ' continue at the right of the part, rather than wherever resetting
                            ' the text left it.
                            .SelectionStart = .TextLength
                        End With
                    End If
                ElseIf frIP1.Trim.Length > 1 Then
                    ' Here the value is zero, and the round trip through Integer drops
                    ' the extra zeros, so "00" or "000" becomes "0".
                    fromStringToColorReturnValue = CType(frIP1, Integer)
                    frIP1 = fromStringToColorReturnValue.ToString
                    With tbxAcceptFrIP1
                        .Text = frIP1
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                    End With
                End If

                'String is other than a character so that value is not changed
            ElseIf (frIP1.IndexOf("*", 0) >= 0) OrElse (frIP1.IndexOf("#", 0) >= 0) Then
                ' Only lengths 2 and 3 are examined: "0*" becomes "*", "00#" becomes "#", and
                ' "0*5" becomes "*5". Text that does not start with a zero is set back unchanged,
                ' and other lengths are not touched.
                Select Case frIP1.Length
                    Case 2
                        If String.Equals(frIP1.Substring(0, 1), "0") Then
                            frIP1 = frIP1.Substring(1, 1)
                        End If
                        With tbxAcceptFrIP1
                            .Text = frIP1
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    Case 3
                        If String.Equals(frIP1.Substring(0, 2), "00") Then
                            frIP1 = frIP1.Substring(2, 1)
                        ElseIf String.Equals(frIP1.Substring(0, 1), "0") Then
                            frIP1 = frIP1.Substring(1, 2)
                        End If
                        With tbxAcceptFrIP1
                            .Text = frIP1
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                End Select
            Else
                ' Any other non-empty text, being neither a number nor a wildcard, is replaced by
                ' "0". An empty box stays empty so that a part can be left blank.
                If frIP1.Length > 0 Then
                    frIP1 = "0"
                    With tbxAcceptFrIP1
                        .Text = frIP1
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                    End With
                End If
                'Note: frIP1 will not be invalid because it can only be numeric or have one character

            End If

            ' For example "192", "168", "" and "" give "192.168..". When all four boxes are empty
            ' the result "..." is stored as an empty string instead.
            iP = frIP1 & "." & frIP2 & "." & frIP3 & "." & frIP4
            If String.Equals(iP, "...") Then
                iP = String.Empty
            End If

            ' The selected row's index is also its index into acceptList. The length test skips
            ' any row that has no matching array entry.
            listIndex = lvwAcceptList.SelectedIndices(0)
            If listIndex < accessPrefs.acceptList.Length Then
                ' Each value is compared before it is written, so an unchanged address is neither
                ' reassigned nor pushed into the list item's text again.
                If Not (String.Equals(accessPrefs.acceptList(listIndex).frIP, iP)) Then
                    accessPrefs.acceptList(listIndex).frIP = iP
                End If
                If Not (String.Equals(lvwAcceptList.Items(listIndex).SubItems(0).Text, iP)) Then
                    lvwAcceptList.Items(listIndex).SubItems(0).Text = iP
                End If
            End If

            ' Three characters, such as "192", fill the part. Focus then moves to box 2 with its
            ' text selected, so the next key replaces what is there.
            If tbxAcceptFrIP1.TextLength = 3 Then
                With tbxAcceptFrIP2
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If

        Catch ex As Exception
            ' When errMsgOn is True the failure is shown as a fixed prefix followed by the
            ' exception's message; otherwise it is dropped. Any writes made before the failure
            ' stay in place.
            If errMsgOn = True Then MessageBox.Show(Decrypt("[JpamBNRhe^VlJzsgqWkkoW;t\vpnvhgAJfQF@WLRLnkT[J[]qWCUku;iYC<hkP<NlnDqCsuLEeU`Yqj@UyzTHM[]", String.Empty, String.Empty, vbNullString) & ex.Message)
        End Try
    End Sub
	
	''' <summary>
	''' Enter, Tab, Space, the period and the keypad decimal all act as separators: each one jumps
	''' to box 2 with its text selected. Keys not listed pass through, and any exception here is
	''' ignored.
	''' </summary>
	Private Sub tbxAcceptFrIP1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxAcceptFrIP1.KeyDown
		Try
			Dim KeyCode As Keys = e.KeyCode

			Select Case KeyCode
				Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
					e.Handled = True
					With tbxAcceptFrIP2
						If .Visible AndAlso .Enabled Then
							.SelectionStart = 0
							.SelectionLength = .TextLength
							.Focus()
						End If
					End With
				' Box 1 has no box to its left, so pressing Left at position 0 moves focus to the
				' Cancel button, if it is enabled.
				Case Keys.Left
					If tbxAcceptFrIP1.SelectionStart = 0 Then
						e.Handled = True
						If btnCancel.Enabled Then btnCancel.Focus()
					End If
				' Right only leaves the box when the caret is already at the end; it then enters
				' box 2 with the caret at that box's start.
				Case Keys.Right
					If (tbxAcceptFrIP1.SelectionStart = tbxAcceptFrIP1.TextLength) Then
						e.Handled = True
						With tbxAcceptFrIP2
							If .Visible AndAlso .Enabled Then
								.SelectionLength = 0
								.SelectionStart = 0
								.Focus()
							End If
						End With
					End If
			End Select

		Catch ex As Exception
		End Try
    End Sub
	
	''' <summary>
	''' KeyPress runs before the character reaches the box. It refuses keys by setting e.Handled and
	''' returning at once.
	''' </summary>
	Private Sub tbxAcceptFrIP1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxAcceptFrIP1.KeyPress
        Dim listIndex As Integer
        Dim x As Integer
        Dim y As Integer
        Dim frIP1 As String
        Dim frIP2 As String
        Dim frIP3 As String
        Dim frIP4 As String
        Dim iP As String
        Try
            'Note: frIP1 cannot be " " because this control does not have the TAB STOP set to True

            If Me.tbxAcceptFrIP1.TextLength > 0 AndAlso (tbxAcceptFrIP1.Text.IndexOf("*", 0) >= 0) Then
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso Not String.Equals(e.KeyChar, "#") Then
                    e.Handled = True
                    Exit Sub
                End If
            Else
                ' Otherwise the accepted keys are digits, control keys, # and *. Everything else,
                ' including "-" and ".", is dropped.
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso Not String.Equals(e.KeyChar, "#") AndAlso Not String.Equals(e.KeyChar, "*") Then
                    e.Handled = True
                    Exit Sub
                End If
            End If

            ' A zero typed into a part that already holds text is decided here. If the text is not
            ' a whole number, as with a wildcard, this check is skipped and the zero is let
            ' through.
            If (Me.tbxAcceptFrIP1.TextLength > 0 AndAlso String.Equals(e.KeyChar, "0") AndAlso IsNumeric(Me.tbxAcceptFrIP1.Text)) Then
                ' For a positive value such as "12", a zero typed at position 0 while not all the
                ' text is selected is refused, because "012" would only be trimmed back. With all
                ' the text selected, the zero is let through to replace it and focus moves on to
                ' box 2.
                If (CInt(Me.tbxAcceptFrIP1.Text) > 0) Then
                    If Me.tbxAcceptFrIP1.SelectionLength < Me.tbxAcceptFrIP1.TextLength Then
                        If Me.tbxAcceptFrIP1.SelectionStart = 0 Then
                            e.Handled = True
                            Exit Sub
                        End If
                    Else
                        With tbxAcceptFrIP2
                            If .Visible AndAlso .Enabled Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Else
                    ' When the part is already zero, as with "0", a further zero is refused and
                    ' focus moves to box 2, because "00" would only be reduced back to "0".
                    e.Handled = True
                    With tbxAcceptFrIP2
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                End If
            End If

            ' KeyPress fires before the typed character reaches the box, so the address written to
            ' each selected row is built from the text as it will stand after this key. The
            ' single-selection case is left to TextChanged, which sees the finished text.
            y = Me.lvwAcceptList.SelectedItems.Count
            ' Every path above that sets e.Handled also exits, so TextAfterKey is only reached for
            ' keys the box will actually take.
            If y > 1 Then

                frIP1 = TextAfterKey(tbxAcceptFrIP1, e.KeyChar).Trim
                frIP2 = tbxAcceptFrIP2.Text.Trim
                frIP3 = tbxAcceptFrIP3.Text.Trim
                frIP4 = tbxAcceptFrIP4.Text.Trim

                iP = frIP1 & "." & frIP2 & "." & frIP3 & "." & frIP4
                If String.Equals(iP, "...") Then
                    iP = String.Empty
                End If

                ' Every selected row gets the same joined address, using the same bounds check and
                ' compare-before-write as the single-row path.
                For x = 0 To y - 1
                    listIndex = lvwAcceptList.SelectedIndices(x)
                    If listIndex < accessPrefs.acceptList.Length Then
                        If Not (String.Equals(accessPrefs.acceptList(listIndex).frIP, iP)) Then
                            accessPrefs.acceptList(listIndex).frIP = iP
                        End If
                        If Not (String.Equals(lvwAcceptList.Items(listIndex).SubItems(0).Text, iP)) Then
                            lvwAcceptList.Items(listIndex).SubItems(0).Text = iP
                        End If
                    End If
                Next x
            End If

        Catch ex As Exception
        End Try
    End Sub
	
	''' <summary>
	''' Box 2 follows the same steps as box 1's TextChanged. The non-zero test here is CInt &gt; 0,
	''' so a negative value such as "-4" takes the zero branch and is set back as its Integer text
	''' "-4" instead of being raised to 0.
	''' </summary>
	Private Sub tbxAcceptFrIP2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxAcceptFrIP2.TextChanged
        Dim origVal As Integer
        Dim fromStringToColorReturnValue As Integer
        Dim listIndex As Integer
        Dim frIP1 As String
        Dim frIP2 As String
        Dim frIP3 As String
        Dim frIP4 As String
        Dim iP As String
        Try
            If lvwAcceptList.SelectedItems.Count <> 1 Then
                Exit Sub
            End If

            frIP1 = tbxAcceptFrIP1.Text.Trim
            frIP2 = tbxAcceptFrIP2.Text.Trim
            frIP3 = tbxAcceptFrIP3.Text.Trim
            frIP4 = tbxAcceptFrIP4.Text.Trim


            'UPGRADE_WARNING: IsNumeric has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            If IsNumeric(frIP2) Then
                If CInt(frIP2) > 0 Then
                    origVal = CType(frIP2, Integer)
                    If frIP2.Substring(0, 1) = "0" OrElse origVal < 0 OrElse origVal > 255 Then
                        If origVal < 0 Then
                            origVal = 0
                        End If
                        If origVal > 255 Then
                            origVal = 255
                        End If
                        frIP2 = origVal.ToString
                        With tbxAcceptFrIP2
                            .Text = frIP2
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                ElseIf frIP2.Trim.Length > 1 Then
                    ' Same as box 1: a zero value written with extra zeros, such as "000", is
                    ' reduced to "0".
                    fromStringToColorReturnValue = CType(frIP2, Integer)
                    frIP2 = fromStringToColorReturnValue.ToString
                    With tbxAcceptFrIP2
                        .Text = frIP2
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                    End With
                End If

                'String is other than a character so that value is not changed
            ElseIf (frIP2.IndexOf("*", 0) >= 0) OrElse (frIP2.IndexOf("#", 0) >= 0) Then
                ' Leading zeros before a wildcard are stripped exactly as in box 1; for example
                ' "00*" becomes "*".
                Select Case frIP2.Length
                    Case 2
                        If String.Equals(frIP2.Substring(0, 1), "0") Then
                            frIP2 = frIP2.Substring(1, 1)
                        End If
                        With tbxAcceptFrIP2
                            .Text = frIP2
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    Case 3
                        If String.Equals(frIP2.Substring(0, 2), "00") Then
                            frIP2 = frIP2.Substring(2, 1)
                        ElseIf String.Equals(frIP2.Substring(0, 1), "0") Then
                            frIP2 = frIP2.Substring(1, 2)
                        End If
                        With tbxAcceptFrIP2
                            .Text = frIP2
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                End Select
            Else
                If frIP2.Length > 0 Then
                    frIP2 = "0"
                    With tbxAcceptFrIP2
                        .Text = frIP2
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                    End With
                End If
                'Note: frIP2 will not be invalid because it can only be numeric or have one character

            End If

            ' Only frIP2 can differ from what is already stored. The other three parts are read as
            ' they stand in their boxes.
            iP = frIP1 & "." & frIP2 & "." & frIP3 & "." & frIP4
            If String.Equals(iP, "...") Then
                iP = String.Empty
            End If

            listIndex = lvwAcceptList.SelectedIndices(0)
            If listIndex < accessPrefs.acceptList.Length Then
                If Not (String.Equals(accessPrefs.acceptList(listIndex).frIP, iP)) Then
                    accessPrefs.acceptList(listIndex).frIP = iP
                End If
                If Not (String.Equals(lvwAcceptList.Items(listIndex).SubItems(0).Text, iP)) Then
                    lvwAcceptList.Items(listIndex).SubItems(0).Text = iP
                End If
            End If

            ' Besides a full three-character part, a lone "0" also moves on to box 3, since
            ' KeyPress refuses any further zero after it; box 1 does not advance on "0".
            If tbxAcceptFrIP2.TextLength = 3 OrElse String.Equals(tbxAcceptFrIP2.Text.Trim, "0") Then
                With tbxAcceptFrIP3
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If

        Catch ex As Exception
            ' Errors are reported under errMsgOn in the same way as in box 1, with a different
            ' prefix.
            If errMsgOn = True Then MessageBox.Show(Decrypt("wjSrQYw=>N?U@bk@mEiDdxzDX=t]ytxP[@I^?zTi>HsduuKWJbTfhK>\<MazIHwJl`UffUarPM\Ni>Q^xmxOqpc[]", String.Empty, String.Empty, vbNullString) & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Separators jump to box 3 with its text selected. Left at position 0 returns to box 1 with
    ''' the caret at its end, and Right at the end enters box 3 at its start.
    ''' </summary>
    Private Sub tbxAcceptFrIP2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxAcceptFrIP2.KeyDown
        Try
            Dim KeyCode As Keys = e.KeyCode
            Select Case KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True
                    With tbxAcceptFrIP3
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                Case Keys.Left
                    If Me.tbxAcceptFrIP2.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxAcceptFrIP1
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Case Keys.Right
                    If (Me.tbxAcceptFrIP2.SelectionStart = Me.tbxAcceptFrIP2.TextLength) Then
                        e.Handled = True
                        With tbxAcceptFrIP3
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = 0
                                .Focus()
                            End If
                        End With
                    End If
            End Select

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same key filter and zero rules as box 1, with box 3 as the next box. It adds a
    ''' Backspace rule for stepping back into box 1.
    ''' </summary>
    Private Sub tbxAcceptFrIP2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxAcceptFrIP2.KeyPress
        Dim listIndex As Integer
        Dim x As Integer
        Dim y As Integer
        Dim frIP1 As String
        Dim frIP2 As String
        Dim frIP3 As String
        Dim frIP4 As String
        Dim iP As String
        Try
            If Me.tbxAcceptFrIP2.TextLength > 0 AndAlso (tbxAcceptFrIP2.Text.IndexOf("*", 0) >= 0) Then
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso Not String.Equals(e.KeyChar, "#") Then
                    e.Handled = True
                    Exit Sub
                End If
            Else
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso Not String.Equals(e.KeyChar, "#") AndAlso Not String.Equals(e.KeyChar, "*") Then
                    e.Handled = True
                    Exit Sub
                End If
            End If

            ' A zero typed into a positive value is refused at position 0 unless the whole text is
            ' selected; a zero after a zero value is refused and focus moves to box 3.
            If (Me.tbxAcceptFrIP2.TextLength > 0 AndAlso String.Equals(e.KeyChar, "0") AndAlso IsNumeric(Me.tbxAcceptFrIP2.Text)) Then
                If (CInt(Me.tbxAcceptFrIP2.Text) > 0) Then
                    If Me.tbxAcceptFrIP2.SelectionLength < Me.tbxAcceptFrIP2.TextLength Then
                        If Me.tbxAcceptFrIP2.SelectionStart = 0 Then
                            e.Handled = True
                            Exit Sub
                        End If
                    Else
                        With tbxAcceptFrIP3
                            If .Visible AndAlso .Enabled Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Else
                    e.Handled = True
                    With tbxAcceptFrIP3
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                End If
            End If

            ' Keys.Back and the backspace character share code 8. Backspace in an empty box 2
            ' returns to box 1 with the caret at its end, so deleting can carry on leftward. The
            ' exit skips the multi-row write because the text does not change.
            If (Asc(e.KeyChar) = Keys.Back) AndAlso Me.tbxAcceptFrIP2.TextLength = 0 Then
                With tbxAcceptFrIP1
                    If .Visible AndAlso .Enabled Then
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                        .Focus()
                    End If
                End With
                Exit Sub
            End If

            y = Me.lvwAcceptList.SelectedItems.Count
            If y > 1 Then

                frIP1 = tbxAcceptFrIP1.Text.Trim
                ' Only this box's text is predicted, because it is the only one this key changes.
                frIP2 = TextAfterKey(tbxAcceptFrIP2, e.KeyChar).Trim
                frIP3 = tbxAcceptFrIP3.Text.Trim
                frIP4 = tbxAcceptFrIP4.Text.Trim

                iP = frIP1 & "." & frIP2 & "." & frIP3 & "." & frIP4
                If String.Equals(iP, "...") Then
                    iP = String.Empty
                End If

                For x = 0 To y - 1
                    listIndex = lvwAcceptList.SelectedIndices(x)
                    If listIndex < accessPrefs.acceptList.Length Then
                        If Not (String.Equals(accessPrefs.acceptList(listIndex).frIP, iP)) Then
                            accessPrefs.acceptList(listIndex).frIP = iP
                        End If
                        If Not (String.Equals(lvwAcceptList.Items(listIndex).SubItems(0).Text, iP)) Then
                            lvwAcceptList.Items(listIndex).SubItems(0).Text = iP
                        End If
                    End If
                Next x
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the text the box will hold once the key being pressed has taken effect.
    ''' </summary>
    Private Function TextAfterKey(ByVal box As System.Windows.Forms.TextBoxBase, ByVal keyChar As Char) As String
        ' Works from the box's current caret, selection and text, as they stand before KeyPress
        ' lets the key through.
        Dim start As Integer = box.SelectionStart
        Dim result As String = box.Text
        ' Backspace with no selection removes the character before the caret; for example "192"
        ' with the caret at 3 gives "19". At position 0 nothing is removed.
        If keyChar = ControlChars.Back AndAlso box.SelectionLength = 0 Then
            If start > 0 Then result = result.Remove(start - 1, 1)
        ElseIf keyChar = ControlChars.Back OrElse Not Char.IsControl(keyChar) Then
            result = result.Remove(start, box.SelectionLength)
            ' If the text left after removing the selection already fills MaxLength, the key
            ' cannot be inserted and the original text is returned. For example, with MaxLength 3
            ' and no selection, "255" stays "255".
            If keyChar <> ControlChars.Back Then result = If(result.Length < box.MaxLength, result.Insert(start, keyChar.ToString), box.Text)
        End If
        Return result
    End Function
End Class
