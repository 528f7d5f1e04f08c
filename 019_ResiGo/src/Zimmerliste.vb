''' <summary>The room list report (Reports_DEU\Zimmerliste.rpt) that CachedZimmerliste hands out.</summary>
Public Class Zimmerliste
    Inherits CrystalDecisions.CrystalReports.Engine.ReportDocument

    Public Sub New()
        Dim Layout As String = gbl_AppPfad & "Reports_DEU\Zimmerliste.rpt"
        If IO.File.Exists(Layout) Then Load(Layout)
    End Sub
End Class
