' A dialog that asks for an application password twice, plus an optional hint. When the two
' trimmed entries match, it hands them back through appPass and passHint and returns
' DialogResult.OK. Load decodes the captions with Decrypt and loads a strip of button images,
' which the mouse handlers swap in as backgrounds. The OK button and Enter in the hint box run the
' same check, and a mismatch writes a red message to labError. The click, key and text handlers
' then clear that message, and some of the boxes, once the user starts again.
Option Strict On
Option Explicit On 

Imports System.ComponentModel
Friend Class frmSetAppPass

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Holds the 52x20 button images. It is filled in Load, so the mouse handlers can only index 0,
    ''' 1 and 2 after Load has run, and the stream must hold at least three images.
    ''' </summary>
    Private btn52x20 As System.Windows.Forms.ImageList = New ImageList

    Private Sub frmSetAppPassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Dim strDefault, strTemp As String

            ' The form is hidden while captions and images are set up, and shown again at the end
            ' once it is centred. If anything throws before that, the catch leaves it hidden.
            Me.Visible = False

            '* btnOK and btnCancel image buttons :: btn52x20
            Dim res As New System.Resources.ResourceManager(GetType(frmFlash))
            ' The image stream is read from frmFlash's resources, not this form's, under the key
            ' btn52x20.ImageStream.
            With btn52x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(52, 20)
                .ImageStream = CType(res.GetObject("btn52x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = Color.Transparent
            End With

            ' Index 1 is the resting image. The mouse handlers below switch to 0 while the button
            ' is pressed and to 2 while the cursor is over it.
            btnOK.BackgroundImage = btn52x20.Images(1)
            btnCancel.BackgroundImage = btn52x20.Images(1)

            'set captions
            strDefault = "[SvrEhJxe;CdlZbqSpFVEtBuURoNb`uTbumq_vdSkMR<u_OLjWC][["
            ' Each caption is kept as encoded text and turned into display text by Decrypt, with
            ' empty second and third arguments. strTemp is passed along but not read afterwards.
            Me.Text = Decrypt(strDefault, String.Empty, String.Empty, strTemp)
            strDefault = "OhbP>Hxj=IQ`zUmV_<;`sJn\OMkyGv?txO^y[zSnpZMGs]uhV]_vY=;rMVevYgZQZkhjzGLelpywFzImLtjHvICH_Mn[=yK]d["
            labInstruction.Text = Decrypt(strDefault, String.Empty, String.Empty, strTemp)
            strDefault = "kqLja]jG>^jueV<j^Rgj`;lnshlBwCg=ZDJEU;[DMNe[]"
            labAppPass.Text = Decrypt(strDefault, String.Empty, String.Empty, strTemp)
            strDefault = "OeTcRxnZnIipZSxqKPxxr;XfSggSEE`^oJzR>NvcQGz_KZan\@>[]"
            labConfirm.Text = Decrypt(strDefault, String.Empty, String.Empty, strTemp)
            strDefault = ";oZkGTzgsiOUuWdBgk?=EjEYfCtaQFjar];["
            labPassHint.Text = Decrypt(strDefault, String.Empty, String.Empty, strTemp)
            strDefault = "kYqVmQGSDAEcHD`FXGm[]"
            btnOK.Text = Decrypt(strDefault, String.Empty, String.Empty, strTemp)
            strDefault = "CII=i`TL>onS<==Zbk@wWgP]a["
            btnCancel.Text = Decrypt(strDefault, String.Empty, String.Empty, strTemp)

            'initialize
            labError.Text = String.Empty

            ' Centring is done while the form is still hidden, so it appears in place when Visible
            ' is set.
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.CenterToScreen()
            Me.Visible = True

        Catch exp As Exception
            ' Errors are only shown when errMsgOn is set. The message is a decoded prefix followed
            ' by the exception text.
            If errMsgOn Then
                Dim strDefault, strRegValue, strTemp As String
                strDefault = "_KkAlQsN;>rc]bmdLvZT]_?jWFj>J<hRzzCCmM\;^>BLA^CZ@J;GMYtgQ?f_hat[]"
                strRegValue = Decrypt(strDefault, String.Empty, String.Empty, strTemp)
                MessageBox.Show(strRegValue & exp.Message)
            End If
        End Try

    End Sub

    Private Sub frmSetAppPassword_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing

        Try
            'no cleaning up yet needed
        Catch exp As Exception
            ' Same reporting pattern as Load, with its own decoded prefix.
            If errMsgOn Then
                Dim strDefault, strRegValue, strTemp As String
                strDefault = "cczSPIYb[zc?`jgav[diq_IEDIfl;Xbz]<IilzM`oXqIO`wtd[\tEK?REHPG[xqcbED[]"
                strRegValue = Decrypt(strDefault, String.Empty, String.Empty, strTemp)
                MessageBox.Show(strRegValue & exp.Message)
            End If
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim strDefault, strTemp As String

        Try

            ' Both entries are compared after Trim, so leading or trailing spaces never cause a
            ' mismatch and are never stored. The shared String.Equals compares ordinally, so case
            ' matters: "Abc" and "abc" do not match.
            If String.Equals(tbxAppPass.Text.Trim, tbxConfirm.Text.Trim) Then
                ' The hint is saved whenever the entries match, even if it is blank.
                passHint = tbxPassHint.Text.Trim
                ' Two blank entries count as a match. In that case appPass gets a value decoded
                ' from built-in text rather than an empty string.
                If String.Equals(tbxAppPass.Text.Trim, String.Empty) Then
                    strDefault = ";pa@>M;sMwJZdQD_su@paivutS`sGU;cIFcCbztFfHFer^fPWPXjl]m["
                    appPass = Decrypt(strDefault, String.Empty, String.Empty, strTemp)
                Else
                    appPass = tbxAppPass.Text.Trim
                End If
                ' Setting DialogResult closes a form shown with ShowDialog and returns OK to the
                ' caller, which then reads appPass and passHint.
                Me.DialogResult = DialogResult.OK
                Exit Sub
            Else
                ' On a mismatch the message is written in red. The TextChanged, Click and KeyDown
                ' handlers only clear labError when its colour is red, so the colour is what marks
                ' it as an error.
                strDefault = "wgSPmBNPON?IoUfP]PoEfT^ntwWUxkwCszfUItu<fShac\]CvVsAgb\]mZcGluF[]"
                labError.ForeColor = Color.Red
                labError.Text = Decrypt(strDefault, String.Empty, String.Empty, strTemp)
                ' Selecting all of the confirmation text lets the next keystroke replace it.
                tbxConfirm.SelectionStart = 0
                tbxConfirm.SelectionLength = tbxConfirm.TextLength
                tbxConfirm.Focus()
            End If

        Catch exp As Exception

        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Only sets DialogResult, leaving appPass and passHint as they were.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub tbxAppPass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxAppPass.TextChanged
        ' Any edit of the password clears a red error message but keeps the text in both boxes.
        If Not String.Equals(Trim(labError.Text), String.Empty) Then
            If labError.ForeColor.Equals(Color.Red) Then
                labError.Text = String.Empty
            End If
        End If
    End Sub

    Private Sub tbxConfirm_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxConfirm.TextChanged
        If Not String.Equals(Trim(labError.Text), String.Empty) Then
            If labError.ForeColor.Equals(Color.Red) Then
                labError.Text = String.Empty
            End If
        End If
    End Sub

    Private Sub tbxAppPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxAppPass.Click
        ' Clicking the first box while any message shows empties both boxes, so the pair is typed
        ' again from scratch. Unlike the check below, this one ignores colour. Emptying a
        ' non-empty box fires TextChanged, which already clears a red message, so the second check
        ' only matters when the boxes were already empty.
        If Not String.Equals(Trim(labError.Text), String.Empty) Then    'always starts empty until used; if not empty,
            tbxAppPass.Text = String.Empty        'then errors; clear this box
            tbxConfirm.Text = String.Empty
        End If
        If Not String.Equals(Trim(labError.Text), String.Empty) Then
            If labError.ForeColor.Equals(Color.Red) Then
                labError.Text = String.Empty
            End If
        End If
    End Sub

    Private Sub tbxConfirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxConfirm.Click
        ' Here only the confirmation box is emptied, and the first entry is kept.
        If Not String.Equals(Trim(labError.Text), String.Empty) Then    'always starts empty; if not, then errors
            tbxConfirm.Text = String.Empty        ' so clear the second box
        End If
        If Not String.Equals(Trim(labError.Text), String.Empty) Then
            If labError.ForeColor.Equals(Color.Red) Then
                labError.Text = String.Empty
            End If
        End If
    End Sub


    ''' <summary>
    ''' Enter (code 13) moves focus to the confirmation box instead of submitting, but only if that
    ''' box is enabled and visible.
    ''' </summary>
    Private Sub tbxAppPass_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxAppPass.KeyPress
        Dim KeyAscii As Integer = Asc(e.KeyChar)
        If KeyAscii = 13 Then       'focus to tbxConfirm then
            If tbxConfirm.Enabled AndAlso tbxConfirm.Visible Then
                tbxConfirm.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter moves on to the hint box, and submitting happens from there.
    ''' </summary>
    Private Sub tbxConfirm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxConfirm.KeyPress
        Dim KeyAscii As Integer = Asc(e.KeyChar)
        If KeyAscii = 13 Then       'focus to tbxPassHint
            If tbxPassHint.Enabled AndAlso tbxPassHint.Visible Then
                tbxPassHint.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' KeyDown fires before the key's character is entered. After a mismatch, the first key pressed
    ''' therefore wipes this box and starts a fresh entry, and the character then lands in the empty
    ''' box.
    ''' </summary>
    Private Sub tbxAppPass_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxAppPass.KeyDown
        If Not String.Equals(Trim(labError.Text), String.Empty) Then
            If labError.ForeColor.Equals(Color.Red) Then
                labError.Text = String.Empty
                tbxAppPass.Text = String.Empty
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as the password box, but it wipes only the confirmation entry.
    ''' </summary>
    Private Sub tbxConfirm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxConfirm.KeyDown
        If Not String.Equals(Trim(labError.Text), String.Empty) Then
            If labError.ForeColor.Equals(Color.Red) Then
                labError.Text = String.Empty
                tbxConfirm.Text = String.Empty
            End If
        End If
    End Sub

    Private Sub tbxPassHint_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxPassHint.KeyPress

        Dim strDefault, strTemp As String

        Try
            Dim KeyAscii As Integer = Asc(e.KeyChar)
            ' Enter in the hint box submits by repeating btnOK_Click's checks. Any change to the
            ' matching rules or to the blank-password value must be made in both places.
            If KeyAscii = 13 Then
                If String.Equals(tbxAppPass.Text.Trim, tbxConfirm.Text.Trim) Then
                    passHint = tbxPassHint.Text.Trim
                    If String.Equals(tbxAppPass.Text.Trim, String.Empty) Then
                        strDefault = ";pa@>M;sMwJZdQD_su@paivutS`sGU;cIFcCbztFfHFer^fPWPXjl]m["
                        appPass = Decrypt(strDefault, String.Empty, String.Empty, strTemp)
                    Else
                        appPass = tbxAppPass.Text.Trim
                    End If
                    Me.DialogResult = DialogResult.OK
                    Exit Sub
                Else
                    strDefault = "wgSPmBNPON?IoUfP]PoEfT^ntwWUxkwCszfUItu<fShac\]CvVsAgb\]mZcGluF[]"
                    labError.ForeColor = Color.Red
                    labError.Text = Decrypt(strDefault, String.Empty, String.Empty, strTemp)
                    tbxConfirm.SelectionStart = 0
                    tbxConfirm.SelectionLength = tbxConfirm.TextLength
                    tbxConfirm.Focus()
                    Exit Sub
                End If
            End If
        Catch exp As Exception

        End Try

    End Sub
#Region "image buttons"

    ''' <summary>
    ''' Image 0 is shown while the mouse button is held down.
    ''' </summary>
    Private Sub btnOK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseDown
        btnOK.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnOK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseLeave   '(cursor)
        btnOK.BackgroundImage = btn52x20.Images(1)
    End Sub

    ''' <summary>
    ''' Releasing shows the hover image 2, since the cursor is still over the button, and MouseLeave
    ''' later restores image 1.
    ''' </summary>
    Private Sub btnOK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseUp
        btnOK.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnOK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseEnter   '(cursor)
        btnOK.BackgroundImage = btn52x20.Images(2)
    End Sub


    ''' <summary>
    ''' Cancel uses the same three image states as OK.
    ''' </summary>
    Private Sub btnCancel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseDown
        btnCancel.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnCancel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.MouseLeave   '(cursor)
        btnCancel.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnCancel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseUp
        btnCancel.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnCancel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.MouseEnter   '(cursor)
        btnCancel.BackgroundImage = btn52x20.Images(2)
    End Sub

#End Region

End Class
