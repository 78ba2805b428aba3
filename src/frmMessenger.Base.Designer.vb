Partial Class frmMessenger
    Inherits System.Windows.Forms.Form

End Class
