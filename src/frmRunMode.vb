' Runs a small OK/Cancel dialog that offers a choice between two radio buttons, one for server
' mode and one for client mode. On load it hides itself, fills a shared ImageList from another
' form's resources, takes every caption from Decrypt, and then becomes visible. Both buttons
' change their background image on mouse events, and their Click handlers set DialogResult to OK
' or Cancel.
Option Strict On
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.ComponentModel

Partial Friend Class frmRunMode
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared by both buttons and filled in Load. Index 0 is shown while pressed, 1 at rest and 2
    ''' while hovered, so the mouse handlers assume at least three images were loaded.
    ''' </summary>
    Private btn52x20 As New ImageList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#Region "Private Procedures"

    ''' <summary>
    ''' Keeps the form hidden until every image and caption is in place, so the user never sees
    ''' half-set controls.
    ''' </summary>
    Private Sub frmRunMode_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim testStr As String
        Dim retError As String
        Dim resMgr As System.Resources.ResourceManager
        Dim tmpStr As String = Nothing
        Dim tmpErrString As String

        Try
            'Form not visible
            Me.Visible = False
            'Set 52x20 pic
            resMgr = New System.Resources.ResourceManager(GetType(frmFlash))
            With btn52x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(52, 20)
                ' ColorDepth and ImageSize are set before the stream is assigned, so the images
                ' load in that format.
                .ImageStream = CType(resMgr.GetObject("btn52x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = Color.Transparent
            End With
            ' Both buttons start with the resting image at index 1.
            Me.btnOK.BackgroundImage = btn52x20.Images(1)
            Me.btnCancel.BackgroundImage = btn52x20.Images(1)
            'Set form text
            testStr = "^AwWfzYuXEV\vLJt;^^ZpV]MQn?;k^cTPHK]L["
            ' Each caption is the result of Decrypt with two empty strings as arguments. The same
            ' tmpStr variable is reused for every call.
            Me.Text = Decrypt(testStr, String.Empty, String.Empty, tmpStr)
            'Set labRunMode
            testStr = "_LtCt_FPGyKCkiSLk<;RDuvxYwBwr?]Yd>>ihLSeH\bjVyG]?L>f[vyHO@<dJD[lk^V^fwSj;eQUkM_m?wicOff[]"
            Me.labRunMode.Text = Decrypt(testStr, String.Empty, String.Empty, tmpStr)
            'Set radServerMode
            testStr = "\Of@TSG@QteuRo^Oie]x_qz]Y["
            Me.radServerMode.Text = Decrypt(testStr, String.Empty, String.Empty, tmpStr)
            'Set radClientMode
            testStr = "N^DjPgs>i`SOnP@uiOXgpOs]h["
            Me.radClientMode.Text = Decrypt(testStr, String.Empty, String.Empty, tmpStr)
            'Set btnOK
            testStr = "kYqVmQGSDAEcHD`FXGm[]"
            Me.btnOK.Text = Decrypt(testStr, String.Empty, String.Empty, tmpStr)
            'Set btnCancel
            testStr = "CII=i`TL>onS<==Zbk@wWgP]a["
            Me.btnCancel.Text = Decrypt(testStr, String.Empty, String.Empty, tmpStr)
            'Set form to visible
            Me.Visible = True
        Catch ex As Exception
            ' When errMsgOn is false, a failure is silent. Because the Try exits before Visible =
            ' True, the form then stays hidden.
            If errMsgOn Then
                tmpErrString = "kNejyoZ>DU>LY?HnLpSPf^FBEd=veqeOWgjqxa_Xhy@j;zE][msWT]D["
                retError = Decrypt(tmpErrString, String.Empty, String.Empty, tmpStr)
                MessageBox.Show(retError & ex.Message)
            End If
        Finally
            'If not closed, then close flash
            If Not winFlash Is Nothing Then
                ' This Finally block runs whether or not Load succeeded, so the winFlash window is
                ' hidden in both cases. The Nothing check covers the case where it was never
                ' created.
                If winFlash.Visible Then
                    winFlash.Visible = False
                End If
            End If
        End Try
    End Sub

    Private Sub frmRunMode_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim retError As String
        Dim tmpErrString As String
        Dim tmpRetString As String = Nothing

        Try

        Catch ex As Exception
            If errMsgOn Then
                tmpErrString = "[RzSrmELtQesj__yqLKBOkKsQ]QWpKv[\nXCrkTL?VTKSkFnpsA`pgFtX]E["
                retError = Decrypt(tmpErrString, String.Empty, String.Empty, tmpRetString)
                MessageBox.Show(retError & ex.Message)
            End If
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' On a modal form, setting DialogResult closes it and returns OK from ShowDialog.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Clicking either mode moves focus to OK, so that Enter confirms the choice. Focus is skipped
    ''' while OK is disabled.
    ''' </summary>
    Private Sub radClientMode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radClientMode.Click
        'Make default button
        If Me.btnOK.Enabled Then Me.btnOK.Focus()
    End Sub

    Private Sub radServerMode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radServerMode.Click
        'Make default button
        If Me.btnOK.Enabled Then Me.btnOK.Focus()
    End Sub

    Private Sub btnOK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseDown
        ' MouseUp does nothing, so the pressed image stays until MouseLeave restores image 1.
        Me.btnOK.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnOK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseLeave
        Me.btnOK.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnOK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseEnter
        ' The hover image at index 2 replaces whichever image was showing.
        Me.btnOK.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnOK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseUp
        'Do nothing
    End Sub

    Private Sub btnCancel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseDown
        ' Uses the same pressed, resting and hover images as OK.
        Me.btnCancel.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnCancel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.MouseLeave
        Me.btnCancel.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnCancel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.MouseEnter
        Me.btnCancel.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnCancel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseUp
        'Do nothing
    End Sub

#End Region


End Class
