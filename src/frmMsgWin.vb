' Shows a message box whose three image-drawn buttons turn into a DialogResult chosen by
' ButtonChoice, which the caller sets before showing the form. On load the button faces are read
' from frmFlash's resources into btn52x20, and every button starts on image 1. The mouse handlers
' then swap images 0, 1 and 2 as the pointer presses, leaves and enters. The click handlers read
' ButtonChoice to pick the result, and assigning DialogResult closes the form when it is shown
' modally.
Option Strict On
Option Explicit On 

Partial Friend Class frmMsgWin

    ''' <summary>
    ''' Holds three 52x20 button faces, used as index 0 pressed, 1 normal and 2 hovered. It is
    ''' filled only in frmMsgWin_Load, so the mouse handlers rely on that load having succeeded.
    ''' </summary>
    Private btn52x20 As New ImageList

    Dim mButtonChoice As Integer

    ''' <summary>
    ''' With 0 or 1 the first button gives OK, and 1 also makes the second give Cancel. With 3 or 4
    ''' the first two give Yes and No. Any other value, such as 2, gives those two buttons no
    ''' result.
    ''' </summary>
    Public Property ButtonChoice() As Integer

        Get
            Return mButtonChoice
        End Get
        Set(ByVal Value As Integer)
            mButtonChoice = Value
        End Set
    End Property

    Private Sub frmMsgWin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Me.Visible = False 'This fix the image black appearance on Win 95/98

            ' The stream is looked up in frmFlash's resources, so it must be stored there under
            ' the key below.
            Dim resManager As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFlash))

            With btn52x20

                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New System.Drawing.Size(52, 20)

                .ImageStream = DirectCast(resManager.GetObject("btn52x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = System.Drawing.Color.Transparent
            End With

            With btn52x20.Images
                btnMsg1.BackgroundImage = .Item(1)
                btnMsg2.BackgroundImage = .Item(1)
                btnMsg3.BackgroundImage = .Item(1)
            End With

            ' The form is shown again only after all three backgrounds are set. If any earlier
            ' step throws, the Catch runs and the form stays hidden.
            Me.Visible = True
            Me.Refresh()

        Catch excp As Exception
            ' Errors are shown only while errMsgOn is set, with the decrypted text as a prefix,
            ' and are otherwise ignored.
            If errMsgOn Then MessageBox.Show(Decrypt("j\tva?c]GZqJT[aYZFvdbd=@^SL=Q^=@fXDdHynxeNVU?iJ\jEk]c[", "", "", Nothing) & excp.Message)
        End Try
    End Sub

    Private Sub frmMsgWin_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try

        Catch excp As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("GvvUlXjtimMq[cge=vNh\`J]_fRCQAwZ@g<USSVaPPKzvqxw`\xHFVo]A[", "", "", Nothing) & excp.Message)
        End Try

    End Sub

    Private Sub btnMsg1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsg1.Click
        ' For example, ButtonChoice 3 gives Yes here and No from btnMsg2. With 2 nothing is
        ' assigned, so the form stays open.
        Select Case Me.ButtonChoice
            Case 0, 1
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case 3, 4
                Me.DialogResult = Windows.Forms.DialogResult.Yes
        End Select
    End Sub

    Private Sub btnMsg2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsg2.Click
        Select Case Me.ButtonChoice
            Case 1
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case 3, 4
                Me.DialogResult = Windows.Forms.DialogResult.No
        End Select
    End Sub

    Private Sub btnMsg3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsg3.Click
        ' Always gives Cancel, whatever ButtonChoice holds.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

#Region " btnMsgButtons Drawing "

    ''' <summary>
    ''' Shows the pressed face. It stays until the pointer leaves, because MouseUp changes nothing.
    ''' </summary>
    Private Sub btnMsg1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMsg1.MouseDown
        btnMsg1.BackgroundImage = btn52x20.Images.Item(0)
    End Sub
    Private Sub btnMsg1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsg1.MouseLeave
        btnMsg1.BackgroundImage = btn52x20.Images.Item(1)
    End Sub
    Private Sub btnMsg1_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsg1.MouseEnter
        btnMsg1.BackgroundImage = btn52x20.Images.Item(2)
    End Sub
    ''' <summary>
    ''' Left empty, so releasing the mouse does not restore the hover face.
    ''' </summary>
    Private Sub btnMsg1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMsg1.MouseUp
    End Sub

    Private Sub btnMsg2_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMsg2.MouseDown
        btnMsg2.BackgroundImage = btn52x20.Images.Item(0)
    End Sub
    Private Sub btnMsg2_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsg2.MouseLeave
        btnMsg2.BackgroundImage = btn52x20.Images.Item(1)
    End Sub
    Private Sub btnMsg2_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsg2.MouseEnter
        btnMsg2.BackgroundImage = btn52x20.Images.Item(2)

    End Sub
    Private Sub btnMsg2_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMsg2.MouseUp
    End Sub

    Private Sub btnMsg3_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMsg3.MouseDown
        btnMsg3.BackgroundImage = btn52x20.Images.Item(0)
    End Sub
    Private Sub btnMsg3_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsg3.MouseLeave
        btnMsg3.BackgroundImage = btn52x20.Images.Item(1)
    End Sub
    Private Sub btnMsg3_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsg3.MouseEnter
        btnMsg3.BackgroundImage = btn52x20.Images.Item(2)
    End Sub
    Private Sub btnMsg3_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMsg3.MouseUp
    End Sub

#End Region

End Class
