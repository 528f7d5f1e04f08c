Imports System.IO
Imports Xunit

''' <summary>
''' PririBex's jobs through its own main window, each against the OTA stand-in: fetching and
''' booking a reservation, its cancellation, the availability sent, and the answers it reports.
''' </summary>
Public Class NordanexTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance of this class for each test and calls Dispose after it, so
    ''' every test gets its own Stand.
    ''' </summary>
    Private ReadOnly S As New Stand

    Public Sub Dispose() Implements IDisposable.Dispose
        S.Dispose()
    End Sub

    <Fact>
    Public Sub NeueBuchungWirdGespeichertUndInsHotelGebucht()
        S.Reservierungen(S.Buchung(14))
        Dim f As FrmNordanex = S.Hauptfenster()

        ' One Takt is enough for the read request, the channel row and the hotel booking checked
        ' below to exist.
        S.Takt(f)

        ' Single also fails the test if the read was sent more than once.
        Dim Anfrage = S.Anfragen("OTA_ReadRQ").Single
        Assert.Contains("<HotelReadRequest HotelCode=""4711""", CStr(Anfrage("body")))
        ' The channel row keeps the OTA ID 5001 and type 14, and links to hotel reservation 1001.
        Dim Kanal = S.Zeilen("Nordanex", "SELECT ID, Typ, ResiGoResNr, Surname, AmountAfterTax FROM Reservations;")
        Assert.Equal({"5001", "14", "1001", "Muster", "300"}, Kanal.Single)

        Dim Res = S.Zeilen("ResiGo", "SELECT ReservNr, ReservDurch, Kurzname FROM Reservations;")
        ' The hotel number is stored as "011001", which is "01" in front of the 1001 kept on the
        ' channel row. SchreibArbeitsProtokoll strips those two characters when it looks a
        ' ReservNr up. The Kurzname is the surname in upper case.
        Assert.Equal({"011001", "Nordanex", "MUSTER"}, Res.Single)
        ' Sorting GastArt descending puts the GastArt 1 row first. The GastArt 0 row carries the
        ' room, the person count and the GastID that is used below.
        Dim Gaeste = S.Zeilen("ResiGo", "SELECT GastArt, Name1, Vorname, Rooms_ID, PersonenZahl, GastID FROM Guests WHERE ReservNr=? ORDER BY GastArt DESC;", "011001")
        Assert.Equal(2, Gaeste.Count)
        Assert.Equal({"1", "Muster", "Max"}, Gaeste(0).Take(3))
        Assert.Equal({"0", "Muster", "Max", "01101", "2"}, Gaeste(1).Take(5))
        Dim Naechte = S.Zeilen("ResiGo", "SELECT Datum, Rooms_ID FROM Base WHERE GastID=? ORDER BY Datum;", CInt(Gaeste(1)(5)))
        ' Three nights, from 10 to 12 June, all in room 01101.
        Assert.Equal({"2024-06-10", "2024-06-11", "2024-06-12"}, Naechte.Select(Function(n) n(0)))
        Assert.All(Naechte, Sub(n) Assert.Equal("01101", n(1)))
        ' There is one price row per night, so three rows at 100 each match the AmountAfterTax of
        ' 300 on the channel row.
        Dim Preise = S.Zeilen("ResiGo", "SELECT EPreis, Artikel_ID FROM Fixleistungen WHERE GastID=?;", CInt(Gaeste(1)(5)))
        Assert.Equal(3, Preise.Count)
        Assert.All(Preise, Sub(p) Assert.Equal({"100", "01DZ"}, p))
        Assert.True(File.Exists(S.Ordner & "NewRes.txt"))
    End Sub

    <Fact>
    Public Sub ZimmerVerfuegbarSeitFruehererZeitWirdGebucht()
        ' A room that became available long before the stay is still chosen.
        S.Schreibe("UPDATE Rooms SET VerfuegbarAb=? WHERE CID=?;", New Date(2024, 1, 1), "01")
        S.Reservierungen(S.Buchung(14))
        Dim f As FrmNordanex = S.Hauptfenster()

        S.Takt(f)

        Assert.Equal({"01101"}, S.Zeilen("ResiGo", "SELECT Rooms_ID FROM Guests WHERE GastArt=0;").Single)
    End Sub

    <Fact>
    Public Sub KurznameMitZaehler99WirdVergeben()
        Dim c = S.Datenbank()
        ' This fills MUSTER, MUSTER MAX and MUSTER1 to MUSTER98, which is 100 taken names, so the
        ' first free counter is 99.
        For Each Kurzname As String In {"MUSTER", "MUSTER MAX"}.Concat(Enumerable.Range(1, 98).Select(Function(i) "MUSTER" & i))
            c.ExecuteNQ("INSERT INTO Kunden (Kurzname, Name1) VALUES (?,?);", Kurzname, "Muster")
        Next
        c.CloseConnection()
        S.Reservierungen(S.Buchung(14))

        S.Takt(S.Hauptfenster())

        Assert.Equal({"MUSTER99"}, S.Zeilen("ResiGo", "SELECT Kurzname FROM Reservations;").Single)
    End Sub

    <Fact>
    Public Sub StornoLoeschtDieReservierungImHotel()
        S.Reservierungen(S.Buchung(14))
        Dim f As FrmNordanex = S.Hauptfenster()
        S.Takt(f)
        ' After the first Takt the reservation exists in the hotel. The second list adds a type 15
        ' entry with the same ID.
        Assert.Single(S.Zeilen("ResiGo", "SELECT ReservNr FROM Reservations;"))

        S.Reservierungen(S.Buchung(14), S.Buchung(15))
        S.Takt(f)

        ' Both rows share ID 5001, so the channel table keeps the booking and its cancellation
        ' side by side.
        Assert.Equal({"14", "15"}, S.Zeilen("Nordanex", "SELECT Typ FROM Reservations WHERE ID=5001 ORDER BY Typ;").Select(Function(z) z(0)))
        Assert.Empty(S.Zeilen("ResiGo", "SELECT ReservNr FROM Reservations;"))
        ' The log text names the hotel number 1001 of the deleted reservation.
        Assert.Contains({"Reservierung gelöscht 1001"}, S.Zeilen("ResiGo", "SELECT WorkText FROM ArbeitsProtokoll;"))
    End Sub

    <Fact>
    Public Sub StornoWirdNurEinmalVerarbeitet()
        S.Reservierungen(S.Buchung(14))
        Dim f As FrmNordanex = S.Hauptfenster()
        S.Takt(f)
        S.Reservierungen(S.Buchung(14), S.Buchung(15))
        S.Takt(f)

        ' A third Takt with the same list must not delete or log the cancellation again.
        S.Takt(f)

        Assert.Single(S.Zeilen("ResiGo", "SELECT WorkText FROM ArbeitsProtokoll WHERE WorkText=?;", "Reservierung gelöscht 1001"))
        ' The type 15 row keeps the hotel number 1001 even though the hotel reservation itself is
        ' gone.
        Assert.Equal({"1001"}, S.Zeilen("Nordanex", "SELECT ResiGoResNr FROM Reservations WHERE Typ=15;").Single)
    End Sub

    <Fact>
    Public Sub FreieZimmerWerdenJeKategorieGesendetUndNurGeaendertWiederholt()
        ' One occupied night in room 01102 on 5 June.
        S.Schreibe("INSERT INTO Base (GastID, Datum, Rooms_ID, AnzPers, CID, Wartezimmer) VALUES (?,?,?,?,?,?);", 1, New Date(2024, 6, 5), "01102", 2, "01", False)
        Dim f As FrmNordanex = S.Hauptfenster()

        S.Takt(f)

        Dim Gesendet = S.Anfragen("OTA_HotelInvCountNotifRQ").Single
        Dim Spannen = CType(Gesendet("inventories"), ArrayList).Cast(Of Dictionary(Of String, Object)) _
            .Select(Function(i) String.Join(" ", i("InvCode"), i("Start"), i("End"), i("Count")))
        ' Category 101 normally has 2 free rooms and 102 has 1. End is the day after the last day
        ' covered, so the single night on 5 June becomes the span 5 to 6 June with 1 free room,
        ' and the days before and after it merge into spans at the full count.
        Assert.Equal({"101 2024-06-01 2024-06-05 2", "101 2024-06-05 2024-06-06 1", "101 2024-06-06 2024-07-02 2",
                      "102 2024-06-01 2024-07-02 1"}, Spannen)
        ' The RequestorID carries the HotelID 4711.
        Assert.Contains("<RequestorID Type=""10"" ID=""4711""", CStr(Gesendet("body")))

        ' Nothing changed between the ticks, so no second notification may follow.
        S.Takt(f)
        Assert.Single(S.Anfragen("OTA_HotelInvCountNotifRQ"))
    End Sub

    <Fact>
    Public Sub ZimmerMitZweiGaestenZaehltEinmal()
        ' Room 01101 has one booking and 01102 has two guests on the same night, so both rooms are
        ' occupied.
        S.Schreibe("INSERT INTO Base (GastID, Datum, Rooms_ID, AnzPers, CID, Wartezimmer) VALUES (?,?,?,?,?,?);", 1, New Date(2024, 6, 5), "01101", 2, "01", False)
        For Each Gast As Integer In {2, 3}
            S.Schreibe("INSERT INTO Base (GastID, Datum, Rooms_ID, AnzPers, CID, Wartezimmer) VALUES (?,?,?,?,?,?);", Gast, New Date(2024, 6, 5), "01102", 1, "01", False)
        Next
        Dim f As FrmNordanex = S.Hauptfenster()

        S.Takt(f)

        Dim Spannen = CType(S.Anfragen("OTA_HotelInvCountNotifRQ").Single()("inventories"), ArrayList).Cast(Of Dictionary(Of String, Object)) _
            .Select(Function(i) String.Join(" ", i("InvCode"), i("Start"), i("End"), i("Count")))
        ' The count is 0, not -1: a room with two guests counts only once.
        Assert.Contains("101 2024-06-05 2024-06-06 0", Spannen)
    End Sub

    <Fact>
    Public Sub GeaenderteTageMitLueckeWerdenGetrenntGesendet()
        For Each Zimmer As String In {"01101", "01102"}
            S.Schreibe("INSERT INTO Base (GastID, Datum, Rooms_ID, AnzPers, CID, Wartezimmer) VALUES (?,?,?,?,?,?);", 1, New Date(2024, 6, 15), Zimmer, 2, "01", False)
        Next
        Dim f As FrmNordanex = S.Hauptfenster()
        ' The first Takt sends the full range and records the state for 15 June, when both rooms
        ' are taken.
        S.Takt(f)
        For Each Tag As Integer In {14, 16}
            S.Schreibe("INSERT INTO Base (GastID, Datum, Rooms_ID, AnzPers, CID, Wartezimmer) VALUES (?,?,?,?,?,?);", 2, New Date(2024, 6, Tag), "01101", 2, "01", False)
        Next

        ' The 14th and 16th fall from 2 free rooms to 1, while the 15th stays at 0. The unchanged
        ' day between them splits the changes into two separate spans.
        S.Takt(f)

        ' Index 1 is the second notification, which holds only the changed days.
        Dim Spannen = CType(S.Anfragen("OTA_HotelInvCountNotifRQ")(1)("inventories"), ArrayList).Cast(Of Dictionary(Of String, Object)) _
            .Select(Function(i) String.Join(" ", i("InvCode"), i("Start"), i("End"), i("Count")))
        Assert.Equal({"101 2024-06-14 2024-06-15 1", "101 2024-06-16 2024-06-17 1"}, Spannen)
    End Sub

    <Fact>
    Public Sub AntwortOhneErfolgWirdGemeldetUndNichtsGespeichert()
        S.Reservierungen(S.Buchung(14))
        ' With HotelID 4712 the answer holds <Errors>, as asserted below.
        StartModulNordanex.cConfig.HotelID = "4712"
        Dim f As FrmNordanex = S.Hauptfenster()

        S.Ereignis(f, "btnReservierunglesen_Click")

        Dim Antwort As String = CStr(S.Anfragen("OTA_ReadRQ").Single()("answer"))
        Assert.Contains("<Errors>", Antwort)
        ' The label shows the fixed German text, a line break and then the whole answer.
        Assert.Equal("Fehler beim übertragen der Reservierungen" & vbCrLf & Antwort, f.lblAktion.Text)
        Assert.Empty(S.Zeilen("Nordanex", "SELECT ID FROM Reservations;"))
    End Sub

    <Fact>
    Public Sub AbgebrocheneAntwortWirdGemeldet()
        ' Port 0 lets the system choose a free port. The listener is stopped again so that
        ' HttpListener can bind the same port.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim Adresse As String = "http://127.0.0.1:" & CType(l.LocalEndpoint, Net.IPEndPoint).Port & "/cultswitch/"
        l.Stop()
        Dim Server As New Net.HttpListener
        Server.Prefixes.Add(Adresse)
        Server.Start()
        ' Teil stops inside RoomStays, so the answer is not well-formed XML.
        Dim Teil As String = "<?xml version=""1.0"" encoding=""UTF-8""?><OTA_ResRetrieveRS xmlns=""http://www.opentravel.org/OTA/2003/05""><Success/>" &
                             "<ReservationsList><HotelReservation CreateDateTime=""2024-05-17T10:00:00""><UniqueID Type=""14"" ID=""5002""/><RoomStays>"
        ' Answers one request only, then closes the response.
        Server.BeginGetContext(Sub(ar)
                                   Dim c As Net.HttpListenerContext = Server.EndGetContext(ar)
                                   Dim b As Byte() = Text.Encoding.UTF8.GetBytes(Teil)
                                   c.Response.OutputStream.Write(b, 0, b.Length)
                                   c.Response.Close()
                               End Sub, Nothing)
        ' The service URL is pointed at this listener, with processOTA added to the prefix.
        PririBex.My.MySettings.Default("NordanexServiceURL") = Adresse & "processOTA"
        Dim f As FrmNordanex = S.Hauptfenster()

        S.Ereignis(f, "btnReservierunglesen_Click")
        Server.Close()

        Dim Erwartet As String = ""
        ' The answer is saved as exactly one CuRes*.XML file, and that file starts with the bytes
        ' the server sent.
        Dim Gesichert As String = Directory.GetFiles(S.Ordner, "CuRes*.XML").Single
        Assert.StartsWith(Teil, File.ReadAllText(Gesichert))
        ' Reading the saved file again produces the same XmlException. The label must show exactly
        ' that message, and no reservation may be stored.
        Using r As New Xml.XmlTextReader(Gesichert)
            Try
                While r.Read
                End While
            Catch ex As Xml.XmlException
                Erwartet = ex.Message
            End Try
        End Using
        Assert.NotEqual("", Erwartet)
        Assert.Equal(Erwartet, f.lblAktion.Text)
        Assert.Empty(S.Zeilen("Nordanex", "SELECT ID FROM Reservations;"))
    End Sub

    ''' <summary>The settings window, shown until its connection test at load has answered.</summary>
    Private Shared Function ZeigeEinstellungen() As FrmNordanexEinstellungen
        Dim e As New FrmNordanexEinstellungen
        e.Show()
        ' The loop pumps window messages until the status label turns green or red, or until 20
        ' seconds pass. It returns the window even on timeout, and the asserts of the caller then
        ' fail.
        Dim Ende As Date = Now.AddSeconds(20)
        While e.lblStatus.ForeColor <> Drawing.Color.Green AndAlso e.lblStatus.ForeColor <> Drawing.Color.Red AndAlso Now < Ende
            Windows.Forms.Application.DoEvents()
        End While
        Return e
    End Function

    <Fact>
    Public Sub VerbindungstestDerEinstellungen()
        Dim e As FrmNordanexEinstellungen = ZeigeEinstellungen()

        Assert.Equal("Die Verbindung zu Nordanex wurde erfolgreich hergestellt", e.lblStatus.Text)
        ' The ping body echoes PririBexPing as CDATA.
        Assert.Contains("<EchoData><![CDATA[PririBexPing]]></EchoData>", CStr(S.Anfragen("OTA_PingRQ").Single()("body")))
        e.Close()
    End Sub

    <Fact>
    Public Sub OhneInternetIDWirdAutobuchenAusGespeichert()
        ' With InternetID 0 on every article, the settings window disables the Autobuchen box and
        ' clears it.
        S.Schreibe("UPDATE Artikel SET InternetID=0;")
        Dim e As FrmNordanexEinstellungen = ZeigeEinstellungen()
        Assert.False(e.cbxAutobuchen.Enabled)
        Assert.False(e.cbxAutobuchen.Checked)

        S.Ereignis(e, "Button1_Click")

        ' A fresh clsNordanexConfig reads the file again, so this checks the stored value and not
        ' the field of the open window.
        Assert.False(New clsNordanexConfig(StartModulNordanex.DatinameConfig).Autobuchen)
    End Sub

    <Fact>
    Public Sub EinstellungenAusDemTrayLassenDenTaktAn()
        Dim f As FrmNordanex = S.Hauptfenster()
        ' Shown from the tray ("Anzeigen" sets Normal), then hidden again with "Minimieren".
        f.WindowState = Windows.Forms.FormWindowState.Normal
        S.Ereignis(f, "Button3_Click")
        Dim Menue As New Windows.Forms.ContextMenu
        Menue.MenuItems.Add("Einrichten und Einstellungen")
        ' Every 100 ms the timer closes any open settings window and stops itself, so the test
        ' does not leave the window open.
        Dim Uhr As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler Uhr.Tick, Sub()
                                 For Each e As FrmNordanexEinstellungen In Windows.Forms.Application.OpenForms.OfType(Of FrmNordanexEinstellungen).ToList
                                     Uhr.Stop()
                                     e.Close()
                                 Next
                             End Sub
        Uhr.Start()

        ' ContextMenuClick is not public, so it is reached by reflection. Its sender is a menu
        ' item carrying the text of the tray entry.
        f.GetType().GetMethod("ContextMenuClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {Menue.MenuItems(0), EventArgs.Empty})

        ' Timer1 must still run after the settings window has closed.
        Assert.True(f.Timer1.Enabled)
    End Sub
End Class
