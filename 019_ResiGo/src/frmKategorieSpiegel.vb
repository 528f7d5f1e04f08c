''' <summary>
''' The category plan: one row per room category, one column per day, each cell the number of
''' free rooms of that category on that night, with its free beds and average price as tip
''' (clsKatRessourcen.GetKatRessourcen); above them a row with the day's events, as the room plan
''' shows them (ClsKatPLDatenquelle). The window starts at the working date; the buttons move it
''' by a week. NeuzeichnenKategorieSpigel recomputes it (also when data changed elsewhere, through
''' AllesNeuZeicchnen).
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
        dgv.Columns.Clear()
        dgv.Rows.Clear()
        For t As Integer = 0 To AnzTage - 1
            Dim Tag As Date = mStart.AddDays(t)
            dgv.Columns.Add("T" & t.ToString, Tag.ToString("ddd dd.MM."))
            dgv.Columns(t).Width = 58
        Next

        ' The events of each day, on the weekdays they are set for (columns Mo..So).
        Dim AnzEreignisse As Integer
        Dim Ereignisse As DataTable = New ClsKatPLDatenquelle().getBPLEreignisse(AnzEreignisse, AnzTage, mStart)
        If AnzEreignisse > 0 Then
            Dim z As Integer = dgv.Rows.Add()
            dgv.Rows(z).HeaderCell.Value = Mu.TransText("Ereignisse")
            For t As Integer = 0 To AnzTage - 1
                Dim Tag As Date = mStart.AddDays(t)
                For Each e As DataRow In Ereignisse.Rows
                    If Tag >= CDate(e("Von")) AndAlso Tag <= CDate(e("Bis")) AndAlso CBool(e(3 + Weekday(Tag, FirstDayOfWeek.Monday))) Then
                        Dim c As DataGridViewCell = dgv.Rows(z).Cells(t)
                        c.Value = (CStr(c.Value) & " " & CStr(e("Ereignis"))).Trim
                        If c.Style.BackColor.IsEmpty Then c.Style.BackColor = Color.FromArgb(255, Color.FromArgb(CInt(e("Farbe"))))
                    End If
                Next
            Next
        End If

        Dim Res As New clsKatRessourcen
        Dim Zeilen As New Dictionary(Of String, Integer)
        For t As Integer = 0 To AnzTage - 1
            Dim Tag As Date = mStart.AddDays(t)
            For Each r As DataRow In Res.GetKatRessourcen(Tag, Tag).Rows
                Dim Kat As String = CStr(r("Kategorie"))
                If Not Zeilen.ContainsKey(Kat) Then
                    Zeilen(Kat) = dgv.Rows.Add()
                    dgv.Rows(Zeilen(Kat)).HeaderCell.Value = Kat
                End If
                Dim c As DataGridViewCell = dgv.Rows(Zeilen(Kat)).Cells(t)
                c.Value = r("Zimmer")
                c.ToolTipText = Mu.TransText("Betten") & " " & r("Betten").ToString & "   " & Mu.TransText("Schnittpreis") & " " & r("Schnittpreis").ToString
                If CInt(r("Zimmer")) <= 0 Then c.Style.BackColor = Color.LightCoral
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
