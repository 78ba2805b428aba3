' Form whose only behavior beyond designer setup is clearing the winFlash reference as it closes.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Partial Friend Class frmFlash

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmFlash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

        Catch exc As Exception
        End Try
    End Sub

    Private Sub frmFlash_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Dropping the reference here means winFlash no longer points at this form once it is
        ' closing.
        winFlash = Nothing
    End Sub

End Class
