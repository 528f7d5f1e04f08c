' Fills a manager report window with occupancy and revenue figures for the working date, its month
' to date and its year to date, each beside the same span a year earlier. StarteManagerReport
' calls FuelleBericht, which asks ClsManagerListe for one Zeitraum per span and hands each to
' Zeige. Zeige builds label names from a year code, a figure name and a column code, and Setze
' writes the text into every control found under that name. The grid lists accounts not yet
' billed; double-clicking a row opens the booking window for that guest.
Imports Microsoft
Imports System.Drawing.Printing
Imports System.Data.Common

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmManagerReport
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Private Fa As ClsCompanyAdress
    Private Rep As ClsManagerListe

    ''' <summary>Shows the report for the working date (FuelleBericht) beside the other windows.</summary>
    Friend Sub StarteManagerReport()
        ' The report is filled before Show, so the window appears with its figures already in
        ' place.
        FuelleBericht()
        Mu.TransWindow(Me)
        ' Registered here with True and released in FormClosed with False, so the two calls stay
        ' paired.
        Fensterverwaltung(Me, True)
        Show()
    End Sub

    ''' <summary>
    ''' The working date, its month and its year, each up to the working date and against the same
    ''' dates a year earlier; the accounts not billed of guests already gone, and the averages of the
    ''' year so far.
    ''' </summary>
    Friend Sub FuelleBericht()
        Fa = New ClsCompanyAdress
        ' Both objects are replaced on every call, so calling FuelleBericht again loads the
        ' figures anew.
        Rep = New ClsManagerListe
        ' Dropping the time part lets Lade(Tag, Tag) span exactly one calendar day.
        Dim Tag As Date = Cnf.Arbeitsdatum.Date
        lblKopf.Text = Mu.TransText("Managerbericht") & "  " & Fa.Name1 & "  " & Tag.ToShortDateString
        lblFLDTag.Text = Tag.ToLongDateString
        lblFLDMonat.Text = Tag.ToString("MMMM yyyy")
        lblFLDJahr.Text = Tag.Year.ToString
        For Each l As Label In New Label() {lblLfdJahr2, lblLfdJahr3, lblLfdJahr4, lblLfdJahr5}
            l.Text = Tag.Year.ToString
        Next
        For Each l As Label In New Label() {lblVorJahr2, lblVorJahr3, lblVorJahr4, lblVorJahr5}
            l.Text = (Tag.Year - 1).ToString
        Next
        ' With a working date of 15 March 2024, the month runs from 1 to 15 March 2024 and the
        ' year from 1 January to 15 March 2024.
        Dim MonatVon As New Date(Tag.Year, Tag.Month, 1)
        Dim JahrVon As New Date(Tag.Year, 1, 1)
        Zeige("L", "D", Rep.Lade(Tag, Tag))
        ' AddYears keeps the day where it can; 29 February 2024 becomes 28 February 2023.
        Zeige("V", "D", Rep.Lade(Tag.AddYears(-1), Tag.AddYears(-1)))
        Zeige("L", "M", Rep.Lade(MonatVon, Tag))
        Zeige("V", "M", Rep.Lade(MonatVon.AddYears(-1), Tag.AddYears(-1)))
        Dim Jahr As ClsManagerListe.Zeitraum = Rep.Lade(JahrVon, Tag)
        Zeige("L", "Y", Jahr)
        Zeige("V", "Y", Rep.Lade(JahrVon.AddYears(-1), Tag.AddYears(-1)))

        ' An empty year would divide by zero, so it shows 0 instead; for example, 12000 in lodging
        ' over 400 persons shows 30.
        lblSchnittLogis.Text = FormatCurrency(If(Jahr.Personen = 0, 0, Jahr.GebuchtLogis / Jahr.Personen))
        lblSchnittSonst.Text = FormatCurrency(If(Jahr.Personen = 0, 0, Jahr.GebuchtSonst / Jahr.Personen))
        ' The same two amounts averaged per occupied room rather than per person.
        lblSchnittLogisZimmer.Text = FormatCurrency(If(Jahr.Belegt = 0, 0, Jahr.GebuchtLogis / Jahr.Belegt))
        lblSchnittSonstZimmer.Text = FormatCurrency(If(Jahr.Belegt = 0, 0, Jahr.GebuchtSonst / Jahr.Belegt))
        lblTagesschnitt.Text = Rep.Aufenthaltsdauer(JahrVon, Tag).ToString("0.0")
        lblOffenTotal.Text = FormatCurrency(Rep.OffeneKonten())

        Dim Konten As cNichtBerechneteKonten = Rep.NichtBerechneteKonten()
        With ListView1
            ' Clearing between BeginUpdate and EndUpdate avoids redrawing for each row.
            .BeginUpdate()
            .Items.Clear()
            ' Columns are cleared as well as items, so a repeated fill does not add a second set
            ' of headers.
            .Columns.Clear()
            .View = View.Details
            .FullRowSelect = True
            .MultiSelect = False
            .Columns.Add(Mu.TransText("Konto"), 60)
            .Columns.Add(Mu.TransText("Gast"), 180)
            .Columns.Add(Mu.TransText("Anreise"), 85)
            .Columns.Add(Mu.TransText("Abreise"), 85)
            .Columns.Add(Mu.TransText("Reservierung"), 95)
            .Columns.Add(Mu.TransText("Saldo"), 100, HorizontalAlignment.Right)
            For Each k As cNichtBerechnetesKonto In Konten
                ' The account object is kept in Tag so the double-click handler can read its
                ' GastID.
                .Items.Add(New ListViewItem(New String() {k.KontoNr.ToString, k.Kurzname, k.Anreise.ToShortDateString, k.Abreise.ToShortDateString,
                                                          k.ResNr, FormatCurrency(k.Saldo)}) With {.Tag = k})
            Next
            .EndUpdate()
        End With
        lblNichtAnzahl.Text = Konten.Anzahl.ToString
        lblNichtSaldo.Text = FormatCurrency(Konten.Total)
    End Sub

    ''' <summary>One column of figures: Jahr "L" this year or "V" a year earlier, Spalte "D" day, "M" month, "Y" year.</summary>
    Private Sub Zeige(ByVal Jahr As String, ByVal Spalte As String, ByVal z As ClsManagerListe.Zeitraum)
        ' For example, Jahr "V" and Spalte "M" give the name lblVUebernM.
        Setze("lbl" & Jahr & "Uebern" & Spalte, z.Personen.ToString)
        Setze("lbl" & Jahr & "Belegt" & Spalte, z.Belegt.ToString)
        Setze("lbl" & Jahr & "Frei" & Spalte, z.Frei.ToString)
        Setze("lbl" & Jahr & "Auslastung" & Spalte, z.Auslastung.ToString("0.0") & " %")
        Setze("lbl" & Jahr & "AnreiseZimmer" & Spalte, z.AnreiseZimmer.ToString)
        Setze("lbl" & Jahr & "AnreisePers" & Spalte, z.AnreisePers.ToString)
        Setze("lbl" & Jahr & "AbreiseZimmer" & Spalte, z.AbreiseZimmer.ToString)
        Setze("lbl" & Jahr & "AbreisePers" & Spalte, z.AbreisePers.ToString)
        Setze(Jahr & "GebuchtLogis" & Spalte, FormatCurrency(z.GebuchtLogis))
        Setze(Jahr & "GebuchtSonst" & Spalte, FormatCurrency(z.GebuchtSonst))
        Setze(Jahr & "GebuchtTotal" & Spalte, FormatCurrency(z.GebuchtTotal))
        Setze(Jahr & "BerechnetLogis" & Spalte, FormatCurrency(z.BerechnetLogis))
        Setze(Jahr & "BerechnetSonst" & Spalte, FormatCurrency(z.BerechnetSonst))
        Setze(Jahr & "BerechnetTotal" & Spalte, FormatCurrency(z.BerechnetTotal))
    End Sub

    ''' <summary>The designer spells one label lblvUebernM, so the name is matched without case.</summary>
    Private Sub Setze(ByVal Name As String, ByVal Text As String)
        ' Searching all children reaches labels inside nested containers; a name with no match is
        ' skipped without error.
        For Each c As Control In Controls.Find(Name, True)
            c.Text = Text
        Next
    End Sub

    ''' <summary>Opens the account of the row.</summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ' A double-click that leaves no row selected does nothing.
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim k As cNichtBerechnetesKonto = CType(ListView1.SelectedItems(0).Tag, cNichtBerechnetesKonto)
        ' A new booking window is created for each double-click and opened on the row's guest.
        Dim BuchForm As New FrmBuchen
        BuchForm.StarteBuchen(k.GastID, False)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            PrintForm1.Print()
        Catch
            ' The flag is set before the message is shown, so a print failure is reported by this
            ' handler rather than passed on.
            gbl_ErrorBehandelt = True
            Mel.Message(61)
        End Try
    End Sub

    Private Sub FrmManagerReport_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Fensterverwaltung(Me, False)
    End Sub

End Class

