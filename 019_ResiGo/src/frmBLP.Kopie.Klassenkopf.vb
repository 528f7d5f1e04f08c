Partial Friend Class frmBLP
    Inherits System.Windows.Forms.Form
End Class
