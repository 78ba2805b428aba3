' Keeps the refuse list's "to" address in step with the first two of four part text boxes as the
' user types. KeyPress filters keys to digits, control keys, "#" and one "*", and handles a typed
' "0" and Backspace. When several rows are selected, it writes the address built from all four
' boxes to every selected row. TextChanged runs only for a single selected row: it rewrites the
' edited part into normal form, rebuilds the dotted address and stores it in
' accessPrefs.refuseList and in the second column of lvwRefuseList, using the same index for both.
' KeyDown moves focus between neighbouring boxes, with the first box linking back to
' tbxRefuseFrIP4.
Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region


#Region "Refuse Edit"
    ''' <summary>
    ''' Normalizes the first part, then saves the joined address for the one selected row. Setting
    ''' .Text below raises this handler again, so each rewrite must produce text that the checks
    ''' leave alone; for example "012" becomes "12", which passes through untouched on the second
    ''' pass.
    ''' </summary>
    Private Sub tbxRefuseToIP1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxRefuseToIP1.TextChanged
        Dim decryptErr As String
        Try
            ' With no row or several rows selected this handler does nothing, and the multi-row
            ' save is done in KeyPress instead.
            If lvwRefuseList.SelectedItems.Count <> 1 Then Exit Sub

            Dim toIP1, toIP2, toIP3, toIP4 As String
            Dim iDot As String
            Dim newVal As Integer
            Dim listIndex As Integer

            'Get all the values
            toIP1 = tbxRefuseToIP1.Text.Trim
            toIP2 = tbxRefuseToIP2.Text.Trim
            toIP3 = tbxRefuseToIP3.Text.Trim
            toIP4 = tbxRefuseToIP4.Text.Trim
            ' Numeric parts are clamped and stripped of leading zeros. Any other text is either
            ' kept as a wildcard pattern or reset to "0".
            If IsNumeric(toIP1) Then
                'Test the first block
                If CInt(toIP1) > 0 Then
                    ' A value with a leading zero or above 255 is rewritten and the caret is put
                    ' at the end: "012" gives 12 and "300" gives 255.
                    newVal = CInt(toIP1)
                    'Test for a zero as the first character then test the range
                    If (StrComp(toIP1.Substring(0, 1), "0") = 0) OrElse (newVal < 0) OrElse (newVal > 255) Then
                        If newVal < 0 Then newVal = 0
                        If newVal > 255 Then newVal = 255
                        toIP1 = newVal.ToString
                        With tbxRefuseToIP1
                            .Text = toIP1
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                ElseIf toIP1.Trim.Length > 1 Then
                    'This is probably a 0 followed by any numeric in the range
                    newVal = CInt(toIP1)
                    ' Reached for an all-zero value longer than one character, such as "00" or
                    ' "000", which collapses to "0". A single "0" falls through unchanged.
                    toIP1 = newVal.ToString
                    With tbxRefuseToIP1
                        .Text = toIP1
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                    End With
                End If
            Else
                ' Text holding "*" or "#" keeps its wildcards and only loses leading zeros. "0*"
                ' becomes "*", "00#" becomes "#" and "0*#" becomes "*#". Lengths other than 2 and
                ' 3 are left as typed.
                If toIP1.IndexOf("*", 0) >= 0 OrElse toIP1.IndexOf("#", 0) >= 0 Then
                    Select Case toIP1.Length
                        Case 2
                            If StrComp(toIP1.Substring(0, 1), "0") = 0 Then
                                toIP1 = toIP1.Substring(1, 1)
                            End If
                            With tbxRefuseToIP1
                                .Text = toIP1
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        Case 3
                            ' "00" is tested before "0", so a double leading zero drops both
                            ' characters rather than one.
                            If StrComp(toIP1.Substring(0, 2), "00") = 0 Then
                                toIP1 = toIP1.Substring(2, 1)
                            ElseIf StrComp(toIP1.Substring(0, 1), "0") = 0 Then
                                toIP1 = toIP1.Substring(1, 2)
                            End If
                            With tbxRefuseToIP1
                                .Text = toIP1
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                    End Select
                ElseIf toIP1.Length > 0 Then
                    ' Non-numeric text without a wildcard, such as letters, is replaced by "0".
                    ' Empty text stays empty.
                    toIP1 = "0"
                    With tbxRefuseToIP1
                        .Text = toIP1
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                    End With
                End If
            End If

            ' Parts are joined with dots even when some are empty, giving for example "10..5.".
            ' Only when all four are empty does "..." become an empty string, so a row with no
            ' address stores an empty string.
            iDot = String.Intern(toIP1 & "." & toIP2 & "." & toIP3 & "." & toIP4)
            If String.Equals(iDot, "...") Then iDot = String.Empty


            ' Index of the single selected row. It is used both for the array and for the list
            ' item, so list rows and refuseList entries share positions.
            listIndex = lvwRefuseList.SelectedIndices(0)

            ' Rows past the end of refuseList are skipped. Each target is written only when its
            ' value differs.
            If listIndex < accessPrefs.refuseList.Length Then
                If String.Equals(accessPrefs.refuseList(listIndex).toIP, iDot) = False Then accessPrefs.refuseList(listIndex).toIP = iDot
                If String.Equals(lvwRefuseList.Items(listIndex).SubItems(1).Text, iDot) = False Then lvwRefuseList.Items(listIndex).SubItems(1).Text = iDot
            End If

            ' Three characters means the part is full, so focus jumps to the second box with its
            ' text selected and typing replaces it. The check runs after normalization, so "0*#"
            ' shortened to "*#" does not advance. A hidden or disabled next box leaves focus where
            ' it is.
            If tbxRefuseToIP1.TextLength = 3 Then
                With tbxRefuseToIP2
                    If .Visible = True AndAlso .Enabled = True Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If
        Catch ex As Exception
            ' On any error, and only when errMsgOn is set, shows a decoded message prefix followed
            ' by the exception text.
            If errMsgOn Then MessageBox.Show(Decrypt("[T_TxP^RHCEQ=_<WeofgkbRgJiDvD\ZsDwA=_P;a\NNmn[QfF\UnuerlkrP^Ctazczk?I\;[Vj`vUT;=]]@bat\[]", String.Empty, String.Empty, decryptErr) & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Moves focus between neighbouring address boxes on separator and arrow keys. Any error is
    ''' ignored.
    ''' </summary>
    Private Sub tbxRefuseToIP1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxRefuseToIP1.KeyDown
        'Get all keyboard input
        Try
            Select Case e.KeyCode
                ' Enter, Tab, Space, period and the keypad decimal point all act as a separator
                ' and jump to the second part with its text selected.
                Case System.Windows.Forms.Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True
                    With tbxRefuseToIP2
                        If .Visible = True AndAlso .Enabled = True Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                Case System.Windows.Forms.Keys.Left
                    'Make sure we're at position 0
                    If tbxRefuseToIP1.SelectionStart = 0 Then
                        'Go to the previous text box
                        e.Handled = True
                        ' Left arrow with the caret at the start moves to tbxRefuseFrIP4 with the
                        ' caret at its end, so the arrow keys walk across the boxes as if they
                        ' were one field.
                        With tbxRefuseFrIP4
                            If .Visible = True AndAlso .Enabled = True Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength 'Put the cursor at the end of the text.
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                Case System.Windows.Forms.Keys.Right
                    ' Right arrow only leaves the box when the caret is at the end of the text.
                    ' Otherwise the key moves the caret as usual.
                    If tbxRefuseToIP1.SelectionStart = tbxRefuseToIP1.TextLength Then
                        'Go to the next text box
                        e.Handled = True
                        With tbxRefuseToIP2
                            If .Visible = True AndAlso .Enabled = True Then
                                .SelectionLength = 0
                                .SelectionStart = 0 'Put the cursor at the start of the text.
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Filters each typed character and, for a multi-row selection, saves the address. It runs
    ''' before the character reaches the text.
    ''' </summary>
    Private Sub tbxRefuseToIP1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRefuseToIP1.KeyPress
        Try
            ' Once the part holds a "*", only digits, control keys and "#" are accepted, so a
            ' second "*" cannot be typed. Without one, "*" is allowed too. Control keys pass so
            ' that Backspace still works.
            If tbxRefuseToIP1.TextLength > 0 AndAlso tbxRefuseToIP1.Text.IndexOf("*", 0) >= 0 Then
                If Char.IsDigit(e.KeyChar) = False AndAlso Char.IsControl(e.KeyChar) = False AndAlso String.Equals(e.KeyChar, "#") = False Then
                    e.Handled = True     'Don't store the keystroke
                    Exit Sub
                End If
            ElseIf Char.IsDigit(e.KeyChar) = False AndAlso Char.IsControl(e.KeyChar) = False AndAlso String.Equals(e.KeyChar, "#") = False AndAlso String.Equals(e.KeyChar, "*") = False Then
                e.Handled = True     'Don't store the keystroke
                Exit Sub
            End If

            Dim I As Integer
            ' Special handling for "0" typed into a numeric part: a zero may not become a leading
            ' digit, and a zero after "0" acts as a separator.
            If tbxRefuseToIP1.TextLength > 0 AndAlso String.Equals(e.KeyChar, "0") AndAlso IsNumeric(tbxRefuseToIP1.Text) Then
                'TEST for any other value being 0
                If CInt(tbxRefuseToIP1.Text) > 0 Then
                    'there is something other then 0 in the first box.  Go to the next text box only if the cursor is at the far left of the text box.
                    If tbxRefuseToIP1.SelectionLength < tbxRefuseToIP1.TextLength Then
                        ' When the text is not wholly selected and the caret is at the start, the
                        ' zero would become a leading zero (for example "0" before "12"), so it is
                        ' dropped. Typed elsewhere, "12" followed by "0" gives "120".
                        If tbxRefuseToIP1.SelectionStart = 0 Then
                            e.Handled = True
                            Exit Sub
                        End If
                    Else
                        ' When the whole text is selected, focus moves to the second box.
                        ' e.Handled is not set in this branch.
                        With tbxRefuseToIP2
                            If .Visible = True AndAlso .Enabled = True Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()
                            End If
                        End With
                    End If

                Else
                    ' The part already equals zero, for example "0", so the extra zero is
                    ' swallowed and focus moves on, keeping the part at "0".
                    e.Handled = True
                    'go to the next block
                    With tbxRefuseToIP2
                        If .Visible = True AndAlso .Enabled = True Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                End If
            End If

            ' Backspace in an empty box goes back to tbxRefuseFrIP4 with the caret at its end.
            ' CInt(False) is 0, so this tests for an empty box.
            If Asc(e.KeyChar) = Keys.Back AndAlso tbxRefuseToIP1.TextLength = CInt(False) Then
                'Go to the previous text box
                With tbxRefuseFrIP4
                    If .Visible = True AndAlso .Enabled = True Then
                        .SelectionLength = 0
                        .SelectionStart = .TextLength 'Put the cursor at the end of the text.
                        .Focus()
                    End If
                End With
                Exit Sub
            End If



            '----------------------------------
            'Save data for all selected items
            Dim iCount As Integer
            ' TextChanged exits when more than one row is selected, so the shared address is saved
            ' here. KeyPress runs before the key changes the text, so the first part is worked out
            ' with this keystroke applied.
            iCount = lvwRefuseList.SelectedItems.Count
            If iCount > 1 Then
                Dim listIndex As Integer
                Dim toIP1, toIP2, toIP3, toIP4 As String
                Dim iDot As String


                'Get all the values
                toIP1 = TextAfterKey(tbxRefuseToIP1, e.KeyChar).Trim
                ' The other three parts are read as they stand, since the keystroke only affects
                ' the first.
                toIP2 = tbxRefuseToIP2.Text.Trim
                toIP3 = tbxRefuseToIP3.Text.Trim
                toIP4 = tbxRefuseToIP4.Text.Trim

                'Build the address from all the values
                iDot = String.Intern(toIP1 & "." & toIP2 & "." & toIP3 & "." & toIP4)
                If String.Equals(iDot, "...") Then iDot = String.Empty

                ' Writes the same address to every selected row, skipping indexes past the end of
                ' refuseList. This value is not passed through the clamping in TextChanged, which
                ' exits for multi-row selections.
                For I = 0 To iCount - 1
                    listIndex = lvwRefuseList.SelectedIndices(I)

                    If listIndex < accessPrefs.refuseList.Length Then
                        If String.Equals(accessPrefs.refuseList(listIndex).toIP, iDot) = False Then accessPrefs.refuseList(listIndex).toIP = iDot
                        If String.Equals(lvwRefuseList.Items(listIndex).SubItems(1).Text, iDot) = False Then lvwRefuseList.Items(listIndex).SubItems(1).Text = iDot
                    End If
                Next I
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same normalization as the first part to the second box, then saves and advances
    ''' focus to the third box.
    ''' </summary>
    Private Sub tbxRefuseToIP2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRefuseToIP2.TextChanged
        Dim decryptErr As String
        Try
            ' As for the first part, only a single selected row is handled here.
            If lvwRefuseList.SelectedItems.Count <> 1 Then Exit Sub

            Dim toIP1, toIP2, toIP3, toIP4 As String
            Dim iDot As String
            Dim newVal As Integer
            Dim listIndex As Integer

            'Get all the values
            toIP1 = tbxRefuseToIP1.Text.Trim
            toIP2 = tbxRefuseToIP2.Text.Trim
            toIP3 = tbxRefuseToIP3.Text.Trim
            toIP4 = tbxRefuseToIP4.Text.Trim
            ' The checks mirror the first part: "099" gives 99, "000" gives "0" and "0*" gives
            ' "*".
            If IsNumeric(toIP2) Then
                'Test the second block
                If CInt(toIP2) > 0 Then
                    newVal = CInt(toIP2)
                    'Test for a zero as the first character then test the range
                    If (StrComp(toIP2.Substring(0, 1), "0") = 0) OrElse (newVal < 0) OrElse (newVal > 255) Then
                        If newVal < 0 Then newVal = 0
                        If newVal > 255 Then newVal = 255
                        toIP2 = newVal.ToString
                        With tbxRefuseToIP2
                            .Text = toIP2
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                ElseIf toIP2.Trim.Length > 1 Then
                    'This is probably a 0 followed by any numeric in the range
                    newVal = CInt(toIP2)
                    toIP2 = newVal.ToString
                    With tbxRefuseToIP2
                        .Text = toIP2
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                    End With
                End If
            Else
                If toIP2.IndexOf("*", 0) >= 0 OrElse toIP2.IndexOf("#", 0) >= 0 Then
                    Select Case toIP2.Length
                        Case 2
                            If StrComp(toIP2.Substring(0, 1), "0") = 0 Then
                                toIP2 = toIP2.Substring(1, 1)
                            End If
                            With tbxRefuseToIP2
                                .Text = toIP2
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        Case 3
                            If StrComp(toIP2.Substring(0, 2), "00") = 0 Then
                                toIP2 = toIP2.Substring(2, 1)
                            ElseIf StrComp(toIP2.Substring(0, 1), "0") = 0 Then
                                toIP2 = toIP2.Substring(1, 2)
                            End If
                            With tbxRefuseToIP2
                                .Text = toIP2
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                    End Select
                ElseIf toIP2.Length > 0 Then
                    toIP2 = "0"
                    With tbxRefuseToIP2
                        .Text = toIP2
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                    End With
                End If
            End If

            ' All four boxes are joined, so an edit here rebuilds the whole address with the other
            ' parts as they currently read.
            iDot = String.Intern(toIP1 & "." & toIP2 & "." & toIP3 & "." & toIP4)
            If String.Equals(iDot, "...") Then iDot = String.Empty


            listIndex = lvwRefuseList.SelectedIndices(0)

            If listIndex < accessPrefs.refuseList.Length Then
                If String.Equals(accessPrefs.refuseList(listIndex).toIP, iDot) = False Then accessPrefs.refuseList(listIndex).toIP = iDot
                If String.Equals(lvwRefuseList.Items(listIndex).SubItems(1).Text, iDot) = False Then lvwRefuseList.Items(listIndex).SubItems(1).Text = iDot
            End If

            ' Unlike the first box, a lone "0" also advances focus to the third box, as does a
            ' full three-character part.
            If tbxRefuseToIP2.TextLength = 3 OrElse String.Equals(tbxRefuseToIP2.Text.Trim(), "0") Then
                With tbxRefuseToIP3
                    If .Visible = True AndAlso .Enabled = True Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If
        Catch ex As Exception
            ' Errors are reported as for the first part, only when errMsgOn is set.
            If errMsgOn Then MessageBox.Show(Decrypt("OhkxugthUHh[mwoRRl`_V`WIsJYOQU>UXxZRNoqyIRqRQR]zK<FFiMBE_R^WQNHfuidXhTmnFBSuLrZap^_Kjop[]", String.Empty, String.Empty, decryptErr) & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same keys as the first box, with the first box as the left neighbour and the third
    ''' box as the right.
    ''' </summary>
    Private Sub tbxRefuseToIP2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxRefuseToIP2.KeyDown
        'Get all keyboard input
        Try
            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True
                    With tbxRefuseToIP3
                        If .Visible = True AndAlso .Enabled = True Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                Case System.Windows.Forms.Keys.Left
                    'Make sure we're at position 0
                    If tbxRefuseToIP2.SelectionStart = 0 Then
                        'Go to the previous text box
                        e.Handled = True
                        ' Left arrow at the start returns to the first part with the caret at its
                        ' end.
                        With tbxRefuseToIP1
                            If .Visible = True AndAlso .Enabled = True Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength 'Put the cursor at the end of the text.
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                Case System.Windows.Forms.Keys.Right
                    If tbxRefuseToIP2.SelectionStart = tbxRefuseToIP2.TextLength Then
                        'Go to the next text box
                        e.Handled = True
                        ' Right arrow at the end enters the third part with the caret at its
                        ' start.
                        With tbxRefuseToIP3
                            If .Visible = True AndAlso .Enabled = True Then
                                .SelectionLength = 0
                                .SelectionStart = 0 'Put the cursor at the start of the text.
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same filtering, zero handling and multi-row save as the first part, with the first and third
    ''' boxes as neighbours.
    ''' </summary>
    Private Sub tbxRefuseToIP2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRefuseToIP2.KeyPress
        Try
            If tbxRefuseToIP2.TextLength > 0 AndAlso tbxRefuseToIP2.Text.IndexOf("*", 0) >= 0 Then
                If Char.IsDigit(e.KeyChar) = False AndAlso Char.IsControl(e.KeyChar) = False AndAlso String.Equals(e.KeyChar, "#") = False Then
                    e.Handled = True     'Don't store the keystroke
                    Exit Sub
                End If
            ElseIf Char.IsDigit(e.KeyChar) = False AndAlso Char.IsControl(e.KeyChar) = False AndAlso String.Equals(e.KeyChar, "#") = False AndAlso String.Equals(e.KeyChar, "*") = False Then
                e.Handled = True     'Don't store the keystroke
                Exit Sub
            End If

            Dim I As Integer
            ' If the text holds a wildcard, this check is skipped and the keystroke is typed as
            ' normal.
            If tbxRefuseToIP2.TextLength > 0 AndAlso String.Equals(e.KeyChar, "0") AndAlso IsNumeric(tbxRefuseToIP2.Text) Then
                'TEST for any other value being 0
                If CInt(tbxRefuseToIP2.Text) > 0 Then
                    'there is something other then 0 in this box.  Go to the next text box only if the cursor is at the far left of the text box.
                    If tbxRefuseToIP2.SelectionLength < tbxRefuseToIP2.TextLength Then
                        ' A zero at the start of a value that is not wholly selected is dropped,
                        ' so no leading zero is formed.
                        If tbxRefuseToIP2.SelectionStart = 0 Then
                            e.Handled = True
                            Exit Sub
                        End If
                    Else
                        With tbxRefuseToIP3
                            If .Visible = True AndAlso .Enabled = True Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()
                            End If
                        End With
                    End If

                Else
                    ' A second zero after "0" jumps to the third box without being typed.
                    e.Handled = True
                    'go to the next block
                    With tbxRefuseToIP3
                        If .Visible = True AndAlso .Enabled = True Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                End If
            End If

            ' Backspace in an empty second box goes back to the first box with the caret at its
            ' end.
            If Asc(e.KeyChar) = Keys.Back AndAlso tbxRefuseToIP2.TextLength = CInt(False) Then
                'Go to the previous text box
                With tbxRefuseToIP1
                    If .Visible = True AndAlso .Enabled = True Then
                        .SelectionLength = 0
                        .SelectionStart = .TextLength 'Put the cursor at the end of the text.
                        .Focus()
                    End If
                End With
                Exit Sub
            End If

            '----------------------------------
            'Save data for all selected items
            Dim iCount As Integer
            ' The second part is read with this keystroke applied.
            iCount = lvwRefuseList.SelectedItems.Count
            If iCount > 1 Then
                Dim listIndex As Integer
                Dim toIP1, toIP2, toIP3, toIP4 As String
                Dim iDot As String


                'Get all the values
                toIP1 = tbxRefuseToIP1.Text.Trim
                ' Only this part is read through TextAfterKey. The others use their current text.
                toIP2 = TextAfterKey(tbxRefuseToIP2, e.KeyChar).Trim
                toIP3 = tbxRefuseToIP3.Text.Trim
                toIP4 = tbxRefuseToIP4.Text.Trim

                'Build the address from all the values
                iDot = String.Intern(toIP1 & "." & toIP2 & "." & toIP3 & "." & toIP4)
                If String.Equals(iDot, "...") Then iDot = String.Empty

                ' Each selected row receives the same address, skipping rows past the end of
                ' refuseList and writing only values that differ.
                For I = 0 To iCount - 1
                    listIndex = lvwRefuseList.SelectedIndices(I)

                    If listIndex < accessPrefs.refuseList.Length Then
                        If String.Equals(accessPrefs.refuseList(listIndex).toIP, iDot) = False Then accessPrefs.refuseList(listIndex).toIP = iDot
                        If String.Equals(lvwRefuseList.Items(listIndex).SubItems(1).Text, iDot) = False Then lvwRefuseList.Items(listIndex).SubItems(1).Text = iDot
                    End If
                Next I
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region
End Class
