Partial Friend Class frmMessenger
    Inherits System.Windows.Forms.Form

#Region " Window Designer Generated "

#End Region

End Class
