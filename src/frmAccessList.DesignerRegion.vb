Option Strict On
Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

#Region " Code Above This Line Is Hidden In The Designer. "

#End Region

End Class
