Partial Class FrmDialog
    Inherits System.Windows.Forms.Form

End Class
