' Keeps the third and fourth octet boxes and the host box of the refuse editor in step with the
' selected rows of lvwRefuseList and with accessPrefs.refuseList. Each box has three handlers.
' KeyDown moves focus between neighbouring boxes on arrow, Enter, Tab, space or period keys.
' KeyPress filters characters, handles zeros and writes the new value when several rows are
' selected (for the host box, whenever any row is). TextChanged normalizes the octet text and
' writes the result to a single selected row. The octets are joined as oct1.oct2.oct3.oct4 into
' the entry's toIP and list column 1, and the host name goes to hostName and column 2; both stores
' are reached through the same selected index, so the array and the list must stay aligned row for
' row.
Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

#Region "Refuse Events"

    ''' <summary>
    ''' Normalizes the third octet as it is edited and stores the rebuilt address for one selected
    ''' row. Assigning .Text below raises TextChanged again; the nested pass normally finds nothing
    ''' left to change and rewrites the same address.
    ''' </summary>
    Private Sub tbxRefuseToIP3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles tbxRefuseToIP3.TextChanged
        ' ========================================================
        Try
            ' With no row or several rows selected nothing happens here, so this handler and the
            ' multi-row path in tbxRefuseToIP3_KeyPress never both write the same keystroke.
            If lvwRefuseList.SelectedItems.Count <> 1 Then Exit Sub
            Dim toPos, oct3UI As Integer, tmpIP, oct1, oct2, oct3ASC, oct4 As String
            oct1 = tbxRefuseToIP1.Text.Trim
            oct2 = tbxRefuseToIP2.Text.Trim
            oct3ASC = tbxRefuseToIP3.Text.Trim
            oct4 = tbxRefuseToIP4.Text.Trim
            ' For numeric text above zero, leading zeros are removed and the value is clamped to
            ' 0..255. For example, "012" becomes "12" and "300" becomes "255".
            If IsNumeric(oct3ASC) Then
                If CInt(oct3ASC) > 0 Then
                    oct3UI = CInt(oct3ASC)
                    If oct3ASC.Substring(0, 1) = "0" OrElse oct3UI < 0 OrElse oct3UI > 255 Then
                        If oct3UI < 0 Then oct3UI = 0
                        If oct3UI > 255 Then oct3UI = 255
                        oct3ASC = oct3UI.ToString
                        With tbxRefuseToIP3
                            .Text = oct3ASC
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                ElseIf oct3ASC.Trim.Length > 1 Then
                    ' This branch is reached for a zero value written with more than one
                    ' character, so "00" or "000" collapses to "0".
                    oct3UI = CInt(oct3ASC)
                    oct3ASC = oct3UI.ToString
                    With tbxRefuseToIP3
                        .Text = oct3ASC
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                    End With
                End If
            Else
                ' For non-numeric text containing a wildcard, zeros in front are dropped: "0*"
                ' becomes "*", "00#" becomes "#" and "0*#" becomes "*#". One-character text is
                ' left as it is.
                If oct3ASC.IndexOf("*", 0) >= 0 OrElse oct3ASC.IndexOf("#", 0) >= 0 Then
                    Select Case oct3ASC.Length
                        Case 2
                            If String.Equals(oct3ASC.Substring(0, 1), "0") Then
                                oct3ASC = oct3ASC.Substring(1, 1)
                            End If
                            With tbxRefuseToIP3
                                .Text = oct3ASC
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        Case 3
                            If String.Equals(oct3ASC.Substring(0, 2), "00") Then
                                oct3ASC = oct3ASC.Substring(2, 1)
                            ElseIf String.Equals(oct3ASC.Substring(0, 1), "0") Then
                                oct3ASC = oct3ASC.Substring(1, 2)
                            End If
                            With tbxRefuseToIP3
                                .Text = oct3ASC
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                    End Select
                ElseIf oct3ASC.Length > 0 Then
                    ' Any other non-empty non-numeric text, such as a pasted "ab", is replaced by
                    ' "0".
                    oct3ASC = "0"
                    With tbxRefuseToIP3
                        .Text = oct3ASC
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                    End With
                End If
            End If
            ' The address joins the trimmed boxes with the normalized third octet, so empty octets
            ' stay as empty fields. For example, "10", "", "5", "" gives "10..5.". Interning lets
            ' equal addresses share one string instance.
            tmpIP = String.Intern(oct1 & "." & oct2 & "." & oct3ASC & "." & oct4)
            ' Four empty boxes give "...", which is stored as an empty address rather than as
            ' three dots.
            If String.Equals(tmpIP, "...") Then tmpIP = String.Empty
            toPos = lvwRefuseList.SelectedIndices(0)
            ' This guard keeps the index inside refuseList; a list row with no matching entry is
            ' left unchanged.
            If toPos < accessPrefs.refuseList.Length Then
                With accessPrefs.refuseList(toPos)
                    ' Each store is written only when its value differs, so a repeated pass leaves
                    ' the entry and column 1 untouched.
                    If Not String.Equals(.toIP, tmpIP) Then .toIP = tmpIP
                End With
                With lvwRefuseList
                    If Not String.Equals(.Items(toPos).SubItems(1).Text, tmpIP) Then .Items(toPos).SubItems(1).Text = tmpIP
                End With
            End If
            ' Three characters or a lone "0" finish the octet. Focus then jumps to the fourth box,
            ' with its text selected so the next key overwrites it.
            If tbxRefuseToIP3.TextLength = 3 OrElse String.Equals(tbxRefuseToIP3.Text.Trim, "0") Then
                With tbxRefuseToIP4
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If
        Catch ex As Exception
            ' Errors reach the user only when errMsgOn is set. The message shown is the Decrypt
            ' result followed by the exception text.
            If errMsgOn Then
                MessageBox.Show(Decrypt("G]SngJ]\cLHL<K^L]p>purS@OkECLioiyomRxJqs`Mt=^GzLYiiqO_ZZyfCDZdzNU@@]ysu?xsUQYj\>ynaG;J;[]", String.Empty, String.Empty, Nothing) & ex.Message)
            End If
        End Try
        ' ========================================================
    End Sub

    ''' <summary>
    ''' Separator-like keys (Enter, Tab, space, both period keys) jump to the fourth box with its
    ''' text selected. The arrow keys leave the box only when the caret is already at the matching
    ''' edge.
    ''' </summary>
    Private Sub tbxRefuseToIP3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles tbxRefuseToIP3.KeyDown
        ' ========================================================
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True
                    With tbxRefuseToIP4
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                        Exit Sub
                    End With
                Case Keys.Left
                    ' Left at position 0 goes to the second box with the caret at its end, so
                    ' arrowing behaves like one continuous field.
                    If tbxRefuseToIP3.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxRefuseToIP2
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                            Exit Sub
                        End With
                    End If
                Case Keys.Right
                    ' Right at the end of the text goes to the fourth box with the caret at its
                    ' start.
                    If tbxRefuseToIP3.SelectionStart = tbxRefuseToIP3.TextLength Then
                        e.Handled = True
                        With tbxRefuseToIP4
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = 0
                                .Focus()
                            End If
                            Exit Sub
                        End With
                    End If
            End Select
        Catch ex As Exception
        End Try
        ' ========================================================
    End Sub

    ''' <summary>
    ''' Filters typed characters, refuses zeros that would be leading or redundant, and steps back
    ''' on backspace in an empty box. When several rows are selected, it writes the resulting
    ''' address to each of them. Exceptions here are discarded without a message.
    ''' </summary>
    Private Sub tbxRefuseToIP3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles tbxRefuseToIP3.KeyPress
        ' ========================================================
        Try
            ' Once the box holds "*", a second "*" is refused, while digits, "#" and control
            ' characters such as backspace still pass. Without a "*" already present, "*" is
            ' accepted as well.
            If tbxRefuseToIP3.TextLength > 0 AndAlso tbxRefuseToIP3.Text.IndexOf("*", 0) >= 0 Then
                If Char.IsDigit(e.KeyChar) = False AndAlso _
                    Char.IsControl(e.KeyChar) = False AndAlso _
                    String.Equals(e.KeyChar, "#") = False Then
                    e.Handled = True
                    Exit Sub
                End If
            Else
                If Char.IsDigit(e.KeyChar) = False AndAlso _
                   Char.IsControl(e.KeyChar) = False AndAlso _
                   String.Equals(e.KeyChar, "#") = False AndAlso _
                   String.Equals(e.KeyChar, "*") = False Then
                    e.Handled = True
                    Exit Sub
                End If
            End If
            ' This applies to a 0 typed into a box holding a numeric value.
            If tbxRefuseToIP3.TextLength > 0 AndAlso String.Equals(e.KeyChar, "0") AndAlso IsNumeric(tbxRefuseToIP3.Text) Then
                ' When the text holds "*" or "#", this block is skipped and the 0 is let through.
                If CInt(tbxRefuseToIP3.Text) > 0 Then
                    ' If the selection does not cover all the text, the 0 is inserted, and it is
                    ' refused only at position 0, where it would become a leading zero. For
                    ' example, with the caret before "5" it would give "05".
                    If tbxRefuseToIP3.SelectionLength < tbxRefuseToIP3.TextLength Then
                        If tbxRefuseToIP3.SelectionStart = 0 Then
                            e.Handled = True
                            Exit Sub
                        End If
                    Else
                        ' With all the text selected, focus moves to the fourth box with its text
                        ' selected, and e.Handled stays False.
                        With tbxRefuseToIP4
                            If .Visible AndAlso .Enabled Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Else
                    ' A current value of zero, such as "0", takes no further 0, so the key is
                    ' dropped and focus moves on to the fourth box.
                    e.Handled = True
                    With tbxRefuseToIP4
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                        Exit Sub
                    End With
                End If
            End If
            ' Backspace (character 8) in an empty box steps back to the second box with the caret
            ' at its end.
            If Asc(e.KeyChar) = 8 AndAlso tbxRefuseToIP3.TextLength = 0 Then
                With tbxRefuseToIP2
                    If .Visible AndAlso .Enabled Then
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                        .Focus()
                    End If
                    Exit Sub
                End With
            End If
            Dim bCnt, ctr, toPos As Integer, tmpIP, oct1, oct2, oct3, oct4 As String
            bCnt = lvwRefuseList.SelectedItems.Count
            ' A single selection is written by tbxRefuseToIP3_TextChanged, so only multi-row
            ' selections are handled here.
            If bCnt <= 1 Then
                Exit Sub
            End If
            oct1 = tbxRefuseToIP1.Text.Trim
            oct2 = tbxRefuseToIP2.Text.Trim
            ' KeyPress runs before the box's Text changes, so the third octet comes from
            ' TextAfterKey with this key rather than from .Text. No range or leading-zero
            ' normalization is applied on this path.
            oct3 = TextAfterKey(tbxRefuseToIP3, e.KeyChar).Trim
            oct4 = tbxRefuseToIP4.Text.Trim
            tmpIP = String.Intern(oct1 & "." & oct2 & "." & oct3 & "." & oct4)
            If String.Equals(tmpIP, "...") Then tmpIP = String.Empty
            ' Every selected row gets the same address in both refuseList and list column 1.
            ' Indices beyond refuseList are skipped.
            For ctr = 0 To bCnt - 1
                toPos = lvwRefuseList.SelectedIndices(ctr)
                If toPos < accessPrefs.refuseList.Length Then
                    With accessPrefs.refuseList(toPos)
                        If Not String.Equals(.toIP, tmpIP) Then .toIP = tmpIP
                    End With
                    With lvwRefuseList
                        If Not String.Equals(.Items(toPos).SubItems(1).Text, tmpIP) Then .Items(toPos).SubItems(1).Text = tmpIP
                    End With
                End If
            Next ctr
        Catch ex As Exception
        End Try
        ' ========================================================
    End Sub

    ''' <summary>
    ''' Applies the same normalization and single-row write as for the third octet, this time to the
    ''' fourth box. The other three octets are read as the boxes hold them.
    ''' </summary>
    Private Sub tbxRefuseToIP4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles tbxRefuseToIP4.TextChanged
        ' ========================================================
        Try
            If lvwRefuseList.SelectedItems.Count <> 1 Then Exit Sub
            Dim toPos, oct4UI As Integer, tmpIP, oct1, oct2, oct3, oct4ASC As String
            oct1 = tbxRefuseToIP1.Text.Trim
            oct2 = tbxRefuseToIP2.Text.Trim
            oct3 = tbxRefuseToIP3.Text.Trim
            oct4ASC = tbxRefuseToIP4.Text.Trim
            ' For example, "256" is clamped to "255", "007" becomes "7" and "00" becomes "0".
            If IsNumeric(oct4ASC) Then
                If CInt(oct4ASC) > 0 Then
                    oct4UI = CInt(oct4ASC)
                    If oct4ASC.Substring(0, 1) = "0" OrElse oct4UI < 0 OrElse oct4UI > 255 Then
                        If oct4UI < 0 Then oct4UI = 0
                        If oct4UI > 255 Then oct4UI = 255
                        oct4ASC = oct4UI.ToString
                        With tbxRefuseToIP4
                            .Text = oct4ASC
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                ElseIf oct4ASC.Trim.Length > 1 Then
                    oct4UI = CInt(oct4ASC)
                    oct4ASC = oct4UI.ToString
                    With tbxRefuseToIP4
                        .Text = oct4ASC
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                    End With
                End If
            Else
                ' Wildcard text loses its leading zeros the same way, so "0#" becomes "#".
                If oct4ASC.IndexOf("*", 0) >= 0 OrElse oct4ASC.IndexOf("#", 0) >= 0 Then
                    Select Case oct4ASC.Length
                        Case 2
                            If String.Equals(oct4ASC.Substring(0, 1), "0") Then
                                oct4ASC = oct4ASC.Substring(1, 1)
                            End If
                            With tbxRefuseToIP4
                                .Text = oct4ASC
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        Case 3
                            If String.Equals(oct4ASC.Substring(0, 2), "00") Then
                                oct4ASC = oct4ASC.Substring(2, 1)
                            ElseIf String.Equals(oct4ASC.Substring(0, 1), "0") Then
                                oct4ASC = oct4ASC.Substring(1, 2)
                            End If
                            With tbxRefuseToIP4
                                .Text = oct4ASC
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                    End Select
                ElseIf oct4ASC.Length > 0 Then
                    ' Other non-empty non-numeric text is reset to "0".
                    oct4ASC = "0"
                    With tbxRefuseToIP4
                        .Text = oct4ASC
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                    End With
                End If
            End If
            ' Only the fourth octet comes from the normalized value; the others are the trimmed
            ' box texts.
            tmpIP = String.Intern(oct1 & "." & oct2 & "." & oct3 & "." & oct4ASC)
            If String.Equals(tmpIP, "...") Then tmpIP = String.Empty
            toPos = lvwRefuseList.SelectedIndices(0)
            If toPos < accessPrefs.refuseList.Length Then
                With accessPrefs.refuseList(toPos)
                    If Not String.Equals(.toIP, tmpIP) Then .toIP = tmpIP
                End With
                With lvwRefuseList
                    If Not String.Equals(.Items(toPos).SubItems(1).Text, tmpIP) Then .Items(toPos).SubItems(1).Text = tmpIP
                End With
            End If
            ' Only a full three characters move focus on to the host box. A lone "0" does not,
            ' unlike in the third octet.
            If tbxRefuseToIP4.TextLength = 3 Then
                With tbxRefuseHost
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If
        Catch ex As Exception
            ' Error text is shown only when errMsgOn is set, prefixed by the Decrypt result.
            If errMsgOn Then
                MessageBox.Show(Decrypt("WHjmcxbRwXKqV<DNBR?PuCzJoYZOy[seUbjbYjYEORKE\a=vuMplKy@QfPpEYwW[hqa;qfa\]Gu]uPNiWrpFwoY[]", String.Empty, String.Empty, Nothing) & ex.Message)
            End If
        End Try
        ' ========================================================
    End Sub

    ''' <summary>
    ''' Separators jump to the host box with its text selected. Left at position 0 returns to the
    ''' end of the third box, and Right at the end goes to the start of the host box.
    ''' </summary>
    Private Sub tbxRefuseToIP4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles tbxRefuseToIP4.KeyDown
        ' ========================================================
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True
                    With tbxRefuseHost
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                        Exit Sub
                    End With
                Case Keys.Left
                    If tbxRefuseToIP4.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxRefuseToIP3
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                            Exit Sub
                        End With
                    End If
                Case Keys.Right
                    If tbxRefuseToIP4.SelectionStart = tbxRefuseToIP4.TextLength Then
                        e.Handled = True
                        With tbxRefuseHost
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = 0
                                .Focus()
                            End If
                            Exit Sub
                        End With
                    End If
            End Select
        Catch ex As Exception
        End Try
        ' ========================================================
    End Sub

    ''' <summary>
    ''' Uses the same character filter, backspace step and multi-row write as the third octet's
    ''' KeyPress. Only the zero rule differs, as described below.
    ''' </summary>
    Private Sub tbxRefuseToIP4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles tbxRefuseToIP4.KeyPress
        ' ========================================================
        Try
            If tbxRefuseToIP4.TextLength > 0 AndAlso tbxRefuseToIP4.Text.IndexOf("*", 0) >= 0 Then
                If Char.IsDigit(e.KeyChar) = False AndAlso _
                    Char.IsControl(e.KeyChar) = False AndAlso _
                    String.Equals(e.KeyChar, "#") = False Then
                    e.Handled = True
                    Exit Sub
                End If
            Else
                If Char.IsDigit(e.KeyChar) = False AndAlso _
                   Char.IsControl(e.KeyChar) = False AndAlso _
                   String.Equals(e.KeyChar, "#") = False AndAlso _
                   String.Equals(e.KeyChar, "*") = False Then
                    e.Handled = True
                    Exit Sub
                End If
            End If
            ' A 0 at position 0 before a positive value is refused, as in "05". With all the text
            ' selected the 0 passes and focus does not move. A 0 typed onto a zero value is
            ' dropped, and focus stays here.
            If tbxRefuseToIP4.TextLength > 0 AndAlso String.Equals(e.KeyChar, "0") AndAlso IsNumeric(tbxRefuseToIP4.Text) Then
                If CInt(tbxRefuseToIP4.Text) > 0 Then
                    If tbxRefuseToIP4.SelectionLength < tbxRefuseToIP4.TextLength Then
                        If tbxRefuseToIP4.SelectionStart = 0 Then
                            e.Handled = True
                            Exit Sub
                        End If
                    End If
                Else
                    e.Handled = True
                    Exit Sub
                End If
            End If
            ' Backspace in an empty box returns to the end of the third box.
            If Asc(e.KeyChar) = 8 AndAlso tbxRefuseToIP4.TextLength = 0 Then
                With tbxRefuseToIP3
                    If .Visible AndAlso .Enabled Then
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                        .Focus()
                    End If
                    Exit Sub
                End With
            End If
            Dim bCnt, ctr, toPos As Integer, tmpIP, oct1, oct2, oct3, oct4 As String
            bCnt = lvwRefuseList.SelectedItems.Count
            ' Only multi-row selections are written here; a single row is written by
            ' tbxRefuseToIP4_TextChanged.
            If bCnt <= 1 Then
                Exit Sub
            End If
            oct1 = tbxRefuseToIP1.Text.Trim
            oct2 = tbxRefuseToIP2.Text.Trim
            oct3 = tbxRefuseToIP3.Text.Trim
            ' The fourth octet comes from TextAfterKey because .Text still holds the value from
            ' before this key.
            oct4 = TextAfterKey(tbxRefuseToIP4, e.KeyChar).Trim
            tmpIP = String.Intern(oct1 & "." & oct2 & "." & oct3 & "." & oct4)
            If String.Equals(tmpIP, "...") Then tmpIP = String.Empty
            For ctr = 0 To bCnt - 1
                toPos = lvwRefuseList.SelectedIndices(ctr)
                If toPos < accessPrefs.refuseList.Length Then
                    With accessPrefs.refuseList(toPos)
                        If Not String.Equals(.toIP, tmpIP) Then .toIP = tmpIP
                    End With
                    With lvwRefuseList
                        If Not String.Equals(.Items(toPos).SubItems(1).Text, tmpIP) Then .Items(toPos).SubItems(1).Text = tmpIP
                    End With
                End If
            Next ctr
        Catch ex As Exception
        End Try
        ' ========================================================
    End Sub

    ''' <summary>
    ''' Copies the trimmed, interned host name to hostName and list column 2 for a single selected
    ''' row.
    ''' </summary>
    Private Sub tbxRefuseHost_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles tbxRefuseHost.TextChanged
        ' ========================================================
        Try
            Dim toPos As Integer
            ' With one row selected, both this handler and tbxRefuseHost_KeyPress write the row.
            ' The equality checks skip a write when the value already matches.
            If lvwRefuseList.SelectedItems.Count <> 1 Then Exit Sub
            Dim hName As String = String.Intern(tbxRefuseHost.Text.Trim)
            toPos = lvwRefuseList.SelectedIndices(0)
            If toPos < accessPrefs.refuseList.Length Then
                With accessPrefs.refuseList(toPos)
                    If Not String.Equals(.hostName, hName) Then .hostName = hName
                End With
                With lvwRefuseList
                    If Not String.Equals(.Items(toPos).SubItems(2).Text, hName) Then .Items(toPos).SubItems(2).Text = hName
                End With
            End If
        Catch ex As Exception
            If errMsgOn Then
                MessageBox.Show(Decrypt(";IkGBsOczRd=l]`=Z]\l_gT>xNOVdXiG?MmbGam[[OHMDeb>PLD<=``x[Z[KuKhWD@pw\Bx=kfM?A;pPst<bk]n[", String.Empty, String.Empty, Nothing) & ex.Message)
            End If
        End Try
        ' ========================================================
    End Sub

    ''' <summary>
    ''' Enter or Tab moves to btnRefuseClear. Left at position 0 returns to the end of the fourth
    ''' box, and Right at the end goes to btnRefuseClear.
    ''' </summary>
    Private Sub tbxRefuseHost_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles tbxRefuseHost.KeyDown
        ' ========================================================
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.Handled = True
                    With btnRefuseClear
                        ' If the button is disabled, the key is still marked handled and focus
                        ' stays in the host box.
                        If .Enabled Then
                            .Focus()
                            Exit Sub
                        End If
                    End With
                Case Keys.Left
                    If tbxRefuseHost.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxRefuseToIP4
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                            Exit Sub
                        End With
                    End If
                Case Keys.Right
                    If tbxRefuseHost.SelectionStart = tbxRefuseHost.TextLength Then
                        e.Handled = True
                        With btnRefuseClear
                            If .Enabled Then
                                .Focus()
                            End If
                            Exit Sub
                        End With
                    End If
            End Select
        Catch ex As Exception
        End Try
        ' ========================================================
    End Sub

    ''' <summary>
    ''' Writes the host name to every selected row on each key press. No character filtering is
    ''' applied.
    ''' </summary>
    Private Sub tbxRefuseHost_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles tbxRefuseHost.KeyPress
        ' ========================================================
        Try
            Dim ctr, toCount, toPos As Integer
            toCount = lvwRefuseList.SelectedItems.Count
            ' This runs for one or more selected rows, not only for several as the octet KeyPress
            ' handlers do.
            If toCount <= 0 Then
                Exit Sub
            End If
            ' The name comes from TextAfterKey because Text has not yet taken this key. The
            ' trimmed result is interned before the per-row comparison.
            Dim hName As String = String.Intern(TextAfterKey(tbxRefuseHost, e.KeyChar).Trim)
            For ctr = 0 To toCount - 1
                toPos = lvwRefuseList.SelectedIndices(ctr)
                ' The index guard and the compare-before-write rule match the other handlers, so
                ' rows without an entry are skipped. Unchanged names cause no list update.
                If toPos < accessPrefs.refuseList.Length Then
                    With accessPrefs.refuseList(toPos)
                        If Not String.Equals(.hostName, hName) Then .hostName = hName
                    End With
                    With lvwRefuseList
                        If Not String.Equals(.Items(toPos).SubItems(2).Text, hName) Then .Items(toPos).SubItems(2).Text = hName
                    End With
                End If
            Next ctr
        Catch ex As Exception
        End Try
        ' ========================================================
    End Sub

#End Region

End Class
