Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The room plan FrmBLP and the windows it opens, driven through the plan's own mouse and
''' toolbox handlers on the test hotel (Hotel.NeuesHotel: rooms 101 DZ, 102 EZ).
''' </summary>
Public Class ZimmerspiegelTests

    Private Const Privat As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>The plan as the main window opens it (FrmHauptmenu.ZeigeZimmerspiegel).</summary>
    Private Shared Function NeuerPlan() As FrmBLP
        Hotel.NeuesHotel()
        FrmHauptmenu.ZeigeZimmerspiegel()
        Return Application.OpenForms.OfType(Of FrmBLP)().Last()
    End Function

    Private Shared Function Feld(Of T)(ByVal f As FrmBLP, ByVal Name As String) As T
        Dim fi As FieldInfo = GetType(FrmBLP).GetField(Name, Privat)
        If fi Is Nothing Then Return CType(GetType(FrmBLP).GetProperty(Name, Privat).GetValue(f), T)
        Return CType(fi.GetValue(f), T)
    End Function

    Private Shared Sub Setze(ByVal f As FrmBLP, ByVal Name As String, ByVal Wert As Object)
        GetType(FrmBLP).GetField(Name, Privat).SetValue(f, Wert)
    End Sub

    Private Shared Sub Rufe(ByVal f As FrmBLP, ByVal Name As String, ParamArray ByVal Args() As Object)
        GetType(FrmBLP).GetMethod(Name, Privat).Invoke(f, Args)
    End Sub

    ''' <summary>Row of a room and column of a day on the plan's grid.</summary>
    Private Shared Function Zeile(ByVal f As FrmBLP, ByVal Zimmer As String) As Integer
        Return Array.IndexOf(Feld(Of String())(f, "arZimmerImRaster"), Zimmer)
    End Function

    Private Shared Function Spalte(ByVal f As FrmBLP, ByVal Tag As Date) As Integer
        Return CInt((Tag - Feld(Of Date)(f, "mStartDatum")).TotalDays)
    End Function

    ''' <summary>The guest the plan draws in this room on this day (0 = free).</summary>
    Private Shared Function GastAufPlan(ByVal f As FrmBLP, ByVal Zimmer As String, ByVal Tag As Date) As Integer
        Dim m As Array = Feld(Of Array)(f, "arMatrix")
        Dim c As Object = m.GetValue(Zeile(f, Zimmer), Spalte(f, Tag))
        Return CInt(c.GetType().GetField("GastID", Privat).GetValue(c))
    End Function

    ''' <summary>A drag with the left button from the first to the last cell, as MouseDown, the rubber-box timer, MouseMove and MouseUp leave it.</summary>
    Private Shared Sub Ziehe(ByVal f As FrmBLP, ByVal VonZimmer As String, ByVal BisZimmer As String, ByVal Von As Date, ByVal Bis As Date)
        Dim RW As Integer = Feld(Of Integer)(f, "RW"), RH As Integer = Feld(Of Integer)(f, "RH")
        Dim x0 As Integer = Spalte(f, Von), x1 As Integer = Spalte(f, Bis)
        Dim y0 As Integer = Zeile(f, VonZimmer), y1 As Integer = Zeile(f, BisZimmer)
        Setze(f, "rubberpos_orig", New Drawing.Point(x0 * RW + 1, y0 * RH + 1))
        Setze(f, "rubbersize", New Drawing.Size((x1 - x0 + 1) * RW - 1, (y1 - y0 + 1) * RH - 1))
        Setze(f, "rubberboxAktiv", True)
        Rufe(f, "PicZimTag_MouseUp", f, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    ''' <summary>A left click on the guest's cell: the marking frames and the guest toolbox.</summary>
    Private Shared Sub KlickeGast(ByVal f As FrmBLP, ByVal Zimmer As String, ByVal Tag As Date)
        Setze(f, "mFocusPosX", Spalte(f, Tag))
        Setze(f, "mFocusPosY", Zeile(f, Zimmer))
        Rufe(f, "PicZimTag_Click", f, EventArgs.Empty)
    End Sub

    ''' <summary>A click on the room's name: the room toolbox.</summary>
    Private Shared Sub KlickeZimmer(ByVal f As FrmBLP, ByVal Zimmer As String)
        Setze(f, "zPosY", Zeile(f, Zimmer))
        Rufe(f, "picZimmer_Click", f, EventArgs.Empty)
    End Sub

    ''' <summary>The toolbox button with this Tag, clicked.</summary>
    Private Shared Sub Knopf(ByVal f As FrmBLP, ByVal Tag As String)
        Dim tb As CfrmBLPToolBox = Feld(Of CfrmBLPToolBox)(f, "toolBox")
        tb.Controls.OfType(Of Button)().First(Function(b) CStr(b.Tag) = Tag).PerformClick()
    End Sub

    Private Shared Function Knoepfe(ByVal f As FrmBLP) As String()
        Dim tb As CfrmBLPToolBox = Feld(Of CfrmBLPToolBox)(f, "toolBox")
        If tb Is Nothing OrElse tb.IsDisposed Then Return New String() {}
        Return tb.Controls.OfType(Of Button)().Select(Function(b) CStr(b.Tag)).ToArray()
    End Function

    ''' <summary>The room as the plan loaded it (clean or dirty).</summary>
    Private Shared Function ZimmerAufPlan(ByVal f As FrmBLP, ByVal Zimmer As String) As clsZimmer
        Return Feld(Of List(Of clsZimmer))(f, "dtZim").First(Function(z) z.ZimmerNr.ToString = Zimmer)
    End Function

    ''' <summary>The guest as the plan loaded it (in house, departed).</summary>
    Private Shared Function GastDaten(ByVal f As FrmBLP, ByVal GastID As Integer) As ClsGäste
        Return Feld(Of List(Of ClsGäste))(f, "dtGast").First(Function(g) g.GasiID = GastID)
    End Function

    ''' <summary>A key pressed on the guest's marking frame.</summary>
    Private Shared Sub Taste(ByVal f As FrmBLP, ByVal Key As Keys)
        Dim m As Object = Feld(Of ArrayList)(f, "MRahmen")(0)
        Dim Rahmen As FrmBLPCursor = CType(m.GetType().GetField("Rahmen").GetValue(m), FrmBLPCursor)
        GetType(FrmBLPCursor).GetMethod("FrmBLPCursor_KeyDown", Privat).Invoke(Rahmen, New Object() {Rahmen, New KeyEventArgs(Key)})
    End Sub

    ''' <summary>Answers the next message with its button Nr (1 = Ja/OK).</summary>
    Private Shared Sub Antworte(ByVal Nr As Integer)
        Hotel.Bediene(Of FrmMessage)(Sub(m) Call (New Button() {m.Button1, m.Button2, m.Button3})(Nr - 1).PerformClick())
    End Sub

    ''' <summary>Rooms 101 and 102 marked on the plan from the working date for Naechte nights, booked by the quick reservation without booker; the guest in 101.</summary>
    Private Shared Function BlitzReservierung(ByVal f As FrmBLP, ByVal Name As String, Optional ByVal Naechte As Integer = 2) As Integer
        Dim heute As Date = Cnf.Arbeitsdatum
        Ziehe(f, "101", "102", heute, heute.AddDays(Naechte - 1))
        Hotel.Bediene(Of FrmReservierungBlitz)(Sub(b)
                                                   b.tbName1.Text = Name
                                                   b.btnOK.PerformClick()
                                               End Sub)
        Knopf(f, "bestellerohne")
        f.NeuzeichnenZimmerspiegel()
        Return GastAufPlan(f, "101", heute)
    End Function

    <Fact>
    Public Sub Blitzreservierung_AufDemPlan_ZeigtDenGast()
        Dim f As FrmBLP = NeuerPlan()
        Dim heute As Date = Cnf.Arbeitsdatum
        Assert.Equal(0, GastAufPlan(f, "101", heute))
        Dim GastID As Integer = BlitzReservierung(f, "Muster")
        Assert.True(GastID > 0)
        Assert.Equal(GastID, GastAufPlan(f, "101", heute.AddDays(1)))
        Assert.Equal(0, GastAufPlan(f, "101", heute.AddDays(2)))
        Assert.True(GastAufPlan(f, "102", heute) > 0)
        Dim g As New ClsGast(GastID, False)
        Assert.Equal("Muster", g.Name1)
        Assert.Equal(heute.AddDays(2), g.Abreise)
        f.Close()
    End Sub

    <Fact>
    Public Sub CheckInUndCheckOut_AendernGastUndZimmer()
        Dim f As FrmBLP = NeuerPlan()
        Dim heute As Date = Cnf.Arbeitsdatum
        Dim GastID As Integer = BlitzReservierung(f, "Muster", 1)
        KlickeGast(f, "101", heute)
        Assert.Contains("chin", Knoepfe(f))
        Assert.DoesNotContain("chout", Knoepfe(f))
        Knopf(f, "chin")
        f.NeuzeichnenZimmerspiegel()
        Assert.True(GastDaten(f, GastID).Eingecheckt)
        ' The night passes: the departure day is the working date.
        Cnf.Arbeitsdatum = heute.AddDays(1)
        KlickeGast(f, "101", heute)
        Assert.Contains("chout", Knoepfe(f))
        Knopf(f, "chout")
        f.NeuzeichnenZimmerspiegel()
        Assert.True(GastDaten(f, GastID).Abgereist)
        Assert.True(ZimmerAufPlan(f, "101").Unsauber)
        Assert.False(ZimmerAufPlan(f, "102").Unsauber)
        f.Close()
    End Sub

    <Fact>
    Public Sub Gruppe_AlleEingecheckt_BietetDieGruppenaktion()
        Dim f As FrmBLP = NeuerPlan()
        Dim heute As Date = Cnf.Arbeitsdatum
        BlitzReservierung(f, "Muster", 1)
        For Each Zimmer As String In {"101", "102"}
            KlickeGast(f, Zimmer, heute)
            Knopf(f, "chin")
            f.NeuzeichnenZimmerspiegel()
        Next
        ' Both guests of the reservation are in house: the toolbox offers the action for all of them.
        KlickeGast(f, "101", heute)
        Assert.Contains("gruppenaktion", Knoepfe(f))
        f.Close()
    End Sub

    <Fact>
    Public Sub ZimmerSauberUndSchmutzig_ImZimmerMenue()
        Dim f As FrmBLP = NeuerPlan()
        KlickeZimmer(f, "102")
        Knopf(f, "schmutzig")
        f.NeuzeichnenZimmerspiegel()
        Assert.True(ZimmerAufPlan(f, "102").Unsauber)
        KlickeZimmer(f, "102")
        Knopf(f, "sauber")
        f.NeuzeichnenZimmerspiegel()
        Assert.False(ZimmerAufPlan(f, "102").Unsauber)
        f.Close()
    End Sub

    <Fact>
    Public Sub Buchung_AufDemKonto_StehtAufDerRechnung()
        Dim f As FrmBLP = NeuerPlan()
        Dim GastID As Integer = BlitzReservierung(f, "Muster")
        KlickeGast(f, "101", Cnf.Arbeitsdatum)
        Knopf(f, "konto")
        Dim b As FrmBuchen = Application.OpenForms.OfType(Of FrmBuchen)().Single()
        Dim KontoNr As Integer = b.AktuellesKonto()
        b.tbArtikel.Text = "FRÜ"
        b.nudAnzahl.Value = 2
        b.tbPreis.Text = "12"
        b.btnBuchen.PerformClick()
        Assert.Equal(1, b.lvBuchungen.Items.Count)
        Assert.Equal(24D, New ClsGast(GastID, False).Saldo)
        b.btnRechnung.PerformClick()
        Dim BillNr As String = Cnf.CID & New ClsKonto(KontoNr).BillNr
        Assert.True(BillNr.Length > Cnf.CID.Length)
        Assert.Equal(24D, Con.ExecuteSCDec("SELECT Brutto FROM Bills WHERE BillNr=?;", BillNr))
        Assert.Equal("Frühstück", Con.ExecuteSCString("SELECT Bezeichnung FROM BillItems WHERE BillNr=? AND Anzahl=2;", BillNr))
        Assert.False(b.btnBuchen.Enabled)
        b.Close()
        f.Close()
    End Sub

    <Fact>
    Public Sub Buchung_Aendern_UndStornieren_FuehrenDenSaldo()
        Dim f As FrmBLP = NeuerPlan()
        Dim GastID As Integer = BlitzReservierung(f, "Muster")
        KlickeGast(f, "101", Cnf.Arbeitsdatum)
        Knopf(f, "konto")
        Dim b As FrmBuchen = Application.OpenForms.OfType(Of FrmBuchen)().Single()
        b.tbArtikel.Text = "FRÜ"
        b.tbPreis.Text = "10"
        b.btnBuchen.PerformClick()
        b.lvBuchungen.Items(0).Selected = True
        b.nudAnzahl.Value = 3
        b.btnAendern.PerformClick()
        Assert.Equal(30D, New ClsGast(GastID, False).Saldo)
        b.lvBuchungen.Items(0).Selected = True
        b.btnStorno.PerformClick()
        Assert.Equal(0D, New ClsGast(GastID, False).Saldo)
        Assert.Equal("X", b.lvBuchungen.Items(0).SubItems(5).Text)
        b.Close()
        f.Close()
    End Sub

    <Fact>
    Public Sub Aufenthalt_MitDemRahmenVerschoben()
        Dim f As FrmBLP = NeuerPlan()
        Dim heute As Date = Cnf.Arbeitsdatum
        Dim GastID As Integer = BlitzReservierung(f, "Muster", 1)
        ' Two days later in the same room ...
        KlickeGast(f, "101", heute)
        Taste(f, Keys.Enter)
        Assert.Contains("go", Knoepfe(f))
        Taste(f, Keys.Right)
        Taste(f, Keys.Right)
        Knopf(f, "go")
        f.NeuzeichnenZimmerspiegel()
        Assert.Equal(heute.AddDays(2), New ClsGast(GastID, False).Anreise)
        Assert.Equal(0, GastAufPlan(f, "101", heute))
        Assert.Equal(GastID, GastAufPlan(f, "101", heute.AddDays(2)))
        ' ... then one room down, into the other category (message 55: Ja).
        KlickeGast(f, "101", heute.AddDays(2))
        Taste(f, Keys.Enter)
        Taste(f, Keys.Down)
        Antworte(1)
        Knopf(f, "go")
        f.NeuzeichnenZimmerspiegel()
        Assert.Equal("102", New ClsGast(GastID, False).AktuellesZimmer)
        Assert.Equal(GastID, GastAufPlan(f, "102", heute.AddDays(2)))
        f.Close()
    End Sub

    <Fact>
    Public Sub Gastsuche_FindetDenGastUndMarkiertIhn()
        Dim f As FrmBLP = NeuerPlan()
        BlitzReservierung(f, "Muster")
        Dim Gefunden As Integer
        Hotel.Bediene(Of FrmGastSuche)(Sub(s)
                                           s.tbSuche.Text = "must"
                                           s.btnSuchen.PerformClick()
                                           Gefunden = CInt(s.lvGaeste.SelectedItems(0).Tag)
                                           s.btnOK.PerformClick()
                                       End Sub)
        Rufe(f, "btmSuchGast_Click", f, EventArgs.Empty)
        Assert.Equal("Muster", New ClsGast(Gefunden, False).Name1)
        Assert.Equal(Gefunden, Feld(Of Integer)(f, "mAktuellMarkierteGastID"))
        Assert.Contains("konto", Knoepfe(f))
        f.Close()
    End Sub

    <Fact>
    Public Sub Gastsuche_OhneSuchbegriff_WirdAbgelehnt()
        Hotel.NeuesHotel()
        Dim s As New FrmGastSuche
        Antworte(1)
        Assert.False(s.Suchen("  "))
        Assert.Equal(0, s.lvGaeste.Items.Count)
        s.Dispose()
    End Sub

    ''' <summary>The guest's total, day prices, day sum and daily charges (day, article, count, price) as saved.</summary>
    Private Shared Function Preise(ByVal GastID As Integer) As String()
        Dim g As New ClsGast(GastID, False)
        Dim l As New List(Of String) From {String.Join(" ", g.Gesamtpreis, g.FixEpreis1, g.FixEpreis2, g.FixEpreis3, g.Schnittpreis)}
        For Each x As ClsFixLeistung In New ClsFixLeistungen(GastID)
            l.Add(String.Join(" ", x.Datum.ToShortDateString, x.Artikel, x.Anzahl, x.EPreis))
        Next
        Return l.ToArray
    End Function

    ' A guest of a quick booking over two rooms, opened from the plan, is saved as edited; no guest is added.
    <Fact>
    Public Sub Gruppenreservierung_VomPlanGeoeffnet_SpeichertDenGast()
        Dim f As FrmBLP = NeuerPlan()
        Dim GastID As Integer = BlitzReservierung(f, "Koch")
        Dim Gaeste As Integer = Con.ExecuteSCInt("SELECT COUNT(*) FROM Guests;")
        KlickeGast(f, "101", Cnf.Arbeitsdatum)
        Knopf(f, "res")
        Dim r As FrmReservKomplex = Application.OpenForms.OfType(Of FrmReservKomplex)().Single()
        r.tbVornameGast.Text = "Anne"
        ReservierungTests.Klick(r, "save")
        r.Close()
        Assert.Equal("Anne", New ClsGast(GastID, False).Vorname)
        Assert.Equal(Gaeste, Con.ExecuteSCInt("SELECT COUNT(*) FROM Guests;"))
        f.Close()
    End Sub

    ' The quick booking prices as the booking dialog does, writes its booker once, and its frames go.
    <Fact>
    Public Sub Blitzreservierung_PreisWieImBuchungsdialog_UndKeinRahmenBleibt()
        ' The booking dialog on room 101 (DZ) for two nights ...
        Hotel.NeuesHotel()
        Dim heute As Date = Cnf.Arbeitsdatum
        Dim d As New FrmReservKomplex
        d.StarteReservierung(heute, heute.AddDays(2), "101")
        d.tbName1Gast.Text = "Muster"
        ReservierungTests.Klick(d, "save")
        d.Close()
        Dim Dialog As String() = Preise(Con.ExecuteSCInt("SELECT GastID FROM Guests WHERE Rooms_ID=?;", Cnf.CID & "101"))
        ' ... and the quick booking with booker of the same days in a new hotel (rooms 101 and
        ' 102), first without a name (a message), then with one.
        Dim f As FrmBLP = NeuerPlan()
        Ziehe(f, "101", "102", heute, heute.AddDays(1))
        Hotel.Bediene(Of FrmReservierungBlitz)(Sub(b)
                                                   Antworte(1)
                                                   Hotel.Bediene(Of FrmReservierungBlitz)(Sub(b2)
                                                                                              b2.tbName1.Text = "Muster"
                                                                                              b2.tbBesteller.Text = "Firma"
                                                                                              b2.btnOK.PerformClick()
                                                                                          End Sub)
                                                   b.btnOK.PerformClick()
                                               End Sub)
        Knopf(f, "bestellermit")
        f.NeuzeichnenZimmerspiegel()
        Assert.True(Dialog.Length > 1)
        Assert.Equal(1, Con.ExecuteSCInt("SELECT COUNT(*) FROM Guests WHERE GastArt=1;"))
        Assert.Equal(Dialog, Preise(GastAufPlan(f, "101", heute)))
        Assert.Empty(Application.OpenForms.OfType(Of FrmBLPCursor)())
        f.Close()
    End Sub

End Class
