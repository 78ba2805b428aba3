' Handles typing in the first two of four text boxes that hold the "to" address of an accept-list
' entry, keeping each part a number from 0 to 255 or a pattern using "*" and "#". KeyDown moves
' focus between neighbouring boxes for arrow, separator and Enter keys. KeyPress filters
' characters, refuses leading zeros and, when several list rows are selected, writes the address
' with the pending key to every selected row. TextChanged acts only when exactly one row is
' selected: it normalizes the edited part, joins the four boxes into a dotted string and stores it
' both in accessPrefs.acceptList and in column 1 of the matching list row. Left and Backspace from
' the first box go back to tbxAcceptFrIP4.
#Region "    Imports"

Imports System
Imports System.Drawing
Imports System.Windows.Forms

#End Region

Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

#Region "    Constructors"

#End Region

#Region "    Methods"


    ''' <summary>
    ''' Normalizes the first address part after each edit, then rebuilds the whole address from all
    ''' four boxes and saves it for the single selected row. It may auto-advance focus to the second
    ''' box.
    ''' </summary>
    Private Sub tbxAcceptToIP1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles tbxAcceptToIP1.TextChanged
        Dim decOut As String
        Dim encMsg, errMsg As String
        Try
            ' With no row or several rows selected, nothing is written here; for several rows the
            ' write is done in KeyPress instead.
            If (lvwAcceptList.SelectedItems.Count = 1) Then
                ' WARNING - this routine REQUIRES that the enabling, disabling and
                ' validation of the acceptFrom fields occur on SelectedIndexChanged

                Dim ip1, ip2, ip3, ip4 As String
                Dim sIP As String
                Dim idx As Integer
                Dim iVal As Integer

                ip1 = tbxAcceptToIP1.Text.Trim()
                ip2 = tbxAcceptToIP2.Text.Trim()
                ip3 = tbxAcceptToIP3.Text.Trim()
                ip4 = tbxAcceptToIP4.Text.Trim()

                ' Validate the ip address bytes
                If IsNumeric(ip1) Then
                    ' A positive value is rewritten only if it has a leading zero or is above 255.
                    ' For example, "012" becomes "12" and "300" is clamped to "255".
                    If (CInt(ip1) > 0) Then
                        iVal = CInt(ip1)
                        If (ip1.Substring(0, 1) = "0" OrElse iVal < 0 OrElse iVal > 255) Then
                            If (iVal < 0) Then
                                iVal = 0
                            End If
                            If (iVal > 255) Then
                                iVal = 255
                            End If
                            ' Assigning Text raises TextChanged again. The nested run finds
                            ' already normalized text and makes no further rewrite, and this run
                            ' then continues with the same ip1.
                            ip1 = iVal.ToString()
                            With tbxAcceptToIP1
                                .Text = ip1
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        End If
                    ElseIf (ip1.Trim().Length > 1) Then
                        ' A numeric value of zero with more than one character, such as "00",
                        ' collapses to "0".
                        iVal = CInt(ip1)
                        ip1 = iVal.ToString()
                        With tbxAcceptToIP1
                            .Text = ip1
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                Else
                    ' A pattern part loses its leading zeros. For example, "0*" becomes "*", "00#"
                    ' becomes "#", and "0*5" becomes "*5"; one-character patterns are left alone.
                    If (ip1.IndexOf("*", 0) >= 0 OrElse ip1.IndexOf("#", 0) >= 0) Then
                        Select Case ip1.Length
                            Case 2
                                If String.Equals(ip1.Substring(0, 1), "0") Then
                                    ip1 = ip1.Substring(1, 1)
                                End If
                                With tbxAcceptToIP1
                                    .Text = ip1
                                    .SelectionLength = 0
                                    .SelectionStart = .TextLength
                                End With
                            Case 3
                                If String.Equals(ip1.Substring(0, 2), "00") Then
                                    ip1 = ip1.Substring(2, 1)
                                ElseIf String.Equals(ip1.Substring(0, 1), "0") Then
                                    ip1 = ip1.Substring(1, 2)
                                End If
                                With tbxAcceptToIP1
                                    .Text = ip1
                                    .SelectionLength = 0
                                    .SelectionStart = .TextLength
                                End With
                        End Select
                    ElseIf (ip1.Length > 0) Then
                        ' Any other non-empty text that is neither numeric nor a pattern, such as
                        ' pasted letters, is replaced by "0".
                        ip1 = "0"
                        With tbxAcceptToIP1
                            .Text = ip1
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                End If

                ' For example, "10" with the other boxes empty gives "10...". When all four boxes
                ' are empty the result is "..." and is stored as an empty string, so a row with no
                ' address holds nothing.
                sIP = ip1 + "." + ip2 + "." + ip3 + "." + ip4
                If String.Equals(sIP, "...") Then
                    sIP = String.Empty
                End If

                ' The guard above ensures exactly one row is selected, so index 0 is that row.
                idx = lvwAcceptList.SelectedIndices(0)

                ' A valid ListView index may not correspond to a valid accessList index
                ' Occurs when a listviewitem is selected then removed from the list
                ' In this case, the lists are not updated
                If (idx < accessPrefs.acceptList.Length) Then
                    ' Test for a difference in pref.acceptList.
                    If (Not String.Equals(accessPrefs.acceptList(idx).toIP, sIP)) Then
                        ' The prefs entry and the visible row are kept in step, and each is
                        ' written only when its value differs.
                        accessPrefs.acceptList(idx).toIP = sIP
                    End If

                    ' Test for a difference in the listview item.
                    If (Not String.Equals(lvwAcceptList.Items(idx).SubItems(1).Text, sIP)) Then
                        lvwAcceptList.Items(idx).SubItems(1).Text = sIP
                    End If
                End If

                ' Three characters fill the part, such as "192", so focus jumps to the second box
                ' with its text selected and the next key replaces it. Unlike the second box, this
                ' one does not advance on a lone "0".
                If (tbxAcceptToIP1.TextLength = 3) Then
                    With tbxAcceptToIP2
                        If (.Visible AndAlso .Enabled) Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            ' A message is shown only when errMsgOn is set. It is a prefix text obtained through
            ' modRegOps.Decrypt, followed by the exception's message.
            If (errMsgOn) Then
                encMsg = "sMensb_fgrnXCFr>ryVGRgYjZJ[OxgCpqVIxHXWqENGx<HwIlImFRqzuipq>ACEcCsL]DGvDuwAse>RT@Wtbmce[]"
                errMsg = modRegOps.Decrypt(encMsg, String.Empty, String.Empty, decOut)
                MessageBox.Show(errMsg + ex.Message)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Keyboard navigation for the first box. Exceptions are ignored so a key never raises an error
    ''' dialog.
    ''' </summary>
    Private Sub tbxAcceptToIP1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
            Handles tbxAcceptToIP1.KeyDown
        Try
            ' don't allow spaces, dots or separators to be inputed
            ' In this case, advance to the box on the right
            Select Case e.KeyCode
                ' A separator or confirm key is consumed and moves to the second box with its
                ' contents selected, the way a dot would when typing an address.
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True
                    With tbxAcceptToIP2
                        If (.Visible AndAlso .Enabled) Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With

                ' Left at the very start leaves the box for tbxAcceptFrIP4, putting the caret at
                ' its end so editing continues from there.
                Case Keys.Left
                    If (tbxAcceptToIP1.SelectionStart = 0) Then
                        e.Handled = True
                        With tbxAcceptFrIP4
                            If (.Visible AndAlso .Enabled) Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If

                ' Right at the very end enters the second box with the caret at its start.
                Case Keys.Right
                    If (tbxAcceptToIP1.SelectionStart = tbxAcceptToIP1.TextLength) Then
                        e.Handled = True
                        With tbxAcceptToIP2
                            If (.Visible AndAlso .Enabled) Then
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
    ''' Filters each typed character of the first box before it reaches the text, and applies the
    ''' address to every selected row when several are selected.
    ''' </summary>
    Private Sub tbxAcceptToIP1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles tbxAcceptToIP1.KeyPress
        Try
            ' Once the text holds a "*", only digits, control keys and "#" pass, so a part carries
            ' at most one "*".
            If (tbxAcceptToIP1.TextLength > 0 AndAlso tbxAcceptToIP1.Text.IndexOf("*", 0) >= 0) Then
                If (Not Char.IsDigit(e.KeyChar) AndAlso _
                    Not Char.IsControl(e.KeyChar) AndAlso _
                    Not String.Equals(e.KeyChar, "#")) Then
                    e.Handled = True
                    Exit Sub
                End If
            Else
                ' Without a "*", digits, control keys, "#" and "*" pass. Letters, dots, spaces and
                ' signs are refused here.
                If (Not Char.IsDigit(e.KeyChar) AndAlso _
                    Not Char.IsControl(e.KeyChar) AndAlso _
                    Not String.Equals(e.KeyChar, "#") AndAlso _
                    Not String.Equals(e.KeyChar, "*")) Then
                    e.Handled = True
                    Exit Sub
                End If
            End If

            ' Don't allow 0 as leading digit if char by 0 will result in a 
            ' value > 255 even for the first character
            ' Eg. 320=3+"2"+"0"
            If (tbxAcceptToIP1.TextLength > 0 AndAlso IsNumeric(tbxAcceptToIP1.Text) AndAlso String.Equals(e.KeyChar, "0")) Then
                ' Text holding a "*" or "#" does not reach here; e.Handled stays False, so the
                ' 0 is typed.
                If (CInt(tbxAcceptToIP1.Text) > 0) Then
                    ' Handle the "1 -> 10" case - Do not allow this key press!
                    If (tbxAcceptToIP1.SelectionLength < tbxAcceptToIP1.TextLength) Then
                        ' With the caret at position 0 and some text not selected, the 0 would
                        ' become a leading zero, as in "12" turning into "012", so it is refused.
                        If (tbxAcceptToIP1.SelectionStart = 0) Then
                            e.Handled = True
                            Exit Sub
                        End If
                    Else
                        ' With the whole text selected, the 0 is not refused, and focus moves to
                        ' the second box.
                        With tbxAcceptToIP2
                            If (.Visible AndAlso .Enabled) Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()
                            End If
                        End With

                    End If

                Else
                    ' The current value is 0 (for example "0" or "00"), so another 0 cannot form a
                    ' valid part. The key is dropped and input moves on.
                    e.Handled = True

                    ' This is an invalid input. Instead, move the focus to
                    ' the next text box.
                    With tbxAcceptToIP2
                        If (.Visible AndAlso .Enabled) Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                End If
            End If

            ' Asc of the backspace character equals Keys.Back (8), so this tests for Backspace.
            If (Asc(e.KeyChar) = Keys.Back AndAlso tbxAcceptToIP1.TextLength = 0) Then
                ' The >backspace< key has just been pressed
                ' and the current field is empty.
                ' So move the input focus to the prev field
                With tbxAcceptFrIP4
                    If (.Visible AndAlso .Enabled) Then
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                        .Focus()
                    End If
                End With
                Exit Sub
            End If

            ' Check for Multiple Selected Items
            Dim selCnt As Integer = lvwAcceptList.SelectedItems.Count
            ' This is the only place that writes an address to several selected entries;
            ' TextChanged acts only with exactly one selected. KeyPress runs before the key
            ' reaches the text, so sIP is built with this key applied to the first part.
            If (selCnt > 1) Then
                Dim ip1, ip2, ip3, ip4 As String
                Dim sIP As String
                Dim idx, i As Integer

                ' The first part comes from TextAfterKey so that it includes the key being
                ' pressed. The other three parts are taken as they stand.
                ip1 = TextAfterKey(tbxAcceptToIP1, e.KeyChar).Trim()
                ip2 = tbxAcceptToIP2.Text.Trim()
                ip3 = tbxAcceptToIP3.Text.Trim()
                ip4 = tbxAcceptToIP4.Text.Trim()
                sIP = ip1 + "." + ip2 + "." + ip3 + "." + ip4
                If String.Equals(sIP, "...") Then
                    sIP = String.Empty
                End If

                ' Every selected row receives the same address string. Each is compared first so
                ' unchanged rows are not rewritten.
                For i = 0 To selCnt - 1
                    idx = lvwAcceptList.SelectedIndices(i)

                    ' A valid ListView index may not correspond to a valid accessList index
                    ' Occurs when a listviewitem is selected then removed from the list
                    ' In this case, the item is skipped
                    If (idx < accessPrefs.acceptList.Length) Then
                        If (Not String.Equals(accessPrefs.acceptList(idx).toIP, sIP)) Then
                            accessPrefs.acceptList(idx).toIP = sIP
                        End If

                        If (Not String.Equals(lvwAcceptList.Items(idx).SubItems(1).Text, sIP)) Then
                            lvwAcceptList.Items(idx).SubItems(1).Text = sIP

                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Same flow as the first box's TextChanged, but it normalizes the second part. It advances to
    ''' the third box either when three characters are typed or when the part is "0".
    ''' </summary>
    Private Sub tbxAcceptToIP2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles tbxAcceptToIP2.TextChanged
        Dim decOut As String
        Dim encMsg, errMsg As String
        Try
            If (lvwAcceptList.SelectedItems.Count = 1) Then
                ' WARNING - this routine REQUIRES that the enabling, disabling and
                ' validation of the acceptFrom fields occur on SelectedIndexChanged

                Dim ip1, ip2, ip3, ip4 As String
                Dim sIP As String
                Dim idx As Integer
                Dim iVal As Integer

                ip1 = tbxAcceptToIP1.Text.Trim()
                ip2 = tbxAcceptToIP2.Text.Trim()
                ip3 = tbxAcceptToIP3.Text.Trim()
                ip4 = tbxAcceptToIP4.Text.Trim()

                ' Validate the ip address bytes
                If IsNumeric(ip2) Then
                    ' Same rules as the first part: "012" becomes "12", "300" becomes "255", and
                    ' "00" becomes "0".
                    If (CInt(ip2) > 0) Then
                        iVal = CInt(ip2)
                        If (ip2.Substring(0, 1) = "0" OrElse iVal < 0 OrElse iVal > 255) Then
                            If (iVal < 0) Then
                                iVal = 0
                            End If
                            If (iVal > 255) Then
                                iVal = 255
                            End If
                            ip2 = iVal.ToString()
                            With tbxAcceptToIP2
                                .Text = ip2
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        End If
                    ElseIf (ip2.Trim().Length > 1) Then
                        iVal = CInt(ip2)
                        ip2 = iVal.ToString()
                        With tbxAcceptToIP2
                            .Text = ip2
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                Else
                    ' Pattern parts lose leading zeros, as in "0#" becoming "#". Other non-numeric
                    ' text becomes "0".
                    If (ip2.IndexOf("*", 0) >= 0 OrElse ip2.IndexOf("#", 0) >= 0) Then
                        Select Case ip2.Length
                            Case 2
                                If String.Equals(ip2.Substring(0, 1), "0") Then
                                    ip2 = ip2.Substring(1, 1)
                                End If
                                With tbxAcceptToIP2
                                    .Text = ip2
                                    .SelectionLength = 0
                                    .SelectionStart = .TextLength
                                End With
                            Case 3
                                If String.Equals(ip2.Substring(0, 2), "00") Then
                                    ip2 = ip2.Substring(2, 1)
                                ElseIf String.Equals(ip2.Substring(0, 1), "0") Then
                                    ip2 = ip2.Substring(1, 2)
                                End If
                                With tbxAcceptToIP2
                                    .Text = ip2
                                    .SelectionLength = 0
                                    .SelectionStart = .TextLength
                                End With
                        End Select
                    ElseIf (ip2.Length > 0) Then
                        ip2 = "0"
                        With tbxAcceptToIP2
                            .Text = ip2
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                End If

                ' Rebuilt from all four boxes, so an edit to this part updates the whole stored
                ' address.
                sIP = ip1 + "." + ip2 + "." + ip3 + "." + ip4
                If String.Equals(sIP, "...") Then
                    sIP = String.Empty
                End If

                idx = lvwAcceptList.SelectedIndices(0)

                ' A valid ListView index may not correspond to a valid accessList index
                ' Occurs when a listviewitem is selected then removed from the list
                ' In this case, the lists are not updated
                If (idx < accessPrefs.acceptList.Length) Then
                    ' Test for a difference in pref.acceptList.
                    If (Not String.Equals(accessPrefs.acceptList(idx).toIP, sIP)) Then
                        ' Kept in step with the visible row below.
                        accessPrefs.acceptList(idx).toIP = sIP
                    End If

                    ' Test for a difference in the listview item.
                    If (Not String.Equals(lvwAcceptList.Items(idx).SubItems(1).Text, sIP)) Then
                        lvwAcceptList.Items(idx).SubItems(1).Text = sIP
                    End If
                End If

                ' A lone "0" is complete because KeyPress refuses further zeros after it. Typing
                ' "0" therefore moves focus straight to the third box, and "255" advances on
                ' length.
                If (tbxAcceptToIP2.TextLength = 3 OrElse String.Equals(tbxAcceptToIP2.Text.Trim(), "0")) Then
                    With tbxAcceptToIP3
                        If (.Visible AndAlso .Enabled) Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            ' Same error display as the first box, with its own prefix text.
            If (errMsgOn) Then
                encMsg = "GhrP\Q;b;OiVaZ;TBlfOv?sMRh_=rzgCkRHKtRUxh]KlQoJLB[oXygxXL@PVF?RbuDm_o;kJMx;L_w^Ic\vCpoz[]"
                errMsg = modRegOps.Decrypt(encMsg, String.Empty, String.Empty, decOut)
                MessageBox.Show(errMsg + ex.Message)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Keyboard navigation for the second box: separators, Enter and Right at the end go to the
    ''' third box, and Left at the start goes to the first box.
    ''' </summary>
    Private Sub tbxAcceptToIP2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
            Handles tbxAcceptToIP2.KeyDown
        Try
            ' don't allow spaces, dots or separators to be inputed
            ' In this case, advance to the box on the right
            Select Case e.KeyCode
                ' The key is consumed and the third box's contents are selected so typing replaces
                ' them.
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True
                    With tbxAcceptToIP3
                        If (.Visible AndAlso .Enabled) Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With

                ' Left at position 0 returns to the first box with the caret at its end.
                Case Keys.Left
                    If (tbxAcceptToIP2.SelectionStart = 0) Then
                        e.Handled = True
                        With tbxAcceptToIP1
                            If (.Visible AndAlso .Enabled) Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If

                ' Right at the end enters the third box at its start.
                Case Keys.Right
                    If (tbxAcceptToIP2.SelectionStart = tbxAcceptToIP2.TextLength) Then
                        e.Handled = True
                        With tbxAcceptToIP3
                            If (.Visible AndAlso .Enabled) Then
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
    ''' Character filter for the second box, following the same rules as the first. Backspace on an
    ''' empty box returns to the first box.
    ''' </summary>
    Private Sub tbxAcceptToIP2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles tbxAcceptToIP2.KeyPress
        Try
            ' At most one "*" per part, because a second one is refused once the text holds one.
            If (tbxAcceptToIP2.TextLength > 0 AndAlso tbxAcceptToIP2.Text.IndexOf("*", 0) >= 0) Then
                If (Not Char.IsDigit(e.KeyChar) AndAlso _
                    Not Char.IsControl(e.KeyChar) AndAlso _
                    Not String.Equals(e.KeyChar, "#")) Then
                    e.Handled = True
                    Exit Sub
                End If
            Else
                If (Not Char.IsDigit(e.KeyChar) AndAlso _
                    Not Char.IsControl(e.KeyChar) AndAlso _
                    Not String.Equals(e.KeyChar, "#") AndAlso _
                    Not String.Equals(e.KeyChar, "*")) Then
                    e.Handled = True
                    Exit Sub
                End If
            End If

            ' Don't allow 0 as leading digit if char by 0 will result in a 
            ' value > 255 even for the first character
            ' Eg. 320=3+"2"+"0"
            If (tbxAcceptToIP2.TextLength > 0 AndAlso IsNumeric(tbxAcceptToIP2.Text) AndAlso String.Equals(e.KeyChar, "0")) Then
                ' For example, "25" with the caret at the end accepts the 0 and gives "250". A
                ' result above 255, such as "300", is clamped later by TextChanged when one row is
                ' selected.
                If (CInt(tbxAcceptToIP2.Text) > 0) Then
                    ' Handle the "1 -> 10" case - Do not allow this key press!
                    If (tbxAcceptToIP2.SelectionLength < tbxAcceptToIP2.TextLength) Then
                        ' A caret at the start would make the 0 a leading digit, as in "5" turning
                        ' into "05", so it is refused.
                        If (tbxAcceptToIP2.SelectionStart = 0) Then
                            e.Handled = True
                            Exit Sub
                        End If
                    Else
                        ' With the whole text selected, the 0 is not refused, and focus moves to
                        ' the third box.
                        With tbxAcceptToIP3
                            If (.Visible AndAlso .Enabled) Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()
                            End If
                        End With

                    End If

                Else
                    ' The value is 0, so a further 0 is dropped and focus goes to the third box.
                    e.Handled = True

                    ' This is an invalid input. Instead, move the focus to
                    ' the next text box.
                    With tbxAcceptToIP3
                        If (.Visible AndAlso .Enabled) Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                End If
            End If

            ' Backspace in an empty second box moves back to the end of the first box.
            If (Asc(e.KeyChar) = Keys.Back AndAlso tbxAcceptToIP2.TextLength = 0) Then
                ' The >backspace< key has just been pressed
                ' and the current field is empty.
                ' So move the input focus to the prev field
                With tbxAcceptToIP1
                    If (.Visible AndAlso .Enabled) Then
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                        .Focus()
                    End If
                End With
                Exit Sub
            End If

            ' Check for Multiple Selected Items
            Dim selCnt As Integer = lvwAcceptList.SelectedItems.Count
            ' This is the only place that writes an address to several selected entries. sIP holds
            ' the field values with this key applied.
            If (selCnt > 1) Then
                Dim ip1, ip2, ip3, ip4 As String
                Dim sIP As String
                Dim idx, i As Integer

                ip1 = tbxAcceptToIP1.Text.Trim()
                ' Only the second part uses the text with the pending key applied; the other parts
                ' are read from their boxes.
                ip2 = TextAfterKey(tbxAcceptToIP2, e.KeyChar).Trim()
                ip3 = tbxAcceptToIP3.Text.Trim()
                ip4 = tbxAcceptToIP4.Text.Trim()
                sIP = ip1 + "." + ip2 + "." + ip3 + "." + ip4
                If String.Equals(sIP, "...") Then
                    sIP = String.Empty
                End If

                ' Each selected row inside acceptList's bounds is updated in both the prefs and
                ' the list; rows past its end are skipped.
                For i = 0 To selCnt - 1
                    idx = lvwAcceptList.SelectedIndices(i)

                    ' A valid ListView index may not correspond to a valid accessList index
                    ' Occurs when a listviewitem is selected then removed from the list
                    ' In this case, the item is skipped
                    If (idx < accessPrefs.acceptList.Length) Then
                        If (Not String.Equals(accessPrefs.acceptList(idx).toIP, sIP)) Then
                            accessPrefs.acceptList(idx).toIP = sIP
                        End If

                        If (Not String.Equals(lvwAcceptList.Items(idx).SubItems(1).Text, sIP)) Then
                            lvwAcceptList.Items(idx).SubItems(1).Text = sIP

                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub



#End Region
End Class
