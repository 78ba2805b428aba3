' Lets the user replace the password held on the shared localServer object, showing its current
' trimmed value and taking a new one. Clicking OK or pressing Enter in the new-password box
' compares the trimmed old and new values. An unchanged value closes with Cancel, and a changed
' value is written only after the user answers Yes in a MsgWin confirmation. Captions come from
' modRegOps.Decrypt at load time. Both buttons swap background images from a shared three-image
' list as the mouse moves over them.
Partial Friend Class frmSetSvrPass
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

    ''' <summary>
    ''' Holds the button images: index 0 is shown on mouse down, 1 at rest and on leave, and 2 on
    ''' enter and mouse up. The Load handler fills it, so the mouse handlers rely on Load having run
    ''' first.
    ''' </summary>
    Private btn52x20 As ImageList = New ImageList
    Private Sub frmSetSvrPass_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            ' The form stays hidden while images and captions are set and is shown at the end. If
            ' any step throws, Visible = True is skipped and only the error message appears, when
            ' errMsgOn is set.
            Visible = False
            ' The image stream is read from frmFlash's resources rather than this form's, so this
            ' form depends on that resource entry existing there.
            Dim rs As New Resources.ResourceManager(GetType(frmFlash))
            With btn52x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(52, 20)
                .ImageStream = CType(rs.GetObject("btn52x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = Color.Transparent
            End With
            btnOK.BackgroundImage = btn52x20.Images.Item(1)
            btnCancel.BackgroundImage = btn52x20.Images.Item(1)
            Text = modRegOps.Decrypt("KV@CgePLybyhDWJ]wHUSo^tJXMRQIyYEWEfAcsTTIUg`ZyA[]", String.Empty, String.Empty, String.Empty)
            labCurrentSvrPass.Text = modRegOps.Decrypt("kb[R[eLCd[;`jJRZ>kweYQsfmixVvaMU]hO=d]>[", String.Empty, String.Empty, String.Empty)
            labNewSvrPass.Text = modRegOps.Decrypt("AY?BjYdsHjHhXphp`K]?MEZSqdFtjO@]o[", String.Empty, String.Empty, String.Empty)
            btnOK.Text = modRegOps.Decrypt("kYqVmQGSDAEcHD`FXGm[]", String.Empty, String.Empty, String.Empty)
            btnCancel.Text = modRegOps.Decrypt("CII=i`TL>onS<==Zbk@wWgP]a[", String.Empty, String.Empty, String.Empty)

            ' With no localServer the current-password box stays empty, and btnOK_Click will later
            ' close with Cancel.
            If Not localServer Is Nothing Then
                tbxCurrentSvrPass.Text = localServer.pass.Trim
            End If
            Visible = True
        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(modRegOps.Decrypt("KWmblcJT?G_lYbZIHgcSfMn@iYkpFrNlGYdxVaHf>YgSt>Ix?hkspmzJ=]b[", String.Empty, String.Empty, String.Empty) & ex.Message)
        End Try
    End Sub

    Private Sub frmSetSvrPass_Closing(ByVal sender As [Object], ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Only the Finally does work here: it forces a garbage collection every time the form
        ' closes.
        Try

        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(modRegOps.Decrypt(";eyB>n;pZOU@__>BwtUzM;PIg<=`vyZtA?yCXJ]bLt>iUAtJlDtZXEXGbsUPQ]J[", String.Empty, String.Empty, String.Empty) & ex.Message)
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' Without a server object there is nothing to update, so the dialog is closed as
            ' cancelled.
            If localServer Is Nothing Then
                DialogResult = System.Windows.Forms.DialogResult.Cancel
                Exit Sub
            End If
            ' The comparison is ordinal and case-sensitive on trimmed text, so " abc " against
            ' "abc" counts as unchanged and closes with Cancel.
            If Not String.Equals(localServer.pass.Trim, tbxNewSvrPass.Text.Trim) Then
                ' A blank or whitespace-only entry clears the stored password at once, with no
                ' confirmation prompt.
                If tbxNewSvrPass.Text.Trim.Length = 0 Then
                    localServer.pass = String.Empty
                    DialogResult = System.Windows.Forms.DialogResult.OK
                Else
                    Dim sb As New System.Text.StringBuilder
                    Dim cap As String = modRegOps.Decrypt("fbaw]>nWwAZjWarlnCEi^YaKA]JiuAMxfH?rSjAYHtdM^>y]I[", String.Empty, String.Empty, String.Empty)
                    sb.Append(modRegOps.Decrypt("K`KDK]C@qvW=Z@urjzTKlT<Lcra[BWA<LecQbzUVt]xI@^cgJYcuf_HdVj^`RimBu]Q[", String.Empty, String.Empty, String.Empty))
                    sb.Append(modRegOps.Decrypt("gpWl^GXvNXzqLRium=@\CdefTWAhuJA_nUd_i<<D`x`SJcgMr<DEdQTMCwb[huF[]", String.Empty, String.Empty, String.Empty))
                    sb.Append(modRegOps.Decrypt("Dw`mF;Rewt`sXiXC`EicGwFgnr@F[KPAsUwhejhXKWmJUF`hMN<meQO?HHlLqEL]f[", String.Empty, String.Empty, String.Empty))
                    sb.Append(vbNewLine)
                    sb.Append(modRegOps.Decrypt("mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C[", String.Empty, String.Empty, String.Empty))
                    ' Only a Yes answer stores the trimmed new value and sets OK; this handler
                    ' sets no result for any other answer.
                    Select Case MsgWin(sb.ToString, cap, MsgBoxStyle.YesNo, 4)
                        Case MsgBoxResult.Yes
                            localServer.pass = tbxNewSvrPass.Text.Trim
                            DialogResult = System.Windows.Forms.DialogResult.OK
                    End Select
                End If
            Else
                DialogResult = System.Windows.Forms.DialogResult.Cancel
            End If
        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(modRegOps.Decrypt("_QsKs=vP;uyve]Gsi<t>XFqqb^lMvHZKHYghsIMpvY\\IjDp=^tw_]\SYivhGl`Zz>p[]", String.Empty, String.Empty, String.Empty) & ex.Message)
            ' Any failure while updating is reported to the caller as a cancelled dialog.
            DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub tbxNewSvrPass_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxNewSvrPass.KeyPress
        Try
            ' Only Enter (character code 13) is acted on. Every other key is left unhandled and
            ' reaches the text box as usual.
            Select Case Asc(e.KeyChar)
                Case 13 'Enter
                    Try
                        ' Unlike btnOK_Click this does not exit. With no localServer the next line
                        ' throws, and the inner Catch sets Cancel.
                        If localServer Is Nothing Then DialogResult = System.Windows.Forms.DialogResult.Cancel
                        ' There is no blank-entry branch here, so an empty new password goes
                        ' through the same confirmation as any other change.
                        If Not String.Equals(localServer.pass.Trim, tbxNewSvrPass.Text.Trim) Then
                            Dim sb As New System.Text.StringBuilder
                            ' The caption literal differs from the one in btnOK_Click, while the
                            ' four body parts below are the same literals.
                            Dim cap As String = modRegOps.Decrypt("KwW]L^aC@ose\[L\FT[`dfwgrM<NJeCyqbZxyxyNc=VzpMPPcqNPR]?[", String.Empty, String.Empty, String.Empty)
                            sb.Append(modRegOps.Decrypt("K`KDK]C@qvW=Z@urjzTKlT<Lcra[BWA<LecQbzUVt]xI@^cgJYcuf_HdVj^`RimBu]Q[", String.Empty, String.Empty, String.Empty))
                            sb.Append(modRegOps.Decrypt("gpWl^GXvNXzqLRium=@\CdefTWAhuJA_nUd_i<<D`x`SJcgMr<DEdQTMCwb[huF[]", String.Empty, String.Empty, String.Empty))
                            sb.Append(modRegOps.Decrypt("Dw`mF;Rewt`sXiXC`EicGwFgnr@F[KPAsUwhejhXKWmJUF`hMN<meQO?HHlLqEL]f[", String.Empty, String.Empty, String.Empty))
                            sb.Append(vbNewLine)
                            sb.Append(modRegOps.Decrypt("mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C[", String.Empty, String.Empty, String.Empty))
                            Select Case MsgWin(sb.ToString, cap, MsgBoxStyle.YesNo, 4)
                                Case MsgBoxResult.Yes
                                    localServer.pass = tbxNewSvrPass.Text.Trim
                                    DialogResult = System.Windows.Forms.DialogResult.OK
                            End Select
                        Else
                            DialogResult = System.Windows.Forms.DialogResult.Cancel
                        End If

                    Catch ex As Exception
                        ' Errors inside the Enter handling close the dialog as cancelled without a
                        ' message. The outer Catch reports only errors raised outside this block.
                        DialogResult = System.Windows.Forms.DialogResult.Cancel
                    End Try

            End Select

        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(modRegOps.Decrypt("kIlL=tsZeTiVNkUArM`FoEPvFPiETmeG\>CFO`OYi=?w\>goIadMRekrZ_QU^eW=GdqZDDezFf<iUEe<k]W[", String.Empty, String.Empty, String.Empty) & ex.Message)
        End Try

    End Sub

    Private Sub btnOK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseDown
        ' Pressing shows image 0. Releasing shows image 2, since the pointer is still over the
        ' button, and leaving restores the resting image 1.
        btnOK.BackgroundImage = btn52x20.Images.Item(0)
    End Sub
    Private Sub btnOK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseLeave
        btnOK.BackgroundImage = btn52x20.Images.Item(1)
    End Sub
    Private Sub btnOK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseUp
        btnOK.BackgroundImage = btn52x20.Images.Item(2)
    End Sub
    Private Sub btnOK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseEnter
        btnOK.BackgroundImage = btn52x20.Images.Item(2)
    End Sub

    Private Sub btnCancel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseDown
        ' Follows the same image sequence as the OK button: 0 on press, 2 on enter or release, 1
        ' on leave.
        btnCancel.BackgroundImage = btn52x20.Images.Item(0)
    End Sub
    Private Sub btnCancel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.MouseLeave
        btnCancel.BackgroundImage = btn52x20.Images.Item(1)
    End Sub
    Private Sub btnCancel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseUp
        btnCancel.BackgroundImage = btn52x20.Images.Item(2)
    End Sub
    Private Sub btnCancel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.MouseEnter
        btnCancel.BackgroundImage = btn52x20.Images.Item(2)
    End Sub


End Class
