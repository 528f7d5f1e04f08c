Imports System.IO
Imports System.Web.Script.Serialization
Imports Xunit

''' <summary>
''' TorriVel's jobs as its timer and buttons run them (FrmSylaza, see Lauf.vb), against the SOAP
''' stand-in with the hotel file Hotel.json (booking 9001: Anna Berger, Lanlavik room 101, nights of
''' 20 and 21 December) and the hotel data of Daten.sql.
''' </summary>
Public Class ConnectorTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test gets its own data
    ''' folder, its own port and its own service process.
    ''' </summary>
    Private ReadOnly Ordner As String = NeuerOrdner()
    Private ReadOnly Port As Integer = FreierPort()
    ''' <summary>
    ''' Started in the constructor and ended in Dispose, so it lives exactly as long as one test.
    ''' </summary>
    Private ReadOnly Dienst As Process

    Public Sub New()
        ' Field initializers run before this body, so Ordner and Port are already set here; the
        ' service logs into the test's folder, and Gesendet reads that log.
        Dienst = StarteDienst(Ausgabe & "Hotel.json", Port, Ordner & "dienst.log")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The service is ended before the recursive delete below, because its log file lies inside
        ' the folder being removed.
        Beende(Dienst)
        Directory.Delete(Ordner, True)
    End Sub

    Private Function Stand() As Dictionary(Of String, Object)
        ' The service state is fetched and parsed anew on each call, so every helper sees the
        ' state left by the latest Lauf; with this target type, JSON objects come back as nested
        ' dictionaries and JSON arrays as ArrayList.
        Return New JavaScriptSerializer().Deserialize(Of Dictionary(Of String, Object))(DienstStand(Port))
    End Function

    Private Function UIDs(ByVal Liste As String) As Integer()
        ' The list is picked by its key, such as "committed" or "pending". Cast(Of Integer)
        ' unboxes each element, so this holds only while the serializer boxes the UIDs as Integer.
        Return CType(Stand()(Liste), ArrayList).Cast(Of Integer).ToArray
    End Function

    Private Function Tag(ByVal Raum As String, ByVal Datum As String) As Dictionary(Of String, Object)
        ' The indexing is late bound: availability, then the room UID as text, then the day as
        ' yyyy-MM-dd. A key that is missing throws, which fails the test.
        Return Stand()("availability")(Raum)(Datum)
    End Function

    Private Function Gesendet() As String()
        ' Counts the logged WriteDateSpanRateDetails calls, one per matching line; the tests
        ' compare this count before and after a run to see what a run sent.
        Return File.ReadAllLines(Ordner & "dienst.log").Where(Function(z) z.Contains("""WriteDateSpanRateDetails""")).ToArray
    End Function

    <Fact>
    Public Sub AnArticleWithAPriceDateButNoNewPriceIsSentAtItsBasePrice()
        ' The DZ article has a date for a new price but no new price: its days keep the base price.
        Ausfuehren(Ordner, "UPDATE Artikel SET AbDatum=#12/01/2026# WHERE Artikel_ID='01DZ'")
        ' Following the runner's Main, this invokes FrmSylaza's Timer1_Tick handler once, as a
        ' timer run on today's date.
        Lauf(Ordner, Port, "Timer1_Tick")

        ' 14 December already lies after the AbDatum of 1 December, but with no new price set the
        ' day is still expected at 100.
        Assert.Equal("100", Tag("101", "2026-12-14")("Price"))
    End Sub

    <Fact>
    Public Sub APendingBookingIsStoredCommittedAndBookedWithItsGuestAndNights()
        ' A single timer run both fetches the pending booking 9001 and books it.
        Lauf(Ordner, Port, "Timer1_Tick")

        ' Lanlavik.mdb holds the booking, linked to reservation 1001 of the hotel.
        Assert.Equal(1001, Wert(Ordner, "Lanlavik.mdb", "SELECT ResiGoResNr FROM Reservations WHERE UID=9001"))
        Assert.Equal("Berger", Wert(Ordner, "Lanlavik.mdb", "SELECT FamilyName FROM Guests"))
        ' One Nights row for each of the two nights, 20 and 21 December.
        Assert.Equal(2, CInt(Wert(Ordner, "Lanlavik.mdb", "SELECT Count(*) FROM Nights")))
        ' Comparing arrays checks that the list is exactly {9001}: the booking was committed once
        ' and nothing else was.
        Assert.Equal({9001}, UIDs("committed"))

        ' ResiGo.mdb: the reservation, its booker and room guest, and a night in a DZ room each.
        Assert.Equal("Lanlavik - Booking (9001)", Wert(Ordner, "ResiGo.mdb", "SELECT ReservDurch FROM Reservations WHERE ReservNr='011001'"))
        ' GastArt 1 is the booker row of reservation 011001; exactly one is expected.
        Assert.Equal(1, CInt(Wert(Ordner, "ResiGo.mdb", "SELECT Count(*) FROM Guests WHERE ReservNr='011001' AND GastArt=1 AND Name1='Berger'")))
        ' Departure is 22 December, the day after the last night of 21 December.
        Dim GastID As Integer = Wert(Ordner, "ResiGo.mdb", "SELECT GastID FROM Guests WHERE ReservNr='011001' AND GastArt=0 AND Name1='Berger' AND Vorname='Anna' AND Anreise=#12/20/2026# AND Abreise=#12/22/2026#")
        ' BETWEEN includes both ends, so the two nights give 2 Base rows, each in a room of
        ' category 01DZ; the ? is filled with GastID.
        Assert.Equal(2, CInt(Wert(Ordner, "ResiGo.mdb", "SELECT Count(*) FROM Base INNER JOIN Rooms ON Base.Rooms_ID=Rooms.Rooms_ID WHERE Base.GastID=? AND Rooms.Categorys_ID='01DZ' AND Base.Datum BETWEEN #12/20/2026# AND #12/21/2026#", GastID)))
        ' The main program is told through NewRes.txt; the booked room leaves one of two released.
        Assert.True(File.Exists(Ordner & "NewRes.txt"))
        ' Of the two rooms released for 20 December, the booking takes one, so 1 is left.
        Assert.Equal("1", Tag("101", "2026-12-20")("Available"))
    End Sub

    <Fact>
    Public Sub TheGuestsGetTheLetterSalutationOfTheirAnrede()
        ' Adds the letter text for Anrede Frau, on which the expected salutation below is built.
        Ausfuehren(Ordner, "INSERT INTO Anrede (Anrede, Brieftext, gvAnrede, gvName1) VALUES ('Frau', 'Sehr geehrte', True, True)")

        Lauf(Ordner, Port, "Timer1_Tick")

        ' Expected: the Brieftext, then the Anrede, then the family name, joined by single spaces.
        Assert.Equal("Sehr geehrte Frau Berger", Wert(Ordner, "ResiGo.mdb", "SELECT Briefanrede FROM Guests WHERE ReservNr='011001' AND GastArt=1"))
    End Sub

    <Fact>
    Public Sub ARoomWithoutItsOwnWebArticleIsBookedWithTheCategoryArticle()
        ' No article carries Lanlavik room 101: the DZ category's article for two persons is taken.
        Ausfuehren(Ordner, "UPDATE Artikel SET InternetID=0 WHERE Artikel_ID='01DZ'")
        ' With InternetID 0, no article matches room 101, so the booking has to fall back to the
        ' category's article.
        Lauf(Ordner, Port, "Timer1_Tick")

        ' The fallback article is recorded as fixed item 1 at a unit price of 120.
        Dim GastID As Integer = Wert(Ordner, "ResiGo.mdb", "SELECT GastID FROM Guests WHERE ReservNr='011001' AND GastArt=0 AND FixArtikel1='01DZ' AND FixEpreis1=120")
        ' Two Fixleistungen rows at 120, one for each of the two nights.
        Assert.Equal(2, CInt(Wert(Ordner, "ResiGo.mdb", "SELECT Count(*) FROM Fixleistungen WHERE GastID=? AND Artikel_ID='01DZ' AND EPreis=120", GastID)))
    End Sub

    <Fact>
    Public Sub AnAgencyBookingChargesEachNightItsOwnPrice()
        ' Booking 9002 from an agency (External), one person in room 101 on 26 and 27 December.
        Dim Nacht As String = "{{""Date"": ""2026-12-{0}T00:00:00"", ""Rates"": [{{""UID"": 55, ""Name"": ""Standard"", ""PricePerPiece"": 120, ""Quantity"": 1, ""NumberOfPersons"": 1, ""Price"": 120}}]}}"
        ' An External booking with two nights, each carrying its own Price of 120.
        GibBuchung(Port, "{""UID"": 9002, ""Status"": ""Active"", ""Type"": ""External"", ""Created"": ""2026-12-15T09:00:00"", ""Currency"": ""EUR"", " &
                   """Customer"": {""FamilyName"": ""Huber"", ""Address"": {""City"": ""Graz""}}, ""Guests"": [], ""Channel"": {""UID"": 7, ""Name"": ""Booking""}, " &
                   """Rooms"": [{""UID"": 101, ""Name"": ""Doppelzimmer"", ""Category"": ""DoubleRoom"", ""Nights"": [" & String.Format(Nacht, 26) & ", " & String.Format(Nacht, 27) & "]}], " &
                   """AddOns"": [{""UID"": 1, ""Category"": ""PerDay"", ""Name"": ""Agentur"", ""PrimarySelected"": 0, ""SecondarySelected"": 0, ""PricePerPiece"": 0, ""Price"": 0}], ""ThirdPartyAddOns"": []}")

        Lauf(Ordner, Port, "Timer1_Tick")

        ' The room guest is found by the arrival date 26 December alone.
        Dim GastID As Integer = Wert(Ordner, "ResiGo.mdb", "SELECT GastID FROM Guests WHERE GastArt=0 AND Anreise=#12/26/2026#")
        ' One row at 120 for each night: the price comes from each night's own rate.
        Assert.Equal(2, CInt(Wert(Ordner, "ResiGo.mdb", "SELECT Count(*) FROM Fixleistungen WHERE GastID=? AND EPreis=120", GastID)))
    End Sub

    <Fact>
    Public Sub ACancellationMarksTheBookedReservationAndKeepsItsNights()
        ' The first run books 9001; the second picks up the same UID, now Cancelled and with no
        ' rooms.
        Lauf(Ordner, Port, "Timer1_Tick")
        GibBuchung(Port, "{""UID"": 9001, ""Status"": ""Cancelled"", ""Type"": ""Normal"", ""Created"": ""2026-12-15T09:00:00"", ""Currency"": ""EUR"", " &
                   """Customer"": {""FamilyName"": ""Berger"", ""Address"": {""City"": ""Innsbruck""}}, ""Guests"": [], ""Channel"": {""UID"": 7, ""Name"": ""Booking""}, " &
                   """Rooms"": [], ""AddOns"": [], ""ThirdPartyAddOns"": []}")
        Lauf(Ordner, Port, "Timer1_Tick")

        ' The reservation is marked as cancelled, not deleted.
        Assert.Equal(1, CInt(Wert(Ordner, "ResiGo.mdb", "SELECT DIRSCANCEL FROM Reservations WHERE ReservNr='011001'")))
        ' Both nights booked in the first run stay in Base.
        Assert.Equal(2, CInt(Wert(Ordner, "ResiGo.mdb", "SELECT Count(*) FROM Base INNER JOIN Guests ON Base.GastID=Guests.GastID WHERE Guests.ReservNr='011001'")))
        ' The cancellation is stored and linked to the cancelled reservation.
        Assert.Equal(1001, Wert(Ordner, "Lanlavik.mdb", "SELECT ResiGoResNr FROM Reservations WHERE UID=9001 AND Status=1"))
        ' 9001 appears twice, once committed by each run.
        Assert.Equal({9001, 9001}, UIDs("committed"))
    End Sub

    <Fact>
    Public Sub TheAvailabilityOfTwoCategoriesIsSentThenOnlyTheDaysThatChanged()
        ' Two DZ rooms taken on 15 December; on 16 December a DZ room booked through Lanlavik, which
        ' uses up one of the two rooms released.
        Ausfuehren(Ordner, "INSERT INTO Base (CID, Datum, Rooms_ID, GastID, AnzPers, Wartezimmer, BInaktiv) VALUES ('01', #12/15/2026#, '0101', 500, 2, False, False)")
        ' Together with the row above, this fills rooms 0101 and 0102 on 15 December.
        Ausfuehren(Ordner, "INSERT INTO Base (CID, Datum, Rooms_ID, GastID, AnzPers, Wartezimmer, BInaktiv) VALUES ('01', #12/15/2026#, '0102', 501, 2, False, False)")
        Ausfuehren(Ordner, "INSERT INTO Reservations (ReservNr, CID, ReservDurch, ReservWie, RInaktiv) VALUES ('01900', '01', 'Lanlavik - Booking (1)', 'Internet', False)")
        Ausfuehren(Ordner, "INSERT INTO Guests (GastID, CID, ReservNr, GastArt, Anreise, Abreise, GInaktiv) VALUES (600, '01', '01900', 0, #12/16/2026#, #12/17/2026#, False)")
        Ausfuehren(Ordner, "INSERT INTO Base (CID, Datum, Rooms_ID, GastID, AnzPers, Wartezimmer, BInaktiv) VALUES ('01', #12/16/2026#, '0101', 600, 2, False, False)")
        ' ResTrans is changed from 1 to 0 by plain text replacement; an ini without "ResTrans=1"
        ' is left unchanged.
        File.WriteAllText(Ordner & "Dirs21Config.ini", File.ReadAllText(Ordner & "Dirs21Config.ini").Replace("ResTrans=1", "ResTrans=0"))

        ' A run, and a later one the same day with nothing changed, which sends nothing.
        Lauf(Ordner, Port, "Timer1_Tick", "Timer1_Tick")

        ' Both runs together log just two calls, one each for room 101 and room 102, all of them
        ' made by the first run.
        Assert.Equal(2, Gesendet.Length)
        ' On 14 December nothing is taken: both released DZ rooms are available, at 100.
        Assert.Equal("2", Tag("101", "2026-12-14")("Available"))
        Assert.Equal("100", Tag("101", "2026-12-14")("Price"))
        ' Two DZ rooms are taken on 15 December, and 1 is still available.
        Assert.Equal("1", Tag("101", "2026-12-15")("Available"))
        ' On the 16th the single room taken is the Lanlavik booking, which uses up one of the two
        ' released, so 1 is left.
        Assert.Equal("1", Tag("101", "2026-12-16")("Available"))
        ' The booking of the 16th departs on the 17th, so 2 are free again that day.
        Assert.Equal("2", Tag("101", "2026-12-17")("Available"))
        ' Room 102 is the EZ category, sent in the same run with its own price of 70.
        Assert.Equal("1", Tag("102", "2026-12-15")("Available"))
        Assert.Equal("70", Tag("102", "2026-12-15")("Price"))

        ' Then one day of DZ changes: only that day is sent.
        Ausfuehren(Ordner, "INSERT INTO Base (CID, Datum, Rooms_ID, GastID, AnzPers, Wartezimmer, BInaktiv) VALUES ('01', #12/14/2026#, '0102', 502, 2, False, False)")
        ' Two more DZ rooms are taken on 14 December, which changes only that one day.
        Ausfuehren(Ordner, "INSERT INTO Base (CID, Datum, Rooms_ID, GastID, AnzPers, Wartezimmer, BInaktiv) VALUES ('01', #12/14/2026#, '0103', 503, 2, False, False)")
        Lauf(Ordner, Port, "Timer1_Tick")
        ' One more logged call, for room 101 alone.
        Assert.Equal(3, Gesendet.Length)
        ' The span starts and ends on 14 December with 1 available, so only the changed day is
        ' sent.
        Assert.Contains("""roomID"": ""101"", ""dateSpanRateDetails"": [{""From"": ""2026-12-14T00:00:00"", ""Until"": ""2026-12-14T00:00:00"", ""Available"": ""1""", Gesendet.Last)
    End Sub

    <Fact>
    Public Sub TwoBookingsWithAFreeDayBetweenAreSentAsTheirOwnDays()
        ' This first run saves the state that the second run compares against.
        Lauf(Ordner, Port, "Timer1_Tick")
        ' The EZ room is booked on 15 and on 17 December; the 16th stays free.
        Ausfuehren(Ordner, "INSERT INTO Base (CID, Datum, Rooms_ID, GastID, AnzPers, Wartezimmer, BInaktiv) VALUES ('01', #12/15/2026#, '0111', 700, 1, False, False)")
        ' With 0111 on the 15th, 0111 on the 17th and nothing on the 16th in between, the days
        ' cannot form one span.
        Ausfuehren(Ordner, "INSERT INTO Base (CID, Datum, Rooms_ID, GastID, AnzPers, Wartezimmer, BInaktiv) VALUES ('01', #12/17/2026#, '0111', 701, 1, False, False)")
        Lauf(Ordner, Port, "Timer1_Tick")

        ' Assert.Equal compares the two sequences element by element: 0 on the booked days 15 and
        ' 17, 1 on the days around them.
        Assert.Equal({"1", "0", "1", "0", "1"}, {"14", "15", "16", "17", "18"}.Select(Function(d) CStr(Tag("102", "2026-12-" & d)("Available"))))
    End Sub

    <Fact>
    Public Sub ACategoryGivenItsLanlavikRoomAfterTheFirstRunIsSentWhole()
        ' With no WebresKennung, the EZ category has no room to be sent for in the first run.
        Ausfuehren(Ordner, "UPDATE Categorys SET WebresKennung=NULL WHERE Categorys_ID='01EZ'")
        Lauf(Ordner, Port, "Timer1_Tick")
        ' Later the same day EZ gets its Lanlavik room: all its days are new to the saved state.
        Ausfuehren(Ordner, "UPDATE Categorys SET WebresKennung='102' WHERE Categorys_ID='01EZ'")
        ' No day of EZ is in the saved state yet, so every day counts as changed in this run.
        Lauf(Ordner, Port, "Timer1_Tick")

        ' Both the first day and one a month later are sent, which shows the whole range went out.
        Assert.Equal("1", Tag("102", "2026-12-14")("Available"))
        Assert.Equal("1", Tag("102", "2027-01-14")("Available"))
    End Sub

    <Fact>
    Public Sub ARoomWithoutNightsOrRatesIsSkippedAndTheBookingsOtherRoomIsBooked()
        ' Three rooms: one with no nights, one whose night has no rates, and one valid night on 23
        ' December for two persons.
        GibBuchung(Port, "{""UID"": 9002, ""Status"": ""Active"", ""Type"": ""Normal"", ""Created"": ""2026-12-15T09:00:00"", ""Currency"": ""EUR"", " &
                   """Customer"": {""ForeName"": ""Karl"", ""FamilyName"": ""Huber"", ""Address"": {""City"": ""Graz""}}, ""Guests"": [], ""Channel"": {""UID"": 7, ""Name"": ""Booking""}, " &
                   """Rooms"": [{""UID"": 101, ""Name"": ""Doppelzimmer"", ""Category"": ""DoubleRoom"", ""Nights"": []}, " &
                   "{""UID"": 101, ""Name"": ""Doppelzimmer"", ""Category"": ""DoubleRoom"", ""Nights"": [{""Date"": ""2026-12-24T00:00:00"", ""Rates"": []}]}, " &
                   "{""UID"": 101, ""Name"": ""Doppelzimmer"", ""Category"": ""DoubleRoom"", ""Nights"": [{""Date"": ""2026-12-23T00:00:00"", ""Rates"": [{""UID"": 55, ""Name"": ""Standard"", ""PricePerPiece"": 120, ""Quantity"": 1, ""NumberOfPersons"": 2, ""Price"": 120}]}]}], " &
                   """AddOns"": [], ""ThirdPartyAddOns"": []}")

        Lauf(Ordner, Port, "Timer1_Tick")

        ' The booking must not be flagged with the error text as a whole.
        Assert.NotEqual("*****FEHLERHAFTE DATEN VON LANLAVIK*****", Wert(Ordner, "Lanlavik.mdb", "SELECT Comments FROM Reservations WHERE UID=9002"))
        ' Exactly one room guest arriving on 23 December: the two empty rooms added no guests.
        Assert.Equal(1, CInt(Wert(Ordner, "ResiGo.mdb", "SELECT Count(*) FROM Guests INNER JOIN Reservations ON Guests.ReservNr=Reservations.ReservNr WHERE Reservations.ReservDurch='Lanlavik - Booking (9002)' AND Guests.GastArt=0 AND Guests.Anreise=#12/23/2026#")))
    End Sub

    <Fact>
    Public Sub ABookingWithoutCustomerDataIsStoredAndCommitted()
        ' This booking has no Customer key at all.
        GibBuchung(Port, "{""UID"": 9002, ""Status"": ""Active"", ""Type"": ""Normal"", ""Created"": ""2026-12-15T09:00:00"", ""Currency"": ""EUR"", " &
                   """Guests"": [], ""Channel"": {""UID"": 7, ""Name"": ""Booking""}, ""Rooms"": [], ""AddOns"": [], ""ThirdPartyAddOns"": []}")

        Lauf(Ordner, Port, "Timer1_Tick")

        Assert.Equal(1, CInt(Wert(Ordner, "Lanlavik.mdb", "SELECT Count(*) FROM Reservations WHERE UID=9002")))
        ' 9001 is the pending booking from Hotel.json, and both are committed in this order.
        Assert.Equal({9001, 9002}, UIDs("committed"))
    End Sub

    <Fact>
    Public Sub ATimerRunEndedByADatabaseErrorLeavesTheNextRunToWork()
        ' Without this column of Lanlavik.mdb, reading the stored bookings for booking fails.
        Wert(Ordner, "Lanlavik.mdb", "ALTER TABLE Reservations DROP COLUMN Url2")

        ' The runner's Main writes each failed handler to stderr as its name followed by ": "; two
        ' such prefixes mean that each of the two runs failed on its own.
        Dim Fehler As Exception = Assert.ThrowsAny(Of Exception)(Sub() Lauf(Ordner, Port, "Timer1_Tick", "Timer1_Tick"))

        ' The second run gets as far as the first.
        Assert.Equal(2, Split(Fehler.Message, "Timer1_Tick: ").Length - 1)
    End Sub

    <Fact>
    Public Sub ANewAccountBesideTheGuestsOpenAccountIsAddedAndLeavesThatOneAsItWas()
        Ausfuehren(Ordner, "INSERT INTO Guests (GastID, CID, ReservNr, GastArt, Name1, Anreise, Abreise, GInaktiv) VALUES (800, '01', '01900', 0, 'Huber', #12/20/2026#, #12/22/2026#, False)")
        ' The guest already holds one account, marked as credit note G17.
        Ausfuehren(Ordner, "INSERT INTO Konten (GastID, CID, Name1, Berechnet, GutschriftNr, IsGutschrift) VALUES (800, '01', 'Huber', False, 'G17', True)")

        ' A "Konto:" argument makes the runner's Main open ConDB, call ClsKonten(800).AddNew and
        ' close ConDB, instead of invoking a form handler.
        Lauf(Ordner, Port, "Konto:800")

        Assert.Equal(2, CInt(Wert(Ordner, "ResiGo.mdb", "SELECT Count(*) FROM Konten WHERE GastID=800")))
        ' The existing account keeps its credit-note number and flag after the new one is added.
        Assert.Equal(1, CInt(Wert(Ordner, "ResiGo.mdb", "SELECT Count(*) FROM Konten WHERE GastID=800 AND GutschriftNr='G17' AND IsGutschrift=True")))
    End Sub

    <Fact>
    Public Sub AMalformedAnswerIsLoggedAndNothingIsStoredOrCommitted()
        ' A status the service's types don't know makes the whole answer unreadable.
        GibBuchung(Port, "{""UID"": 9002, ""Status"": ""Unbekannt"", ""Created"": ""2026-12-15T09:00:00"", ""Customer"": {""FamilyName"": ""Maier""}}")

        ' The button handler that reads the reservations is run instead of the timer.
        Lauf(Ordner, Port, "btnReservierunglesen_Click")

        Assert.NotEmpty(File.ReadAllText(Ordner & "Dirs21TEST.LOG"))
        Assert.Equal(0, CInt(Wert(Ordner, "Lanlavik.mdb", "SELECT Count(*) FROM Reservations")))
        ' Since the whole answer could not be read, not even 9001 is committed.
        Assert.Empty(UIDs("committed"))
        ' Both bookings stay pending, so a later run can fetch them again.
        Assert.Equal({9001, 9002}, UIDs("pending"))
    End Sub

End Class
