Partial Friend Class frmSelectServerList
    Inherits System.Windows.Forms.Form

#Region " Windows Generated Code "

#End Region

End Class
