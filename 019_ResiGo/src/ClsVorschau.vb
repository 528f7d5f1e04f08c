''' <summary>The print preview window for ClsPrint and ClsListPrint: a PrintPreviewDialog that shows the Document.</summary>
Friend Class ClsVorschau
    Inherits PrintPreviewDialog

    Public Sub New()
        Text = Mu.TransText("Vorschau")
        StartPosition = FormStartPosition.CenterScreen
        ShowIcon = False
    End Sub
End Class
