Imports System.Data.OleDb

''' <summary>
''' The guest account: the guest's accounts (left) with their bookings (right). A charge is posted
''' with an article, a quantity and a price (ClsBuchung on the selected account), a chosen booking is
''' changed or cancelled (ClsBuchung.SaveBuchung / Stornieren), the guest's fixed services are posted
''' in advance (ClsBusinesBuchung.Vorausbuchung), a billed guest gets a new account (KontoNeu), and
''' the account is billed with a payment type (a card payment first through the card terminal,
''' FrmCardService; ClsBill.SaveRechnung and OPSchreiben, printed with the chosen bill layout through
''' ClsPrint), and a billed account is reversed by a credit note (FrmGutschrift). Posting, changing and cancelling follow the rights of the
''' module "Leistungbuchen". StarteBuchen opens it for a guest; from check-out (Modal) it waits until
''' the window is closed. KontenLaden reloads it.
''' </summary>
Friend Class FrmBuchen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set once in StarteBuchen. Every reload and every new booking uses this guest ID.
    ''' </summary>
    Private mGastID As Integer
    ''' <summary>
    ''' Reloaded by KontenLaden. Its current room is written into each new booking.
    ''' </summary>
    Private mGast As ClsGast
    ''' <summary>
    ''' Holds the accounts from the last reload. The enabled state of btnNeuesKonto is derived from
    ''' it.
    ''' </summary>
    Private mKonten As ClsKonten

    Private ReadOnly lblGast As New Label With {.Dock = DockStyle.Top, .Height = 24, .Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)}
    ''' <summary>
    ''' The Tag of each item holds its ClsKonto, and AktuellesKonto and BuchungenLaden read the
    ''' selected account from there.
    ''' </summary>
    Friend WithEvents lvKonten As New ListView With {.Dock = DockStyle.Left, .Width = 260, .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
    ''' <summary>
    ''' The Tag of each item holds the BuchID, so a chosen booking is loaded again from storage
    ''' rather than from the list text.
    ''' </summary>
    Friend WithEvents lvBuchungen As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
    Private ReadOnly pnlBuchen As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 66}
    Friend WithEvents tbArtikel As New TextBox With {.Width = 90}
    Private ReadOnly lblArtikel As New Label With {.Width = 150, .TextAlign = ContentAlignment.MiddleLeft}
    ''' <summary>
    ''' The range 1 to 999 also limits a loaded booking's quantity, which is clamped into it.
    ''' </summary>
    Friend ReadOnly nudAnzahl As New NumericUpDown With {.Width = 50, .Minimum = 1, .Maximum = 999, .Value = 1}
    Friend ReadOnly tbPreis As New TextBox With {.Width = 70}
    Private WithEvents btnSuche As New Button With {.Width = 28, .Text = "..."}
    Friend WithEvents btnBuchen As New Button With {.AutoSize = True}
    Friend WithEvents btnAendern As New Button With {.AutoSize = True}
    Friend WithEvents btnStorno As New Button With {.AutoSize = True}
    Friend WithEvents btnVorausbuchung As New Button With {.AutoSize = True}
    Friend WithEvents btnNeuesKonto As New Button With {.AutoSize = True}
    Friend ReadOnly cbZahlart As New ComboBox With {.Width = 120, .DropDownStyle = ComboBoxStyle.DropDownList}
    Friend ReadOnly cbLayout As New ComboBox With {.Width = 120, .DropDownStyle = ComboBoxStyle.DropDownList}
    Friend WithEvents btnRechnung As New Button With {.AutoSize = True}
    Friend WithEvents btnGutschrift As New Button With {.AutoSize = True}
    Private WithEvents btnSchliessen As New Button With {.AutoSize = True}
    ''' <summary>
    ''' Filled in the same order as cbLayout, so the combo index picks the layout path used when a
    ''' bill is printed.
    ''' </summary>
    Private mLayouts As New ArrayList

    Public Sub New()
        pnlBuchen.Controls.AddRange(New Control() {tbArtikel, btnSuche, lblArtikel, nudAnzahl, tbPreis, btnBuchen, btnAendern, btnStorno,
                                                   btnVorausbuchung, btnNeuesKonto, cbZahlart, cbLayout, btnRechnung, btnGutschrift, btnSchliessen})
        ' WinForms docks the controls from the last added to the first. The Fill list is added
        ' first, so it only gets the space left by the header, the bottom panel and the account
        ' list.
        Controls.Add(lvBuchungen)
        Controls.Add(lvKonten)
        Controls.Add(pnlBuchen)
        Controls.Add(lblGast)
        ClientSize = New Size(960, 480)
        StartPosition = FormStartPosition.CenterScreen
    End Sub

    Friend Sub StarteBuchen(ByVal GastID As Integer, ByVal Modal As Boolean)
        mGastID = GastID
        Text = Mu.TransText("Konto")
        btnBuchen.Text = Mu.TransText("Buchen")
        btnAendern.Text = Mu.TransText("Ändern")
        btnStorno.Text = Mu.TransText("Storno")
        btnVorausbuchung.Text = Mu.TransText("Fixleistungen buchen")
        btnNeuesKonto.Text = Mu.TransText("Neues Konto")
        btnRechnung.Text = Mu.TransText("Rechnung")
        btnGutschrift.Text = Mu.TransText("Gutschrift")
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
        ' The combo index equals the index in Bbl_Stm.Zahlart, and btnRechnung_Click relies on
        ' that to take the payment type.
        For Each z As clsZahlart In Bbl_Stm.Zahlart
            cbZahlart.Items.Add(z.Bezeichnung)
        Next
        If cbZahlart.Items.Count > 0 Then cbZahlart.SelectedIndex = 0
        ' Only bill layouts are offered here, in contrast to the confirmation layouts of
        ' FrmBestaetigung.
        mLayouts = New ClsPrintParm().LoadDocuNamen(drDocumentenTypen.Rechnung)
        For Each d As Dokumente In mLayouts
            cbLayout.Items.Add(d.DisplayName)
        Next
        If cbLayout.Items.Count > 0 Then cbLayout.SelectedIndex = 0
        Mu.TransWindow(Me)
        ' Loads the guest, the accounts and the bookings before the window appears.
        KontenLaden()
        ' ShowDialog blocks the caller until the window closes. Otherwise Fensterverwaltung
        ' registers the window and Show returns at once.
        If Modal Then
            ShowDialog()
        Else
            Fensterverwaltung(Me, True)
            Show()
        End If
    End Sub

    ''' <summary>Loads the guest, the accounts and the bookings of the selected account again.</summary>
    Friend Sub KontenLaden()
        ' The selection is read before the list is cleared, so the same account is selected again
        ' after reloading. Without a selection the value is 0, and the rule in the loop applies.
        Dim Gewaehlt As Integer = AktuellesKonto()
        mGast = New ClsGast(mGastID, False)
        lblGast.Text = mGast.Vorname & " " & mGast.Name1 & "   " & Mu.TransText("Zimmer") & " " & mGast.AktuellesZimmer &
                       "   " & mGast.Anreise.ToShortDateString & " - " & mGast.Abreise.ToShortDateString
        mKonten = New ClsKonten(mGastID)
        lvKonten.Items.Clear()
        For Each k As ClsKonto In mKonten
            Dim it As New ListViewItem(New String() {k.KontoNr.ToString, FormatCurrency(k.Saldo), k.BillNr}) With {.Tag = k}
            lvKonten.Items.Add(it)
            ' Without a choice the first open account is selected, else the first one.
            If k.KontoNr = Gewaehlt OrElse (Gewaehlt = 0 AndAlso Not k.Berechnet AndAlso lvKonten.SelectedItems.Count = 0) Then it.Selected = True
        Next
        ' Fallback when no account matched, for example when every account is billed and none was
        ' chosen: the first account is selected.
        If lvKonten.SelectedItems.Count = 0 AndAlso lvKonten.Items.Count > 0 Then lvKonten.Items(0).Selected = True
        ' A new account is allowed only when no account is open. With no accounts at all, Any is
        ' False and the button is enabled.
        btnNeuesKonto.Enabled = Not mKonten.Cast(Of ClsKonto)().Any(Function(k) Not k.Berechnet)
        ' Also runs when the list stayed empty and no selection event fired, so the booking list
        ' and the buttons are reset anyway.
        BuchungenLaden()
    End Sub

    Friend Function AktuellesKonto() As Integer
        ' A result of 0 means "no account", and every caller treats it as nothing to do.
        If lvKonten.SelectedItems.Count = 0 Then Return 0
        Return CType(lvKonten.SelectedItems(0).Tag, ClsKonto).KontoNr
    End Function

    Private Sub BuchungenLaden()
        lvBuchungen.Items.Clear()
        Dim KontoNr As Integer = AktuellesKonto()
        ' Starts as True, so without an account every posting button and the bill button stay
        ' disabled.
        Dim berechnet As Boolean = True
        btnGutschrift.Enabled = False
        If KontoNr > 0 Then
            For Each b As ClsBuchung In New ClsBuchungen(KontoNr)
                lvBuchungen.Items.Add(New ListViewItem(New String() {b.Buchdatum.ToShortDateString, b.Anzahl.ToString, b.Bezeichnung,
                                      FormatCurrency(b.EPreis), FormatCurrency(b.GPreis), If(b.Storniert, "X", "")}) With {.Tag = b.BuchID})
            Next
            ' KontoNr > 0 implies a selected item here.
            Dim k As ClsKonto = CType(lvKonten.SelectedItems(0).Tag, ClsKonto)
            berechnet = k.Berechnet
            ' A credit note is offered only for a billed account that is not itself a credit note
            ' and has no credit note number yet.
            btnGutschrift.Enabled = k.Berechnet AndAlso Not k.IsGutschrift AndAlso Fl.IsLeerStr(k.GutschriftNr)
        End If
        ' Posting, changing and cancelling need an open account and the matching right of the
        ' module "Leistungbuchen".
        btnBuchen.Enabled = Not berechnet AndAlso Lz.AufgabenRechte("Leistungbuchen", "Buchen")
        btnAendern.Enabled = Not berechnet AndAlso Lz.AufgabenRechte("Leistungbuchen", "Aendern")
        btnStorno.Enabled = Not berechnet AndAlso Lz.AufgabenRechte("Leistungbuchen", "Storno")
        ' Fixed services count as posting, so they follow the same right.
        btnVorausbuchung.Enabled = btnBuchen.Enabled
        btnRechnung.Enabled = Not berechnet
    End Sub

    Private Sub lvKonten_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvKonten.SelectedIndexChanged
        ' Changing the selection raises the event once with nothing selected. That call is
        ' ignored, so the bookings are loaded only for the newly selected account.
        If lvKonten.SelectedItems.Count > 0 Then BuchungenLaden()
    End Sub

    ''' <summary>A chosen booking fills the article, quantity and price fields, so that it can be changed.</summary>
    Private Sub lvBuchungen_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvBuchungen.SelectedIndexChanged
        If lvBuchungen.SelectedItems.Count = 0 Then Return
        Dim b As New ClsBuchung(CInt(lvBuchungen.SelectedItems(0).Tag))
        tbArtikel.Text = b.Artikel
        lblArtikel.Text = b.Bezeichnung
        ' NumericUpDown throws when Value is outside Minimum..Maximum, so the stored quantity is
        ' clamped first. For example, 0 shows as 1 and 1500 shows as 999.
        nudAnzahl.Value = Math.Max(nudAnzahl.Minimum, Math.Min(nudAnzahl.Maximum, CDec(b.Anzahl)))
        tbPreis.Text = b.EPreis.ToString("0.00")
    End Sub

    Private Sub btnSuche_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSuche.Click
        Dim f As New FrmLeistungSuche
        ' An empty result means the search was left without a choice.
        Dim art As String = f.StartLeistungSuche(False)
        f.Close()
        If art <> "" Then
            tbArtikel.Text = art
            ArtikelAnzeigen()
        End If
    End Sub

    Private Sub tbArtikel_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles tbArtikel.Validated
        ' Leaving an empty article field triggers no lookup.
        If Not Fl.IsLeerStr(tbArtikel.Text) Then ArtikelAnzeigen()
    End Sub

    Private Sub ArtikelAnzeigen()
        Dim a As New clsArticle(tbArtikel.Text)
        lblArtikel.Text = a.Bezeichnung
        ' Every lookup overwrites the price field with the base price, so a typed price must be
        ' entered after the article.
        tbPreis.Text = a.BasisPreis.ToString("0.00")
    End Sub

    ''' <summary>The price field, or the article's base price when it holds no number.</summary>
    Private Function Preis(ByVal a As clsArticle) As Decimal
        Dim p As Decimal
        ' Parsed with the current culture, so in a German culture "12,50" gives 12.50. An empty
        ' field or text falls back to the base price.
        If Decimal.TryParse(tbPreis.Text, p) Then Return p
        Return a.BasisPreis
    End Function

    Private Sub btnBuchen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBuchen.Click
        Dim KontoNr As Integer = AktuellesKonto()
        ' Without a selected account or an article, nothing is posted and no message is shown.
        If KontoNr = 0 OrElse Fl.IsLeerStr(tbArtikel.Text) Then Return
        Dim a As New clsArticle(tbArtikel.Text)
        If Not a.ArtikelGeladen Then
            Mel.Message(Mu.TransText("Artikel nicht vorhanden"))
            Return
        End If
        Dim b As New ClsBuchung
        With b
            .GastID = mGastID
            .KontoNr = KontoNr
            .Artikel = a.Artikel
            .Bezeichnung = a.Bezeichnung
            .BasisPreis = a.BasisPreis
            .Anzahl = CSng(nudAnzahl.Value)
            .EPreis = Preis(a)
            ' For example, a base price of 10.00 with 8.50 typed sets the flag to True, and typing
            ' 10.00 leaves it False.
            .AbweichenderPreis = (.EPreis <> a.BasisPreis)
            .Zimmer = mGast.AktuellesZimmer
            ' Both dates come from the configured working date, not from the system clock.
            .BelegDatum = Cnf.Arbeitsdatum
            .Buchdatum = Cnf.Arbeitsdatum
            .UserID = Cnf.Users_ID
            .BuchArt = eBuchArten.Artikel
            .FixPreis = a.Fixpreis
            .Hauptgruppe = a.Hauptgruppe
            .HauptgruppenArt = a.HauptgruppenBereich
            .MwStKey = a.MwStSchluessel
            .MwStKeyZusatz = a.MwStSchluesselZusatz
            .Zusatztext = a.RechnungZusatztext
            .Pauschale = a.Pauschale
            .SaveBuchung()
        End With
        Fl.SchreibArbeitsProtokoll(Mu.TransText("Artikel /Leistung gebucht:") & " " & a.Bezeichnung & " " & b.Anzahl.ToString & " X " & Format(b.EPreis, "f"), mGastID, "", KontoNr)
        ' After posting, the account is handed to clsTSE_SignaturDE, which checks and sends its
        ' data.
        Call New clsTSE_SignaturDE(KontoNr).CheckSendTSEData(Nothing)
        FelderLeeren()
        ' The reload shows the new booking and the new balance.
        KontenLaden()
    End Sub

    ''' <summary>The chosen booking takes the quantity and price of the fields.</summary>
    Private Sub btnAendern_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAendern.Click
        If lvBuchungen.SelectedItems.Count = 0 Then Return
        ' Loaded fresh by its ID, so the cancelled check below uses the stored state.
        Dim b As New ClsBuchung(CInt(lvBuchungen.SelectedItems(0).Tag))
        ' A cancelled booking cannot be changed.
        If b.Storniert Then Return
        b.Anzahl = CSng(nudAnzahl.Value)
        ' The price field wins. When it holds no number, the base price of the booking's own
        ' article is used.
        b.EPreis = Preis(New clsArticle(b.Artikel))
        ' Compared with the base price stored in the booking, not with the article's current
        ' price.
        b.AbweichenderPreis = (b.EPreis <> b.BasisPreis)
        b.SaveBuchung()
        Fl.SchreibArbeitsProtokoll(Mu.TransText("Artikel /Leistung geändert:") & " " & b.Bezeichnung & " " & b.Anzahl.ToString & " X " & Format(b.EPreis, "f"), mGastID, "", b.KontoNr)
        Call New clsTSE_SignaturDE(b.KontoNr).CheckSendTSEData(Nothing)
        FelderLeeren()
        KontenLaden()
    End Sub

    Private Sub btnStorno_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStorno.Click
        If lvBuchungen.SelectedItems.Count = 0 Then Return
        Dim b As New ClsBuchung(CInt(lvBuchungen.SelectedItems(0).Tag))
        If b.Storniert Then Return
        ' The cancelled booking stays in the list and is marked X after the reload.
        b.Stornieren()
        FelderLeeren()
        KontenLaden()
    End Sub

    Private Sub btnVorausbuchung_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnVorausbuchung.Click
        ' The accounts are reloaded only when Vorausbuchung reports success.
        If Blog.Buchung.Vorausbuchung(mGastID, AktuellesKonto()) Then KontenLaden()
    End Sub

    ''' <summary>Once every account is billed, further charges go to a new one.</summary>
    Private Sub btnNeuesKonto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNeuesKonto.Click
        ' A result of 0 means no account was created.
        Dim KontoNr As Integer = Blog.Buchung.KontoNeu(mGastID)
        If KontoNr = 0 Then Return
        KontenLaden()
        ' KontenLaden alone would keep the old selection. This loop selects the new account by its
        ' number, and the selection handler then loads its empty booking list.
        For Each it As ListViewItem In lvKonten.Items
            it.Selected = (CType(it.Tag, ClsKonto).KontoNr = KontoNr)
        Next
    End Sub

    ''' <summary>
    ''' Bills the account with the chosen payment type for the whole amount, writes its open item
    ''' and prints it with the chosen layout. A bill dated in a closed cash book period is refused.
    ''' </summary>
    Private Sub btnRechnung_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRechnung.Click
        Dim KontoNr As Integer = AktuellesKonto()
        ' Billing needs both an account and a payment type.
        If KontoNr = 0 OrElse cbZahlart.SelectedIndex < 0 Then Return
        If Blog.Buchung.IsPeriodeFuerRechnungAbgeschlossen(Cnf.Arbeitsdatum) Then
            Mel.Message(Mu.TransText("Die Kassenbuchperiode ist abgeschlossen."))
            Return
        End If
        ' The bill is built from the account's bookings, and its Zahlbetrag is the amount to pay.
        Dim Rechnung As New ClsBill(KontoNr)
        Dim z As clsZahlart = Bbl_Stm.Zahlart(cbZahlart.SelectedIndex)
        Dim zi As ClsBillZahlartItem = Rechnung.ZahlartItems.AddNew()
        zi.Zahlweg = z.Zahlart
        zi.ZahlWegText = z.Bezeichnung
        zi.ZahlWegGruppe = z.Zahlartgruppe
        ' A single payment line covers the whole amount, so each bill is paid with one payment
        ' type.
        zi.ZahlWegBetrag = Rechnung.Zahlbetrag
        ' A card payment is taken on the terminal first; no bill when it refuses.
        If z.Zahlartgruppe = ZahlArten.Kreditkarte AndAlso Not New FrmCardService().StarteCardService(Rechnung.Zahlbetrag) Then Return
        ' Saved before OPSchreiben writes the open item and before the bill number is logged.
        Rechnung.SaveRechnung(False)
        Rechnung.OPSchreiben()
        Fl.SchreibArbeitsProtokoll(Mu.TransText("Rechnung") & " " & Rechnung.BillNr, mGastID, "", KontoNr)
        ' Without a chosen layout, the bill is saved but not printed.
        If cbLayout.SelectedIndex >= 0 Then
            Rechnung.PrintBill(CType(mLayouts(cbLayout.SelectedIndex), Dokumente).FullName, False)
        End If
        KontenNeuLaden()
        KontenLaden()
    End Sub

    ''' <summary>The billed account's bill is reversed by a credit note on a new account.</summary>
    Private Sub btnGutschrift_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGutschrift.Click
        Dim f As New FrmGutschrift
        ' The dialog returns before the form is closed. The reload then shows the credit note's
        ' new account and keeps the previous selection.
        f.StarteGutschrift(AktuellesKonto())
        f.Close()
        KontenLaden()
    End Sub

    Private Sub FelderLeeren()
        ' The quantity goes back to 1, its minimum.
        tbArtikel.Text = "" : lblArtikel.Text = "" : tbPreis.Text = "" : nudAnzahl.Value = 1
    End Sub

    Private Sub btnSchliessen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSchliessen.Click
        Close()
    End Sub

    Private Sub FrmBuchen_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Removes the window from Fensterverwaltung when it closes, whichever way it was closed.
        Fensterverwaltung(Me, False)
    End Sub
End Class
