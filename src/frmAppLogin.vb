' Presents an application password prompt that compares the typed password with the shared appPass
' value and allows at most three attempts, counted in the shared appLoginCount. Load hides the
' form, fills the button image list from the frmFlash resources, sets captions through Decrypt,
' then shows the form and hides winFlash. The OK button and the Enter key run the same check and
' report success through passValid and DialogResult OK. Running out of attempts or any exception
' ends with Cancel. The error label's colour doubles as state: red marks a failed attempt and is
' cleared by editing, while blue marks the hint shown from labPassHint.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Resources

Friend Class frmAppLogin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds three 52x20 button faces, as the mouse handlers use them: index 0 pressed, 1 normal, 2
    ''' hovered. It stays empty until Load fills it, so every image lookup relies on Load having
    ''' run.
    ''' </summary>
    Dim btn52x20 As New ImageList

    Private Sub frmAppLogin_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Const procName As String = "frmAppLogin_Load"

        Dim refText As String = Nothing

        Try
            ' Kept hidden while images and captions are set, and made visible only at the end of
            ' the Try, so an exception leaves the form hidden.
            Me.Visible = False

            Dim resources As ResourceManager
            ' The image stream is read from frmFlash's resources, not this form's, so the
            ' "btn52x20.ImageStream" entry must exist there.
            resources = New ResourceManager(GetType(frmFlash))

            With btn52x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(52, 20)
                .ImageStream = CType(resources.GetObject("btn52x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = Color.Transparent
            End With


            Me.btnOK.BackgroundImage = btn52x20.Images(1)
            Me.btnCancel.BackgroundImage = btn52x20.Images(1)

            Me.Text = Decrypt("kabj" + "KE\qx\\xJZbccAYCSMhicniaxzt]NoIbXIh?rvmllzbwW]I[", String.Empty, String.Empty, refText)
            Me.labAppPass.Text = Decrypt("UsSyG[GUaQ@p_^SD?_\MU_ZnjCnkv@aqwRMAKXLUj_l]N[", String.Empty, String.Empty, refText)
            ' The hint caption is set only when a hint exists; otherwise the label keeps its
            ' designer text.
            If passHint.Length > 0 Then
                Me.labPassHint.Text = Decrypt("KeCtgfBvxQB=" + "pre`IOf_p]O[", String.Empty, String.Empty, refText)
            End If

            Me.labError.Text = String.Empty

            Me.btnOK.Text = Decrypt("kY" + "qVmQGSDAEcHD`FXGm[]", String.Empty, String.Empty, refText)
            Me.btnCancel.Text = Decrypt("CII=i`TL>onS<==Zbk@wWgP]a[", String.Empty, String.Empty, refText)

            Me.Visible = True
            Me.Refresh()

        Catch ex As Exception
            If errMsgOn Then
                Dim errRefText As String = Nothing
                MessageBox.Show(Decrypt("stIBHxbUDpccATW]GCoUYL^ysjrNhdLnsEchFqbsv@hIH]DFHNB" + "ogue[]", String.Empty, String.Empty, errRefText) + ex.Message)
            End If
        Finally
            ' Runs whether or not loading succeeded, so winFlash is hidden once this prompt has
            ' loaded; the null check covers the case where it was never created.
            If winFlash IsNot Nothing Then
                If winFlash.Visible Then winFlash.Visible = False
            End If
        End Try

    End Sub

    Private Sub frmAppLogin_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing

        Const procName As String = "frmAppLogin_Closing"

        Dim refText As String = Nothing

        Try

        Catch ex As Exception
            If errMsgOn Then
                MessageBox.Show(Decrypt("GMgoZpmSydRLNZWH<LIoClu]cekjDfo;?nPuRhLeLG_cW\`=n_Bdg@fkow?[]", String.Empty, String.Empty, refText) + ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The same attempt logic appears in tbxAppPass_KeyPress, so changes must be made in both.
    ''' Trace: appLoginCount goes 0 to 1, 2, 3 over three attempts; the third failure finds it no
    ''' longer below 3 and disables input, and any later press returns Cancel.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click

        Const procName As String = "btnOK_Click"

        Dim refText As String = Nothing

        Try

            If appLoginCount < 3 Then
                appLoginCount = appLoginCount + 1
                Dim suppliedPass As String = Me.tbxAppPass.Text.Trim
                If suppliedPass.Length = 0 Then
                    ' Blank or whitespace-only input is replaced by a fixed Decrypt result, is
                    ' still compared, and still uses up an attempt.
                    suppliedPass = String.Intern(Decrypt(";pa@>M;" + "sMwJZdQD_su@paivutS`sGU;cIFcC" + "bztFfHFer^fPWPXjl]m[", String.Empty, String.Empty, refText))
                End If
                ' String.Equals on two strings is an ordinal, case-sensitive comparison; setting
                ' DialogResult to OK closes the form when it is shown modally.
                If String.Equals(suppliedPass, appPass) Then
                    passValid = True
                    Me.DialogResult = DialogResult.OK
                Else
                    passValid = False
                    Me.labError.ForeColor = Color.Red
                    Me.labError.Text = Decrypt("[dettpLHRw@dHd@lQbo" + ">\msjv>j>KEQJ[oywwDvMG]I[", String.Empty, String.Empty, refText)
                    ' The count is tested after the increment, so this decides whether the failure
                    ' just recorded was the last one allowed.
                    If appLoginCount < 3 Then
                        If passHint.Length > 0 Then
                            Me.labPassHint.Visible = True
                        End If
                        With Me.tbxAppPass
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End With
                    Else
                        ' Input is disabled, but Cancel stays enabled and DialogResult stays
                        ' unset, so the dialog remains open until the user cancels.
                        Me.tbxAppPass.Enabled = False
                        Me.labPassHint.Enabled = False
                        Me.btnOK.Enabled = False
                    End If
                End If
            Else
                Me.DialogResult = DialogResult.Cancel
            End If

        Catch ex As Exception

            ' Any exception during the check closes the dialog with Cancel instead of allowing a
            ' retry.
            Me.DialogResult = DialogResult.Cancel

        End Try

    End Sub

    Private Sub tbxAppPass_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbxAppPass.TextChanged

        ' Only red text is cleared, so a blue hint stays visible while the user types.
        If Me.labError.Text.Trim.Length > 0 Then
            If Me.labError.ForeColor.Equals(Color.Red) Then
                Me.labError.Text = String.Empty
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clicking into the box after any message discards the typed text; only a red message is also
    ''' removed.
    ''' </summary>
    Private Sub tbxAppPass_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbxAppPass.Click

        If Me.labError.Text.Trim.Length > 0 Then
            Me.tbxAppPass.Text = String.Empty
            If Me.labError.ForeColor.Equals(Color.Red) Then
                Me.labError.Text = String.Empty
            End If
        End If

    End Sub

    ''' <summary>
    ''' Performs the same check as btnOK_Click. Here the hint appears only when it has
    ''' non-whitespace content, and focus is requested only if the box is visible and enabled.
    ''' </summary>
    Private Sub tbxAppPass_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles tbxAppPass.KeyPress

        Const procName As String = "tbxAppPass_KeyPress"

        Dim refText As String = Nothing

        Try

            With e
                Const Enter As Short = 13
                Select Case Asc(.KeyChar)
                    Case Enter
                        If appLoginCount < 3 Then
                            appLoginCount = appLoginCount + 1
                            Dim suppliedPass As String = Me.tbxAppPass.Text.Trim
                            If suppliedPass.Length = 0 Then
                                suppliedPass = String.Intern(Decrypt(";pa@>M;" + "sMwJZdQD_su@paivutS`sGU;cIFcC" + "bztFfHFer^fPWPXjl]m[", String.Empty, String.Empty, refText))
                            End If
                            If String.Equals(suppliedPass, appPass) Then
                                passValid = True
                                Me.DialogResult = DialogResult.OK
                            Else
                                passValid = False
                                Me.labError.ForeColor = Color.Red
                                Me.labError.Text = Decrypt("[dettpLHRw@dHd@lQbo>\msjv" + ">j>KEQJ[oywwDvMG]I[", String.Empty, String.Empty, refText)
                                If appLoginCount < 3 Then
                                    If passHint.Trim.Length > 0 Then
                                        Me.labPassHint.Visible = True
                                    End If
                                    With Me.tbxAppPass
                                        .SelectionStart = 0
                                        .SelectionLength = .TextLength
                                        If .Visible AndAlso .Enabled Then
                                            .Focus()
                                        End If
                                    End With
                                Else
                                    Me.tbxAppPass.Enabled = False
                                    Me.labPassHint.Enabled = False
                                    Me.btnOK.Enabled = False
                                End If
                            End If
                        Else
                            Me.DialogResult = DialogResult.Cancel
                        End If

                End Select
            End With

        Catch ex As Exception

            Me.DialogResult = DialogResult.Cancel

        End Try

    End Sub

    ''' <summary>
    ''' KeyDown fires before KeyPress, so after a failure the first key, Enter included, empties the
    ''' box. Pressing Enter right after a failed attempt therefore submits blank input, which takes
    ''' the substitute value. Clearing Text also raises TextChanged.
    ''' </summary>
    Private Sub tbxAppPass_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tbxAppPass.KeyDown

        Const procName As String = "tbxAppPass_KeyDown"

        Try

            If Me.labError.Text.Trim.Length > 0 Then
                If Me.labError.ForeColor.Equals(Color.Red) Then
                    Me.labError.Text = String.Empty
                    Me.tbxAppPass.Text = String.Empty
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Blue marks the hint so that the TextChanged and KeyDown handlers leave it visible; the box
    ''' is emptied for a fresh entry.
    ''' </summary>
    Private Sub labPassHint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles labPassHint.Click

        Const procName As String = "btnPassHint_Click"

        Try

            Me.labError.ForeColor = Color.Blue
            Me.labError.Text = passHint

            Me.tbxAppPass.Text = String.Empty
            If Me.tbxAppPass.Visible AndAlso Me.tbxAppPass.Enabled Then
                Me.tbxAppPass.Focus()
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Ends the dialog without touching passValid, so it keeps whatever value it already held.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click

        Const procName As String = "btnCancel_Click"

        Me.DialogResult = DialogResult.Cancel

    End Sub

    ''' <summary>
    ''' Shows the pressed face. Because MouseUp changes nothing, the pressed face stays after
    ''' release until MouseLeave restores index 1 or MouseEnter shows index 2.
    ''' </summary>
    Private Sub btnOK_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles btnOK.MouseDown
        Me.btnOK.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnOK_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.MouseLeave
        Me.btnOK.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnOK_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.MouseEnter
        Me.btnOK.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnOK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseUp
    End Sub

    ''' <summary>
    ''' Uses the same image indices as the OK button: 0 while pressed, 1 after leaving, 2 while
    ''' hovered.
    ''' </summary>
    Private Sub btnCancel_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles btnCancel.MouseDown
        Me.btnCancel.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnCancel_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.MouseLeave
        Me.btnCancel.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnCancel_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.MouseEnter
        Me.btnCancel.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnCancel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseUp
    End Sub

End Class
