Imports System.Data.OleDb

''' <summary>
''' The category plan: one row per room category, one column per day, each cell the number of
''' free rooms of that category on that night (clsKatRessourcen). The window starts at the working
''' date; the buttons move it by a week. NeuzeichnenKategorieSpigel recomputes it (also when data
''' changed elsewhere, through AllesNeuZeicchnen).
''' </summary>
Friend Class frmKategorieSpiegel
    Inherits System.Windows.Forms.Form

    Private Const AnzTage As Integer = 14
    Private mStart As Date
    Private ReadOnly dgv As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersWidth = 120}
    Private ReadOnly pnl As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 32}
    Private WithEvents btnZurueck As New Button With {.Text = "<<"}
    Private WithEvents btnVor As New Button With {.Text = ">>"}

    Public Sub New()
        pnl.Controls.AddRange(New Control() {btnZurueck, btnVor})
        Controls.Add(dgv)
        Controls.Add(pnl)
        ClientSize = New Size(900, 400)
        StartPosition = FormStartPosition.CenterScreen
        mStart = Cnf.Arbeitsdatum
        Text = Mu.TransText("Kategoriespiegel")
        Fensterverwaltung(Me, True)
    End Sub

    Friend Sub NeuzeichnenKategorieSpigel()
        Dim Kategorien As New List(Of String)
        Dim rd As OleDbDataReader = Con.ReaderRead(Fl.ImplantSQL("SELECT Categorys_ID FROM Categorys WHERE CID={$} ORDER BY Categorys_ID;", Cnf.CID))
        While rd.Read
            Kategorien.Add(Fl.GetString(0, rd).Substring(2))
        End While
        Con.ReaderClos(rd)

        dgv.Columns.Clear()
        dgv.Rows.Clear()
        For t As Integer = 0 To AnzTage - 1
            Dim Tag As Date = mStart.AddDays(t)
            dgv.Columns.Add("T" & t.ToString, Tag.ToString("ddd dd.MM."))
            dgv.Columns(t).Width = 58
        Next
        Dim Res As New clsKatRessourcen
        For Each Kat As String In Kategorien
            Dim Zeile As Integer = dgv.Rows.Add()
            dgv.Rows(Zeile).HeaderCell.Value = Kat
            For t As Integer = 0 To AnzTage - 1
                Res.GetFreieResorsen(mStart.AddDays(t), mStart.AddDays(t), Kat)
                dgv.Rows(Zeile).Cells(t).Value = Res.FreieZimmer
                If Res.FreieZimmer <= 0 Then dgv.Rows(Zeile).Cells(t).Style.BackColor = Color.LightCoral
            Next
        Next
    End Sub

    Private Sub btnZurueck_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnZurueck.Click
        mStart = mStart.AddDays(-7)
        NeuzeichnenKategorieSpigel()
    End Sub

    Private Sub btnVor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnVor.Click
        mStart = mStart.AddDays(7)
        NeuzeichnenKategorieSpigel()
    End Sub

    Private Sub frmKategorieSpiegel_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Fensterverwaltung(Me, False)
    End Sub
End Class
