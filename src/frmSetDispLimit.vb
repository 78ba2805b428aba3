' Dialog that lets the user pick one of six display limits on a slider, applied to one of two
' shared settings, msgDispLimit or statDispLimit, chosen by giObjectID. The Load handler copies
' giObjectID into mObjectID, fills captions from Decrypt and maps the current shared value onto a
' slider position. btnOK_Click maps the position back and writes the shared value. The mouse
' handlers swap button backgrounds from an ImageList filled during Load, so they rely on Load
' having run first.
Imports System.ComponentModel
Imports System.Resources

Friend Class frmSetDispLimit

    Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
		'Add any initialization after the InitializeComponent() call
		
	End Sub

    ''' <summary>
    ''' Holds the button background images, filled in Load from frmFlash's resources; indices 0, 1
    ''' and 2 give the pressed, resting and hovered looks.
    ''' </summary>
    Private btn52x20 As ImageList = New ImageList()
	''' <summary>
	''' Snapshot of giObjectID taken at load, so later changes to giObjectID do not affect OK. 1200
	''' selects msgDispLimit and 1300 selects statDispLimit; any other value leaves the slider as
	''' designed and makes OK write nothing.
	''' </summary>
	Private mObjectID As Integer

	Private Sub frmSetDispLimit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
            Dim EncryptionKey As String
            Dim ErrSource As String
            Dim rm As ResourceManager

            ' The form stays hidden while captions and the slider are set; if anything below
            ' throws, the catch skips the line that shows it again.
            Visible = False

            ' Load the 52x20 pixel button images
            rm = New ResourceManager(GetType(frmFlash))
            With btn52x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(52, 20)
                .ImageStream = CType(rm.GetObject("btn52x20.ImageStream"), ImageListStreamer)
                .TransparentColor = Color.Transparent
            End With

            ' Index 1 is the resting image, also restored by the MouseLeave handlers.
            btnOK.BackgroundImage = btn52x20.Images(1)
            btnCancel.BackgroundImage = btn52x20.Images(1)

            EncryptionKey = "Su?UyJWyRozQ\`?kG_=@aejj=KuM[WrpJ_@tHjGhHK?[]"
            gbxSetDispLimit.Text = Decrypt(EncryptionKey, "", "", ErrSource)

            EncryptionKey = "oTHxuZDN<ZUDAsQnY^;N_lsArMSvrLAYORSGmZv]wADlijSRBLZk]ahKc]OJs?\=qu`oii;WUHeE>G>xEsn[]"
            labSetDispLimit.Text = Decrypt(EncryptionKey, "", "", ErrSource)

            EncryptionKey = "kYqVmQGSDAEcHD`FXGm[]"
            btnOK.Text = Decrypt(EncryptionKey, "", "", ErrSource)

            EncryptionKey = "CII=i`TL>onS<==Zbk@wWgP]a["
            btnCancel.Text = Decrypt(EncryptionKey, "", "", ErrSource)

            mObjectID = giObjectID

            Select Case mObjectID
                Case 1200
                    EncryptionKey = "[cw\HCohDFSg^jkh^vgdTVA>Cz\YRxtf?UeEnzm_x>DokbwFB`J[]"
                    Text = Decrypt(EncryptionKey, "", "", ErrSource)
                    ' Only the five exact powers of ten get their own position; any other stored
                    ' value, including Integer.MaxValue, lands on 6. For example 100000 gives
                    ' position 3, while 5000 gives 6.
                    Select Case msgDispLimit
                        Case 1000
                            tbrSetDispLimit.Value = 1
                        Case 10000
                            tbrSetDispLimit.Value = 2
                        Case 100000
                            tbrSetDispLimit.Value = 3
                        Case 1000000
                            tbrSetDispLimit.Value = 4
                        Case 10000000
                            tbrSetDispLimit.Value = 5
                        Case Else
                            tbrSetDispLimit.Value = 6
                    End Select
                Case 1300
                    ' Same mapping as the 1200 case, applied to statDispLimit.
                    Select Case statDispLimit
                        Case 1000
                            tbrSetDispLimit.Value = 1
                        Case 10000
                            tbrSetDispLimit.Value = 2
                        Case 100000
                            tbrSetDispLimit.Value = 3
                        Case 1000000
                            tbrSetDispLimit.Value = 4
                        Case 10000000
                            tbrSetDispLimit.Value = 5
                        Case Else
                            tbrSetDispLimit.Value = 6
                    End Select
                    EncryptionKey = "kxtWJ<njTzCP@IdtkD`Xx^^z;XoSFF[UfMFQptTpRh=HUm_;E]E["
                    Text = Decrypt(EncryptionKey, "", "", ErrSource)
            End Select

            Visible = True
        Catch excep As Exception
            ' Error messages appear only when the shared errMsgOn flag is set, with the decrypted
            ' prefix followed by the exception text.
            If errMsgOn Then
                Dim ErrMsg As String = "q?JERWKiI==>zmB@WbI]yrixt=K[RSSUp>oxFs@a`zQ?>vzdE;]?zTkYcgS]c["
                Dim ErrSource As String
                MessageBox.Show(Decrypt(ErrMsg, "", "", ErrSource) + excep.Message)
            End If
        End Try
    End Sub

    Private Sub frmSetDispLimit_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        Try

        Catch excep As Exception
            If errMsgOn Then
                Dim ErrMsg As String = "?aRzQ]eWLqHVxrGsmzDufeQXi_@yZR?HXY;HmHKKbmURS==UNN@JHaz<qLeS`g_]o["
                Dim ErrSource As String
                MessageBox.Show(Decrypt(ErrMsg, "", "", ErrSource) + excep.Message)
            End If
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Select Case mObjectID
                Case 1200
                    ' Inverse of the Load mapping: position p from 1 to 5 gives 1000 times 10 to
                    ' the power p minus 1, so 4 gives 1000000, and position 6 gives
                    ' Integer.MaxValue. A stored value that was not a power of ten shows as 6 and
                    ' so becomes Integer.MaxValue if OK is pressed without moving the slider.
                    Select Case tbrSetDispLimit.Value
                        Case 1
                            msgDispLimit = 1000
                        Case 2
                            msgDispLimit = 10000
                        Case 3
                            msgDispLimit = 100000
                        Case 4
                            msgDispLimit = 1000000
                        Case 5
                            msgDispLimit = 10000000
                        Case Else
                            msgDispLimit = Integer.MaxValue
                    End Select
                Case 1300
                    Select Case tbrSetDispLimit.Value
                        Case 1
                            statDispLimit = 1000
                        Case 2
                            statDispLimit = 10000
                        Case 3
                            statDispLimit = 100000
                        Case 4
                            statDispLimit = 1000000
                        Case 5
                            statDispLimit = 10000000
                        Case Else
                            statDispLimit = Integer.MaxValue
                    End Select
            End Select
        Catch
            ' A failure here ends the handler without any message, unlike the Load and Closing
            ' handlers.
            Return
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Exit Sub
    End Sub

    Private Sub btnOK_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseDown
        ' Image 0 stays on the button after release because MouseUp does not change it; only
        ' MouseLeave or MouseEnter replace it.
        btnOK.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnOK_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.MouseLeave
        btnOK.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnOK_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.MouseEnter
        ' Index 2 is shown while the pointer is over the button.
        btnOK.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnOK_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseUp

    End Sub

    Private Sub btnCancel_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseDown
        ' Cancel uses the same three-image scheme as OK.
        btnCancel.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnCancel_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.MouseLeave
        btnCancel.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnCancel_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.MouseEnter
        btnCancel.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnCancel_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseUp

    End Sub

End Class
