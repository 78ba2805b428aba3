' Runs a registration dialog that collects a name, an optional company, a numeric ID and a key
' split across four six-character boxes, and writes the result into global registration values.
' Load saves the current globals as backups, sets captions from Decrypt and clears the inputs.
' Closing restores those backups unless gbRegValid was set, and stores the window position in
' regLeft and regTop for the next Load. The TextChanged handlers re-check whether OK may be
' enabled and move focus forward when a box fills, while the KeyDown and KeyPress handlers move
' focus with the arrow keys, Enter, Tab and Backspace and filter and upper-case typed characters.
' The OK click normalises the inputs, calls RegValid when they differ from the backups, persists
' the data and closes on success, and counts tries toward a lockout on the third.
Option Strict On

Imports System.ComponentModel
Imports System.Resources

Friend Class frmRegistration

    ''' <summary>
    ''' Holds the three button face images loaded in Load: index 0 is shown on mouse down, 1 at rest
    ''' and after the pointer leaves, and 2 while the pointer is over a button.
    ''' </summary>
    Private btn52x20 As New ImageList
    ''' <summary>
    ''' Copies of the global registration values taken in Load. Closing writes them back when
    ''' registration did not succeed, and the OK click compares the new values against them so that
    ''' unchanged input never reaches RegValid.
    ''' </summary>
    Private sRegIDBak As String
    Private sRegNameBak As String
    Private sRegCompanyBak As String
    Private sLicenseKeyBak As String

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Hides the form during setup and shows it again only as the last step of the Try, so an
    ''' exception skips that final Visible = True and reports the error only when errMsgOn is set.
    ''' </summary>
    Private Sub frmRegistration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sMsg As String
        Try
            Me.Visible = False

            ' The image strip is read from the resources of frmFlash, not of this form, under the
            ' btn52x20 key, and is cut into 52 by 20 pixel images.
            Dim rm As New ResourceManager(GetType(frmFlash))
            With btn52x20
                .ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
                .ImageSize = New System.Drawing.Size(52, 20)
                .ImageStream = CType(rm.GetObject("btn52x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = System.Drawing.Color.Transparent
            End With

            ' Both buttons start with the resting image at index 1, the same one MouseLeave
            ' restores.
            btnRegOK.BackgroundImage = btn52x20.Images(1)
            btnRegCancel.BackgroundImage = btn52x20.Images(1)

            ' A negative stored position, which Closing stores for a window that was not in the
            ' normal state, is replaced by a centred one. For a working area 1024 pixels wide and
            ' a form 300 wide, (1024 - 300) \ 2 = 362, using integer division.
            If regLeft < 0 AndAlso regLeft <= Me.Width Then
                regLeft = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width) \ 2
            End If

            If regTop < 0 AndAlso regTop <= Me.Height Then
                regTop = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Height) \ 2
            End If

            Me.Left = regLeft
            Me.Top = regTop

            ' The captions of the form, the labels and both buttons are produced by Decrypt at run
            ' time instead of coming from the designer, and sMsg is passed along to each call.
            Me.Text = Decrypt(";FeRylRRWgCx[t=bsewbUlgCU\zTsjgbSr;lQ@U\^CbwFF[qy]r[", String.Empty, String.Empty, sMsg)
            labReg.Text = Decrypt("[C`qcSrWYa@]g]HyeOHyMcIH`LhEmzy]h[", String.Empty, String.Empty, sMsg)
            labRegName.Text = Decrypt("[sUqzCtlaPVpTKBf_JJJr][[", String.Empty, String.Empty, sMsg)
            labRegCompany.Text = Decrypt("K@Q@b_X<j``rmXJ;Y`l]lTzI[]A[", String.Empty, String.Empty, sMsg)
            labRegID.Text = Decrypt("xFQhZVftJIszrYDW_pNoz?t]K[", String.Empty, String.Empty, sMsg)
            labRegKey.Text = Decrypt("K@EnaDrxvY<VQNNb]_?mnChpo;Wx;CJ[]", String.Empty, String.Empty, sMsg)
            btnRegOK.Text = Decrypt("kYqVmQGSDAEcHD`FXGm[]", String.Empty, String.Empty, sMsg)
            btnRegCancel.Text = Decrypt("CII=i`TL>onS<==Zbk@wWgP]a[", String.Empty, String.Empty, sMsg)

            ' The backups must be taken before any input is accepted, because the OK click
            ' overwrites the globals even when RegValid later fails, and Closing relies on these
            ' copies to roll them back.
            sRegIDBak = gsRegID
            sRegNameBak = gsRegName
            sRegCompanyBak = gsRegCompany
            sLicenseKeyBak = gsLicenseKey

            ' The name is prefilled with the Windows user name while every other field starts
            ' empty, so OK cannot be enabled until the ID and all four key parts are typed in.
            tbxRegName.Text = Environment.UserName
            tbxRegCompany.Text = String.Empty
            tbxRegID.Text = String.Empty
            tbxRegKey1.Text = String.Empty
            tbxRegKey2.Text = String.Empty
            tbxRegKey3.Text = String.Empty
            tbxRegKey4.Text = String.Empty

            tbxRegName.Enabled = True
            tbxRegCompany.Enabled = True
            tbxRegID.Enabled = True
            tbxRegKey1.Enabled = True
            tbxRegKey2.Enabled = True
            tbxRegKey3.Enabled = True
            tbxRegKey4.Enabled = True
            ' OK starts disabled, and only the TextChanged handlers enable it once all of their
            ' length checks pass.
            btnRegOK.Enabled = False

            ' Selecting the whole prefilled name lets the first keystroke replace it.
            With tbxRegName
                .SelectionStart = 0
                .SelectionLength = .TextLength
                .Focus()
            End With

            Me.Visible = True
        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("KUUfBmbLlJl]DzJ<P<Tv=]I@v_naVpg`[VzW>iLBGTE=[tTMHaVMt=luTJU]>[", String.Empty, String.Empty, sMsg) + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every close, whether it comes from Cancel, from a successful OK click or from the
    ''' window frame.
    ''' </summary>
    Private Sub frmRegistration_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        Dim sMsg As String
        Try
            ' Unless the application is exiting, the error text is cleared, and when registration
            ' did not succeed the globals go back to the values saved in Load, undoing what a
            ' failed OK click wrote into them.
            If Not appExit Then
                labRegError.Text = String.Empty
                If Not gbRegValid Then
                    gsRegID = sRegIDBak
                    gsRegName = sRegNameBak
                    gsRegCompany = sRegCompanyBak
                    gsLicenseKey = sLicenseKeyBak
                End If
            End If

            ' Only a window in the normal state keeps its position. Otherwise negative values are
            ' stored, and the next Load detects them and centres the form instead.
            If Me.WindowState = FormWindowState.Normal Then
                regLeft = Me.Left
                regTop = Me.Top
            Else
                regLeft = -Me.Width
                regTop = -Me.Height
            End If
        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("KWY?BNGo;[HmXO==ZsvMxLzkA=SUSIOADeTpG=lj@u;gpENNYChPurvTRcGvozX]v[", String.Empty, String.Empty, sMsg) + ex.Message)
        Finally
            ' Forces a garbage collection after every close, including when an exception was
            ' caught.
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Enables OK only when the ID is not empty, the trimmed name has at least 3 characters and
    ''' each key part has at least 6. For example, a name of "Al" keeps OK disabled even when every
    ''' other field is complete. Each of the other TextChanged handlers repeats the same test, so an
    ''' edit in any field updates the button.
    ''' </summary>
    Private Sub tbxRegName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRegName.TextChanged
        Dim sRegID As String = tbxRegID.Text.Trim()
        Dim sRegNm As String = tbxRegName.Text.Trim()
        Dim sRegKey1 As String = tbxRegKey1.Text.Trim()
        Dim sRegKey2 As String = tbxRegKey2.Text.Trim()
        Dim sRegKey3 As String = tbxRegKey3.Text.Trim()
        Dim sRegKey4 As String = tbxRegKey4.Text.Trim()
        Try
            If sRegID.Length = 0 OrElse _
                sRegNm.Length < 3 OrElse _
                sRegKey1.Length < 6 OrElse _
                sRegKey2.Length < 6 OrElse _
                sRegKey3.Length < 6 OrElse _
                sRegKey4.Length < 6 Then
                btnRegOK.Enabled = False
            Else
                btnRegOK.Enabled = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enter and Tab are consumed and move to the company box with its text selected. Left at the
    ''' start of the text jumps to Cancel, and Right at the end moves to the company box with the
    ''' caret at its start. Setting Handled keeps the box from also acting on the key.
    ''' </summary>
    Private Sub tbxRegName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxRegName.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.Handled = True
                    With tbxRegCompany
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                Case Keys.Left
                    If Me.tbxRegName.SelectionStart = 0 Then
                        e.Handled = True
                        If btnRegCancel.Visible AndAlso btnRegCancel.Enabled Then btnRegCancel.Focus()
                    End If
                Case Keys.Right
                    If Me.tbxRegName.SelectionStart = Me.tbxRegName.TextLength Then
                        e.Handled = True
                        With tbxRegCompany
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
    ''' Any character typed into the name clears the error message left by a failed OK click.
    ''' </summary>
    Private Sub tbxRegName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRegName.KeyPress
        Try
            If labRegError.Text.Length > 0 Then labRegError.Text = String.Empty
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only the shared OK check ignores the company, so editing it never changes whether OK is
    ''' enabled.
    ''' </summary>
    Private Sub tbxRegCompany_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxRegCompany.TextChanged
        Try

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the name box. Enter and Tab go forward to the ID box, and Left
    ''' at position 0 returns to the name box with the caret at its end.
    ''' </summary>
    Private Sub tbxRegCompany_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxRegCompany.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.Handled = True
                    With tbxRegID
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                Case Keys.Left
                    If Me.tbxRegCompany.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxRegName
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Case Keys.Right
                    If Me.tbxRegCompany.SelectionStart = Me.tbxRegCompany.TextLength Then
                        e.Handled = True
                        With tbxRegID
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
    ''' Clears a previous error message when the company changes.
    ''' </summary>
    Private Sub tbxRegCompany_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRegCompany.KeyPress
        Try
            If labRegError.Text.Length > 0 Then labRegError.Text = String.Empty
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Besides the OK check, moves to the first key part as soon as the trimmed ID reaches exactly
    ''' 20 characters. An ID of 19 or 21 characters does not move focus.
    ''' </summary>
    Private Sub tbxRegID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRegID.TextChanged
        Try
            Dim sRegID As String = tbxRegID.Text.Trim()
            Dim sRegNm As String = tbxRegName.Text.Trim()
            Dim sRegKey1 As String = tbxRegKey1.Text.Trim()
            Dim sRegKey2 As String = tbxRegKey2.Text.Trim()
            Dim sRegKey3 As String = tbxRegKey3.Text.Trim()
            Dim sRegKey4 As String = tbxRegKey4.Text.Trim()

            If sRegID.Length = 0 OrElse _
                sRegNm.Length < 3 OrElse _
                sRegKey1.Length < 6 OrElse _
                sRegKey2.Length < 6 OrElse _
                sRegKey3.Length < 6 OrElse _
                sRegKey4.Length < 6 Then
                btnRegOK.Enabled = False
            Else
                btnRegOK.Enabled = True
            End If

            If sRegID.Length = 20 Then
                With tbxRegKey1
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enter, Tab and Right at the end of the text go forward to the first key part. Left at
    ''' position 0 returns to the end of the company box.
    ''' </summary>
    Private Sub tbxRegID_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxRegID.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.Handled = True
                    With tbxRegKey1
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                Case Keys.Left
                    If Me.tbxRegID.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxRegCompany
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Case Keys.Right
                    If Me.tbxRegID.SelectionStart = Me.tbxRegID.TextLength Then
                        e.Handled = True
                        With tbxRegKey1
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
    ''' Swallows any key that is neither a digit nor a control character such as Backspace. Pasted
    ''' text does not pass through KeyPress, and the OK click still checks IsNumeric and keeps only
    ''' digits.
    ''' </summary>
    Private Sub tbxRegID_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRegID.KeyPress
        Try
            If Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar)) Then
                e.Handled = True
            Else
                If labRegError.Text.Length > 0 Then labRegError.Text = String.Empty
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves to the second part when this one holds exactly 6 characters after trimming, which is
    ''' the most that KeyPress lets a typed entry reach.
    ''' </summary>
    Private Sub tbxRegKey1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRegKey1.TextChanged
        Try
            Dim sRegID As String = tbxRegID.Text.Trim()
            Dim sRegNm As String = tbxRegName.Text.Trim()
            Dim sRegKey1 As String = tbxRegKey1.Text.Trim()
            Dim sRegKey2 As String = tbxRegKey2.Text.Trim()
            Dim sRegKey3 As String = tbxRegKey3.Text.Trim()
            Dim sRegKey4 As String = tbxRegKey4.Text.Trim()

            If sRegID.Length = 0 OrElse _
                sRegNm.Length < 3 OrElse _
                sRegKey1.Length < 6 OrElse _
                sRegKey2.Length < 6 OrElse _
                sRegKey3.Length < 6 OrElse _
                sRegKey4.Length < 6 Then
                btnRegOK.Enabled = False
            Else
                btnRegOK.Enabled = True
            End If

            If sRegKey1.Length = 6 Then
                With tbxRegKey2
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Left leaves for the end of the ID box only when the caret is at position 0 and the part is
    ''' full at 6 characters. In a shorter part, Left keeps its normal behaviour.
    ''' </summary>
    Private Sub tbxRegKey1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxRegKey1.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.Handled = True
                    With tbxRegKey2
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                Case Keys.Left
                    If Me.tbxRegKey1.SelectionStart = 0 AndAlso Me.tbxRegKey1.TextLength = 6 Then
                        e.Handled = True
                        With tbxRegID
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Case Keys.Right
                    If Me.tbxRegKey1.SelectionStart = Me.tbxRegKey1.TextLength Then
                        e.Handled = True
                        With tbxRegKey2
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
    ''' Rejects anything that is neither a letter, a digit nor a control character. Letters and
    ''' digits are marked handled so the box does not insert them itself; this handler inserts the
    ''' upper-cased character, passed through TextOnly, in place of the current selection. Control
    ''' characters are not marked handled, so the box still processes them.
    ''' </summary>
    Private Sub tbxRegKey1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRegKey1.KeyPress
        Dim iSelEnd, iSelStart As Integer
        Dim sPre, sPost, sKey, sNewVal As String

        Try
            If Not (Char.IsLetterOrDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar)) Then
                e.Handled = True
            Else
                If Char.IsLetterOrDigit(e.KeyChar) Then e.Handled = True
                If labRegError.Text.Length > 0 Then labRegError.Text = String.Empty
                ' For text "AB12" with the selection starting at 2 and 1 character long, typing
                ' "x" gives sPre = "AB", sPost = Substring(3, 1) = "2", and the new value "AB" +
                ' TextOnly("X") + "2".
                iSelStart = Me.tbxRegKey1.SelectionStart
                iSelEnd = iSelStart + Me.tbxRegKey1.SelectionLength
                sKey = TextOnly(Char.ToUpper(e.KeyChar))
                If iSelStart > 0 Then
                    sPre = Me.tbxRegKey1.Text.Substring(0, iSelStart)
                Else
                    sPre = String.Empty
                End If
                If iSelEnd < Me.tbxRegKey1.Text.Length Then
                    sPost = Me.tbxRegKey1.Text.Substring(iSelEnd, Me.tbxRegKey1.Text.Length - iSelEnd)
                Else
                    sPost = String.Empty
                End If
                sNewVal = sPre + sKey + sPost
                ' An edit that would make the part longer than 6 characters is dropped. Because
                ' the key was already marked handled, a full part with no selection stays
                ' unchanged, while typing over a selected character still replaces it.
                If sNewVal.Length <= 6 Then
                    With Me.tbxRegKey1
                        ' Assigning Text raises TextChanged, which may already move focus to the
                        ' next part once the length reaches 6. The caret of this box is set after
                        ' that, to sit just past the inserted text.
                        .Text = sNewVal
                        .SelectionLength = 0
                        .SelectionStart = iSelStart + sKey.Length
                    End With
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves to the third part when this one holds exactly 6 characters.
    ''' </summary>
    Private Sub tbxRegKey2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRegKey2.TextChanged
        Try
            Dim sRegID As String = tbxRegID.Text.Trim()
            Dim sRegNm As String = tbxRegName.Text.Trim()
            Dim sRegKey1 As String = tbxRegKey1.Text.Trim()
            Dim sRegKey2 As String = tbxRegKey2.Text.Trim()
            Dim sRegKey3 As String = tbxRegKey3.Text.Trim()
            Dim sRegKey4 As String = tbxRegKey4.Text.Trim()

            If sRegID.Length = 0 OrElse _
                sRegNm.Length < 3 OrElse _
                sRegKey1.Length < 6 OrElse _
                sRegKey2.Length < 6 OrElse _
                sRegKey3.Length < 6 OrElse _
                sRegKey4.Length < 6 Then
                btnRegOK.Enabled = False
            Else
                btnRegOK.Enabled = True
            End If

            If sRegKey2.Length = 6 Then
                With tbxRegKey3
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Navigation matches the first part. Left at position 0 in a full part goes back to the end of
    ''' the first part.
    ''' </summary>
    Private Sub tbxRegKey2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxRegKey2.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.Handled = True
                    With tbxRegKey3
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                Case Keys.Left
                    If Me.tbxRegKey2.SelectionStart = 0 AndAlso Me.tbxRegKey2.TextLength = 6 Then
                        e.Handled = True
                        With tbxRegKey1
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Case Keys.Right
                    If Me.tbxRegKey2.SelectionStart = Me.tbxRegKey2.TextLength Then
                        e.Handled = True
                        With tbxRegKey3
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
    ''' Works like the first part, with one addition: Backspace in an empty part steps back to the
    ''' end of the previous part instead of editing.
    ''' </summary>
    Private Sub tbxRegKey2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRegKey2.KeyPress
        Dim iSelEnd, iSelStart As Integer
        Dim sPre, sPost, sKey, sNewVal As String

        Try
            If Not (Char.IsLetterOrDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar)) Then
                e.Handled = True
            Else
                If Char.IsLetterOrDigit(e.KeyChar) Then e.Handled = True
                If labRegError.Text.Length > 0 Then labRegError.Text = String.Empty
                ' Asc value 8 is the Backspace character, which reaches this point because control
                ' characters pass the filter above.
                If Asc(e.KeyChar) = 8 AndAlso Me.tbxRegKey2.TextLength = 0 Then
                    With tbxRegKey1
                        If .Visible AndAlso .Enabled Then
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                            .Focus()
                        End If
                    End With
                Else
                    iSelStart = Me.tbxRegKey2.SelectionStart
                    iSelEnd = iSelStart + Me.tbxRegKey2.SelectionLength
                    sKey = TextOnly(Char.ToUpper(e.KeyChar))
                    If iSelStart > 0 Then
                        sPre = Me.tbxRegKey2.Text.Substring(0, iSelStart)
                    Else
                        sPre = String.Empty
                    End If
                    If iSelEnd < Me.tbxRegKey2.Text.Length Then
                        sPost = Me.tbxRegKey2.Text.Substring(iSelEnd, Me.tbxRegKey2.Text.Length - iSelEnd)
                    Else
                        sPost = String.Empty
                    End If
                    sNewVal = sPre + sKey + sPost
                    If sNewVal.Length <= 6 Then
                        With Me.tbxRegKey2
                            .Text = sNewVal
                            .SelectionLength = 0
                            .SelectionStart = iSelStart + sKey.Length
                        End With
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves to the last part when this one holds exactly 6 characters.
    ''' </summary>
    Private Sub tbxRegKey3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRegKey3.TextChanged
        Try
            Dim sRegID As String = tbxRegID.Text.Trim()
            Dim sRegNm As String = tbxRegName.Text.Trim()
            Dim sRegKey1 As String = tbxRegKey1.Text.Trim()
            Dim sRegKey2 As String = tbxRegKey2.Text.Trim()
            Dim sRegKey3 As String = tbxRegKey3.Text.Trim()
            Dim sRegKey4 As String = tbxRegKey4.Text.Trim()

            If sRegID.Length = 0 OrElse _
                sRegNm.Length < 3 OrElse _
                sRegKey1.Length < 6 OrElse _
                sRegKey2.Length < 6 OrElse _
                sRegKey3.Length < 6 OrElse _
                sRegKey4.Length < 6 Then
                btnRegOK.Enabled = False
            Else
                btnRegOK.Enabled = True
            End If

            If sRegKey3.Length = 6 Then
                With tbxRegKey4
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enter, Tab and Right at the end of the text go to the last part. Left at position 0 in a
    ''' full part returns to the end of the second part.
    ''' </summary>
    Private Sub tbxRegKey3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxRegKey3.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.Handled = True
                    With tbxRegKey4
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                Case Keys.Left
                    If Me.tbxRegKey3.SelectionStart = 0 AndAlso Me.tbxRegKey3.TextLength = 6 Then
                        e.Handled = True
                        With tbxRegKey2
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Case Keys.Right
                    If Me.tbxRegKey3.SelectionStart = Me.tbxRegKey3.TextLength Then
                        e.Handled = True
                        With tbxRegKey4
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
    ''' Works like the second part's handler, stepping back to the second part on Backspace in an
    ''' empty box.
    ''' </summary>
    Private Sub tbxRegKey3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRegKey3.KeyPress
        Dim iSelEnd, iSelStart As Integer
        Dim sPre, sPost, sKey, sNewVal As String

        Try
            If Not (Char.IsLetterOrDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar)) Then
                e.Handled = True
            Else
                If Char.IsLetterOrDigit(e.KeyChar) Then e.Handled = True
                If labRegError.Text.Length > 0 Then labRegError.Text = String.Empty
                If Asc(e.KeyChar) = 8 AndAlso Me.tbxRegKey3.TextLength = 0 Then
                    With tbxRegKey2
                        If .Visible AndAlso .Enabled Then
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                            .Focus()
                        End If
                    End With
                Else
                    iSelStart = Me.tbxRegKey3.SelectionStart
                    iSelEnd = iSelStart + Me.tbxRegKey3.SelectionLength
                    sKey = TextOnly(Char.ToUpper(e.KeyChar))
                    If iSelStart > 0 Then
                        sPre = Me.tbxRegKey3.Text.Substring(0, iSelStart)
                    Else
                        sPre = String.Empty
                    End If
                    If iSelEnd < Me.tbxRegKey3.Text.Length Then
                        sPost = Me.tbxRegKey3.Text.Substring(iSelEnd, Me.tbxRegKey3.Text.Length - iSelEnd)
                    Else
                        sPost = String.Empty
                    End If
                    sNewVal = sPre + sKey + sPost
                    If sNewVal.Length <= 6 Then
                        With Me.tbxRegKey3
                            .Text = sNewVal
                            .SelectionLength = 0
                            .SelectionStart = iSelStart + sKey.Length
                        End With
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' When the last part reaches 6 characters, focus goes to OK if it is enabled, which needs
    ''' every other check to pass. Otherwise focus returns to the end of the name box.
    ''' </summary>
    Private Sub tbxRegKey4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRegKey4.TextChanged
        Try
            Dim sRegID As String = tbxRegID.Text.Trim()
            Dim sRegNm As String = tbxRegName.Text.Trim()
            Dim sRegKey1 As String = tbxRegKey1.Text.Trim()
            Dim sRegKey2 As String = tbxRegKey2.Text.Trim()
            Dim sRegKey3 As String = tbxRegKey3.Text.Trim()
            Dim sRegKey4 As String = tbxRegKey4.Text.Trim()

            If sRegID.Length = 0 OrElse _
                sRegNm.Length < 3 OrElse _
                sRegKey1.Length < 6 OrElse _
                sRegKey2.Length < 6 OrElse _
                sRegKey3.Length < 6 OrElse _
                sRegKey4.Length < 6 Then
                btnRegOK.Enabled = False
            Else
                btnRegOK.Enabled = True
            End If

            If sRegKey4.Length = 6 Then
                If btnRegOK.Visible AndAlso btnRegOK.Enabled Then
                    btnRegOK.Focus()
                Else
                    With tbxRegName
                        If .Visible AndAlso .Enabled Then
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                            .Focus()
                        End If
                    End With
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enter, Tab and Right at the end of the text go to OK only while it is enabled, with no other
    ''' target. Left at position 0 in a full part returns to the third part.
    ''' </summary>
    Private Sub tbxRegKey4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxRegKey4.KeyDown

        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.Handled = True
                    If btnRegOK.Enabled Then btnRegOK.Focus()
                Case Keys.Left
                    If Me.tbxRegKey4.SelectionStart = 0 AndAlso Me.tbxRegKey4.TextLength = 6 Then
                        e.Handled = True
                        With tbxRegKey3
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Case Keys.Right
                    If Me.tbxRegKey4.SelectionStart = Me.tbxRegKey4.TextLength Then
                        e.Handled = True
                        If btnRegOK.Visible AndAlso btnRegOK.Enabled Then
                            btnRegOK.Focus()
                        End If
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same insertion logic as the other key parts. Backspace in an empty box returns to the third
    ''' part.
    ''' </summary>
    Private Sub tbxRegKey4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRegKey4.KeyPress
        Dim iSelEnd, iSelStart As Integer
        Dim sPre, sPost, sKey, sNewVal As String

        Try
            If Not (Char.IsLetterOrDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar)) Then
                e.Handled = True
            Else
                If Char.IsLetterOrDigit(e.KeyChar) Then e.Handled = True
                If labRegError.Text.Length > 0 Then labRegError.Text = String.Empty
                If Asc(e.KeyChar) = 8 AndAlso Me.tbxRegKey4.TextLength = 0 Then
                    ' Here the caret of the third part is placed before the visibility check, so
                    ' it moves even when that box cannot take focus.
                    With tbxRegKey3
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                        If .Visible AndAlso .Enabled Then .Focus()
                    End With
                Else
                    iSelStart = Me.tbxRegKey4.SelectionStart
                    iSelEnd = iSelStart + Me.tbxRegKey4.SelectionLength
                    sKey = TextOnly(Char.ToUpper(e.KeyChar))
                    If iSelStart > 0 Then
                        sPre = Me.tbxRegKey4.Text.Substring(0, iSelStart)
                    Else
                        sPre = String.Empty
                    End If
                    If iSelEnd < Me.tbxRegKey4.Text.Length Then
                        sPost = Me.tbxRegKey4.Text.Substring(iSelEnd, Me.tbxRegKey4.Text.Length - iSelEnd)
                    Else
                        sPost = String.Empty
                    End If
                    sNewVal = sPre + sKey + sPost
                    If sNewVal.Length <= 6 Then
                        With Me.tbxRegKey4
                            .Text = sNewVal
                            .SelectionLength = 0
                            .SelectionStart = iSelStart + sKey.Length
                        End With
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The rollback of the globals and the saving of the position happen in the Closing handler
    ''' that Close raises.
    ''' </summary>
    Private Sub btnRegCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Left is swallowed so focus stays on Cancel. Right moves to OK only when OK is enabled.
    ''' </summary>
    Private Sub btnRegCancel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnRegCancel.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Left
                    e.Handled = True
                Case Keys.Right
                    e.Handled = True
                    If btnRegOK.Visible AndAlso btnRegOK.Enabled Then
                        btnRegOK.Focus()
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Normalises the inputs into the global registration values, validates them, and on success
    ''' persists them and closes the form. Every click that reaches the end increments the try
    ''' counter and shows the error text.
    ''' </summary>
    Private Sub btnRegOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegOK.Click
        ' A Static local, so the try count survives between clicks on this form instance.
        Static iTries As Integer = 0
        Dim bError As Boolean
        Dim sMsg As String

        Try
            bError = False
            String.Intern(sRegIDBak)
            String.Intern(sRegNameBak)
            String.Intern(sRegCompanyBak)
            String.Intern(sLicenseKeyBak)
            Dim sRegID As String = tbxRegID.Text.Trim()
            Dim sRegNm As String = tbxRegName.Text.Trim()
            Dim sRegCom As String = tbxRegCompany.Text.Trim()
            Dim sRegKey1 As String = tbxRegKey1.Text.Trim()
            Dim sRegKey2 As String = tbxRegKey2.Text.Trim()
            Dim sRegKey3 As String = tbxRegKey3.Text.Trim()
            Dim sRegKey4 As String = tbxRegKey4.Text.Trim()

            ' Checks run in two tiers: first any empty field except the company, then a name
            ' shorter than 3 characters, an ID that IsNumeric rejects, or a key part under 6
            ' characters. Either tier sets bError, and the click goes straight to the failure
            ' message.
            If sRegID.Length = 0 OrElse _
                sRegNm.Length = 0 OrElse _
                sRegKey1.Length = 0 OrElse _
                sRegKey2.Length = 0 OrElse _
                sRegKey3.Length = 0 OrElse _
                sRegKey4.Length = 0 Then
                bError = True
            ElseIf sRegNm.Length < 3 OrElse _
                Not IsNumeric(sRegID) OrElse _
                sRegKey1.Length < 6 OrElse _
                sRegKey2.Length < 6 OrElse _
                sRegKey3.Length < 6 OrElse _
                sRegKey4.Length < 6 Then
                bError = True
            End If

            If Not bError Then
                gsRegID = String.Empty
                Dim bi As System.Text.StringBuilder = New System.Text.StringBuilder
                Dim glbInt1, glbInt2, i As Integer
                ' Keeps only the characters "0" to "9" from the ID. For "-123", which IsNumeric
                ' accepts, the sign is dropped and gsRegID becomes "123".
                For i = 0 To sRegID.Length - 1
                    glbInt1 = Asc(sRegID.Substring(i, 1))
                    If glbInt1 >= Asc("0"c) AndAlso glbInt1 <= Asc("9"c) Then
                        bi.Append(Chr(glbInt1))
                    End If
                Next
                gsRegID = bi.ToString

                gsRegName = String.Empty
                bi = New System.Text.StringBuilder
                glbInt2 = 0
                ' Keeps printable ASCII codes 32 to 126 and collapses runs of spaces. glbInt2
                ' holds the previous raw character, so "Ann  Lee" becomes "Ann Lee". A dropped
                ' character such as a tab still counts as the previous character, so a space after
                ' it is kept.
                For i = 0 To sRegNm.Length - 1
                    glbInt1 = Asc(sRegNm.Substring(i, 1))
                    If glbInt1 >= 32 AndAlso glbInt1 < 127 Then
                        If glbInt1 = 32 Then
                            If glbInt2 <> 32 Then bi.Append(Chr(glbInt1))
                        Else
                            bi.Append(Chr(glbInt1))
                        End If
                    End If
                    glbInt2 = glbInt1
                Next
                gsRegName = String.Intern(bi.ToString)

                gsRegCompany = String.Empty
                bi = New System.Text.StringBuilder
                ' The company goes through the same filter. An empty company yields an empty
                ' string, which passes the checks because the company is optional.
                If sRegCom.Length > 0 Then
                    glbInt2 = 0
                    For i = 0 To sRegCom.Length - 1
                        glbInt1 = Asc(sRegCom.Substring(i, 1))
                        If glbInt1 >= 32 AndAlso glbInt1 < 127 Then
                            If glbInt1 = 32 Then
                                If glbInt2 <> 32 Then bi.Append(Chr(glbInt1))
                            Else
                                bi.Append(Chr(glbInt1))
                            End If
                        End If
                        glbInt2 = glbInt1
                    Next
                End If
                gsRegCompany = String.Intern(bi.ToString)

                ' The four parts are joined without separators, so four 6-character parts give a
                ' 24-character key.
                Dim sKey As System.String = sRegKey1 + sRegKey2 + sRegKey3 + sRegKey4
                gsLicenseKey = String.Intern(sKey)

                ' RegValid is called only when at least one normalised value differs from its
                ' backup. Resubmitting the registration that is already stored goes straight to
                ' the failure message.
                If Not String.Equals(gsRegID, sRegIDBak) OrElse _
                    Not String.Equals(gsRegName, sRegNameBak) OrElse _
                    Not String.Equals(gsRegCompany, sRegCompanyBak) OrElse _
                    Not String.Equals(gsLicenseKey, sLicenseKeyBak) Then

                    ' Receives the normalised values together with gsProduct.
                    If RegValid(gsRegID, gsRegName, gsRegCompany, gsLicenseKey, gsProduct) Then

                        ' On success, the string from BuildRegDataStr is written to a file under
                        ' gsWinPath and to a value under HKEY_CURRENT_USER whose path and name
                        ' come from Decrypt. The Boolean results of both writes lead to no
                        ' different action.
                        Dim sErrMsgFile As String = gsWinPath + "\" + Decrypt("KEnBdwb`gX<@HONw[?qtbHHk;]F[", String.Empty, String.Empty, sMsg)
                        Dim sReg As String = BuildRegDataStr(gsRegID, gsRegName, gsRegCompany, gsLicenseKey, gsJInstallDay, gsComputerName)
                        If CreateFile(sErrMsgFile, sReg) = True Then

                        Else

                        End If

                        Dim keyPath As String = Decrypt("kfiq>P_;V;IhezZAom@AKTXZjfATxyeu\_UCMp@JsLYqqT_cTtjMM_rDOciwbgalwINmBDWhO]i[", String.Empty, String.Empty, sMsg)
                        Dim keyName As String = Decrypt("K_rTOgCHAe=]EBD\pppM^HCmA]@[", String.Empty, String.Empty, sMsg)
                        If UpdateKey(Microsoft.Win32.Registry.CurrentUser, keyPath, keyName, sReg) = True Then

                        Else

                        End If

                        ' gbRegValid must be set before Close, so that the Closing handler keeps
                        ' the new globals instead of restoring the backups.
                        gbRegValid = True
                        localKeyID = GetKeyID()
                        Me.Close()
                    End If
                End If
            End If

            ' The count is compared with 3 only for equality. On the third try all inputs and OK
            ' are disabled, and with OK disabled the count cannot climb further.
            iTries += 1
            labRegError.Text = Decrypt("GtU?wFKJsmxbBIOXsxw>ffUTeSWKZ\dhRqJpaAh`BS=aC>tnxlgscmq[]", String.Empty, String.Empty, sMsg)
            If iTries = 3 Then
                tbxRegName.Enabled = False
                tbxRegCompany.Enabled = False
                tbxRegID.Enabled = False
                tbxRegKey1.Enabled = False
                tbxRegKey2.Enabled = False
                tbxRegKey3.Enabled = False
                tbxRegKey4.Enabled = False
                btnRegOK.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the arrow handling of Cancel. Left moves to Cancel when it is available, and Right
    ''' is swallowed.
    ''' </summary>
    Private Sub btnRegOK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnRegOK.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Left
                    e.Handled = True
                    If btnRegCancel.Visible AndAlso btnRegCancel.Enabled Then
                        btnRegCancel.Focus()
                    End If
                Case Keys.Right
                    e.Handled = True
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' bInside blocks a second run while one is in progress. It is cleared after the Shell call and
    ''' again in the Catch.
    ''' </summary>
    Private Sub lnkObnoVio_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkObnoVio.LinkClicked
        Static bInside As Boolean = False
        Dim sErr, sMsg As String

        Try
            If Not bInside Then
                bInside = True
                Dim sS As String
                Dim lRet As Integer = 0
                sS = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                ' The program path is the Program Files folder joined with a suffix from Decrypt.
                Dim sPath As String = sS + Decrypt("@eYGrKyLfHADajWXIV>AYwaLfnddUPhVQX;RJA]t>WlccAQelS[WtsAFLK]\olwXPWkKqgrRzFQvrOV]\[", String.Empty, String.Empty, sErr)
                ' Shell returns the ID of the started process. A result of 0 leads to a message
                ' box through MsgWin, with its title and text from Decrypt.
                lRet = Shell(sPath, AppWinStyle.MaximizedFocus)
                If lRet = 0 Then
                    sS = Decrypt("LBipRTWDXZ<CnhmbBMtAFdDYrPY_\I?wmEczOYzBx><PzrQvtSaueEKuzaH^BJnc;Vb=W_T]s[", String.Empty, String.Empty, sErr)
                    sMsg = Decrypt("okGrrcxcqhC_AYBvB>FYjvR_<^AVfZwRc?Kr]_ILxOqAb<^JVFn\oI;>Uip_?lew^XzEDFm@ryz[]", String.Empty, String.Empty, sErr)
                    MsgWin(sMsg, sS, 0, 4)
                End If
                bInside = False
                If labReg.Visible AndAlso labReg.Visible Then labReg.Focus()
            End If
        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("ckPeOsVxQca>L`kpf]aNm`psfwFdY`;y`vra`MHMYjz\Z@;AIgQ;>WNRG[hhpqfJ<jtX\kKxPRaHDBvdrT@[]", String.Empty, String.Empty, sErr) + ex.Message)
            bInside = False
        End Try
    End Sub

    ''' <summary>
    ''' Shows the pressed image, index 0. MouseLeave or MouseEnter later replaces it.
    ''' </summary>
    Private Sub btnRegOK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRegOK.MouseDown
        btnRegOK.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnRegOK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRegOK.MouseLeave
        btnRegOK.BackgroundImage = btn52x20.Images(1)
    End Sub

    ''' <summary>
    ''' Shows the hover image, index 2, while the pointer is over OK.
    ''' </summary>
    Private Sub btnRegOK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRegOK.MouseEnter
        btnRegOK.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnRegOK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRegOK.MouseUp

    End Sub

    ''' <summary>
    ''' The Cancel button uses the same three images as OK: 0 pressed, 1 at rest and 2 on hover.
    ''' </summary>
    Private Sub btnRegCancel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRegCancel.MouseDown
        btnRegCancel.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnRegCancel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRegCancel.MouseLeave
        btnRegCancel.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnRegCancel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRegCancel.MouseEnter
        btnRegCancel.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnRegCancel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRegCancel.MouseUp

    End Sub

End Class
