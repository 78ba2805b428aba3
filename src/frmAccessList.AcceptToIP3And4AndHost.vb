' Keeps the third and fourth octets of an accept entry's destination address, and its host name,
' in step with the selected lvwAcceptList rows and the accessPrefs.acceptList elements at the same
' index. The TextChanged handlers tidy an octet's text. When exactly one row is selected, they
' rebuild the dotted address from all four octet boxes and store it. The KeyPress handlers filter
' characters, refuse leading zeros and, when several rows are selected, write the same value to
' each of them. KeyDown and KeyPress also move focus along the chain second octet, third octet,
' fourth octet, host box, clear button, so typing flows from field to field. An octet may hold
' digits or the "*" and "#" characters instead of a plain number.
Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs after every change to the third octet box. That includes changes this handler makes
    ''' itself by assigning Text, which re-enters it with the tidied value.
    ''' </summary>
    Private Sub tbxAcceptToIP3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxAcceptToIP3.TextChanged
        Dim decryptOut As String
        Try
            ' Only a single selection is stored here. With several rows selected the KeyPress
            ' handler does the writing, and with none nothing is stored.
            If lvwAcceptList.SelectedItems.Count = 1 Then
                Dim toIP1 As String = tbxAcceptToIP1.Text.Trim
                Dim toIP2 As String = tbxAcceptToIP2.Text.Trim
                Dim toIP3 As String = tbxAcceptToIP3.Text.Trim
                Dim toIP4 As String = tbxAcceptToIP4.Text.Trim

                ' IsNumeric guards the CInt calls below, which would throw on text such as "*" or
                ' "1#".
                If IsNumeric(toIP3) = True Then
                    ' The text is rewritten only when it starts with "0" or exceeds 255. For
                    ' example, "07" gives 7 and is written back as "7", and "300" is clamped to
                    ' 255. "42" is left untouched, so the caret does not jump.
                    If CInt(toIP3) > 0 Then
                        Dim accToIP3 As Integer = CInt(toIP3)

                        If CStr(toIP3.Substring(0, 1)) = "0" OrElse accToIP3 < 0 OrElse accToIP3 > 255 Then
                            If accToIP3 < 0 Then accToIP3 = 0
                            If accToIP3 > 255 Then accToIP3 = 255
                            toIP3 = accToIP3.ToString

                            With tbxAcceptToIP3
                                .Text = toIP3
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        End If
                    Else
                        ' For a zero value, a lone "0" is kept as typed, while a longer form such
                        ' as "00" is converted and written back as "0".
                        If toIP3.Trim.Length > 1 Then
                            Dim accToIP3 As Integer = CInt(toIP3)
                            toIP3 = accToIP3.ToString

                            With tbxAcceptToIP3
                                .Text = toIP3
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        End If
                    End If
                Else
                    ' Wildcard text keeps its "*" and "#" characters; only leading zeros in front
                    ' of them are dropped.
                    If toIP3.IndexOf("*", 0) >= 0 OrElse toIP3.IndexOf("#", 0) >= 0 Then
                        Select Case toIP3.Length
                            Case 2
                                ' With two characters, "0*" becomes "*"; anything else, such as
                                ' "1#", is written back unchanged.
                                If String.Equals(toIP3.Substring(0, 1), "0") = True Then toIP3 = toIP3.Substring(1, 1)

                                With tbxAcceptToIP3
                                    .Text = toIP3
                                    .SelectionLength = 0
                                    .SelectionStart = .TextLength
                                End With
                            Case 3
                                ' With three characters, "00#" becomes "#" and "0*#" becomes "*#".
                                ' The "00" test must come first, or "00#" would lose only one zero
                                ' and end up as "0#".
                                If String.Equals(toIP3.Substring(0, 2), "00") = True Then
                                    toIP3 = toIP3.Substring(2, 1)
                                ElseIf String.Equals(toIP3.Substring(0, 1), "0") = True Then
                                    toIP3 = toIP3.Substring(1, 2)
                                End If

                                With tbxAcceptToIP3
                                    .Text = toIP3
                                    .SelectionLength = 0
                                    .SelectionStart = .TextLength
                                End With
                        End Select
                    ElseIf toIP3.Length > 0 Then
                        ' Text that is neither numeric nor holds a wildcard character is replaced
                        ' by "0". Empty text falls through untouched, so the octet can be cleared.
                        toIP3 = "0"

                        With tbxAcceptToIP3
                            .Text = toIP3
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                End If

                ' The address is joined from all four boxes, so an empty octet still leaves its
                ' dots, as in "10.0..5".
                Dim toIP As String = String.Intern(toIP1 & "." & toIP2 & "." & toIP3 & "." & toIP4)
                ' Only when every box is empty does the join give "...", and the entry then stores
                ' an empty address instead.
                If String.Equals(toIP, "...") = True Then toIP = String.Empty

                ' The selected row's index doubles as the index into accessPrefs.acceptList, so
                ' rows and array elements must stay in the same order.
                Dim i As Integer = lvwAcceptList.SelectedIndices(0)

                ' A row with no matching array element gets neither the stored address nor its
                ' column text updated.
                If i < accessPrefs.acceptList.Length Then
                    ' Each store is skipped when the value already matches, so re-entering after a
                    ' tidy-up changes nothing further. Column 1 of the row shows the destination
                    ' address.
                    If String.Equals(accessPrefs.acceptList(i).toIP, toIP) = False Then accessPrefs.acceptList(i).toIP = toIP
                    If String.Equals(lvwAcceptList.Items(i).SubItems(1).Text, toIP) = False Then lvwAcceptList.Items(i).SubItems(1).Text = toIP
                End If

                ' A three-character octet, or a lone "0", cannot take another digit without
                ' breaking the rules above. Focus therefore moves to the fourth octet with its
                ' text selected, so the next keystroke replaces it.
                If tbxAcceptToIP3.TextLength = 3 OrElse String.Equals(tbxAcceptToIP3.Text.Trim, "0") = True Then
                    With tbxAcceptToIP4
                        If .Visible = True AndAlso .Enabled = True Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            ' Errors are reported only while errMsgOn is set. The message is the text returned by
            ' Decrypt followed by the exception message.
            If errMsgOn = True Then MessageBox.Show(Decrypt("wUYcbQVAvMokOVCuicFqd;q^@]VSx@WfsT@mdIPWS]DahtxKsg<aEu[W@UikKMdy;JY=_wyrUkN]EsFOfzQSg@N[]", String.Empty, String.Empty, decryptOut) & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enter, Tab, Space and the period keys act as an octet separator. The arrow keys cross into
    ''' the neighbouring boxes only when the caret sits at an edge.
    ''' </summary>
    Private Sub tbxAcceptToIP3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxAcceptToIP3.KeyDown
        Try
            Select Case e.KeyCode
                ' Setting Handled keeps the key from acting on this box, so no space or dot lands
                ' in the octet. The next box gets its whole text selected so typing replaces it.
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True

                    With tbxAcceptToIP4
                        If .Visible = True AndAlso .Enabled = True Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                ' Left leaves the box only when the caret is at position 0. The caret then lands
                ' at the end of the second octet, as if moving through one continuous address.
                Case Keys.Left
                    If tbxAcceptToIP3.SelectionStart = 0 Then
                        e.Handled = True

                        With tbxAcceptToIP2
                            If .Visible = True AndAlso .Enabled = True Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                ' Right leaves only from the end of the text and puts the caret at the start of
                ' the fourth octet.
                Case Keys.Right
                    If tbxAcceptToIP3.SelectionStart = tbxAcceptToIP3.TextLength Then
                        e.Handled = True

                        With tbxAcceptToIP4
                            If .Visible = True AndAlso .Enabled = True Then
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
    ''' Filters characters before they are inserted and handles the leading-zero and backspace
    ''' cases. Any exception raised here is discarded.
    ''' </summary>
    Private Sub tbxAcceptToIP3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxAcceptToIP3.KeyPress
        Try
            ' Once a "*" is present, a second "*" is refused. Digits, "#" and control keys such as
            ' Backspace still pass.
            If tbxAcceptToIP3.TextLength > 0 AndAlso tbxAcceptToIP3.Text.IndexOf("*", 0) >= 0 Then
                If Char.IsDigit(e.KeyChar) = False AndAlso Char.IsControl(e.KeyChar) = False AndAlso String.Equals(CStr(e.KeyChar), "#") = False Then
                    e.Handled = True
                    Exit Sub
                End If
            Else
                ' Without a "*" yet, the same set is allowed plus a single "*"; letters, spaces
                ' and other symbols are refused.
                If Char.IsDigit(e.KeyChar) = False AndAlso Char.IsControl(e.KeyChar) = False AndAlso String.Equals(CStr(e.KeyChar), "#") = False AndAlso String.Equals(CStr(e.KeyChar), "*") = False Then
                    e.Handled = True
                    Exit Sub
                End If
            End If

            ' A "0" typed into a box that already holds a number can create a leading zero, so it
            ' gets the checks below.
            If tbxAcceptToIP3.TextLength > 0 AndAlso IsNumeric(tbxAcceptToIP3.Text) = True AndAlso String.Equals(CStr(e.KeyChar), "0") = True Then
                If CInt(tbxAcceptToIP3.Text) > 0 Then
                    ' With part of the text unselected, a "0" at caret position 0 is refused,
                    ' since "5" would become "05". A zero typed after the digits, as in "5" to
                    ' "50", is allowed.
                    If tbxAcceptToIP3.SelectionLength < tbxAcceptToIP3.TextLength Then
                        If tbxAcceptToIP3.SelectionStart = 0 Then
                            e.Handled = True
                            Exit Sub
                        End If
                    Else
                        ' When the whole text is selected, the key is not marked handled and focus
                        ' moves on to the fourth octet.
                        With tbxAcceptToIP4
                            If .Visible = True AndAlso .Enabled = True Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Else
                    ' The box already holds zero, for example "0", so another zero is refused. The
                    ' keystroke instead moves focus to the fourth octet, selected for overwriting.
                    e.Handled = True

                    With tbxAcceptToIP4
                        If .Visible = True AndAlso .Enabled = True Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                End If
            End If

            ' Backspace (character code 8) in an empty box steps back into the second octet with
            ' the caret at its end, so deleting continues across boxes.
            If Asc(e.KeyChar) = 8 AndAlso tbxAcceptToIP3.TextLength = 0 Then
                With tbxAcceptToIP2
                    If .Visible = True AndAlso .Enabled = True Then
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                        .Focus()
                    End If
                End With
                Exit Sub
            End If

            ' Keys that ended the handler above, refused or used for navigation, never reach the
            ' multi-row write below.
            Dim accessCount As Integer = lvwAcceptList.SelectedItems.Count

            ' TextChanged handles only a single selection, so with several entries selected this
            ' writes the address to each of them. KeyPress fires before the typed character
            ' reaches the box, so the address written is the text as this keystroke will
            ' leave it.
            If accessCount > 1 Then
                ' The first, second and fourth octets are read as they stand. The third is taken
                ' with the pending key applied and is not tidied the way TextChanged would tidy
                ' it.
                Dim toIP1 As String = tbxAcceptToIP1.Text.Trim
                Dim toIP2 As String = tbxAcceptToIP2.Text.Trim
                Dim toIP3 As String = TextAfterKey(tbxAcceptToIP3, e.KeyChar).Trim
                Dim toIP4 As String = tbxAcceptToIP4.Text.Trim

                Dim toIP As String = String.Intern(toIP1 & "." & toIP2 & "." & toIP3 & "." & toIP4)
                If String.Equals(toIP, "...") = True Then toIP = String.Empty

                Dim i As Integer

                For i = 0 To (accessCount - 1)
                    Dim index As Integer = lvwAcceptList.SelectedIndices(i)

                    ' Uses the same index guard as TextChanged, and each selected row receives the
                    ' identical address.
                    If index < accessPrefs.acceptList.Length Then
                        If String.Equals(accessPrefs.acceptList(index).toIP, toIP) = False Then accessPrefs.acceptList(index).toIP = toIP
                        If String.Equals(lvwAcceptList.Items(index).SubItems(1).Text, toIP) = False Then lvwAcceptList.Items(index).SubItems(1).Text = toIP
                    End If
                Next i
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies the third-octet tidying rules to the fourth octet: leading zeros dropped, values
    ''' clamped to 0..255, and other text without "*" or "#" replaced by "0".
    ''' </summary>
    Private Sub tbxAcceptToIP4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxAcceptToIP4.TextChanged
        Dim decryptOut As String
        Try
            If lvwAcceptList.SelectedItems.Count = 1 Then
                Dim toIP1 As String = tbxAcceptToIP1.Text.Trim
                Dim toIP2 As String = tbxAcceptToIP2.Text.Trim
                Dim toIP3 As String = tbxAcceptToIP3.Text.Trim
                Dim toIP4 As String = tbxAcceptToIP4.Text.Trim

                If IsNumeric(toIP4) = True Then
                    If CInt(toIP4) > 0 Then
                        Dim accToIP4 As Integer = CInt(toIP4)

                        ' For example, "256" is clamped to 255 and "010" is written back as "10".
                        If CStr(toIP4.Substring(0, 1)) = "0" OrElse accToIP4 < 0 OrElse accToIP4 > 255 Then
                            If accToIP4 < 0 Then accToIP4 = 0
                            If accToIP4 > 255 Then accToIP4 = 255
                            toIP4 = accToIP4.ToString

                            With tbxAcceptToIP4
                                .Text = toIP4
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        End If
                    Else
                        ' Zero written with extra digits, such as "00" or "000", becomes "0".
                        If toIP4.Trim.Length > 1 Then
                            Dim accToIP4 As Integer = CInt(toIP4)
                            toIP4 = accToIP4.ToString

                            With tbxAcceptToIP4
                                .Text = toIP4
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        End If
                    End If
                Else
                    ' Leading zeros in front of wildcards are dropped, so "0#" becomes "#" and
                    ' "00*" becomes "*".
                    If toIP4.IndexOf("*", 0) >= 0 OrElse toIP4.IndexOf("#", 0) >= 0 Then
                        Select Case toIP4.Length
                            Case 2
                                If String.Equals(toIP4.Substring(0, 1), "0") = True Then toIP4 = toIP4.Substring(1, 1)

                                With tbxAcceptToIP4
                                    .Text = toIP4
                                    .SelectionLength = 0
                                    .SelectionStart = .TextLength
                                End With
                            Case 3
                                If String.Equals(toIP4.Substring(0, 2), "00") = True Then
                                    toIP4 = toIP4.Substring(2, 1)
                                ElseIf String.Equals(toIP4.Substring(0, 1), "0") = True Then
                                    toIP4 = toIP4.Substring(1, 2)
                                End If

                                With tbxAcceptToIP4
                                    .Text = toIP4
                                    .SelectionLength = 0
                                    .SelectionStart = .TextLength
                                End With
                        End Select
                    ElseIf toIP4.Length > 0 Then
                        ' Non-numeric text without a wildcard becomes "0"; an empty box stays
                        ' empty.
                        toIP4 = "0"

                        With tbxAcceptToIP4
                            .Text = toIP4
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                End If

                ' The third octet's current text is always part of the stored string, so an edit
                ' in either box rewrites the whole address.
                Dim toIP As String = String.Intern(toIP1 & "." & toIP2 & "." & toIP3 & "." & toIP4)
                If String.Equals(toIP, "...") = True Then toIP = String.Empty

                Dim i As Integer = lvwAcceptList.SelectedIndices(0)

                If i < accessPrefs.acceptList.Length Then
                    If String.Equals(accessPrefs.acceptList(i).toIP, toIP) = False Then accessPrefs.acceptList(i).toIP = toIP
                    If String.Equals(lvwAcceptList.Items(i).SubItems(1).Text, toIP) = False Then lvwAcceptList.Items(i).SubItems(1).Text = toIP
                End If

                ' Unlike the third octet, a lone "0" does not advance here. Only three characters
                ' move focus to the host box, with its text selected.
                If tbxAcceptToIP4.TextLength = 3 Then
                    With tbxAcceptHost
                        If .Visible = True AndAlso .Enabled = True Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            ' As in the third-octet handler, the message is shown only while errMsgOn is set.
            If errMsgOn = True Then MessageBox.Show(Decrypt("oMxERHatQ=v]=@UZk]cb?OQ`cUz<<NUxAkbVTywUaHbV?wA=mKBAGygO;vYAVMzlBVPiZcYzka>ARELH;vmXc_\[]", String.Empty, String.Empty, decryptOut) & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same separator and arrow logic as the third octet, one step further along: forward
    ''' keys go to the host box and Left goes back to the third octet.
    ''' </summary>
    Private Sub tbxAcceptToIP4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxAcceptToIP4.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True

                    With tbxAcceptHost
                        If .Visible = True AndAlso .Enabled = True Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                Case Keys.Left
                    If tbxAcceptToIP4.SelectionStart = 0 Then
                        e.Handled = True

                        With tbxAcceptToIP3
                            If .Visible = True AndAlso .Enabled = True Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Case Keys.Right
                    If tbxAcceptToIP4.SelectionStart = tbxAcceptToIP4.TextLength Then
                        e.Handled = True

                        With tbxAcceptHost
                            If .Visible = True AndAlso .Enabled = True Then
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
    ''' Applies the same character filter as the third octet, with one difference for zero. A zero
    ''' typed over fully selected text is let through without moving focus, and a zero into a box
    ''' already at zero is refused without moving focus.
    ''' </summary>
    Private Sub tbxAcceptToIP4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxAcceptToIP4.KeyPress
        Try
            If tbxAcceptToIP4.TextLength > 0 AndAlso tbxAcceptToIP4.Text.IndexOf("*", 0) >= 0 Then
                If Char.IsDigit(e.KeyChar) = False AndAlso Char.IsControl(e.KeyChar) = False AndAlso String.Equals(CStr(e.KeyChar), "#") = False Then
                    e.Handled = True
                    Exit Sub
                End If
            Else
                If Char.IsDigit(e.KeyChar) = False AndAlso Char.IsControl(e.KeyChar) = False AndAlso String.Equals(CStr(e.KeyChar), "#") = False AndAlso String.Equals(CStr(e.KeyChar), "*") = False Then
                    e.Handled = True
                    Exit Sub
                End If
            End If

            If tbxAcceptToIP4.TextLength > 0 AndAlso IsNumeric(tbxAcceptToIP4.Text) = True AndAlso String.Equals(CStr(e.KeyChar), "0") = True Then
                If CInt(tbxAcceptToIP4.Text) > 0 Then
                    If tbxAcceptToIP4.SelectionLength < tbxAcceptToIP4.TextLength Then
                        If tbxAcceptToIP4.SelectionStart = 0 Then
                            e.Handled = True
                            Exit Sub
                        End If
                    End If
                Else
                    ' The box already holds zero, so a further zero is refused and focus stays
                    ' here.
                    e.Handled = True
                    Exit Sub
                End If
            End If

            ' Backspace in an empty fourth octet steps back to the end of the third octet.
            If Asc(e.KeyChar) = 8 AndAlso tbxAcceptToIP4.TextLength = 0 Then
                With tbxAcceptToIP3
                    If .Visible = True AndAlso .Enabled = True Then
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                        .Focus()
                    End If
                End With
                Exit Sub
            End If

            Dim accessCount As Integer = lvwAcceptList.SelectedItems.Count

            If accessCount > 1 Then
                Dim toIP1 As String = tbxAcceptToIP1.Text.Trim
                Dim toIP2 As String = tbxAcceptToIP2.Text.Trim
                Dim toIP3 As String = tbxAcceptToIP3.Text.Trim
                ' Only the fourth octet is taken with the pending key applied; the other three
                ' come straight from their boxes.
                Dim toIP4 As String = TextAfterKey(tbxAcceptToIP4, e.KeyChar).Trim

                Dim toIP As String = String.Intern(toIP1 & "." & toIP2 & "." & toIP3 & "." & toIP4)
                If String.Equals(toIP, "...") = True Then toIP = String.Empty

                Dim i As Integer

                For i = 0 To (accessCount - 1)
                    Dim index As Integer = lvwAcceptList.SelectedIndices(i)

                    ' Rows without a matching array element are left unchanged; every other
                    ' selected row gets the same address.
                    If index < accessPrefs.acceptList.Length Then
                        If String.Equals(accessPrefs.acceptList(index).toIP, toIP) = False Then accessPrefs.acceptList(index).toIP = toIP
                        If String.Equals(lvwAcceptList.Items(index).SubItems(1).Text, toIP) = False Then lvwAcceptList.Items(index).SubItems(1).Text = toIP
                    End If
                Next i
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores the host name without reshaping it and never rewrites the box text. Column 2 of the
    ''' row shows the host name.
    ''' </summary>
    Private Sub tbxAcceptHost_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxAcceptHost.TextChanged
        Dim decryptOut As String
        Try
            If lvwAcceptList.SelectedItems.Count = 1 Then
                ' Trimming keeps leading or trailing spaces out of the stored host name, though
                ' they stay visible in the box.
                Dim acceptHost As String = String.Intern(tbxAcceptHost.Text.Trim)
                Dim index As Integer = lvwAcceptList.SelectedIndices(0)

                If index < accessPrefs.acceptList.Length Then
                    If String.Equals(accessPrefs.acceptList(index).hostName, acceptHost) = False Then accessPrefs.acceptList(index).hostName = acceptHost
                    If String.Equals(lvwAcceptList.Items(index).SubItems(2).Text, acceptHost) = False Then lvwAcceptList.Items(index).SubItems(2).Text = acceptHost
                End If
            End If
        Catch ex As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt("[QN;XPqvKfbKGqu]zttaKonxuAqvJn=My`B_S`wnSi>=FF[zs[gZ@Kunw>gd<aJv;yK;^AKUgfVusTX@`FYcu]<[", String.Empty, String.Empty, decryptOut) & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enter and Tab move to the clear button when it is enabled. The arrow keys cross back to the
    ''' fourth octet or forward to that button, but only at the edges of the text.
    ''' </summary>
    Private Sub tbxAcceptHost_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxAcceptHost.KeyDown
        Try
            Select Case e.KeyCode
                ' Handled is set even when the clear button is disabled, so Enter or Tab then does
                ' nothing.
                Case Keys.Enter, Keys.Tab
                    e.Handled = True

                    If btnAcceptClear.Enabled = True Then btnAcceptClear.Focus()
                Case Keys.Left
                    If tbxAcceptHost.SelectionStart = 0 Then
                        e.Handled = True

                        With tbxAcceptToIP4
                            If .Visible = True AndAlso .Enabled = True Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                ' Right at the end of the text goes to the clear button; elsewhere the caret moves
                ' normally.
                Case Keys.Right
                    If tbxAcceptHost.SelectionStart = tbxAcceptHost.TextLength Then
                        e.Handled = True
                        If btnAcceptClear.Enabled = True Then btnAcceptClear.Focus()
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This runs for any non-empty selection, including a single one, so one selected entry gets
    ''' its host written both here and in TextChanged. Because KeyPress comes before insertion, the
    ''' value written here is the text as this key will leave it; for a single entry TextChanged
    ''' then writes the updated text.
    ''' </summary>
    Private Sub tbxAcceptHost_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxAcceptHost.KeyPress
        ' Exceptions are discarded here, so a failed write while typing shows no message, unlike
        ' the TextChanged path.
        Try
            Dim accessCount As Integer = lvwAcceptList.SelectedItems.Count

            If accessCount > 0 Then
                ' The text is trimmed and interned exactly as in TextChanged, so for a single row
                ' both handlers arrive at the same stored form.
                Dim acceptHost As String = String.Intern(TextAfterKey(tbxAcceptHost, e.KeyChar).Trim)
                Dim i As Integer

                For i = 0 To (accessCount - 1)
                    Dim index As Integer = lvwAcceptList.SelectedIndices(i)

                    ' Uses the same index guard, so a selected row beyond the end of
                    ' accessPrefs.acceptList is skipped.
                    If index < accessPrefs.acceptList.Length Then
                        If String.Equals(accessPrefs.acceptList(index).hostName, acceptHost) = False Then accessPrefs.acceptList(index).hostName = acceptHost
                        If String.Equals(lvwAcceptList.Items(index).SubItems(2).Text, acceptHost) = False Then lvwAcceptList.Items(index).SubItems(2).Text = acceptHost
                    End If
                Next i
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
