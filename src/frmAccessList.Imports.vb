#Region " Imports "

Imports System.Security.Cryptography
Imports System.Drawing.Drawing2D

#End Region ' Imports

Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

End Class
