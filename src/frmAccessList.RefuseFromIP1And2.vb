Option Strict On
Option Explicit On 

Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Microsoft.VisualBasic

Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region
    ''' <summary>
    ''' Normalizes field 1 and writes the joined address to the single selected entry. With no
    ''' selection or several, nothing happens here.
    ''' </summary>
    Private Sub tbxRefuseFrIP1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRefuseFrIP1.TextChanged
        ' User changed user defined value in first IP address octet of refuse list for a single selected entry.
        ' Evaluate for accuracy
        Try
            If lvwRefuseList.SelectedItems.Count = 1 Then
                Dim frIP1 As String = tbxRefuseFrIP1.Text.Trim
                Dim frIP2 As String = tbxRefuseFrIP2.Text.Trim
                Dim frIP3 As String = tbxRefuseFrIP3.Text.Trim
                Dim frIP4 As String = tbxRefuseFrIP4.Text.Trim
                ' IsNumeric is false for empty text and for any text holding '*' or '#', which go
                ' to the Else branch.
                If IsNumeric(frIP1) Then
                    ' If the value is out-of-bounds, limit it to the range 0-255.
                    If CInt(frIP1) > 0 Then     ' Value entered is numeric and is greater than zero, so test for bounds
                        Dim val As Integer = CInt(frIP1)
                        ' A leading zero on a positive value is removed and values over 255 are
                        ' clamped, for example "012" becomes "12" and "300" becomes "255".
                        If frIP1.Substring(0, 1) = "0" OrElse val < 0 OrElse val > 255 Then ' Value is numeric; test for leading zero and bounds
                            If val < 0 Then val = 0
                            If val > 255 Then val = 255
                            frIP1 = val.ToString
                            ' Setting Text raises TextChanged again. The rewritten value has no
                            ' leading zero and is in range, so the second pass leaves it alone.
                            ' The caret goes to the end so typing continues after the rewritten
                            ' digits.
                            With tbxRefuseFrIP1
                                .Text = frIP1
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        End If
                    ElseIf frIP1.Trim.Length > 1 Then
                        ' The value entered is zero or a multi-character value beginning with zero,
                        ' so trim any numeric leading zeros
                        Dim val As Integer = CInt(frIP1)
                        ' Only zero values reach here, so "000" becomes "0". A lone "0" has length
                        ' 1 and is left untouched.
                        frIP1 = val.ToString
                        With tbxRefuseFrIP1
                            .Text = frIP1
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                Else    ' Value is non-numeric
                    If frIP1.IndexOf("*", 0) >= 0 OrElse frIP1.IndexOf("#", 0) >= 0 Then    ' Text contains asterisk '*' meaning permitted or restricted
                        ' range or pound symbol '#' meaning permitted or restricted net number
                        Select Case frIP1.Length
                            ' Two-character wildcard text drops one leading zero, so "0*" becomes
                            ' "*". Other two-character text is written back unchanged.
                            Case 2
                                ' Test for leading zero
                                If String.Equals(frIP1.Substring(0, 1), "0") Then
                                    ' Trim leading zero
                                    frIP1 = frIP1.Substring(1, 1)
                                End If
                                ' Reassign value back to interface
                                With tbxRefuseFrIP1
                                    .Text = frIP1
                                    .SelectionLength = 0
                                    .SelectionStart = .TextLength
                                End With
                            ' Three characters drop up to two leading zeros, for example "00#"
                            ' becomes "#" and "0*5" becomes "*5".
                            Case 3
                                ' Test for leading zero
                                If String.Equals(frIP1.Substring(0, 2), "00") Then
                                    ' Trim leading two zeros
                                    frIP1 = frIP1.Substring(2, 1)
                                ElseIf String.Equals(frIP1.Substring(0, 1), "0") Then
                                    ' Trim leading zero
                                    frIP1 = frIP1.Substring(1, 2)
                                End If
                                With tbxRefuseFrIP1
                                    .Text = frIP1
                                    .SelectionLength = 0
                                    .SelectionStart = .TextLength
                                End With
                            ' Wildcard text of one character, or of more than three, is left as
                            ' typed.
                            Case Else
                                ' Do nothing
                        End Select
                    ElseIf frIP1.Length > 0 Then
                        ' Any other non-numeric value is not simply blanked, instead replacing
                        ' with default of zero
                        frIP1 = "0"
                        With tbxRefuseFrIP1
                            .Text = frIP1
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                End If
                Dim frIP As String
                ' All four fields empty gives "...", which is stored as an empty string so a blank
                ' entry stays blank.
                frIP = String.Intern(frIP1 & "." & frIP2 & "." & frIP3 & "." & frIP4)
                If String.Equals(frIP, "...") Then
                    frIP = String.Empty
                End If
                ' Index 0 exists because exactly one item is selected here.
                Dim idx As Integer = lvwRefuseList.SelectedIndices(0) ' Get the item currently selected index
                ' Assign value to accessPrefs.refuseList(n).frIP to allow control immediate updates
                If idx < accessPrefs.refuseList.Length Then
                    ' Writes only on change, sparing redundant updates to the stored entry and the
                    ' list view.
                    If Not String.Equals(accessPrefs.refuseList(idx).frIP, frIP) Then
                        accessPrefs.refuseList(idx).frIP = frIP
                    End If
                    ' Display the generated value in list view control for network refusals
                    If Not String.Equals(lvwRefuseList.Items(idx).SubItems(0).Text, frIP) Then
                        lvwRefuseList.Items(idx).SubItems(0).Text = frIP
                    End If
                End If
                ' Three characters is the widest octet, so focus moves to field 2 with its text
                ' selected for overwriting.
                If tbxRefuseFrIP1.TextLength = 3 Then
                    With tbxRefuseFrIP2
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()    ' Proceed to next text entry field
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            ' The error box appears only when errMsgOn is set. It prefixes the exception message
            ' with the text returned by Decrypt.
            Dim decryptRef As String = Nothing
            If errMsgOn Then MessageBox.Show(Decrypt("KeEhh\riWyS\INMl?OsHhkhyaxIlO]IeVpGuJiGocJmyUPsP?dltTzhJuzb^xarZC]?uD]sUopwHrZh\CLgCj^k[]", String.Empty, String.Empty, decryptRef) & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moves focus between controls. Any exception is ignored by the empty Catch.
    ''' </summary>
    Private Sub tbxRefuseFrIP1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxRefuseFrIP1.KeyDown
        Try
            With tbxRefuseFrIP1
                Select Case e.KeyCode
                    ' Space and the period keys end the field just as Enter does, matching the dot
                    ' typed between octets.
                    Case Keys.Enter, Keys.Tab, Keys.Space, Keys.Decimal, Keys.OemPeriod
                        ' Finished with field; proceed to next text entry field
                        e.Handled = True
                        With tbxRefuseFrIP2
                            If .Visible AndAlso .Enabled Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()    ' Proceed to next text entry field
                            End If
                        End With
                    Case Keys.Left
                        ' Test if at leftmost position in field and proceed to previous control
                        If .SelectionStart = 0 Then
                            e.Handled = True
                            With btnCancel
                                If .Enabled Then .Focus()
                            End With
                        End If
                    Case Keys.Right
                        ' Right at the end moves to field 2 with the caret at its start and
                        ' nothing selected.
                        If .SelectionStart = .TextLength Then   ' Already at end of control text
                            e.Handled = True
                            With tbxRefuseFrIP2
                                If .Visible AndAlso .Enabled Then
                                    .SelectionLength = 0
                                    .SelectionStart = 0
                                    .Focus()    ' Proceed to next text entry field
                                End If
                            End With
                        End If
                End Select
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Filters each character typed into field 1 before it reaches the text. It then copies the
    ''' address to every entry of a multiple selection.
    ''' </summary>
    Private Sub tbxRefuseFrIP1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRefuseFrIP1.KeyPress
        Try
            ' Once the field holds '*', a second '*' is refused while digits, '#' and control
            ' characters such as Backspace still pass. Without '*', both '*' and '#' are accepted.
            If tbxRefuseFrIP1.TextLength > 0 AndAlso tbxRefuseFrIP1.Text.IndexOf("*", 0) >= 0 Then
                ' If range specified contains single '*', then allow only one character to satisfy the
                ' range for the click-handler to determine the last key and character

                ' See whether the newly entered character is in range of 0-9
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) _
                    AndAlso Not String.Equals(e.KeyChar, "#") Then
                    ' Or, the character is not in range 0-9 or control or pound signs
                    ' (Pound symbol '#' indicates value for permitted or refused net, not host, range).
                    ' Discard character if not within acceptable range 
                    e.Handled = True
                    Exit Sub
                End If
            Else
                ' See whether the newly entered character is in range of 0-9 or asterisk or pound symbol
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) _
                    AndAlso Not String.Equals(e.KeyChar, "#") AndAlso Not String.Equals(e.KeyChar, "*") Then
                    ' Or, the character is not in range 0-9 or asterisk or pound signs
                    ' (Pound symbol '#' indicates value for permitted or refused net, not host, range).
                    ' Discard character if not within acceptable range 
                    e.Handled = True
                    Exit Sub
                End If
            End If
            ' When the field holds '*' or '#', these zero rules are skipped and the zero is let
            ' through.
            If tbxRefuseFrIP1.TextLength > 0 AndAlso String.Equals(e.KeyChar, "0") AndAlso IsNumeric(tbxRefuseFrIP1.Text) Then
                ' Test whether attempting to place leading zero
                If CInt(tbxRefuseFrIP1.Text) > 0 Then
                    ' If text currently in control is greater than zero, evaluate if leading zero is permitted
                    If tbxRefuseFrIP1.SelectionLength < tbxRefuseFrIP1.TextLength Then
                        ' If not all text is selected, make sure cursor is not at beginning of field, because
                        ' only a non-leading zero is permitted to replace existing text
                        If tbxRefuseFrIP1.SelectionStart = 0 Then
                            ' Cursor is already at first character in IP address field and a leading (existing) zero
                            ' cannot be overwritten
                            e.Handled = True
                            Exit Sub
                        End If
                    Else
                        ' All text is selected; because zero is not first digit, allow the zero to overwrite selection
                        ' and continue on to next field
                        With tbxRefuseFrIP2
                            ' With the whole text selected, the zero replaces it. A lone zero is a
                            ' complete octet, so focus moves to field 2.
                            If .Visible AndAlso .Enabled Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()    ' Proceed to next text entry field
                            End If
                        End With
                    End If
                Else
                    ' Only zero is currently entered in control, so another zero is not permitted (beginning digit of value)
                    e.Handled = True
                    ' Text of "0" or "00" cannot take another zero, so the key is discarded and
                    ' focus advances instead.
                    With tbxRefuseFrIP2
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()    ' Proceed to next text entry field
                        End If
                    End With
                    Exit Sub
                End If
            End If

            ' KeyPress fires before the character reaches the text, so the address copied to every
            ' selected entry uses the text as it will stand after this key. A single selection is
            ' handled in TextChanged instead.
            Dim val As Integer      ' Index of the current selected item
            Dim i As Integer        ' Loop counter
            Dim ct As Integer = lvwRefuseList.SelectedItems.Count
            If ct > 1 Then
                ' Multiple items are selected: allow evaluation of IP address for multiple
                ' entries and assign value of this field to each selected item
                Dim frIP1 As String = TextAfterKey(tbxRefuseFrIP1, e.KeyChar).Trim
                Dim frIP2 As String = tbxRefuseFrIP2.Text.Trim
                Dim frIP3 As String = tbxRefuseFrIP3.Text.Trim
                Dim frIP4 As String = tbxRefuseFrIP4.Text.Trim
                ' Same empty-address rule as a single selection, so "..." is stored as an empty
                ' string.
                Dim frIP As String = String.Intern(frIP1 & "." & frIP2 & "." & frIP3 & "." & frIP4)
                If String.Equals(frIP, "...") Then
                    frIP = String.Empty
                End If
                ' Buffer by 1 because counter is evaluated from zero
                For i = 0 To ct - 1
                    ' Get the item's index associated with the selected item
                    val = lvwRefuseList.SelectedIndices(i)
                    ' Assign value to accessPrefs.refuseList(n).frIP to allow control immediate updates
                    If val < accessPrefs.refuseList.Length Then
                        If Not String.Equals(accessPrefs.refuseList(val).frIP, frIP) Then
                            accessPrefs.refuseList(val).frIP = frIP
                        End If
                        ' Display the generated value in list view control
                        If Not String.Equals(lvwRefuseList.Items(val).SubItems(0).Text, frIP) Then
                            lvwRefuseList.Items(val).SubItems(0).Text = frIP
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Normalizes field 2 and writes the joined address to the single selected entry. The rules
    ''' match field 1.
    ''' </summary>
    Private Sub tbxRefuseFrIP2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRefuseFrIP2.TextChanged
        ' User changed user defined value in second IP address octet of refuse list for a single selected entry.
        ' Evaluate for accuracy
        Try
            If lvwRefuseList.SelectedItems.Count = 1 Then
                Dim frIP1 As String = tbxRefuseFrIP1.Text.Trim
                Dim frIP2 As String = tbxRefuseFrIP2.Text.Trim
                Dim frIP3 As String = tbxRefuseFrIP3.Text.Trim
                Dim frIP4 As String = tbxRefuseFrIP4.Text.Trim
                If IsNumeric(frIP2) Then
                    ' If the value is out-of-bounds, limit it to the range 0-255.
                    If CInt(frIP2) > 0 Then     ' Value entered is numeric and is greater than zero, so test for bounds
                        Dim val As Integer = CInt(frIP2)
                        ' Same rule as field 1, so "012" becomes "12" and "300" becomes "255".
                        If frIP2.Substring(0, 1) = "0" OrElse val < 0 OrElse val > 255 Then ' Value is numeric; test for leading zero and bounds
                            If val < 0 Then val = 0
                            If val > 255 Then val = 255
                            frIP2 = val.ToString
                            With tbxRefuseFrIP2
                                .Text = frIP2
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        End If
                    ElseIf frIP2.Trim.Length > 1 Then
                        ' The value entered is zero or a multi-character value beginning with zero,
                        ' so trim any numeric leading zeros
                        Dim val As Integer = CInt(frIP2)
                        frIP2 = val.ToString
                        With tbxRefuseFrIP2
                            .Text = frIP2
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                Else    ' Value is non-numeric
                    If frIP2.IndexOf("*", 0) >= 0 OrElse frIP2.IndexOf("#", 0) >= 0 Then    ' Text contains asterisk '*' meaning permitted or restricted
                        ' range or pound symbol '#' meaning permitted or restricted net number
                        Select Case frIP2.Length
                            ' Wildcard cleanup matches field 1, so "0*" becomes "*".
                            Case 2
                                ' Test for leading zero
                                If String.Equals(frIP2.Substring(0, 1), "0") Then
                                    ' Trim leading zero
                                    frIP2 = frIP2.Substring(1, 1)
                                End If
                                ' Reassign value back to interface
                                With tbxRefuseFrIP2
                                    .Text = frIP2
                                    .SelectionLength = 0
                                    .SelectionStart = .TextLength
                                End With
                            Case 3
                                ' Test for leading zero
                                If String.Equals(frIP2.Substring(0, 2), "00") Then
                                    ' Trim leading two zeros
                                    frIP2 = frIP2.Substring(2, 1)
                                ElseIf String.Equals(frIP2.Substring(0, 1), "0") Then
                                    ' Trim leading zero
                                    frIP2 = frIP2.Substring(1, 2)
                                End If
                                With tbxRefuseFrIP2
                                    .Text = frIP2
                                    .SelectionLength = 0
                                    .SelectionStart = .TextLength
                                End With
                            Case Else
                                ' Do nothing
                        End Select
                    ElseIf frIP2.Length > 0 Then
                        ' Any other non-numeric value is not simply blanked, instead replacing
                        ' with default of zero
                        frIP2 = "0"
                        With tbxRefuseFrIP2
                            .Text = frIP2
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                End If
                Dim frIP As String
                frIP = String.Intern(frIP1 & "." & frIP2 & "." & frIP3 & "." & frIP4)
                If String.Equals(frIP, "...") Then
                    frIP = String.Empty
                End If
                Dim idx As Integer = lvwRefuseList.SelectedIndices(0) ' Get the item currently selected index
                ' Assign value to accessPrefs.refuseList(n).frIP to allow control immediate updates
                If idx < accessPrefs.refuseList.Length Then
                    If Not String.Equals(accessPrefs.refuseList(idx).frIP, frIP) Then
                        accessPrefs.refuseList(idx).frIP = frIP
                    End If
                    ' Display the generated value in list view control for network refusals
                    If Not String.Equals(lvwRefuseList.Items(idx).SubItems(0).Text, frIP) Then
                        lvwRefuseList.Items(idx).SubItems(0).Text = frIP
                    End If
                End If
                ' Field 2 also moves on after a lone "0", since no digit may follow a zero.
                If tbxRefuseFrIP2.TextLength = 3 OrElse String.Equals(tbxRefuseFrIP2.Text.Trim, "0") Then
                    With tbxRefuseFrIP3
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()    ' Proceed to next text entry field
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            ' Same error display as field 1, shown only when errMsgOn is set.
            Dim decryptRef As String = Nothing
            If errMsgOn Then MessageBox.Show(Decrypt("Cd?MmHLa@Q_eHmZBIij\ULuS@ttwMzLaNpMUkpFMg``MR>TpdXdZ_P@wTOV>rnJ;pPkNqzBP>jKEpTyJhlaGB^o[]", String.Empty, String.Empty, decryptRef) & ex.Message)
        End Try
    End Sub

    Private Sub tbxRefuseFrIP2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxRefuseFrIP2.KeyDown
        Try
            With tbxRefuseFrIP2
                Select Case e.KeyCode
                    Case Keys.Enter, Keys.Tab, Keys.Space, Keys.Decimal, Keys.OemPeriod
                        ' Finished with field; proceed to next text entry field
                        e.Handled = True
                        With tbxRefuseFrIP3
                            If .Visible AndAlso .Enabled Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()    ' Proceed to next text entry field
                            End If
                        End With
                    Case Keys.Left
                        ' Test if at leftmost position in field and proceed to previous control
                        If .SelectionStart = 0 Then
                            e.Handled = True
                            With tbxRefuseFrIP1
                                If .Visible AndAlso .Enabled Then
                                    .SelectionLength = 0
                                    .SelectionStart = .TextLength
                                    .Focus()    ' Proceed to previous text entry field
                                End If
                            End With
                        End If
                    Case Keys.Right
                        If .SelectionStart = .TextLength Then   ' Already at end of control text
                            e.Handled = True
                            With tbxRefuseFrIP3
                                If .Visible AndAlso .Enabled Then
                                    .SelectionLength = 0
                                    .SelectionStart = 0
                                    .Focus()    ' Proceed to next text entry field
                                End If
                            End With
                        End If
                End Select
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Filters each character typed into field 2 the same way as field 1. It also lets Backspace in
    ''' an empty field return to field 1.
    ''' </summary>
    Private Sub tbxRefuseFrIP2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRefuseFrIP2.KeyPress
        Try
            If tbxRefuseFrIP2.TextLength > 0 AndAlso tbxRefuseFrIP2.Text.IndexOf("*", 0) >= 0 Then
                ' If range specified contains single '*', then allow only one character to satisfy the
                ' range for the click-handler to determine the last key and character

                ' See whether the newly entered character is in range of 0-9
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) _
                    AndAlso Not String.Equals(e.KeyChar, "#") Then
                    ' Or, the character is not in range 0-9 or control or pound signs
                    ' (Pound symbol '#' indicates value for permitted or refused net, not host, range).
                    ' Discard character if not within acceptable range 
                    e.Handled = True
                    Exit Sub
                End If
            Else
                ' See whether the newly entered character is in range of 0-9 or asterisk or pound symbol
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) _
                    AndAlso Not String.Equals(e.KeyChar, "#") AndAlso Not String.Equals(e.KeyChar, "*") Then
                    ' Or, the character is not in range 0-9 or asterisk or pound signs
                    ' (Pound symbol '#' indicates value for permitted or refused net, not host, range).
                    ' Discard character if not within acceptable range 
                    e.Handled = True
                    Exit Sub
                End If
            End If
            ' As in field 1, text holding '*' or '#' skips these zero rules.
            If tbxRefuseFrIP2.TextLength > 0 AndAlso String.Equals(e.KeyChar, "0") AndAlso IsNumeric(tbxRefuseFrIP2.Text) Then
                ' Test whether attempting to place leading zero
                If CInt(tbxRefuseFrIP2.Text) > 0 Then
                    ' If text currently in control is greater than zero, evaluate if leading zero is permitted
                    If tbxRefuseFrIP2.SelectionLength < tbxRefuseFrIP2.TextLength Then
                        ' If not all text is selected, make sure cursor is not at beginning of field, because
                        ' only a non-leading zero is permitted to replace existing text
                        If tbxRefuseFrIP2.SelectionStart = 0 Then
                            ' Cursor is already at first character in IP address field and a leading (existing) zero
                            ' cannot be overwritten
                            e.Handled = True
                            Exit Sub
                        End If
                    Else
                        ' All text is selected; because zero is not first digit, allow the zero to overwrite selection
                        ' and continue on to next field
                        With tbxRefuseFrIP3
                            If .Visible AndAlso .Enabled Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()    ' Proceed to next text entry field
                            End If
                        End With
                    End If
                Else
                    ' Only zero is currently entered in control, so another zero is not permitted (beginning digit of value)
                    e.Handled = True
                    With tbxRefuseFrIP3
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()    ' Proceed to next text entry field
                        End If
                    End With
                    Exit Sub
                End If
            End If

            ' Backspace, character code 8, in an empty field 2 steps back to field 1 with the
            ' caret at its end. Exit Sub skips the multi-selection update for this key.
            If Asc(e.KeyChar) = 8 AndAlso tbxRefuseFrIP2.TextLength = 0 Then
                ' Handle deleted characters case when reversing through control
                With tbxRefuseFrIP1
                    If .Visible AndAlso .Enabled Then
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                        .Focus()    ' Proceed to previous text entry field
                    End If
                End With
                Exit Sub
            End If

            ' As in field 1, this runs only for a multiple selection and copies the text as it
            ' will stand after this key.
            Dim val As Integer      ' Index of the current selected item
            Dim i As Integer        ' Loop counter
            Dim ct As Integer = lvwRefuseList.SelectedItems.Count
            If ct > 1 Then
                ' Multiple items are selected: allow evaluation of IP address for multiple
                ' entries and assign value of this field to each selected item
                Dim frIP1 As String = tbxRefuseFrIP1.Text.Trim
                Dim frIP2 As String = TextAfterKey(tbxRefuseFrIP2, e.KeyChar).Trim
                Dim frIP3 As String = tbxRefuseFrIP3.Text.Trim
                Dim frIP4 As String = tbxRefuseFrIP4.Text.Trim
                Dim frIP As String = String.Intern(frIP1 & "." & frIP2 & "." & frIP3 & "." & frIP4)
                If String.Equals(frIP, "...") Then
                    frIP = String.Empty
                End If
                ' Buffer by 1 because counter is evaluated from zero
                For i = 0 To ct - 1
                    ' Get the item's index associated with the selected item
                    val = lvwRefuseList.SelectedIndices(i)
                    ' Assign value to accessPrefs.refuseList(n).frIP to allow control immediate updates
                    If val < accessPrefs.refuseList.Length Then
                        If Not String.Equals(accessPrefs.refuseList(val).frIP, frIP) Then
                            accessPrefs.refuseList(val).frIP = frIP
                        End If
                        ' Display the generated value in list view control
                        If Not String.Equals(lvwRefuseList.Items(val).SubItems(0).Text, frIP) Then
                            lvwRefuseList.Items(val).SubItems(0).Text = frIP
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
