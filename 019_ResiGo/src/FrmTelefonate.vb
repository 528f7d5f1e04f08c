Imports System.Data.OleDb

''' <summary>
''' The phone calls the telephone interface (DalmeLin) recorded in Telefonate: those of one guest
''' (GastID), or of all rooms for the working date (GastID 0). Shown modally.
''' </summary>
Friend Class FrmTelefonate
    Inherits System.Windows.Forms.Form

    Private ReadOnly lvCalls As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
    Private ReadOnly lblSumme As New Label With {.Dock = DockStyle.Bottom, .Height = 24, .TextAlign = ContentAlignment.MiddleRight}

    Public Sub New()
        ' The Fill list is added before the Bottom label, so WinForms docks the label first and
        ' the list takes the space left above it.
        Controls.Add(lvCalls)
        Controls.Add(lblSumme)
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(640, 360)
        ' KeyPreview lets the form see Escape before the focused list view does, so the lambda
        ' below closes the dialog from anywhere.
        KeyPreview = True
        AddHandler KeyDown, Sub(s, e) If e.KeyCode = Keys.Escape Then Close()
    End Sub

    ''' <summary>
    ''' A GastID above 0 lists that guest's calls over all dates; 0 or less lists every room's calls
    ''' from the working date onward, grouped by room.
    ''' </summary>
    Friend Sub StarteTelefonModal(ByVal GastID As Integer)
        Text = Mu.TransText("Telefonate")
        For Each Spalte As String In New String() {"Datum", "Beginn", "Dauer", "Zimmer", "Nebenstelle", "Nummer", "Einheiten", "Betrag"}
            lvCalls.Columns.Add(Mu.TransText(Spalte), 76)
        Next
        Dim sql As String
        Dim Wert As Object
        If GastID > 0 Then
            Dim g As New ClsGast(GastID, False)
            Text &= " - " & g.Vorname & " " & g.Name1
            sql = "SELECT Datum, BeginZeit, DauerZeit, Room, Nebenstelle, Amtsnummer, Einheiten, Betrag FROM Telefonate WHERE CID=? AND GastID=? ORDER BY Datum, BeginZeit;"
            Wert = GastID
        Else
            sql = "SELECT Datum, BeginZeit, DauerZeit, Room, Nebenstelle, Amtsnummer, Einheiten, Betrag FROM Telefonate WHERE CID=? AND Datum>=? ORDER BY Room, Datum, BeginZeit;"
            Wert = Cnf.Arbeitsdatum.Date
        End If
        Dim Summe As Decimal = 0
        ' The two values fill the ? placeholders by position: the company ID first, then the guest
        ' ID or the working date.
        Dim rd As OleDbDataReader = Con.ReaderRead(sql, Cnf.CID, Wert)
        While rd.Read
            ' The same Betrag is both summed and shown, so the total at the foot matches the rows;
            ' e.g. 1.20 and 0.80 give 2.00.
            Dim Betrag As Decimal = Fl.GetDec(7, rd)
            Summe += Betrag
            ' The indexes follow the SELECT list: 4 and 6 are read as integers, and 7 is already
            ' held in Betrag.
            lvCalls.Items.Add(New ListViewItem(New String() {Fl.GetDate(0, rd).ToShortDateString, Fl.GetString(1, rd), Fl.GetString(2, rd), Fl.GetString(3, rd),
                              Fl.GetInt(4, rd).ToString, Fl.GetString(5, rd), Fl.GetInt(6, rd).ToString, FormatCurrency(Betrag)}))
        End While
        Con.ReaderClos(rd)
        lblSumme.Text = Mu.TransText("Summe") & " " & FormatCurrency(Summe)
        ShowDialog()
    End Sub
End Class
