' Keeps the third and fourth octets of a refuse-list entry's "from" address in step with the text
' boxes the user types into. The TextChanged handlers tidy the typed octet, rebuild the dotted
' address from all four boxes, and write it to accessPrefs.refuseList and to the first sub-item of
' the matching list view row, but only when exactly one row is selected. The KeyPress handlers
' filter keystrokes and, when two or more rows are selected, write the address to every selected
' row. The KeyDown handlers move focus between the octet boxes, and octet 4 hands on to
' tbxRefuseToIP1.
Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

#Region " Private Code - Event Handlers - Text Box "

#Region " Refuse List - From IP Address "

#Region " Octet 3 "

    ''' <summary>
    ''' Does nothing unless exactly one row is selected, because KeyPress handles multi-selection.
    ''' Setting tbxRefuseFrIP3.Text inside this handler raises TextChanged again. By then the text
    ''' needs no more tidying, so the second pass only stores the address.
    ''' </summary>
    Private Sub tbxRefuseFrIP3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRefuseFrIP3.TextChanged

        Dim strDecryptError As String
        Dim intSelIndex As Integer, intOctet As Integer
        Dim strIPAddress As String, strIPOctet1 As String, strIPOctet2 As String, strIPOctet3 As String, strIPOctet4 As String
        Dim strEncrypted As String, strMessage As String

        Try

            If lvwRefuseList.SelectedItems.Count = 1 Then

                strIPOctet1 = tbxRefuseFrIP1.Text.Trim
                strIPOctet2 = tbxRefuseFrIP2.Text.Trim
                strIPOctet3 = tbxRefuseFrIP3.Text.Trim
                strIPOctet4 = tbxRefuseFrIP4.Text.Trim

                ' Text that holds a "*" or "#" wildcard fails IsNumeric and goes to the Else
                ' branch.
                If IsNumeric(strIPOctet3) Then
                    Dim intValue As Integer
                    ' Zero values fall through to the ElseIf, which only collapses strings of
                    ' zeros.
                    If CInt(strIPOctet3) > 0 Then
                        intOctet = CInt(strIPOctet3)
                        ' Rewrites the box when the text has a leading zero or is above 255: "007"
                        ' becomes "7" and "300" becomes "255". The caret is then placed at the end
                        ' so further typing appends.
                        If strIPOctet3.Substring(0, 1) = "0" OrElse intOctet < 0 OrElse intOctet > 255 Then
                            If intOctet < 0 Then
                                intOctet = 0
                            End If
                            If intOctet > 255 Then
                                intOctet = 255
                            End If
                            strIPOctet3 = intOctet.ToString
                            tbxRefuseFrIP3.Text = strIPOctet3
                            tbxRefuseFrIP3.SelectionLength = 0
                            tbxRefuseFrIP3.SelectionStart = tbxRefuseFrIP3.TextLength
                        End If
                    ElseIf strIPOctet3.Trim.Length > 1 Then
                        ' Strip leading zeros (e.g., "00" becomes "0").
                        intValue = CInt(strIPOctet3)
                        strIPOctet3 = intValue.ToString
                        tbxRefuseFrIP3.Text = strIPOctet3
                        tbxRefuseFrIP3.SelectionLength = 0
                        tbxRefuseFrIP3.SelectionStart = tbxRefuseFrIP3.TextLength
                    End If
                Else
                    ' For wildcard text only leading zeros are dropped. For example, "0*" becomes
                    ' "*", "00#" becomes "#", and "0*1" becomes "*1". Lengths of 1 or more than 3
                    ' are left as typed.
                    If strIPOctet3.IndexOf("*", 0) >= 0 OrElse strIPOctet3.IndexOf("#", 0) >= 0 Then
                        Select Case strIPOctet3.Length
                            Case 2
                                If String.Equals(strIPOctet3.Substring(0, 1), "0") Then
                                    strIPOctet3 = strIPOctet3.Substring(1, 1)
                                End If
                                tbxRefuseFrIP3.Text = strIPOctet3
                                tbxRefuseFrIP3.SelectionLength = 0
                                tbxRefuseFrIP3.SelectionStart = tbxRefuseFrIP3.TextLength
                            Case 3
                                If String.Equals(strIPOctet3.Substring(0, 2), "00") Then
                                    strIPOctet3 = strIPOctet3.Substring(2, 1)
                                ElseIf String.Equals(strIPOctet3.Substring(0, 1), "0") Then
                                    strIPOctet3 = strIPOctet3.Substring(1, 2)
                                End If
                                tbxRefuseFrIP3.Text = strIPOctet3
                                tbxRefuseFrIP3.SelectionLength = 0
                                tbxRefuseFrIP3.SelectionStart = tbxRefuseFrIP3.TextLength
                        End Select
                    ElseIf strIPOctet3.Length > 0 Then
                        strIPOctet3 = "0"
                        tbxRefuseFrIP3.Text = strIPOctet3
                        tbxRefuseFrIP3.SelectionLength = 0
                        tbxRefuseFrIP3.SelectionStart = tbxRefuseFrIP3.TextLength
                    End If
                End If

                ' Joins the trimmed octets, so "10", "0", "*" and "5" give "10.0.*.5".
                strIPAddress = String.Intern(strIPOctet1 & "." & strIPOctet2 & "." & strIPOctet3 & "." & strIPOctet4)
                ' With all four boxes blank the joined text is three dots, and it is stored as an
                ' empty string instead.
                If String.Equals(strIPAddress, "...") Then
                    strIPAddress = String.Empty
                End If

                ' The list view row index also indexes refuseList, so the rows and the array
                ' entries must stay in the same order.
                intSelIndex = lvwRefuseList.SelectedIndices.Item(CInt(0))

                ' A selected row past the end of refuseList is left untouched instead of raising
                ' an out-of-range error.
                If intSelIndex < accessPrefs.refuseList.Length Then
                    ' Each copy is written only when it differs, so an unchanged address causes no
                    ' assignment.
                    If String.Equals(accessPrefs.refuseList(intSelIndex).frIP, strIPAddress) = False Then
                        accessPrefs.refuseList(intSelIndex).frIP = strIPAddress
                    End If

                    If String.Equals(lvwRefuseList.Items.Item(intSelIndex).SubItems.Item(CInt(0)).Text, strIPAddress) = False Then
                        lvwRefuseList.Items.Item(intSelIndex).SubItems.Item(CInt(0)).Text = strIPAddress
                    End If
                End If

                ' Auto-advances once three characters are typed, or when the box reads "0", since
                ' no octet value continues after a lone zero. All of octet 4's text is selected so
                ' the next key replaces it.
                If tbxRefuseFrIP3.TextLength = 3 OrElse String.Equals(tbxRefuseFrIP3.Text.Trim, "0") Then
                    If tbxRefuseFrIP4.Visible = True AndAlso tbxRefuseFrIP4.Enabled = True Then
                        tbxRefuseFrIP4.SelectionStart = 0
                        tbxRefuseFrIP4.SelectionLength = tbxRefuseFrIP4.TextLength
                        tbxRefuseFrIP4.Focus()
                    End If
                End If

            End If

        Catch ex As Exception
            ' Errors are shown only while errMsgOn is set. The message is the result of Decrypt on
            ' the stored string, followed by the exception text.
            If errMsgOn Then
                strEncrypted = "KgOkEMKOt;F`kPQibWrY\fw;rf<;biHV^y`bJnjjTDDi<LBK[RfRseSmg\=jU\qaCdmJ=QthoD=Lv]PHxmfc\sI[]"
                strMessage = Decrypt(strEncrypted, String.Empty, String.Empty, strDecryptError)
                MessageBox.Show(strMessage & ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Enter, Tab, Space, key code 190 and the keypad decimal key all jump to octet 4 with its text
    ''' selected. Left and Right leave the box only when the caret is at its edge; otherwise they
    ''' move the caret as usual. Any exception is ignored.
    ''' </summary>
    Private Sub tbxRefuseFrIP3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxRefuseFrIP3.KeyDown

        Try

            Select Case e.KeyCode

                Case Keys.Enter, Keys.Tab, Keys.Space, 190, Keys.Decimal
                    e.Handled = True
                    If tbxRefuseFrIP4.Visible = True AndAlso tbxRefuseFrIP4.Enabled = True Then
                        tbxRefuseFrIP4.SelectionStart = 0
                        tbxRefuseFrIP4.SelectionLength = tbxRefuseFrIP4.TextLength
                        tbxRefuseFrIP4.Focus()
                    End If

                Case Keys.Left
                    ' Left moves to octet 2, with the caret at its end, only when the caret is at
                    ' position 0.
                    If tbxRefuseFrIP3.SelectionStart = 0 Then
                        e.Handled = True
                        If tbxRefuseFrIP2.Visible = True AndAlso tbxRefuseFrIP2.Enabled = True Then
                            tbxRefuseFrIP2.SelectionLength = 0
                            tbxRefuseFrIP2.SelectionStart = tbxRefuseFrIP2.TextLength
                            tbxRefuseFrIP2.Focus()
                        End If
                    End If

                Case Keys.Right
                    ' Right moves to octet 4, with the caret at its start, only when the caret is
                    ' already at the end of this box.
                    If tbxRefuseFrIP3.SelectionStart = tbxRefuseFrIP3.TextLength Then
                        e.Handled = True
                        If tbxRefuseFrIP4.Visible = True AndAlso tbxRefuseFrIP4.Enabled = True Then
                            tbxRefuseFrIP4.SelectionLength = 0
                            tbxRefuseFrIP4.SelectionStart = 0
                            tbxRefuseFrIP4.Focus()
                        End If
                    End If

            End Select

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs before the character reaches the box. It rejects unwanted keys, applies the zero and
    ''' backspace rules, and updates the address only when two or more rows are selected.
    ''' </summary>
    Private Sub tbxRefuseFrIP3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRefuseFrIP3.KeyPress

        Dim intSelIndex As Integer, intSelCount As Integer
        Dim strIPAddress As String, strIPOctet1 As String, strIPOctet2 As String, strIPOctet3 As String, strIPOctet4 As String

        Try

            ' Once the box holds a "*", a second "*" is rejected, but digits, control keys and "#"
            ' still pass. Without a "*", the "*" key is accepted as well.
            If tbxRefuseFrIP3.TextLength > 0 AndAlso tbxRefuseFrIP3.Text.IndexOf("*", 0) >= 0 Then
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso Not (CStr(e.KeyChar) = "#") Then
                    e.Handled = True  ' Ignore this keystroke.
                    Exit Sub
                End If
            Else
                ' ("0" to "255") OR ("#") OR ("*")
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso Not (CStr(e.KeyChar) = "#") AndAlso Not (CStr(e.KeyChar) = "*") Then
                    e.Handled = True  ' Ignore this keystroke.
                    Exit Sub
                End If
            End If

            Dim intIter As Integer

            ' When the box holds "*" or "#", these zero rules are skipped and the zero goes
            ' through as typed.
            If tbxRefuseFrIP3.TextLength > 0 AndAlso (CStr(e.KeyChar) = "0") AndAlso IsNumeric(tbxRefuseFrIP3.Text) Then
                ' For a numeric value above zero, a typed zero is rejected only at position 0
                ' while some text stays unselected, because it would make a leading zero such as
                ' "05". When the whole text is selected, focus moves to octet 4 instead.
                If CInt(tbxRefuseFrIP3.Text) > 0 Then
                    ' Non-leading zero.
                    If tbxRefuseFrIP3.SelectionLength < tbxRefuseFrIP3.TextLength Then
                        If tbxRefuseFrIP3.SelectionStart = 0 Then
                            e.Handled = True
                            Exit Sub
                        End If
                    Else
                        If tbxRefuseFrIP4.Visible = True AndAlso tbxRefuseFrIP4.Enabled = True Then
                            tbxRefuseFrIP4.SelectionStart = 0
                            tbxRefuseFrIP4.SelectionLength = tbxRefuseFrIP4.TextLength
                            tbxRefuseFrIP4.Focus()
                        End If
                    End If
                Else
                    ' Invalid non-leading zero (e.g., "00", "000").
                    e.Handled = True
                    If tbxRefuseFrIP4.Visible = True AndAlso tbxRefuseFrIP4.Enabled = True Then
                        tbxRefuseFrIP4.SelectionStart = 0
                        tbxRefuseFrIP4.SelectionLength = tbxRefuseFrIP4.TextLength
                        tbxRefuseFrIP4.Focus()
                    End If
                    Exit Sub
                End If
            End If

            ' Handle backspace.
            If Asc(e.KeyChar) = Keys.Back Then  ' Handle backspace.
                ' Backspace in an empty box moves to the end of octet 2; in a non-empty box it is
                ' left to delete normally.
                If tbxRefuseFrIP3.TextLength = 0 Then
                    If tbxRefuseFrIP2.Visible = True AndAlso tbxRefuseFrIP2.Enabled = True Then
                        tbxRefuseFrIP2.SelectionLength = 0
                        tbxRefuseFrIP2.SelectionStart = tbxRefuseFrIP2.TextLength
                        tbxRefuseFrIP2.Focus()
                    End If
                    Exit Sub
                End If
            End If

            ' KeyPress runs before the character reaches the box, so this keystroke is applied
            ' to octet 3 below to form the address as it is after it.
            intSelCount = lvwRefuseList.SelectedItems.Count
            ' With two or more rows selected, TextChanged does nothing, so the typed octet is not
            ' tidied here and the address uses the trimmed text as it will be after this key. With
            ' one row selected, nothing happens here and TextChanged stores the address once the
            ' text changes.
            If intSelCount > 1 Then
                ' There are two or more selected items.

                strIPOctet1 = tbxRefuseFrIP1.Text.Trim
                strIPOctet2 = tbxRefuseFrIP2.Text.Trim
                strIPOctet3 = TextAfterKey(tbxRefuseFrIP3, e.KeyChar).Trim
                strIPOctet4 = tbxRefuseFrIP4.Text.Trim
                strIPAddress = String.Intern(strIPOctet1 & "." & strIPOctet2 & "." & strIPOctet3 & "." & strIPOctet4)
                If String.Equals(strIPAddress, "...") Then
                    strIPAddress = String.Empty
                End If

                ' Every selected row receives the same address, looked up through SelectedIndices
                ' in selection order.
                For intIter = CInt(0) To CInt(intSelCount - CInt(1))

                    intSelIndex = lvwRefuseList.SelectedIndices.Item(intIter)

                    ' The same bound check as in TextChanged skips selected rows that have no
                    ' refuseList entry.
                    If intSelIndex < accessPrefs.refuseList.Length Then
                        If String.Equals(accessPrefs.refuseList(intSelIndex).frIP, strIPAddress) = False Then
                            accessPrefs.refuseList(intSelIndex).frIP = strIPAddress
                        End If

                        If String.Equals(lvwRefuseList.Items.Item(intSelIndex).SubItems.Item(CInt(0)).Text, strIPAddress) = False Then
                            lvwRefuseList.Items.Item(intSelIndex).SubItems.Item(CInt(0)).Text = strIPAddress
                        End If
                    End If
                Next

            End If

        Catch ex As Exception
        End Try

    End Sub

#End Region ' Octet 3

#Region " Octet 4 "

    ''' <summary>
    ''' Mirrors the octet 3 handler for octet 4, with the same tidying, storage and single-selection
    ''' rule. Auto-advance goes to tbxRefuseToIP1.
    ''' </summary>
    Private Sub tbxRefuseFrIP4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRefuseFrIP4.TextChanged

        Dim strDecryptError As String
        Dim intSelIndex As Integer, intOctet As Integer
        Dim strIPAddress As String, strIPOctet1 As String, strIPOctet2 As String, strIPOctet3 As String, strIPOctet4 As String
        Dim strEncrypted As String, strMessage As String

        Try

            If lvwRefuseList.SelectedItems.Count = 1 Then

                strIPOctet1 = tbxRefuseFrIP1.Text.Trim
                strIPOctet2 = tbxRefuseFrIP2.Text.Trim
                strIPOctet3 = tbxRefuseFrIP3.Text.Trim
                strIPOctet4 = tbxRefuseFrIP4.Text.Trim

                If IsNumeric(strIPOctet4) Then
                    Dim intValue As Integer
                    If CInt(strIPOctet4) > 0 Then
                        intOctet = CInt(strIPOctet4)
                        ' For example, "256" becomes "255" and "09" becomes "9"; a value already
                        ' from 1 to 255 with no leading zero is left as typed.
                        If strIPOctet4.Substring(0, 1) = "0" OrElse intOctet < 0 OrElse intOctet > 255 Then
                            If intOctet < 0 Then
                                intOctet = 0
                            End If
                            If intOctet > 255 Then
                                intOctet = 255
                            End If
                            strIPOctet4 = intOctet.ToString
                            tbxRefuseFrIP4.Text = strIPOctet4
                            tbxRefuseFrIP4.SelectionLength = 0
                            tbxRefuseFrIP4.SelectionStart = tbxRefuseFrIP4.TextLength
                        End If
                    ElseIf strIPOctet4.Trim.Length > 1 Then
                        ' Strip leading zeros (e.g., "00" becomes "0").
                        intValue = CInt(strIPOctet4)
                        strIPOctet4 = intValue.ToString
                        tbxRefuseFrIP4.Text = strIPOctet4
                        tbxRefuseFrIP4.SelectionLength = 0
                        tbxRefuseFrIP4.SelectionStart = tbxRefuseFrIP4.TextLength
                    End If
                Else
                    ' Wildcard text keeps the same rule as octet 3: "0#" becomes "#", and other
                    ' lengths are left as typed.
                    If strIPOctet4.IndexOf("*", 0) >= 0 OrElse strIPOctet4.IndexOf("#", 0) >= 0 Then
                        Select Case strIPOctet4.Length
                            Case 2
                                If String.Equals(strIPOctet4.Substring(0, 1), "0") Then
                                    strIPOctet4 = strIPOctet4.Substring(1, 1)
                                End If
                                tbxRefuseFrIP4.Text = strIPOctet4
                                tbxRefuseFrIP4.SelectionLength = 0
                                tbxRefuseFrIP4.SelectionStart = tbxRefuseFrIP4.TextLength
                            Case 3
                                If String.Equals(strIPOctet4.Substring(0, 2), "00") Then
                                    strIPOctet4 = strIPOctet4.Substring(2, 1)
                                ElseIf String.Equals(strIPOctet4.Substring(0, 1), "0") Then
                                    strIPOctet4 = strIPOctet4.Substring(1, 2)
                                End If
                                tbxRefuseFrIP4.Text = strIPOctet4
                                tbxRefuseFrIP4.SelectionLength = 0
                                tbxRefuseFrIP4.SelectionStart = tbxRefuseFrIP4.TextLength
                        End Select
                    ElseIf strIPOctet4.Length > 0 Then
                        strIPOctet4 = "0"
                        tbxRefuseFrIP4.Text = strIPOctet4
                        tbxRefuseFrIP4.SelectionLength = 0
                        tbxRefuseFrIP4.SelectionStart = tbxRefuseFrIP4.TextLength
                    End If
                End If

                ' The address is rebuilt from the three other boxes as they stand plus this octet
                ' after tidying.
                strIPAddress = String.Intern(strIPOctet1 & "." & strIPOctet2 & "." & strIPOctet3 & "." & strIPOctet4)
                If String.Equals(strIPAddress, "...") Then
                    strIPAddress = String.Empty
                End If

                ' As for octet 3, the selected row's index is reused as the refuseList index.
                intSelIndex = lvwRefuseList.SelectedIndices.Item(CInt(0))

                If intSelIndex < accessPrefs.refuseList.Length Then
                    If String.Equals(accessPrefs.refuseList(intSelIndex).frIP, strIPAddress) = False Then
                        accessPrefs.refuseList(intSelIndex).frIP = strIPAddress
                    End If

                    If String.Equals(lvwRefuseList.Items.Item(intSelIndex).SubItems.Item(CInt(0)).Text, strIPAddress) = False Then
                        lvwRefuseList.Items.Item(intSelIndex).SubItems.Item(CInt(0)).Text = strIPAddress
                    End If
                End If

                ' Only three characters advance focus here; unlike octet 3, a lone "0" does not.
                If tbxRefuseFrIP4.TextLength = 3 Then
                    If tbxRefuseToIP1.Visible = True AndAlso tbxRefuseToIP1.Enabled = True Then
                        tbxRefuseToIP1.SelectionStart = 0
                        tbxRefuseToIP1.SelectionLength = tbxRefuseToIP1.TextLength
                        tbxRefuseToIP1.Focus()
                    End If
                End If

            End If

        Catch ex As Exception
            ' Shown only while errMsgOn is set, with the decrypted prefix followed by the
            ' exception text.
            If errMsgOn Then
                strEncrypted = "[]>VXZNnuhb`tgzSFQfDK]?dMPweHZYH_Nr;w`ES?pZ;lNIdQfxhBcLJyL?VHLcfgpxKmaFkLptuFxL?tZHXbm\[]"
                strMessage = Decrypt(strEncrypted, String.Empty, String.Empty, strDecryptError)
                MessageBox.Show(strMessage & ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Enter, Tab, Space, key code 190 and the keypad decimal key move on to tbxRefuseToIP1 with
    ''' its text selected. Left at position 0 returns to the end of octet 3, and Right at the end
    ''' moves to the start of tbxRefuseToIP1. Exceptions are ignored.
    ''' </summary>
    Private Sub tbxRefuseFrIP4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxRefuseFrIP4.KeyDown

        Try

            Select Case e.KeyCode

                Case Keys.Enter, Keys.Tab, Keys.Space, 190, Keys.Decimal
                    e.Handled = True
                    If tbxRefuseToIP1.Visible = True AndAlso tbxRefuseToIP1.Enabled = True Then
                        tbxRefuseToIP1.SelectionStart = 0
                        tbxRefuseToIP1.SelectionLength = tbxRefuseToIP1.TextLength
                        tbxRefuseToIP1.Focus()
                    End If

                Case Keys.Left
                    If tbxRefuseFrIP4.SelectionStart = 0 Then
                        e.Handled = True
                        If tbxRefuseFrIP3.Visible = True AndAlso tbxRefuseFrIP3.Enabled = True Then
                            tbxRefuseFrIP3.SelectionLength = 0
                            tbxRefuseFrIP3.SelectionStart = tbxRefuseFrIP3.TextLength
                            tbxRefuseFrIP3.Focus()
                        End If
                    End If

                Case Keys.Right
                    If tbxRefuseFrIP4.SelectionStart = tbxRefuseFrIP4.TextLength Then
                        e.Handled = True
                        If tbxRefuseToIP1.Visible = True AndAlso tbxRefuseToIP1.Enabled = True Then
                            tbxRefuseToIP1.SelectionLength = 0
                            tbxRefuseToIP1.SelectionStart = 0
                            tbxRefuseToIP1.Focus()
                        End If
                    End If

            End Select

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same filtering and multi-selection update as octet 3's KeyPress. Here a rejected or finished
    ''' zero hands focus to tbxRefuseToIP1, and backspace in an empty box returns to octet 3.
    ''' </summary>
    Private Sub tbxRefuseFrIP4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRefuseFrIP4.KeyPress

        Dim intSelIndex As Integer, intSelCount As Integer
        Dim strIPAddress As String, strIPOctet1 As String, strIPOctet2 As String, strIPOctet3 As String, strIPOctet4 As String

        Try

            ' After a "*" is present, only digits, control keys and "#" are accepted. Otherwise
            ' "*" is allowed too.
            If tbxRefuseFrIP4.TextLength > 0 AndAlso tbxRefuseFrIP4.Text.IndexOf("*", 0) >= 0 Then
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso Not (CStr(e.KeyChar) = "#") Then
                    e.Handled = True  ' Ignore this keystroke.
                    Exit Sub
                End If
            Else
                ' ("0" to "255") OR ("#") OR ("*")
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso Not (CStr(e.KeyChar) = "#") AndAlso Not (CStr(e.KeyChar) = "*") Then
                    e.Handled = True  ' Ignore this keystroke.
                    Exit Sub
                End If
            End If

            Dim intIter As Integer

            ' Zero rules apply only while the box text is numeric; wildcard text lets the zero
            ' through as typed.
            If tbxRefuseFrIP4.TextLength > 0 AndAlso (CStr(e.KeyChar) = "0") AndAlso IsNumeric(tbxRefuseFrIP4.Text) Then
                ' A zero before a nonzero value at position 0 is rejected; with the whole text
                ' selected, focus moves to tbxRefuseToIP1.
                If CInt(tbxRefuseFrIP4.Text) > 0 Then
                    ' Non-leading zero.
                    If tbxRefuseFrIP4.SelectionLength < tbxRefuseFrIP4.TextLength Then
                        If tbxRefuseFrIP4.SelectionStart = 0 Then
                            e.Handled = True
                            Exit Sub
                        End If
                    Else
                        If tbxRefuseToIP1.Visible = True AndAlso tbxRefuseToIP1.Enabled = True Then
                            tbxRefuseToIP1.SelectionStart = 0
                            tbxRefuseToIP1.SelectionLength = tbxRefuseToIP1.TextLength
                            tbxRefuseToIP1.Focus()
                        End If
                    End If
                Else
                    ' Invalid non-leading zero (e.g., "00", "000").
                    e.Handled = True
                    If tbxRefuseToIP1.Visible = True AndAlso tbxRefuseToIP1.Enabled = True Then
                        tbxRefuseToIP1.SelectionStart = 0
                        tbxRefuseToIP1.SelectionLength = tbxRefuseToIP1.TextLength
                        tbxRefuseToIP1.Focus()
                    End If
                    Exit Sub
                End If
            End If

            ' Handle backspace.
            If Asc(e.KeyChar) = Keys.Back Then  ' Handle backspace.
                ' Backspace in an empty box moves to the end of octet 3 and skips the address
                ' update.
                If tbxRefuseFrIP4.TextLength = 0 Then
                    If tbxRefuseFrIP3.Visible = True AndAlso tbxRefuseFrIP3.Enabled = True Then
                        tbxRefuseFrIP3.SelectionLength = 0
                        tbxRefuseFrIP3.SelectionStart = tbxRefuseFrIP3.TextLength
                        tbxRefuseFrIP3.Focus()
                    End If
                    Exit Sub
                End If
            End If

            intSelCount = lvwRefuseList.SelectedItems.Count
            ' Only multi-selection is handled here. Octet 3 is read as it stands, while octet 4 is
            ' formed with the pending key applied.
            If intSelCount > 1 Then
                ' There are two or more selected items.

                strIPOctet1 = tbxRefuseFrIP1.Text.Trim
                strIPOctet2 = tbxRefuseFrIP2.Text.Trim
                strIPOctet3 = tbxRefuseFrIP3.Text.Trim
                ' As with octet 3, this key press is applied to the octet here.
                strIPOctet4 = TextAfterKey(tbxRefuseFrIP4, e.KeyChar).Trim
                strIPAddress = String.Intern(strIPOctet1 & "." & strIPOctet2 & "." & strIPOctet3 & "." & strIPOctet4)
                If String.Equals(strIPAddress, "...") Then
                    strIPAddress = String.Empty
                End If

                ' Every selected row with a matching refuseList entry receives the same address;
                ' both copies are written only when they differ.
                For intIter = CInt(0) To CInt(intSelCount - CInt(1))

                    intSelIndex = lvwRefuseList.SelectedIndices.Item(intIter)

                    If intSelIndex < accessPrefs.refuseList.Length Then
                        If String.Equals(accessPrefs.refuseList(intSelIndex).frIP, strIPAddress) = False Then
                            accessPrefs.refuseList(intSelIndex).frIP = strIPAddress
                        End If

                        If String.Equals(lvwRefuseList.Items.Item(intSelIndex).SubItems.Item(CInt(0)).Text, strIPAddress) = False Then
                            lvwRefuseList.Items.Item(intSelIndex).SubItems.Item(CInt(0)).Text = strIPAddress
                        End If
                    End If
                Next

            End If

        Catch ex As Exception
        End Try

    End Sub

#End Region ' Octet 4

#End Region ' Refuse List - From IP Address

#End Region ' Private Code - Event Handlers - Text Box

End Class
