' Stand-in for CrystalDecisions.Windows.Forms.CrystalReportViewer: shows the report's data, one tab
' a table, with the status bar panels the real viewer has.
Imports CrystalDecisions.CrystalReports.Engine

Namespace CrystalDecisions.Windows.Forms

    Public Class CrystalReportViewer
        Inherits UserControl

        Private mReportSource As Object
        Private ReadOnly mTabs As New TabControl With {.Dock = DockStyle.Fill}
        Private ReadOnly mStatus As New StatusBar With {.ShowPanels = True, .Dock = DockStyle.Bottom}

        Public Property ActiveViewIndex As Integer = -1
        Public Property DisplayGroupTree As Boolean
        Public Property ShowGroupTreeButton As Boolean
        ''' <summary>
        ''' These formulas are only kept; nothing filters the rows shown.
        ''' </summary>
        Public Property SelectionFormula As String = ""
        Public Property ViewTimeSelectionFormula As String = ""

        Public Sub New()
            ' These texts are fixed and never updated, unlike the real viewer's page and zoom
            ' panels.
            mStatus.Panels.Add(New StatusBarPanel With {.Text = "Aktuelle Seite: 1", .AutoSize = StatusBarPanelAutoSize.Contents})
            mStatus.Panels.Add(New StatusBarPanel With {.Text = "Seiten gesamt: 1", .AutoSize = StatusBarPanelAutoSize.Contents})
            mStatus.Panels.Add(New StatusBarPanel With {.Text = "Zoomfaktor: 100%", .AutoSize = StatusBarPanelAutoSize.Contents})
            Controls.Add(mTabs)
            Controls.Add(mStatus)
        End Sub

        Public Property ReportSource As Object
            Get
                Return mReportSource
            End Get
            Set(value As Object)
                mReportSource = value
                Zeigen()
            End Set
        End Property

        Private Sub Zeigen()
            mTabs.TabPages.Clear()
            Dim rep As ReportDocument = TryCast(mReportSource, ReportDocument)
            If rep Is Nothing Then Return
            For Each t As DataTable In rep.GetTables()
                Dim seite As New TabPage(t.TableName)
                seite.Controls.Add(New DataGridView With {.Dock = DockStyle.Fill, .DataSource = t, .ReadOnly = True,
                                   .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells})
                mTabs.TabPages.Add(seite)
            Next
            Text = IO.Path.GetFileNameWithoutExtension(rep.FileName)
        End Sub
    End Class

End Namespace
