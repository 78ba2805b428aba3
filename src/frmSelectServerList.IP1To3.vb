' Edits the first three octets of a server's IPv4 address, held in four text boxes on the
' server-list form, and keeps the selected entry of mTempList in step as the user types. KeyPress
' filters keystrokes before they reach a box. TextChanged normalises the octet text and re-parses
' all four boxes into mTempList(miTempIndex).IP. KeyDown and KeyPress move the caret between
' boxes, and LostFocus fills an empty box with 0. The TextChanged handlers share the
' serverListBusy flag so that the text they write back does not re-enter them, and they act only
' while miTempIndex points inside mTempList.
Imports System, System.Data, System.Xml, System.Net, System.Net.Sockets, System.Text, System.Threading, System.Drawing, System.ComponentModel, System.Windows.Forms, System.Security.Cryptography, System.IO

Partial Friend Class frmSelectServerList
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Normalises the first octet, rebuilds the whole address from all four boxes and stores it on
    ''' the current temporary entry, then moves to the second box once three digits are present.
    ''' </summary>
    Private Sub tbxIP1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxIP1.TextChanged
        Dim strDecryptOut As String = Nothing
        Try
            ' Setting .Text below raises TextChanged again; the flag makes that nested call return
            ' at once, and it also keeps the other octet handlers out while this one runs.
            If serverListBusy Then Exit Sub
            serverListBusy = True

            Dim mIP, str1, str2, str3, str4 As String
            Dim str5, str6, str7 As String
            Dim intTemp As Integer

            ' With no valid current entry (for example an index of -1), nothing is normalised or
            ' stored, but the flag is still cleared below.
            If miTempIndex >= 0 AndAlso miTempIndex < mTempList.Length Then

                str7 = tbxServerName.Text.Trim
                str6 = tbxLoginName.Text.Trim
                str5 = tbxServerPort.Text.Trim
                str1 = tbxIP1.Text.Trim
                str2 = tbxIP2.Text.Trim
                str3 = tbxIP3.Text.Trim
                str4 = tbxIP4.Text.Trim

                ' Worked cases: "012" is positive and starts with 0, so it becomes "12"; "300" is
                ' clamped to "255"; "000" has the value zero and length 3, so it falls to the Else
                ' branch and becomes "0"; non-numeric text becomes "0".
                If IsNumeric(str1) Then
                    If CInt(str1) > 0 Then
                        intTemp = CInt(str1)
                        ' The text is rewritten only when it starts with 0 or is out of range, so
                        ' a clean value such as "192" is left alone and the caret does not jump
                        ' while typing.
                        If str1.Substring(0, 1) = "0" OrElse intTemp < 0 OrElse intTemp > 255 Then
                            If intTemp < 0 Then intTemp = 0
                            If intTemp > 255 Then intTemp = 255
                            str1 = intTemp.ToString
                            With tbxIP1
                                .Text = str1
                                .SelectionLength = 0
                                ' The caret goes to the end so that further typing appends instead
                                ' of inserting before the rewritten digits.
                                .SelectionStart = .TextLength
                            End With
                        End If
                    Else
                        ' A single "0" is left as it is; longer zero text such as "00" collapses
                        ' to "0".
                        If str1.Length > 1 Then
                            intTemp = CInt(str1)
                            str1 = intTemp.ToString
                            tbxIP1.Text = str1
                        End If
                    End If
                ElseIf str1.Length > 0 Then
                    str1 = "0"
                    tbxIP1.Text = str1
                End If
                ' Empty or non-numeric octets are treated as 0 only for the parse, and the other
                ' boxes are not touched, so 10, empty, 5, 1 is stored as 10.0.5.1.
                If Not IsNumeric(str1) Then str1 = "0"
                If Not IsNumeric(str2) Then str2 = "0"
                If Not IsNumeric(str3) Then str3 = "0"
                If Not IsNumeric(str4) Then str4 = "0"
                mIP = str1 & "." & str2 & "." & str3 & "." & str4
                ' IPAddress.Parse throws if another box holds a value it rejects. Control then
                ' goes to the Catch below, and the stored IP keeps its previous value.
                mTempList(miTempIndex).IP = IPAddress.Parse(mIP)
                ' A three-digit octet, including a clamped "255", counts as complete, so the next
                ' box gets focus with its text selected for overwriting; "12" stays in this box.
                If str1.Length = 3 Then
                    With tbxIP2
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                End If
            End If
            ' This must be cleared on every path; otherwise all the octet handlers would stay
            ' locked out.
            serverListBusy = False
        Catch ex As Exception
            ' Shows a decrypted prefix followed by the exception text; the busy flag is cleared
            ' afterwards either way.
            If errMsgOn Then MessageBox.Show(Decrypt("@UcsEB=MrPAvLkz^dHvAhFmP?_tai>@@?axQdgtasnznZFLeswEsIiewlB[V\=vL^A;>m^PJ>girwYKEqIg]c[", String.Empty, String.Empty, strDecryptOut) & ex.Message)
            serverListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Separator keys (Enter, Tab, Space, main and keypad period) jump to the next octet with its
    ''' text selected. Left at the start and Right at the end cross into the neighbouring field.
    ''' </summary>
    Private Sub tbxIP1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxIP1.KeyDown
        Try
            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.Return, _
                System.Windows.Forms.Keys.Tab, _
                System.Windows.Forms.Keys.Space, _
                System.Windows.Forms.Keys.OemPeriod, _
                System.Windows.Forms.Keys.Decimal
                    e.Handled = True
                    With tbxIP2
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                Case System.Windows.Forms.Keys.Left
                    ' Only at caret position 0, so Left still moves within the digits otherwise;
                    ' the field before the first octet is the login password box, entered with the
                    ' caret at its end.
                    If tbxIP1.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxLoginPass
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Case System.Windows.Forms.Keys.Right
                    ' Right at the end enters the second octet with the caret at its start,
                    ' mirroring the Left case.
                    If tbxIP1.SelectionStart = tbxIP1.TextLength Then
                        e.Handled = True
                        With tbxIP2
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
    ''' Filters keystrokes before TextChanged sees them. Only digits and control characters such as
    ''' Backspace get through, so a typed sign or separator never reaches the text.
    ''' </summary>
    Private Sub tbxIP1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxIP1.KeyPress
        Try
            If Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar)) Then
                e.Handled = True
            Else
                ' Any accepted key clears the last connection error message.
                If labConnectionError.Text.Length > 0 Then labConnectionError.Text = String.Empty
                ' Zero rules: with a positive value, a 0 typed at the start of a text that is not
                ' fully selected is refused, so "12" cannot become "012". With a value of 0, any
                ' further 0 is refused, so "00" is never typed. A 0 at the end, as in "1" to "10",
                ' is allowed.
                If tbxIP1.TextLength > 0 AndAlso e.KeyChar = "0" Then
                    If CInt(tbxIP1.Text) > 0 Then
                        If tbxIP1.SelectionLength < tbxIP1.TextLength Then
                            If tbxIP1.SelectionStart = 0 Then e.Handled = True
                        End If
                    Else
                        e.Handled = True
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub tbxIP1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxIP1.LostFocus
        ' Setting "0" raises TextChanged, but the stored address already treated the empty box as
        ' 0, so only the display changes.
        If tbxIP1.TextLength = 0 Then tbxIP1.Text = "0"
    End Sub

    ''' <summary>
    ''' Runs the same normalise, store and advance steps as the first-octet handler, applied to the
    ''' second box; a three-digit value moves on to the third box.
    ''' </summary>
    Private Sub tbxIP2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxIP2.TextChanged
        Dim strDecryptOut As String = Nothing
        Try
            If serverListBusy Then Exit Sub
            serverListBusy = True

            Dim mIP, str1, str2, str3, str4 As String
            Dim str5, str6, str7 As String
            Dim intTemp As Integer

            If miTempIndex >= 0 AndAlso miTempIndex < mTempList.Length Then

                str7 = tbxServerName.Text.Trim
                str6 = tbxLoginName.Text.Trim
                str5 = tbxServerPort.Text.Trim
                str1 = tbxIP1.Text.Trim
                str2 = tbxIP2.Text.Trim
                str3 = tbxIP3.Text.Trim
                str4 = tbxIP4.Text.Trim

                ' As for the first octet: "045" becomes "45", "999" becomes "255", "00" becomes
                ' "0", and non-numeric text becomes "0".
                If IsNumeric(str2) Then
                    If CInt(str2) > 0 Then
                        intTemp = CInt(str2)
                        If str2.Substring(0, 1) = "0" OrElse intTemp < 0 OrElse intTemp > 255 Then
                            If intTemp < 0 Then intTemp = 0
                            If intTemp > 255 Then intTemp = 255
                            str2 = intTemp.ToString
                            With tbxIP2
                                .Text = str2
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        End If
                    Else
                        If str2.Length > 1 Then
                            intTemp = CInt(str2)
                            str2 = intTemp.ToString
                            tbxIP2.Text = str2
                        End If
                    End If
                ElseIf str2.Length > 0 Then
                    str2 = "0"
                    tbxIP2.Text = str2
                End If
                ' The other three boxes are read as they stand for the parse; their text is not
                ' rewritten here.
                If Not IsNumeric(str1) Then str1 = "0"
                If Not IsNumeric(str2) Then str2 = "0"
                If Not IsNumeric(str3) Then str3 = "0"
                If Not IsNumeric(str4) Then str4 = "0"
                mIP = str1 & "." & str2 & "." & str3 & "." & str4
                ' The same entry is written by every octet handler, so the last edit in any box
                ' sets the whole address.
                mTempList(miTempIndex).IP = IPAddress.Parse(mIP)
                If str2.Length = 3 Then
                    With tbxIP3
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                End If
            End If
            serverListBusy = False
        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("Q>sAwM<N?Ug@OWUvAGGR?HhDW[SoPnNNXV@eHqwv^hrS@<TgzZsvv?P;^`BETxkQzolt@BAwcyu=DkoJuM_]r[", String.Empty, String.Empty, strDecryptOut) & ex.Message)
            serverListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same navigation as the first box, shifted one place. Separators and Right lead to
    ''' the third octet, and Left at the start returns to the first octet with its caret at the end.
    ''' </summary>
    Private Sub tbxIP2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxIP2.KeyDown
        Try
            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.Return, _
                System.Windows.Forms.Keys.Tab, _
                System.Windows.Forms.Keys.Space, _
                System.Windows.Forms.Keys.OemPeriod, _
                System.Windows.Forms.Keys.Decimal
                    e.Handled = True
                    With tbxIP3
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                Case System.Windows.Forms.Keys.Left
                    If tbxIP2.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxIP1
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Case System.Windows.Forms.Keys.Right
                    If tbxIP2.SelectionStart = tbxIP2.TextLength Then
                        e.Handled = True
                        With tbxIP3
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
    ''' Adds two moves to the first box's filter: Backspace in an empty or fully selected box steps
    ''' back to the first octet, and a 0 that completes the octet steps forward to the third.
    ''' </summary>
    Private Sub tbxIP2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxIP2.KeyPress
        Try
            If Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar)) Then
                e.Handled = True
            Else
                If labConnectionError.Text.Length > 0 Then labConnectionError.Text = String.Empty
                ' Asc 8 is Backspace. Focus crosses back only when there is nothing left to delete
                ' or everything is selected; the key itself is not marked handled.
                If Asc(e.KeyChar) = 8 Then
                    If tbxIP2.TextLength = 0 OrElse tbxIP2.SelectionLength = tbxIP2.TextLength Then
                        With tbxIP1
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                End If
                If tbxIP2.TextLength > 0 AndAlso e.KeyChar = "0" Then
                    ' With a positive value and the whole text selected, focus jumps to the third
                    ' box without the key being refused. With a value already 0, the new 0 is
                    ' refused and counts as finishing the octet, so typing "0" then "0" leaves 0
                    ' and moves to the third box.
                    If CInt(tbxIP2.Text) > 0 Then
                        If tbxIP2.SelectionLength < tbxIP2.TextLength Then
                            If tbxIP2.SelectionStart = 0 Then e.Handled = True
                        Else
                            With tbxIP3
                                If .Visible AndAlso .Enabled Then
                                    .SelectionStart = 0
                                    .SelectionLength = .TextLength
                                    .Focus()
                                End If
                            End With
                        End If
                    Else
                        e.Handled = True
                        With tbxIP3
                            If .Visible AndAlso .Enabled Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub tbxIP2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxIP2.LostFocus
        ' Uses the same empty-to-0 fill as the first octet.
        If tbxIP2.TextLength = 0 Then tbxIP2.Text = "0"
    End Sub

    ''' <summary>
    ''' Third-octet version of the normalise, store and advance handler; a three-digit value moves
    ''' on to the fourth box.
    ''' </summary>
    Private Sub tbxIP3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxIP3.TextChanged
        Dim strDecryptOut As String = Nothing
        Try
            If serverListBusy Then Exit Sub
            serverListBusy = True

            Dim mIP, str1, str2, str3, str4 As String
            Dim str5, str6, str7 As String
            Dim intTemp As Integer

            If miTempIndex >= 0 AndAlso miTempIndex < mTempList.Length Then

                str7 = tbxServerName.Text.Trim
                str6 = tbxLoginName.Text.Trim
                str5 = tbxServerPort.Text.Trim
                str1 = tbxIP1.Text.Trim
                str2 = tbxIP2.Text.Trim
                str3 = tbxIP3.Text.Trim
                str4 = tbxIP4.Text.Trim

                If IsNumeric(str3) Then
                    If CInt(str3) > 0 Then
                        intTemp = CInt(str3)
                        ' Example: "007" has the value 7 and starts with 0, so it is rewritten to
                        ' "7" with the caret at its end; its length is 1, so focus stays here.
                        If str3.Substring(0, 1) = "0" OrElse intTemp < 0 OrElse intTemp > 255 Then
                            If intTemp < 0 Then intTemp = 0
                            If intTemp > 255 Then intTemp = 255
                            str3 = intTemp.ToString
                            With tbxIP3
                                .Text = str3
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                            End With
                        End If
                    Else
                        If str3.Length > 1 Then
                            intTemp = CInt(str3)
                            str3 = intTemp.ToString
                            tbxIP3.Text = str3
                        End If
                    End If
                ElseIf str3.Length > 0 Then
                    str3 = "0"
                    tbxIP3.Text = str3
                End If
                If Not IsNumeric(str1) Then str1 = "0"
                If Not IsNumeric(str2) Then str2 = "0"
                If Not IsNumeric(str3) Then str3 = "0"
                If Not IsNumeric(str4) Then str4 = "0"
                mIP = str1 & "." & str2 & "." & str3 & "." & str4
                ' If the fourth box holds a value the parser rejects, this throws after the
                ' normalised third-octet text has already been written back, so the box shows the
                ' new text while the entry keeps its old IP.
                mTempList(miTempIndex).IP = IPAddress.Parse(mIP)
                If str3.Length = 3 Then
                    With tbxIP4
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                End If
            End If
            ' Cleared here on success; the Catch clears it on failure.
            serverListBusy = False
        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("LdAHP_R=silitCDLpM^SkjeIRZcQGMq_P=QgioDLdAdKeJFqSwv]n>MwHlXXotlWylCTP>ycnJGxOK?qSMj]][", String.Empty, String.Empty, strDecryptOut) & ex.Message)
            serverListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Navigation for the third box: separators and Right lead to the fourth octet, and Left at the
    ''' start returns to the second with its caret at the end.
    ''' </summary>
    Private Sub tbxIP3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxIP3.KeyDown
        Try
            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.Return, _
                System.Windows.Forms.Keys.Tab, _
                System.Windows.Forms.Keys.Space, _
                System.Windows.Forms.Keys.OemPeriod, _
                System.Windows.Forms.Keys.Decimal
                    e.Handled = True
                    With tbxIP4
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                Case System.Windows.Forms.Keys.Left
                    If tbxIP3.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxIP2
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Case System.Windows.Forms.Keys.Right
                    If tbxIP3.SelectionStart = tbxIP3.TextLength Then
                        e.Handled = True
                        With tbxIP4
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
    ''' Uses the same filter as the second box, with Backspace stepping back to the second octet and
    ''' a completing 0 stepping on to the fourth.
    ''' </summary>
    Private Sub tbxIP3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxIP3.KeyPress
        Try
            If Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar)) Then
                e.Handled = True
            Else
                If labConnectionError.Text.Length > 0 Then labConnectionError.Text = String.Empty
                ' Backspace with nothing left to delete, or with everything selected, crosses back
                ' to the second octet with its caret at the end.
                If Asc(e.KeyChar) = 8 Then
                    If tbxIP3.TextLength = 0 OrElse tbxIP3.SelectionLength = tbxIP3.TextLength Then
                        With tbxIP2
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                End If
                ' Examples: with "0" in the box, typing 0 is refused and focus goes to the fourth
                ' box; with "25" and the caret at 0, a 0 is refused; with "25" and the caret at
                ' the end, "250" is allowed, and TextChanged then moves on.
                If tbxIP3.TextLength > 0 AndAlso e.KeyChar = "0" Then
                    If CInt(tbxIP3.Text) > 0 Then
                        If tbxIP3.SelectionLength < tbxIP3.TextLength Then
                            If tbxIP3.SelectionStart = 0 Then e.Handled = True
                        Else
                            With tbxIP4
                                If .Visible AndAlso .Enabled Then
                                    .SelectionStart = 0
                                    .SelectionLength = .TextLength
                                    .Focus()
                                End If
                            End With
                        End If
                    Else
                        e.Handled = True
                        With tbxIP4
                            If .Visible AndAlso .Enabled Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub tbxIP3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxIP3.LostFocus
        ' Uses the same empty-to-0 fill as the other octets; TextChanged then stores the address
        ' again with this octet as 0.
        If tbxIP3.TextLength = 0 Then tbxIP3.Text = "0"
    End Sub


End Class
