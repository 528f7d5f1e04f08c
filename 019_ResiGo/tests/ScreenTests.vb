Imports System.Windows.Forms
Imports Xunit

''' <summary>Company data, messages, manager report, credit note, card payment, exports, the FTP file list.</summary>
Public Class ScreenTests

    ''' <summary>The toolbar button with Tag of the mask control (ClsMaskCtrl) on Fenster, clicked as a user does.</summary>
    Private Shared Sub Knopf(ByVal Fenster As Form, ByVal Tag As String)
        For Each ts As ToolStrip In Fenster.Controls.OfType(Of ToolStrip)()
            For Each b As ToolStripItem In ts.Items
                If CStr(b.Tag) = Tag Then b.PerformClick() : Return
            Next
        Next
        Throw New InvalidOperationException(Tag)
    End Sub

    ''' <summary>
    ''' A guest booked as the reservation window saves one (FrmReservKomplex.SpeichernReservierung):
    ''' the reservation with its booker, then the guest with room, stay and persons.
    ''' </summary>
    Private Shared Function Reserviere(ByVal Name As String, ByVal Zimmer As String, ByVal Anreise As Date, ByVal Abreise As Date, ByVal Personen As Integer) As Integer
        Dim r As New ClsReservierung
        r.Kurzname = Name
        r.Name1 = Name
        r.SaveReservierung()
        Dim g As ClsGast = r.Guests.AddNew
        With g
            .ReservierungsNr = r.ReservierungsNr
            .Kurzname = Name
            .Name1 = Name
            .GastArt = Gastarten.Gast
            .Anreise = Anreise
            .Abreise = Abreise
            .AktuellesZimmer = Zimmer
            .PersonenZahl = Personen
            .SaveGast(False)
        End With
        Return g.GastID
    End Function

    ''' <summary>The guest's first open account, as the account window selects it.</summary>
    Private Shared Function Konto(ByVal GastID As Integer) As Integer
        For Each k As ClsKonto In New ClsKonten(GastID)
            If Not k.Berechnet Then Return k.KontoNr
        Next
        Return 0
    End Function

    ''' <summary>Posts an article on the guest's open account on the working date, as FrmBuchen.btnBuchen_Click does.</summary>
    Private Shared Sub Buche(ByVal GastID As Integer, ByVal Artikel As String, ByVal Anzahl As Integer)
        Dim a As New clsArticle(Artikel)
        Dim b As New ClsBuchung
        With b
            .GastID = GastID
            .KontoNr = Konto(GastID)
            .Anzahl = Anzahl
            .Artikel = a.Artikel
            .Bezeichnung = a.Bezeichnung
            .EPreis = a.BasisPreis
            .BasisPreis = a.BasisPreis
            .GPreis = a.BasisPreis * Anzahl
            .Zimmer = New ClsGast(GastID, False).AktuellesZimmer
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
    End Sub

    ''' <summary>Bills the guest's open account with the payment type (its Zahlartgruppe), as FrmBuchen.btnRechnung_Click does; the bill.</summary>
    Private Shared Function Rechnung(ByVal GastID As Integer, ByVal Gruppe As ZahlArten) As ClsBill
        Dim KontoNr As Integer = Konto(GastID)
        Dim b As New ClsBill(KontoNr)
        Dim z As clsZahlart = Bbl_Stm.Zahlart.Cast(Of clsZahlart)().First(Function(x) x.Zahlartgruppe = Gruppe)
        Dim zi As ClsBillZahlartItem = b.ZahlartItems.AddNew()
        zi.Zahlweg = z.Zahlart
        zi.ZahlWegText = z.Bezeichnung
        zi.ZahlWegGruppe = z.Zahlartgruppe
        zi.ZahlWegBetrag = b.Zahlbetrag
        b.SaveRechnung(False)
        Return b
    End Function

    ''' <summary>The day's work: sets the working date as the day-end closing leaves it.</summary>
    Private Shared Sub Tag(ByVal Datum As Date)
        Cnf.Arbeitsdatum = Datum
    End Sub

    <Fact>
    Public Sub Managerbericht_ZahlenEinesMonats()
        Hotel.NeuesHotel()
        ' March a year earlier: one guest, two nights, 2 x 60.
        Tag(#3/5/2025#)
        Dim d As Integer = Reserviere("Dorn", "101", #3/5/2025#, #3/7/2025#, 1)
        Blog.Reservierung.CheckIn(d, False)
        Buche(d, "DZ1", 2)
        ' March this year: A 3 nights for 2 (billed on departure), C 2 nights for 2 (left without bill), B in house on the 14th.
        Tag(#3/1/2026#)
        Dim a As Integer = Reserviere("Adler", "101", #3/1/2026#, #3/4/2026#, 2)
        Blog.Reservierung.CheckIn(a, False)
        Buche(a, "DZ2", 3)
        Buche(a, "FRÜ", 2)
        Tag(#3/4/2026#)
        Rechnung(a, ZahlArten.Bar)
        Blog.Reservierung.CheckOut(a, False)
        Tag(#3/10/2026#)
        Dim c As Integer = Reserviere("Cordes", "101", #3/10/2026#, #3/12/2026#, 2)
        Blog.Reservierung.CheckIn(c, False)
        Buche(c, "DZ2", 2)
        Tag(#3/12/2026#)
        ' Message 120 (open balance): Abreisen.
        Hotel.Bediene(Of FrmMessage)(Sub(m) m.Button1.PerformClick())
        Blog.Reservierung.CheckOut(c, False)
        Tag(#3/13/2026#)
        Dim b As Integer = Reserviere("Berger", "102", #3/13/2026#, #3/15/2026#, 1)
        Blog.Reservierung.CheckIn(b, False)
        Buche(b, "EZ1", 1)
        Tag(#3/14/2026#)

        Dim f As New FrmManagerReport
        f.FuelleBericht()
        Dim Zeile = Function(n As String) f.Controls.Find(n, True).Single().Text
        ' Day: room 102 taken, 101 free.
        Assert.Equal({"1", "1", "1", "50,0 %"}, {Zeile("lblLBelegtD"), Zeile("lblLFreiD"), Zeile("lblLUebernD"), Zeile("lblLAuslastungD")})
        ' Month 1-14 March: 2 rooms x 14 days, 3+2+2 room nights, 6+4+2 guest nights.
        Assert.Equal({"7", "21", "12", "25,0 %"}, {Zeile("lblLBelegtM"), Zeile("lblLFreiM"), Zeile("lblLUebernM"), Zeile("lblLAuslastungM")})
        Assert.Equal({"3", "5", "2", "4"}, {Zeile("lblLAnreiseZimmerM"), Zeile("lblLAnreisePersM"), Zeile("lblLAbreiseZimmerM"), Zeile("lblLAbreisePersM")})
        Assert.Equal({FormatCurrency(600), FormatCurrency(20), FormatCurrency(620)}, {Zeile("LGebuchtLogisM"), Zeile("LGebuchtSonstM"), Zeile("LGebuchtTotalM")})
        Assert.Equal({FormatCurrency(330), FormatCurrency(20), FormatCurrency(350)}, {Zeile("LBerechnetLogisM"), Zeile("LBerechnetSonstM"), Zeile("LBerechnetTotalM")})
        ' The same days a year earlier.
        Assert.Equal({"2", "2", FormatCurrency(120), FormatCurrency(0)}, {Zeile("lblVBelegtM"), Zeile("lblvUebernM"), Zeile("VGebuchtLogisM"), Zeile("VBerechnetTotalM")})
        Assert.Equal({"2025", "2026"}, {Zeile("lblVorJahr2"), Zeile("lblLfdJahr2")})
        ' Year so far: 600 logis over 12 guest nights and 7 room nights; stays of 3, 2 and 2 nights.
        Assert.Equal({FormatCurrency(50), FormatCurrency(600 / 7), "2,3"}, {Zeile("lblSchnittLogis"), Zeile("lblSchnittLogisZimmer"), Zeile("lblTagesschnitt")})
        ' Gone without a bill: Cordes; open accounts: Berger 50, Cordes 220, Dorn 120.
        Assert.Equal({"1", FormatCurrency(220), FormatCurrency(390)}, {Zeile("lblNichtAnzahl"), Zeile("lblNichtSaldo"), Zeile("lblOffenTotal")})
        Assert.Equal("CORDES", f.ListView1.Items.Cast(Of ListViewItem)().Single().SubItems(1).Text)
        f.Dispose()
    End Sub

    ''' <summary>The button with Tag on the tool strip of a dialog (FrmGutschrift), clicked as a user does.</summary>
    Private Shared Sub Werkzeug(ByVal Leiste As ToolStrip, ByVal Tag As String)
        Leiste.Items.Cast(Of ToolStripItem)().First(Function(b) CStr(b.Tag) = Tag).PerformClick()
    End Sub

    <Fact>
    Public Sub Gutschrift_FuerEineRechnung()
        Hotel.NeuesHotel()
        Dim g As Integer = Reserviere("Adler", "101", Cnf.Arbeitsdatum, Cnf.Arbeitsdatum.AddDays(2), 2)
        Buche(g, "DZ2", 2)
        Dim KontoNr As Integer = Konto(g)
        Dim r As ClsBill = Rechnung(g, ZahlArten.Bar)
        ' No bill layout yet: message 81, then the dialog books only.
        Hotel.Bediene(Of FrmMessage)(Sub(m) m.Button1.PerformClick())
        Hotel.Bediene(Of FrmGutschrift)(Sub(d) Werkzeug(d.ToolStrip1, "buch"))
        ' From the guest's account, where the billed account is selected.
        Dim Kontofenster As New FrmBuchen
        Kontofenster.StarteBuchen(g, False)
        Assert.True(Kontofenster.btnGutschrift.Enabled)
        Kontofenster.btnGutschrift.PerformClick()
        Assert.False(Kontofenster.btnGutschrift.Enabled)
        Kontofenster.Dispose()
        Dim Gut As New ClsKonto(KontoNr)
        Assert.NotEqual("", Gut.GutschriftNr)
        ' The billed account keeps its number, stored once with the CID in front.
        Assert.Equal(r.BillNr, Gut.BillNr)
        Dim Beleg As New ClsBill(Gut.GutschriftNr.Substring(2))
        Assert.True(Beleg.IsGutschrift)
        Assert.Equal(-r.Brutto, Beleg.Brutto)
        Assert.Equal(-220D, Beleg.Zahlbetrag)
        Assert.Equal(Cnf.CID & r.BillNr, Beleg.GutschriftBillNr)
    End Sub

    <Fact>
    Public Sub Gutschrift_DrehtDieAnzahlungUm()
        Hotel.NeuesHotel()
        Dim g As Integer = Reserviere("Adler", "101", Cnf.Arbeitsdatum, Cnf.Arbeitsdatum.AddDays(2), 2)
        Buche(g, "DZ2", 2)
        Dim KontoNr As Integer = Konto(g)
        ' A down payment of 50 on the account, as the account window posts it.
        Dim a As New ClsBuchung With {.GastID = g, .KontoNr = KontoNr, .Anzahl = 1, .EPreis = 50D, .GPreis = 50D, .Bezeichnung = "Anzahlung",
                                      .BuchArt = eBuchArten.aConto, .Buchdatum = Cnf.Arbeitsdatum, .BelegDatum = Cnf.Arbeitsdatum, .UserID = Cnf.Users_ID}
        a.SaveBuchung()
        Dim r As ClsBill = Rechnung(g, ZahlArten.Bar)
        Assert.Equal(50D, r.aConto)
        Dim Gut As New ClsRechnungsGutschrift(KontoNr, False)
        ' The stored credit bill carries every amount of the bill with the opposite sign.
        Dim Nr As String = New ClsKonto(KontoNr).GutschriftNr
        Assert.Equal({-r.Brutto, -50D}, {Con.ExecuteSCDec(Fl.ImplantSQL("SELECT Brutto FROM Bills WHERE BillNr={$};", Nr)), Con.ExecuteSCDec(Fl.ImplantSQL("SELECT aConto FROM Bills WHERE BillNr={$};", Nr))})
    End Sub

    <Fact>
    Public Sub Gutschrift_PaypalRechnung_NurEineRueckzahlung()
        Hotel.NeuesHotel()
        Dim g As Integer = Reserviere("Adler", "101", Cnf.Arbeitsdatum, Cnf.Arbeitsdatum.AddDays(2), 2)
        Buche(g, "DZ2", 2)
        Dim KontoNr As Integer = Konto(g)
        Dim r As ClsBill = Rechnung(g, ZahlArten.Bar)
        ' Paid through PayPal: the payment's group and the sale's tab.
        Con.ExecuteNQ(Fl.ImplantSQL("UPDATE BillZahlarten SET ZahlartGruppe={#} WHERE BillNr={$};", CInt(ZahlArten.Paypal), Cnf.CID & r.BillNr))
        Con.ExecuteNQ(Fl.ImplantSQL("UPDATE Bills SET PaypalID={$} WHERE BillNr={$};", "TAB-1", Cnf.CID & r.BillNr))
        ' The PayPal program answers each refund job.
        Dim PayPal As New Timer With {.Interval = 100}
        AddHandler PayPal.Tick, Sub() Con.ExecuteNQ(Fl.ImplantSQL("UPDATE PayPalList SET Erledigt={!}, Response={$} WHERE Erledigt={!};", True, "OK", False))
        PayPal.Start()
        ' The dialog stays open after a PayPal refund, so print is clicked a second time (SpeicherBeleg each time).
        Dim d As New FrmGutschrift
        Dim Privat As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        GetType(FrmGutschrift).GetField("mKontoNr", Privat).SetValue(d, KontoNr)
        Dim SpeicherBeleg As Reflection.MethodInfo = GetType(FrmGutschrift).GetMethod("SpeicherBeleg", Privat)
        Try
            Assert.True(CBool(SpeicherBeleg.Invoke(d, Nothing)))
            Assert.True(CBool(SpeicherBeleg.Invoke(d, Nothing)))
        Finally
            PayPal.Dispose()
            d.Dispose()
        End Try
        Assert.Equal(1, Con.ExecuteSCInt("SELECT Count(*) FROM PayPalList WHERE Typ=?;", 2))
    End Sub

    <Fact>
    Public Sub Kartenzahlung_AmTerminal()
        Hotel.NeuesHotel()
        Terminal.BSCard.Annehmen = True
        Try
            Assert.True(New FrmCardService().StarteCardService(12.34D))
        Finally
            Terminal.BSCard.Annehmen = False
        End Try
        ' The terminal refuses an amount of 0: the dialog shows its answer until OK.
        Dim Antwort As String = ""
        Hotel.Bediene(Of FrmCardService)(Sub(f) AddHandler f.Button1.VisibleChanged, Sub()
                                                                                     Antwort = f.Label2.Text
                                                                                     f.Button1.PerformClick()
                                                                                 End Sub)
        Assert.False(New FrmCardService().StarteCardService(0D))
        Assert.Equal("Betrag ungültig", Antwort)
    End Sub

    <Fact>
    Public Sub Kassenbuch_NeuerMonatUebernimmtDenBestand()
        Hotel.NeuesHotel()
        Con.ExecuteNQ("DELETE FROM KassenbuchPerioden;")
        Dim Januar As New ClsKassenbuch(1, 2024)
        For Each Betrag As Decimal In {100D, 20D}
            Januar.SaveBuchung(New cKassenbuchung With {.CID = Cnf.CID, .Datum = New Date(2024, 1, 15), .BetragEinnahmen = Betrag, .BuchText = "Einlage"}, False)
        Next
        Assert.Equal(2, Januar.BuchPeriode.Buchungen.Count)
        ' February opened for the first time: its start and end are January's 120.
        Dim Februar As New ClsKassenbuch(2, 2024)
        Assert.Equal({120D, 120D}, {Februar.BuchPeriode.SummeStart, Februar.BuchPeriode.SummeEnde})
    End Sub

    <Fact>
    Public Sub KaufmaennischRunden_NegativeHaelfteVonNullWeg()
        Hotel.NeueDatenbank()
        Assert.Equal({0.13D, -0.13D}, {Fl.CommercialRound(0.125D, 2), Fl.CommercialRound(-0.125D, 2)})
    End Sub

    <Fact>
    Public Sub DatevExport_ZweiBuchungenEinerRechnung()
        Hotel.NeuesHotel()
        Dim g As Integer = Reserviere("Adler", "101", Cnf.Arbeitsdatum, Cnf.Arbeitsdatum.AddDays(1), 2)
        Buche(g, "DZ2", 1)
        Buche(g, "FRÜ", 2)
        Rechnung(g, ZahlArten.Bar)
        ' The accounts as the export's settings hold them (DatevExport.ini), one revenue line per VAT rate.
        Dim e As New ClsDatevExport With {.Zusammenfassen = True, .Kasse = 1000, .Verrechnung = 1360, .Erlöse_1 = 8400, .Erlöse_2 = 8300, .Pfad = Hotel.Datenordner}
        e.SpeicherEinstellungen()
        Assert.Equal("", New ClsDatevExport().StartExport("EXTF_Buchungsstapel.csv", Cnf.Arbeitsdatum, Cnf.Arbeitsdatum))
        Dim Zeilen() As String = IO.File.ReadAllLines(Hotel.Datenordner & "EXTF_Buchungsstapel.csv", Text.Encoding.GetEncoding(1252))
        Dim Tag As String = Cnf.Arbeitsdatum.ToString("ddMM")
        Dim Felder = Function(z As String) String.Join(";", z.Split(";"c).Take(14))
        Assert.StartsWith("""EXTF"";""300"";""21"";""Buchungsstapel"";""4""", Zeilen(0))
        ' The title of the first column holds a line break, so the titles take two lines.
        Assert.Equal(6, Zeilen.Length)
        Assert.Equal("""20"";""H"";"""";"""";"""";"""";""8400"";""1360"";"""";""" & Tag & """;"""";"""";"""";""Umsatzerlöse19%""", Felder(Zeilen(3)))
        Assert.Equal("""110"";""H"";"""";"""";"""";"""";""8300"";""1360"";"""";""" & Tag & """;"""";"""";"""";""Umsatzerlöse7%""", Felder(Zeilen(4)))
        Assert.Equal("""130,00"";""S"";"""";"""";"""";"""";""1000"";""1360"";"""";""" & Tag & """;"""";"""";"""";""bar""", Felder(Zeilen(5)))
        ' The bill is marked as passed on.
        Assert.Equal(1, Con.ExecuteSCInt("SELECT Count(*) FROM Bills WHERE FiBuTrans=?;", True))
    End Sub

    ' A night of 110 and an expense of 20 on one bill, paid 50 in cash and 80 by card: each amount is passed on once.
    <Fact>
    Public Sub DatevExport_AuslageZweiZahlarten()
        Hotel.NeuesHotel()
        Dim g As Integer = Reserviere("Adler", "101", Cnf.Arbeitsdatum, Cnf.Arbeitsdatum.AddDays(1), 2)
        Buche(g, "DZ2", 1)
        Dim a As New ClsBuchung With {.GastID = g, .KontoNr = Konto(g), .Anzahl = 1, .EPreis = 20D, .GPreis = 20D, .Bezeichnung = "Auslage",
                                      .BuchArt = eBuchArten.Auslage, .Buchdatum = Cnf.Arbeitsdatum, .BelegDatum = Cnf.Arbeitsdatum, .UserID = Cnf.Users_ID}
        a.SaveBuchung()
        Dim r As ClsBill = Rechnung(g, ZahlArten.Bar)
        Con.ExecuteNQ("UPDATE BillZahlarten SET Betrag=? WHERE BillNr=?;", 50D, Cnf.CID & r.BillNr)
        Con.ExecuteNQ("INSERT INTO BillZahlarten (BillNr, CID, Betrag, ZahlartGruppe) VALUES (?,?,?,?);", Cnf.CID & r.BillNr, Cnf.CID, r.Zahlbetrag - 50D, CInt(ZahlArten.Kreditkarte))
        Dim e As New ClsDatevExport With {.Zusammenfassen = True, .Kasse = 1000, .Kreditkarten = 1361, .Gastauslagen = 1590, .Verrechnung = 1360, .Erlöse_2 = 8300, .Pfad = Hotel.Datenordner}
        e.SpeicherEinstellungen()
        Assert.Equal("", New ClsDatevExport().StartExport("a.csv", Cnf.Arbeitsdatum, Cnf.Arbeitsdatum))
        Dim Zeilen = IO.File.ReadAllLines(Hotel.Datenordner & "a.csv", Text.Encoding.GetEncoding(1252)).Skip(3).Select(Function(z) String.Join(";", z.Split(";"c).Take(8)))
        Assert.Equal({"""110"";""H"";"""";"""";"""";"""";""8300"";""1360""", """20,00"";""H"";"""";"""";"""";"""";""1590"";""1360""",
                      """50,00"";""S"";"""";"""";"""";"""";""1000"";""1360""", """80,00"";""S"";"""";"""";"""";"""";""1361"";""1360"""}, Zeilen)
    End Sub

    ' Two of an arrangement (a night with a breakfast of 10 in it): the stored items add up to the bill.
    <Fact>
    Public Sub Rechnung_ArrangementZweimal()
        Hotel.NeuesHotel()
        Con.ExecuteNQ("INSERT INTO Arrangement (Artikel_ID, ZusatzArtikel_ID, EPreis, Anzahl, Typ) VALUES (?,?,?,?,?)", Cnf.CID & "DZ2", Cnf.CID & "FRÜ", 10D, 1.0F, 0)
        Dim g As Integer = Reserviere("Adler", "101", Cnf.Arbeitsdatum, Cnf.Arbeitsdatum.AddDays(2), 2)
        Buche(g, "DZ2", 2)
        Dim r As ClsBill = Rechnung(g, ZahlArten.Bar)
        Assert.Equal(r.Brutto, Con.ExecuteSCDec("SELECT Sum(GPreis) FROM BillItems WHERE BillNr=?;", Cnf.CID & r.BillNr))
    End Sub

    ' Nine nights at 12345.67: the bill comes to 111111.03; taken as a Single the cents would be lost.
    <Fact>
    Public Sub Rechnung_GrosserBetragCentgenau()
        Hotel.NeuesHotel()
        Con.ExecuteNQ("UPDATE Artikel SET BasisPreis=? WHERE Artikel_ID=?;", 12345.67D, Cnf.CID & "DZ2")
        Dim g As Integer = Reserviere("Adler", "101", Cnf.Arbeitsdatum, Cnf.Arbeitsdatum.AddDays(9), 2)
        Buche(g, "DZ2", 9)
        Assert.Equal(111111.03D, Rechnung(g, ZahlArten.Bar).Brutto)
    End Sub

    ' A cash-book income on account 1590 is a credit on that account against the till, passed on once.
    <Fact>
    Public Sub DatevExport_KassenbuchEinnahme()
        Hotel.NeuesHotel()
        Dim kb As New ClsKassenbuch(Cnf.Arbeitsdatum)
        Dim b As cKassenbuchung = kb.BuchPeriode.Buchungen.AddNew
        b.CID = Cnf.CID
        b.Datum = Cnf.Arbeitsdatum
        b.BetragEinnahmen = 50D
        b.Konto = 1590
        b.BuchText = "Einlage"
        kb.SaveBuchung(b, False)
        Dim e As New ClsDatevExport With {.KassenBuchUebertrag = True, .Kasse = 1000, .Verrechnung = 1360, .Pfad = Hotel.Datenordner}
        e.SpeicherEinstellungen()
        For Each Datei As String In {"a.csv", "b.csv"}
            Assert.Equal("", New ClsDatevExport().StartExport(Datei, Cnf.Arbeitsdatum, Cnf.Arbeitsdatum))
        Next
        Dim Zeilen() As String = IO.File.ReadAllLines(Hotel.Datenordner & "a.csv", Text.Encoding.GetEncoding(1252))
        Assert.Equal(4, Zeilen.Length)
        Dim Feld() As String = Zeilen(3).Split(";"c)
        Assert.Equal({"""H""", """1590""", """1000"""}, {Feld(1), Feld(6), Feld(7)})
        Assert.Equal(3, IO.File.ReadAllLines(Hotel.Datenordner & "b.csv").Length)
    End Sub

    ' A client with a folder lists that folder on the server (the FTP stand-in), not the server's root.
    <Fact>
    Public Sub FtpDateiliste_ImVerzeichnis()
        Dim Wurzel As String = IO.Path.Combine(IO.Path.GetTempPath(), "ResiGo.Tests", Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(Wurzel, "Web"))
        IO.File.WriteAllText(IO.Path.Combine(Wurzel, "Web", "a.txt"), "")
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim Port As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Dim Repo As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until IO.File.Exists(IO.Path.Combine(Repo.FullName, "ResiGo.sln"))
            Repo = Repo.Parent
        Loop
        Dim Server As Process = Process.Start(New ProcessStartInfo("/usr/bin/python3", String.Format("""{0}"" ""{1}"" --port {2}", IO.Path.Combine(Repo.FullName, "stubs", "FtpServer", "ftpserver.py"), Wurzel, Port)) With {.UseShellExecute = False})
        Try
            Dim c As New clsFTPClient("127.0.0.1:" & Port, "Web", "test", "test")
            Dim Liste As List(Of String) = c.Filelist()
            ' Until the stand-in answers.
            For i As Integer = 1 To 50
                If c.ErrorText = "" Then Exit For
                Threading.Thread.Sleep(100)
                Liste = c.Filelist()
            Next
            Assert.Equal({"a.txt"}, Liste)
        Finally
            Server.Kill()
            Server.WaitForExit()
        End Try
    End Sub

    ''' <summary>
    ''' Ctrl+Alt+L on a toolbar button that shows its English text opens the translation of its
    ''' German caption.
    ''' </summary>
    <Fact>
    Public Sub Uebersetzung_ToolbarKnopfInEnglisch()
        Hotel.NeuesHotel()
        Cnf.UserSprache = 1
        ConSys.ExecuteNQ("INSERT INTO Multiling (Text_ID, HashCode, T0, T1) VALUES (?, ?, ?, ?)", 90001, "Neu".GetHashCode, "Neu", "New")
        Dim t As New Form With {.Name = "FrmUebersetzung"}
        Dim tb As New ToolBar With {.Name = "tbTest"}
        tb.Buttons.Add("Neu")
        t.Controls.Add(tb)
        Mu.TransWindow(t)
        Dim Geoeffnet As String = Nothing
        Hotel.Bediene(Of CFrmMulilingForm)(Sub(m)
                                              Geoeffnet = m.txtMultiling.Text
                                              m.Close()
                                          End Sub)
        Try
            t.Show()
            Application.DoEvents()
            Assert.Equal("New", tb.Buttons(0).Text)
            Dim p As Drawing.Point = tb.PointToScreen(tb.Buttons(0).Rectangle.Location + New Drawing.Size(2, 2))
            Mu.ViewFormControl(t, p.X, p.Y)
        Finally
            t.Close()
        End Try
        Assert.Equal("New", Geoeffnet)
    End Sub

    <Fact>
    Public Sub Message_ZeigtZeileUndGibtDenGeklicktenKnopf()
        Hotel.NeuesHotel()
        Dim Gezeigt As String = ""
        Hotel.Bediene(Of FrmMessage)(Sub(f)
                                         Gezeigt = f.Meldung.Text & "|" & f.Button1.Text & "|" & f.Button2.Text & "|" & f.Button3.Visible
                                         f.Button2.PerformClick()
                                     End Sub)
        Mel.Variablele_1 = "Meier"
        Assert.Equal(2, Mel.Message(31))
        Assert.Equal("Soll Meier storniert werden?|Ja|Nein|False", Gezeigt)
        ' A number without a row shows nothing and answers 0.
        Assert.Equal(0, Mel.Message(999))
    End Sub

    <Fact>
    Public Sub Firmendaten_GespeichertUndWiederGelesen()
        Hotel.NeuesHotel()
        Dim f As New FrmStmCompany
        f.Initialisierung(False)
        Knopf(f, "edit")
        f.TextBox12.Text = "089 123456"
        Knopf(f, "save")
        f.Close()
        Assert.Equal("089 123456", Con.ExecuteSCString("SELECT Telefon FROM Companys WHERE Companys_ID='TEST';"))
        Dim g As New FrmStmCompany
        g.Initialisierung(False)
        Assert.Equal("089 123456", g.TextBox12.Text)
        Assert.Equal("Hotel Test", g.TextBox6.Text)
        g.Close()
    End Sub

    <Fact>
    Public Sub Firmendaten_LeererReferenzartikelWirdAbgewiesen()
        Hotel.NeuesHotel()
        Dim f As New FrmStmCompany
        f.Initialisierung(False)
        Knopf(f, "edit")
        f.TextBox12.Text = "089 999"
        ' Tourist tax collected, but no reference article chosen.
        f.cbxNoKurtaxe.Checked = False
        Dim Meldung As String = ""
        Hotel.Bediene(Of FrmMessage)(Sub(m)
                                         Meldung = m.Meldung.Text
                                         m.Button1.PerformClick()
                                     End Sub)
        Knopf(f, "save")
        Assert.Equal("Die Eingaben sind unvollständig. Der Datensatz wurde nicht gespeichert.", Meldung)
        Assert.Same(f.tpKurtaxe, f.TabControl.SelectedTab)
        Assert.Equal("", Con.ExecuteSCString("SELECT Telefon FROM Companys WHERE Companys_ID='TEST';"))
        ' Closing asks whether to keep the changes: Nein drops them.
        Hotel.Bediene(Of FrmMessage)(Sub(m) m.Button2.PerformClick())
        f.Close()
    End Sub

    ' An article with a date for a new price but no new price keeps its base price from that date on.
    <Fact>
    Public Sub Preisfindung_PreisdatumOhneNeuenPreis_BleibtBeimBasispreis()
        Hotel.NeuesHotel()
        Con.ExecuteNQ(Fl.ImplantSQL("UPDATE Artikel SET AbDatum={@} WHERE Artikel_ID={$};", Cnf.Arbeitsdatum, Cnf.CID & "DZ2"))
        Dim p As New clsPreisFindung(Cnf.Arbeitsdatum, Cnf.Arbeitsdatum.AddDays(2), "DZ2", "", "DZ", 2)
        Assert.Equal(2 * New clsArticle("DZ2").BasisPreis, p.Gesamtpreis)
    End Sub

    ' A package extra charged per person counts all five persons, not four.
    <Fact>
    Public Sub Preisfindung_ZusatzProPerson_FuerFuenfPersonen()
        Hotel.NeuesHotel()
        Con.ExecuteNQ(Fl.ImplantSQL("INSERT INTO Arrangement (Artikel_ID, ZusatzArtikel_ID, EPreis, Anzahl, Typ) VALUES ({$},{$},{€},{#},{#});", Cnf.CID & "DZ2", Cnf.CID & "FRÜ-PP", 10D, 1, 0))
        Dim p As New clsPreisFindung(Cnf.Arbeitsdatum, Cnf.Arbeitsdatum.AddDays(2), "DZ2", "", "DZ", 5)
        Assert.Equal(100D, p.ArrangementGesamtPreis)
    End Sub

End Class
