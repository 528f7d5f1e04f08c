Imports System.Data.OleDb

''' <summary>
''' The guest account: the guest's accounts (left) with their bookings (right). A charge is posted
''' with an article, a quantity and a price (ClsBuchung on the selected account), a booking is
''' cancelled (ClsBuchung.Stornieren), and the account is billed with a payment type
''' (ClsBill.SaveRechnung, printed with the chosen bill layout). StarteBuchen opens it for a guest;
''' from check-out (Modal) it waits until the window is closed. KontenLaden reloads it.
''' </summary>
Friend Class FrmBuchen
    Inherits System.Windows.Forms.Form

    Private mGastID As Integer
    Private mGast As ClsGast
    Private mKonten As ClsKonten

    Private ReadOnly lblGast As New Label With {.Dock = DockStyle.Top, .Height = 24, .Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)}
    Private WithEvents lvKonten As New ListView With {.Dock = DockStyle.Left, .Width = 260, .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
    Private WithEvents lvBuchungen As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
    Private ReadOnly pnlBuchen As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 64}
    Private ReadOnly tbArtikel As New TextBox With {.Width = 90}
    Private ReadOnly lblArtikel As New Label With {.Width = 160, .TextAlign = ContentAlignment.MiddleLeft}
    Private ReadOnly nudAnzahl As New NumericUpDown With {.Width = 50, .Minimum = 1, .Maximum = 999, .Value = 1}
    Private ReadOnly tbPreis As New TextBox With {.Width = 70}
    Private WithEvents btnSuche As New Button With {.Width = 28, .Text = "..."}
    Private WithEvents btnBuchen As New Button With {.AutoSize = True}
    Private WithEvents btnStorno As New Button With {.AutoSize = True}
    Private ReadOnly cbZahlart As New ComboBox With {.Width = 130, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly cbLayout As New ComboBox With {.Width = 130, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents btnRechnung As New Button With {.AutoSize = True}
    Private WithEvents btnSchliessen As New Button With {.AutoSize = True}
    Private mLayouts As ArrayList

    Public Sub New()
        pnlBuchen.Controls.AddRange(New Control() {tbArtikel, btnSuche, lblArtikel, nudAnzahl, tbPreis, btnBuchen, btnStorno, cbZahlart, cbLayout, btnRechnung, btnSchliessen})
        Controls.Add(lvBuchungen)
        Controls.Add(lvKonten)
        Controls.Add(pnlBuchen)
        Controls.Add(lblGast)
        ClientSize = New Size(900, 480)
        StartPosition = FormStartPosition.CenterScreen
    End Sub

    Friend Sub StarteBuchen(ByVal GastID As Integer, ByVal Modal As Boolean)
        mGastID = GastID
        Text = Mu.TransText("Konto")
        btnBuchen.Text = Mu.TransText("Buchen")
        btnStorno.Text = Mu.TransText("Storno")
        btnRechnung.Text = Mu.TransText("Rechnung")
        btnSchliessen.Text = Mu.TransText("Schließen")
        lvKonten.Columns.Add(Mu.TransText("Konto"), 70)
        lvKonten.Columns.Add(Mu.TransText("Saldo"), 90, HorizontalAlignment.Right)
        lvKonten.Columns.Add(Mu.TransText("Rechnung"), 90)
        lvBuchungen.Columns.Add(Mu.TransText("Datum"), 80)
        lvBuchungen.Columns.Add(Mu.TransText("Anzahl"), 55, HorizontalAlignment.Right)
        lvBuchungen.Columns.Add(Mu.TransText("Bezeichnung"), 220)
        lvBuchungen.Columns.Add(Mu.TransText("Einzelpreis"), 80, HorizontalAlignment.Right)
        lvBuchungen.Columns.Add(Mu.TransText("Gesamt"), 80, HorizontalAlignment.Right)
        lvBuchungen.Columns.Add(Mu.TransText("Storno"), 60)
        For Each z As clsZahlart In Bbl_Stm.Zahlart
            cbZahlart.Items.Add(z.Bezeichnung)
        Next
        If cbZahlart.Items.Count > 0 Then cbZahlart.SelectedIndex = 0
        mLayouts = New ClsPrintParm().LoadDocuNamen(drDocumentenTypen.Rechnung)
        For Each d As Dokumente In mLayouts
            cbLayout.Items.Add(d.DisplayName)
        Next
        If cbLayout.Items.Count > 0 Then cbLayout.SelectedIndex = 0
        Mu.TransWindow(Me)
        KontenLaden()
        If Modal Then
            ShowDialog()
        Else
            Fensterverwaltung(Me, True)
            Show()
        End If
    End Sub

    ''' <summary>Loads the guest, the accounts and the bookings of the selected account again.</summary>
    Friend Sub KontenLaden()
        Dim Gewaehlt As Integer = AktuellesKonto()
        mGast = New ClsGast(mGastID, False)
        lblGast.Text = mGast.Vorname & " " & mGast.Name1 & "   " & Mu.TransText("Zimmer") & " " & mGast.AktuellesZimmer &
                       "   " & mGast.Anreise.ToShortDateString & " - " & mGast.Abreise.ToShortDateString
        mKonten = New ClsKonten(mGastID)
        lvKonten.Items.Clear()
        For Each k As ClsKonto In mKonten
            Dim it As New ListViewItem(New String() {k.KontoNr.ToString, FormatCurrency(k.Saldo), k.BillNr}) With {.Tag = k}
            lvKonten.Items.Add(it)
            If k.KontoNr = Gewaehlt OrElse (Gewaehlt = 0 AndAlso lvKonten.Items.Count = 1) Then it.Selected = True
        Next
        BuchungenLaden()
    End Sub

    Private Function AktuellesKonto() As Integer
        If lvKonten.SelectedItems.Count = 0 Then Return 0
        Return CType(lvKonten.SelectedItems(0).Tag, ClsKonto).KontoNr
    End Function

    Private Sub BuchungenLaden()
        lvBuchungen.Items.Clear()
        Dim KontoNr As Integer = AktuellesKonto()
        If KontoNr = 0 Then Return
        For Each b As ClsBuchung In New ClsBuchungen(KontoNr)
            lvBuchungen.Items.Add(New ListViewItem(New String() {b.Buchdatum.ToShortDateString, b.Anzahl.ToString, b.Bezeichnung,
                                  FormatCurrency(b.EPreis), FormatCurrency(b.GPreis), If(b.Storniert, "X", "")}) With {.Tag = b.BuchID})
        Next
        Dim berechnet As Boolean = CType(lvKonten.SelectedItems(0).Tag, ClsKonto).Berechnet
        btnBuchen.Enabled = Not berechnet
        btnStorno.Enabled = Not berechnet
        btnRechnung.Enabled = Not berechnet
    End Sub

    Private Sub lvKonten_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvKonten.SelectedIndexChanged
        If lvKonten.SelectedItems.Count > 0 Then BuchungenLaden()
    End Sub

    Private Sub btnSuche_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSuche.Click
        Dim f As New FrmLeistungSuche
        f.Leistung = tbArtikel.Text
        Dim art As String = f.StartLeistungSuche(False)
        f.Close()
        If art <> "" Then
            tbArtikel.Text = art
            ArtikelAnzeigen()
        End If
    End Sub

    Private Sub ArtikelAnzeigen()
        Dim a As New clsArticle(tbArtikel.Text)
        lblArtikel.Text = a.Bezeichnung
        tbPreis.Text = a.BasisPreis.ToString("0.00")
    End Sub

    Private Sub btnBuchen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBuchen.Click
        Dim KontoNr As Integer = AktuellesKonto()
        If KontoNr = 0 OrElse Fl.IsLeerStr(tbArtikel.Text) Then Return
        Dim a As New clsArticle(tbArtikel.Text)
        If Fl.IsLeerStr(a.Bezeichnung) Then
            Mel.Message(Mu.TransText("Artikel nicht vorhanden"))
            Return
        End If
        Dim Preis As Decimal
        If Not Decimal.TryParse(tbPreis.Text, Preis) Then Preis = a.BasisPreis
        Dim b As New ClsBuchung
        With b
            .GastID = mGastID
            .KontoNr = KontoNr
            .Anzahl = CSng(nudAnzahl.Value)
            .Artikel = a.Artikel
            .Bezeichnung = a.Bezeichnung
            .EPreis = Preis
            .BasisPreis = a.BasisPreis
            .GPreis = Fl.CommercialRound(Preis * nudAnzahl.Value, 2)
            .Zimmer = mGast.AktuellesZimmer
            .BelegDatum = Cnf.Arbeitsdatum
            .Buchdatum = Cnf.Arbeitsdatum
            .UserID = Cnf.Users_ID
            .BuchArt = eBuchArten.Artikel
            .FixPreis = a.Fixpreis
            .Hauptgruppe = a.Hauptgruppe
            .HauptgruppenArt = a.HauptgruppenBereich
            .MwStKey = a.MwStSchluessel
            .MwStKeyZusatz = a.MwStSchluesselZusatz
            .Pauschale = a.Pauschale
            .SaveBuchung()
        End With
        Fl.SchreibArbeitsProtokoll(Mu.TransText("Buchung") & " " & a.Bezeichnung, mGastID, "", KontoNr)
        tbArtikel.Text = "" : lblArtikel.Text = "" : tbPreis.Text = "" : nudAnzahl.Value = 1
        KontenLaden()
    End Sub

    Private Sub btnStorno_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStorno.Click
        If lvBuchungen.SelectedItems.Count = 0 Then Return
        Dim b As New ClsBuchung(CInt(lvBuchungen.SelectedItems(0).Tag))
        If b.Storniert Then Return
        b.Stornieren()
        Blog.Buchung.SaldoEintragen(mGastID, b.KontoNr)
        KontenLaden()
    End Sub

    Private Sub btnRechnung_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRechnung.Click
        Dim KontoNr As Integer = AktuellesKonto()
        If KontoNr = 0 OrElse cbZahlart.SelectedIndex < 0 Then Return
        Dim Rechnung As New ClsBill(KontoNr)
        Dim z As clsZahlart = Bbl_Stm.Zahlart(cbZahlart.SelectedIndex)
        Dim zi As ClsBillZahlartItem = Rechnung.ZahlartItems.AddNew()
        zi.Zahlweg = z.Zahlart
        zi.ZahlWegText = z.Bezeichnung
        zi.ZahlWegGruppe = z.Zahlartgruppe
        zi.ZahlWegBetrag = Rechnung.Zahlbetrag
        Rechnung.SaveRechnung(False)
        If cbLayout.SelectedIndex >= 0 Then
            Rechnung.PrintBill(CType(mLayouts(cbLayout.SelectedIndex), Dokumente).FullName, False)
        End If
        KontenNeuLaden()
        KontenLaden()
    End Sub

    Private Sub btnSchliessen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSchliessen.Click
        Close()
    End Sub

    Private Sub FrmBuchen_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Fensterverwaltung(Me, False)
    End Sub
End Class
