Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The booking window FrmReservKomplex and the guest pop-up CFrmBLPGastinfo, driven through
''' their own toolbars as a user does, on the test hotel (Hotel.NeuesHotel: rooms 101 DZ, 102 EZ).
''' </summary>
Public Class ReservierungTests

    ''' <summary>Clicks the toolbar button with this Tag, as the user does.</summary>
    Friend Shared Sub Klick(ByVal f As Form, ByVal Tag As String)
        Dim ts As ToolStrip = f.Controls.OfType(Of ToolStrip)().First()
        ts.Items.OfType(Of ToolStripButton)().First(Function(b) CStr(b.Tag) = Tag).PerformClick()
    End Sub

    ''' <summary>Answers the next message box with its button Nr (1 = Ja/OK).</summary>
    Private Shared Sub Antworte(ByVal Nr As Integer)
        Hotel.Bediene(Of FrmMessage)(Sub(m) Call (New Button() {m.Button1, m.Button2, m.Button3})(Nr - 1).PerformClick())
    End Sub

    ''' <summary>The room plan's way in: room 102 from tomorrow for two nights, guest Max Muster.</summary>
    Private Shared Function NeueBuchung() As FrmReservKomplex
        Hotel.NeuesHotel()
        Dim f As New FrmReservKomplex
        f.StarteReservierung(Cnf.Arbeitsdatum.AddDays(1), Cnf.Arbeitsdatum.AddDays(3), "102")
        f.tbVornameGast.Text = "Max"
        f.tbName1Gast.Text = "Muster"
        Return f
    End Function

    ''' <summary>Saves the booking NeueBuchung fills and closes the window, as the user does; returns its guest's id.</summary>
    Private Shared Function GespeicherterGast() As Integer
        Dim f As FrmReservKomplex = NeueBuchung()
        Klick(f, "save")
        f.Close()
        Return EinzigerGast(ResNr()).GastID
    End Function

    ''' <summary>Raises a control's event (OnClick, OnDoubleClick, OnValidating) as the user's click or leaving the field does.</summary>
    Private Shared Sub Ereignis(ByVal c As Control, ByVal Methode As String, Optional ByVal e As EventArgs = Nothing)
        GetType(Control).GetMethod(Methode, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {If(e, EventArgs.Empty)})
    End Sub

    Private Shared Function EinzigerGast(ByVal ResNr As String) As ClsGast
        Return New ClsReservierung(ResNr).Guests.Cast(Of ClsGast)().Single(Function(g) g.GastID > 0 AndAlso g.GastArt = Gastarten.Gast)
    End Function

    Private Shared Function ResNr() As String
        Return Con.ExecuteSCString("SELECT ReservNr FROM Reservations;").Substring(2)
    End Function

    <Fact>
    Public Sub Speichern_LegtReservierungMitGastAnUndListetIhn()
        Dim f As FrmReservKomplex = NeueBuchung()
        Klick(f, "save")
        Dim g As ClsGast = EinzigerGast(ResNr())
        Assert.Equal("Muster", g.Name1)
        Assert.Equal("102", g.AktuellesZimmer)
        Assert.Equal(Cnf.Arbeitsdatum.AddDays(1), g.Anreise)
        Assert.Equal(Cnf.Arbeitsdatum.AddDays(3), g.Abreise)
        Assert.True(g.Gesamtpreis > 0)
        Assert.Equal(1, f.LvReszeile.Items.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub Deposit_AusProzentDesGesamtpreises()
        Dim f As FrmReservKomplex = NeueBuchung()
        Dim Gesamt As Decimal = CDec(f.lblGesamtTotal.Text)
        f.chkDeposit.Checked = True
        f.unDepositProzent.Text = "30"
        f.tcReservierung.SelectedIndex = 1
        Assert.Equal(Gesamt * 0.3D, CDec(f.unDepositBetrag.Text))
        Klick(f, "save")
        Dim r As New ClsReservierung(ResNr())
        Assert.True(r.Deposit)
        Assert.Equal(Gesamt * 0.3D, r.DepositBetrag)
        f.Close()
    End Sub

    ''' <summary>
    ''' The children field (0 to 100) left once with a valid number, then with one out of range:
    ''' the second leaving is refused too, with its message, and the field is emptied.
    ''' </summary>
    <Fact>
    Public Sub Kinderzahl_AusserhalbDesBereichs_AuchNachGueltigerEingabeAbgewiesen()
        Dim f As FrmReservKomplex = NeueBuchung()
        f.unAnzKinder.Text = "2"
        Dim Gueltig As New System.ComponentModel.CancelEventArgs
        Ereignis(f.unAnzKinder, "OnValidating", Gueltig)
        Assert.False(Gueltig.Cancel)
        f.unAnzKinder.Text = "500"
        Dim Meldung As String = Nothing
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim m As FrmMessage = Application.OpenForms.OfType(Of FrmMessage)().FirstOrDefault(Function(x) x.Visible)
                                If m Is Nothing Then Return
                                Meldung = m.Meldung.Text
                                m.Button1.PerformClick()
                            End Sub
        tm.Start()
        Dim Ungueltig As New System.ComponentModel.CancelEventArgs
        Try
            Ereignis(f.unAnzKinder, "OnValidating", Ungueltig)
        Finally
            tm.Dispose()
        End Try
        Assert.True(Ungueltig.Cancel)
        Assert.Equal("", f.unAnzKinder.Text)
        Assert.Equal("Der Wert liegt außerhalb des erlaubten Bereichs.", Meldung)
        f.Close()
    End Sub

    <Fact>
    Public Sub Speichern_OhneNamen_WirdAbgelehnt()
        Hotel.NeuesHotel()
        Dim f As New FrmReservKomplex
        f.StarteReservierung(Cnf.Arbeitsdatum.AddDays(1), Cnf.Arbeitsdatum.AddDays(3), "102")
        Klick(f, "save")
        Assert.Equal(0, Con.ExecuteSCInt("SELECT Count(*) FROM Reservations;"))
        Assert.Equal(0, Con.ExecuteSCInt("SELECT Count(*) FROM Guests;"))
        f.Close()
    End Sub

    <Fact>
    Public Sub Gastinfo_SpeichertGeaendertenGast()
        Dim GastID As Integer = GespeicherterGast()
        Dim p As New CFrmBLPGastinfo
        p.ZeigGastInfo(GastID)
        p.tbTelefonGast.Text = "089 123456"
        p.tbName2Gast.Text = "Musterfirma"
        Klick(p, "save")
        Dim g As New ClsGast(GastID)
        Assert.Equal("089 123456", g.Telefon)
        Assert.Equal("Musterfirma", g.Name2)
        Assert.Equal("102", g.AktuellesZimmer)
        p.Close()
    End Sub

    ' An option of 8 days before an arrival in 10 days; arrival moved to 3 days ahead: the option
    ' date, 5 days before the working date, moves to the day after it and the option stays.
    <Fact>
    Public Sub Gastinfo_AnreiseVorverlegt_OptionRueckt()
        Dim GastID As Integer = GespeicherterGast()
        Dim p As New CFrmBLPGastinfo
        p.ZeigGastInfo(GastID)
        p.dtpAnreise.Value = Cnf.Arbeitsdatum.AddDays(10)
        Ereignis(p.dtpAnreise, "OnValidating", New System.ComponentModel.CancelEventArgs)
        p.chkOption.Checked = True
        p.unOptionBisTage.Value = 8
        Ereignis(p.unOptionBisTage, "OnValidating", New System.ComponentModel.CancelEventArgs)
        p.dtpAnreise.Value = Cnf.Arbeitsdatum.AddDays(3).AddHours(14)
        Ereignis(p.dtpAnreise, "OnValidating", New System.ComponentModel.CancelEventArgs)
        Assert.True(p.chkOption.Checked)
        Assert.Equal(Cnf.Arbeitsdatum.AddDays(1), p.udOptionsDatum.Value.Date)
        p.Close()
    End Sub

    ''' <summary>
    ''' A second guest of the first one's category gets its price; a click on a guest line shows
    ''' that guest's totals and the save keeps them; an Austrian booker gets its states and its short
    ''' forms are saved, the guest's nation short form too; the guest window lists the account, and a
    ''' double click opens it.
    ''' </summary>
    <Fact>
    Public Sub ZweiGaeste_Summen_Kurzformen_Kontenbaum()
        Hotel.NeuesHotel()
        Dim f As New FrmReservKomplex
        f.StarteReservierung(Cnf.Arbeitsdatum.AddDays(1), Cnf.Arbeitsdatum.AddDays(3), "101")
        f.tbName1Gast.Text = "Muster"
        f.tbName1Firma.Text = "Alpenhof"
        f.cbNationFirma.SelectedItem = f.cbNationFirma.Items.Cast(Of clsNation)().Single(Function(n) n.ShortName = "AT")
        f.cbLandFirma.Text = "Tirol"
        Klick(f, "save")
        Dim Gesamt1 As String = f.lblGesamtTotal.Text
        Klick(f, "neugast")
        f.tbName1Gast.Text = "Zweit"
        Antworte(1) ' the only DZ is taken (message 36)
        f.cbKategorie.SelectedItem = "DZ"
        Assert.Equal(Gesamt1, f.lblGesamtTotal.Text)
        f.cbKategorie.SelectedItem = "EZ"
        Klick(f, "save")
        f.LvReszeile.Items(0).Selected = True
        Ereignis(f.LvReszeile, "OnClick")
        Assert.Equal(Gesamt1, f.lblGesamtTotal.Text)
        Klick(f, "save")
        Dim r As New ClsReservierung(ResNr())
        Dim g1 As ClsGast = r.Guests.Cast(Of ClsGast)().Single(Function(g) g.Name1 = "Muster")
        Assert.Equal(CDec(Gesamt1), g1.Gesamtpreis)
        Assert.Equal(Cnf.NationKurzzeichen, g1.NationKurz)
        Assert.Equal({"AT", "T"}, {r.NationKurz, r.LandKurz})
        f.Close()

        Dim p As New CFrmBLPGastinfo
        p.ZeigGastInfo(g1.GastID)
        Dim k As TreeNode = p.TreeView1.Nodes.Cast(Of TreeNode)().Single()
        Assert.Equal(g1.GastID, CInt(k.Tag))
        p.TreeView1.SelectedNode = k
        Ereignis(p.TreeView1, "OnDoubleClick")
        Dim b As FrmBuchen = Application.OpenForms.OfType(Of FrmBuchen)().Single()
        Assert.StartsWith(Mu.TransText("Konto") & " " & b.lvKonten.SelectedItems(0).Text & " ", k.Text)
        b.Close()
    End Sub

    ' "Neue Reservierung" keeps room and category, and with them their daily services.
    <Fact>
    Public Sub NeueReservierung_BuchtDieTagesleistungenDerKategorie()
        Dim f As FrmReservKomplex = NeueBuchung()
        Klick(f, "save")
        Dim Erster As ClsGast = EinzigerGast(ResNr())
        Klick(f, "neu")
        f.tbName1Gast.Text = "Brandl"
        f.dtpAnreise.Value = Cnf.Arbeitsdatum.AddDays(5)
        f.dtpAbreise.Value = Cnf.Arbeitsdatum.AddDays(7)
        Ereignis(f.dtpAbreise, "OnValidating", New System.ComponentModel.CancelEventArgs)
        Klick(f, "save")
        Dim GastID As Integer = Con.ExecuteSCInt("SELECT GastID FROM Guests WHERE Name1=? AND GastArt=?;", "Brandl", CInt(Gastarten.Gast))
        Assert.Equal(Erster.Gesamtpreis, New ClsGast(GastID).Gesamtpreis)
        Assert.Equal(New ClsFixLeistungen(Erster.GastID).Count, New ClsFixLeistungen(GastID).Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub Storno_NachDemSpeichernStorniertDieReservierung()
        Dim f As FrmReservKomplex = NeueBuchung()
        Klick(f, "save")
        Dim Nr As String = ResNr()
        Antworte(1)
        Klick(f, "storno")
        Assert.True(Con.ExecuteSCBool("SELECT RInaktiv FROM Reservations WHERE ReservNr=?;", Cnf.CID & Nr))
        Assert.Equal(0, Con.ExecuteSCInt("SELECT Count(*) FROM Guests WHERE ReservNr=? AND GInaktiv=?;", Cnf.CID & Nr, False))
        Assert.Equal(0, f.LvReszeile.Items.Count)
        f.Close()
    End Sub

    ' A stay over New Year: a birthday on 1 January is in it, one in July is not.
    <Fact>
    Public Sub Geburtstag_AufenthaltUeberNeujahr()
        Hotel.NeuesHotel()
        Dim g As New ClsGast
        g.GeburtsDatum = #1/1/1980#
        g.Anreise = #12/28/2026#
        g.Abreise = #1/3/2027#
        Assert.True(g.Geburtstag)
        g.GeburtsDatum = #7/1/1980#
        g.Abreise = #1/4/2027#
        Assert.False(g.Geburtstag)
    End Sub

    ' Breakfast made a package booked once: the guest's own price 12.47 over the two nights is
    ' 24.94 on the first day, to the cent.
    <Fact>
    Public Sub Fixleistung_EigenerPreisEinmalGebucht_CentGenau()
        Dim GastID As Integer = GespeicherterGast()
        Con.ExecuteNQ("UPDATE Artikel SET Pauschale=? WHERE Artikel_ID=?;", True, Cnf.CID & "FRÜ")
        Con.ExecuteNQ("INSERT INTO Pauschalen (Artikel_ID, EinmalBuchen) VALUES (?,?);", Cnf.CID & "FRÜ", True)
        Dim g As New ClsGast(GastID)
        g.FixArtikel2 = "FRÜ"
        g.FixAnzahl2 = 1
        g.FixAbwPr2 = True
        g.FixEpreis2 = 12.47D
        g.SaveGast()
        Assert.Equal(24.94D, Con.ExecuteSCDec("SELECT EPreis FROM Fixleistungen WHERE GastID=? AND Artikel_ID=? AND Datum=?;", g.GastID, Cnf.CID & "FRÜ", g.Anreise))
    End Sub

    ' A checked-in guest given a departure before the working date: the change is refused, and
    ' his dates and fixed services stay as they were.
    <Fact>
    Public Sub AnAbreiseAendern_EingecheckterGastAbreiseVorArbeitsdatum_BleibtUnveraendert()
        Dim g As New ClsGast(GespeicherterGast())
        g.Checkin = True
        g.SaveGast(False)
        Dim Fix As Integer = New ClsFixLeistungen(g.GastID).Count
        Assert.False(Blog.Reservierung.AnAbreiseAendern(g.GastID, g.Anreise, Cnf.Arbeitsdatum.AddDays(-1)))
        Dim Danach As New ClsGast(g.GastID)
        Assert.Equal(g.Abreise, Danach.Abreise)
        Assert.Equal(Fix, New ClsFixLeistungen(g.GastID).Count)
    End Sub

    ' A guest who pays the extras himself: the room goes to the booker's account, breakfast to
    ' his own. With the German TSE (its answers given as the signature program gives them), the
    ' postings of both accounts are sent.
    <Fact>
    Public Sub Vorausbuchung_ExtrasSelbst_SendetBeideKontenAnDieTSE()
        Dim g As New ClsGast(GespeicherterGast())
        g.ZahlStatus = Zahlerstatus.ExtrasSelbst
        g.SaveGast()
        Con.ExecuteNQ("UPDATE Companys SET SignaturUnit=?", CInt(ClsFuncLib.eSignaturUnit.SignaturDE))
        Dim Signaturprogramm As New Timer With {.Interval = 50}
        AddHandler Signaturprogramm.Tick, Sub() ConSig.ExecuteNQ("UPDATE TSESIGNATUR SET INFORMATION=?, TSEID=?, TSECOUNTER=?, ERLEDIGT=? WHERE OK=? AND ERLEDIGT=?", "sig", "1", "1", True, True, False)
        Signaturprogramm.Start()
        Try
            Assert.True(Blog.Buchung.Vorausbuchung(g.GastID))
        Finally
            Signaturprogramm.Dispose()
        End Try
        Assert.Equal(2, Con.ExecuteSCInt("SELECT Count(*) FROM (SELECT DISTINCT KontenID FROM Buchungen);"))
        Assert.Equal(0, Con.ExecuteSCInt("SELECT Count(*) FROM Buchungen WHERE TSESTATE=?;", 0))
    End Sub

    <Fact>
    Public Sub Umzug_BehaeltDieKinderDerAufenthaltstage()
        Dim f As FrmReservKomplex = NeueBuchung()
        Klick(f, "save")
        f.Close()
        Dim g As ClsGast = EinzigerGast(ResNr())
        ' Both nights in 102 stored with one child each.
        Con.ExecuteNQ(Fl.ImplantSQL("UPDATE Base SET Kinder={#} WHERE GastID={#};", 1, g.GastID))
        ' The whole stay moved to 101 (message 55, other category: Ja).
        Antworte(1)
        Assert.True(Blog.Reservierung.Umzug(g.GastID, "102", "101", g.Anreise, g.Abreise.AddDays(-1)))
        Assert.Equal(2, Con.ExecuteSCInt("SELECT Count(*) FROM Base WHERE GastID=? AND Rooms_ID=? AND Kinder=?;", g.GastID, Cnf.CID & "101", 1))
    End Sub

End Class
