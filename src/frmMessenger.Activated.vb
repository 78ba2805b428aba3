' When the form is activated while the disconnect button is disabled, focus moves to the connect
' button if it is enabled, otherwise to the server list setup button if that is enabled.
Option Strict On
Option Explicit On 

#Region " Imports "

Imports System
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Web.Services
Imports System.Windows.Forms

#End Region

Partial Friend Class frmMessenger
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    Private Sub frmMessenger_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Any exception thrown while checking or moving focus is caught and discarded, so it does
        ' not escape the Activated handler.
        Try
            ' While disconnect is enabled, focus is left unchanged.
            If btnDisconnect.Enabled = False Then
                If btnConnect.Enabled Then
                    btnConnect.Focus()
                ElseIf btnServerListSetup.Enabled Then
                    btnServerListSetup.Focus()
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

End Class
