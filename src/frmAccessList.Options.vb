Option Strict Off
Option Explicit On

Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form
End Class
