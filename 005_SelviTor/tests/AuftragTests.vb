Imports Xunit

''' <summary>SelviTor's order exchange, played from the web front end's side.</summary>
Public Class AuftragTests
    Implements IClassFixture(Of Stand)

    ''' <summary>
    ''' One Stand is shared by every test of this class, so all orders land in the same database and
    ''' the same running SelviTor; each test therefore uses its own dates, guest names and answer
    ''' names.
    ''' </summary>
    Private ReadOnly S As Stand

    Public Sub New(ByVal s As Stand)
        Me.S = s
    End Sub

    ''' <summary>
    ''' Sends a RES order for category DZ, two persons and no fixed price. The dates go through
    ''' ToShortDateString, so their format follows the test thread's culture, while other tests
    ''' write dd.MM.yyyy themselves.
    ''' </summary>
    Private Function Reservierung(ByVal Antwort As String, ByVal Anreise As Date, ByVal Abreise As Date, ByVal Name As String) As String
        Return S.Auftrag("RES", Antwort, Anreise.ToShortDateString, Abreise.ToShortDateString, "DZ", "", "2", "", "Herr", "Max", Name, "", "Seeweg 1", "12345", "Seedorf", "Deutschland", "DE", "max@example.org", "0170 1234", "Spätanreise", "False", "")
    End Function

    <Fact>
    Public Sub ResBooksTheReservationAndAnswersWithItsRoom()
        Dim c As clsConnectionOleDB = S.Datenbank()
        ' Other tests also raise the company's counter, so the expected number is read first:
        ' counter 1000 gives "01" & 1001 = "011001".
        Dim resNr As String = "01" & (CInt(c.ExecuteSCString("SELECT ReservierungsNr FROM Companys")) + 1)
        c.CloseConnection()

        ' Arrival 10 June, departure 13 June: the nights of the 10th, 11th and 12th.
        Dim antwort As String = Reservierung("RES1", New Date(2024, 6, 10), New Date(2024, 6, 13), "Mustermann")

        ' Three nights of LOGIS at 80.00 in room 101, the only free room of category DZ.
        Assert.Equal("Zimmer: 101 Kategorie: DZ Gesamtpreis: " & FormatCurrency(240) & vbNewLine, antwort)
        c = S.Datenbank()
        Assert.Equal(resNr, c.ExecuteSCString("SELECT ReservNr FROM Guests WHERE Name1='Mustermann' AND GastArt=0"))
        ' The counter in Companys keeps the number without its two-character "01" prefix.
        Assert.Equal(resNr.Substring(2), c.ExecuteSCString("SELECT ReservierungsNr FROM Companys"))
        Assert.Equal(1, c.ExecuteSCInt("SELECT COUNT(*) FROM Reservations WHERE ReservNr=? AND ReservWie='Internet'", resNr))
        ' One Base row per night. The room's key is CID "01" followed by room name "101".
        Assert.Equal(3, c.ExecuteSCInt("SELECT COUNT(*) FROM Base INNER JOIN Guests ON Base.GastID=Guests.GastID WHERE Guests.ReservNr=? AND Base.Rooms_ID='01101'", resNr))
        ' Three LOGIS rows at 80.00 give the 240.00 of the answer.
        Assert.Equal(3, c.ExecuteSCInt("SELECT COUNT(*) FROM Fixleistungen INNER JOIN Guests ON Fixleistungen.GastID=Guests.GastID WHERE Guests.ReservNr=? AND Fixleistungen.Artikel_ID='01LOGIS'", resNr))
        c.CloseConnection()
    End Sub

    <Fact>
    Public Sub ResWithNoRoomFreeGoesOnTheWaitingList()
        ' The first guest holds room 101 for the nights of 1 and 2 July. The second arrives on 2
        ' July, so the night of the 2nd has no free DZ room.
        Reservierung("RES2", New Date(2024, 7, 1), New Date(2024, 7, 3), "Erster")
        Dim antwort As String = Reservierung("RES3", New Date(2024, 7, 2), New Date(2024, 7, 4), "Zweiter")

        ' The price is still computed for the waiting-list entry: 2 nights × 80.00 = 160.00.
        Assert.Equal("Auf Warteliste Kategorie: DZ Gesamtpreis: " & FormatCurrency(160) & vbNewLine, antwort)
        Dim c As clsConnectionOleDB = S.Datenbank()
        Assert.Equal("01#1", c.ExecuteSCString("SELECT Rooms_ID FROM Guests WHERE Name1='Zweiter' AND GastArt=0"))
        ' Rooms marks a waiting room through its WarteZimmer flag.
        Assert.True(c.ExecuteSCBool("SELECT WarteZimmer FROM Rooms WHERE Rooms_ID='01#1'"))
        c.CloseConnection()
    End Sub

    <Fact>
    Public Sub ResWithNoRoomFreeTakesAFreeWaitingRoom()
        Reservierung("RES6", New Date(2024, 10, 1), New Date(2024, 10, 5), "Belegt Lang")
        Reservierung("RES7", New Date(2024, 10, 1), New Date(2024, 10, 2), "Warte Eins")
        Reservierung("RES8", New Date(2024, 10, 3), New Date(2024, 10, 4), "Warte Zwei")

        ' The waiting room of the first is free from 2 October, so the second goes there too.
        Dim c As clsConnectionOleDB = S.Datenbank()
        ' The two room IDs are compared with each other rather than with a literal, because
        ' earlier tests may already have created waiting rooms.
        Assert.Equal(c.ExecuteSCString("SELECT Rooms_ID FROM Guests WHERE Name1='Warte Eins' AND GastArt=0"), c.ExecuteSCString("SELECT Rooms_ID FROM Guests WHERE Name1='Warte Zwei' AND GastArt=0"))
        c.CloseConnection()
    End Sub

    <Fact>
    Public Sub BlpAnswersTheOccupancyOfTheWeeksAsked()
        Reservierung("RES4", New Date(2024, 8, 6), New Date(2024, 8, 8), "Belegt")
        ' The order asks for one week from 5 August, with start date yyyyMMdd and "1". The
        ' header's fourth field is the Stand's working date, 17 May, not the start date.
        Dim zeilen() As String = S.Auftrag("BLP", "BLP1", "20240805", "1").Split({vbNewLine}, StringSplitOptions.RemoveEmptyEntries)

        ' Head: rooms|days|half-day view|working date; then one line per room, one per day, one per stay.
        Dim kopf() As String = zeilen(0).Split("|"c)
        Assert.Equal({"1", "7", "20240517"}, {kopf(0), kopf(1), kopf(3)})
        Assert.Equal("101|DZ|2", zeilen(1))
        Assert.StartsWith("05 Mo~Aug|0|0", zeilen(2))
        Assert.StartsWith("10 Sa~Aug|0|-1", zeilen(7))
        ' 1 header + 1 room + 7 days + 1 stay = 10 lines.
        Assert.Equal(1 + 1 + 7 + 1, zeilen.Length)
        ' From day 1 (6 August) in row 1 (room 101), two nights, persons and info line, reserved.
        Dim gast() As String = zeilen(9).Split("|"c)
        Assert.Equal({"1", "1", "2"}, gast.Take(3).ToArray)
        Assert.StartsWith("2 Belegt Max Herr", gast(3))
        Assert.Equal("0", gast(7))
        ' Arrival and departure come as yyyyMMdd.
        Assert.Equal({"20240806", "20240808"}, {gast(9), gast(10)})
        ' The remark "Spätanreise" that Reservierung sends is field 12 of the stay line.
        Assert.Equal("Spätanreise", gast(12))
    End Sub

    <Fact>
    Public Sub ResWithFixedPriceBooksTheNightsAtThatPrice()
        ' The eighth field, "100", is a price per night. Two nights make 200.00 instead of 2 ×
        ' 80.00 = 160.00.
        Dim antwort As String = S.Auftrag("RES", "RES9", "04.11.2024", "06.11.2024", "DZ", "", "2", "100", "Herr", "Max", "Festpreis", "", "Seeweg 1", "12345", "Seedorf", "Deutschland", "DE", "max@example.org", "0170 1234", "", "False", "")

        Assert.Equal("Zimmer: 101 Kategorie: DZ Gesamtpreis: " & FormatCurrency(200) & vbNewLine, antwort)
        Dim c As clsConnectionOleDB = S.Datenbank()
        ' The sum of EPreis over the guest's Fixleistungen shows the stored prices match the
        ' answer.
        Assert.Equal(200D, CDec(c.ExecuteSCString("SELECT SUM(Fixleistungen.EPreis) FROM Fixleistungen INNER JOIN Guests ON Fixleistungen.GastID=Guests.GastID WHERE Guests.Name1='Festpreis' AND Guests.GastArt=0")))
        c.CloseConnection()
    End Sub

    <Fact>
    Public Sub ResAfterAPriceDateWithNoNewPriceKeepsTheBasePrice()
        ' LOGIS has a date for a new price but no new price: its nights keep 80.00.
        Dim c As clsConnectionOleDB = S.Datenbank()
        ' The Finally block sets AbDatum back to NULL, so later tests on the shared database see
        ' LOGIS unchanged.
        c.ExecuteNQ("UPDATE Artikel SET AbDatum=? WHERE Artikel_ID='01LOGIS';", New Date(2025, 1, 1))
        c.CloseConnection()
        Try
            ' Both nights, 6 and 7 January, fall after AbDatum and still cost 2 × 80.00.
            Dim antwort As String = Reservierung("RES11", New Date(2025, 1, 6), New Date(2025, 1, 8), "Preisdatum")

            Assert.Equal("Zimmer: 101 Kategorie: DZ Gesamtpreis: " & FormatCurrency(160) & vbNewLine, antwort)
        Finally
            c = S.Datenbank()
            c.ExecuteNQ("UPDATE Artikel SET AbDatum=NULL WHERE Artikel_ID='01LOGIS';")
            c.CloseConnection()
        End Try
    End Sub

    <Fact>
    Public Sub ResForSixPersonsChargesThePerPersonPackageForAllSix()
        ' LOGIS at 80.00 includes a per-person breakfast at 10.00: one night for six is 140.00.
        Dim c As clsConnectionOleDB = S.Datenbank()
        ' A per-person article, then an arrangement that adds it to LOGIS at 10.00.
        c.ExecuteNQ("INSERT INTO Artikel (Artikel_ID, Bezeichnung, CID, HauptGruppen_ID, MwStKey, BasisPreis, ProPerson) VALUES (?,?,?,?,?,?,?);", "01FRUE", "Frühstück", "01", "01LOG", 1, 10D, True)
        c.ExecuteNQ("INSERT INTO Arrangement (Artikel_ID, ZusatzArtikel_ID, EPreis, Anzahl, Typ, GPreis) VALUES (?,?,?,?,?,?);", "01LOGIS", "01FRUE", 10D, 1, 1, 10D)
        c.CloseConnection()
        Try
            ' One night, 3 to 4 February, for six persons: 80.00 + 6 × 10.00 = 140.00.
            Dim antwort As String = S.Auftrag("RES", "RES12", "03.02.2025", "04.02.2025", "DZ", "", "6", "", "Herr", "Max", "Sechs", "", "Seeweg 1", "12345", "Seedorf", "Deutschland", "DE", "max@example.org", "0170 1234", "", "False", "")

            Assert.Equal("Auf Warteliste Kategorie: DZ Gesamtpreis: " & FormatCurrency(140) & vbNewLine, antwort)
        Finally
            c = S.Datenbank()
            ' Only the arrangement is removed; the article 01FRUE stays in Artikel.
            c.ExecuteNQ("DELETE FROM Arrangement WHERE Artikel_ID='01LOGIS';")
            c.CloseConnection()
        End Try
    End Sub

    <Fact>
    Public Sub BistDuDaAnswersX()
        ' BISTDUDA carries no lines beyond its answer name.
        Assert.Equal("X", S.Auftrag("BISTDUDA", "PING1"))
    End Sub

    <Fact>
    Public Sub ResWritesTheLetterSalutationOfTheAnrede()
        Dim c As clsConnectionOleDB = S.Datenbank()
        ' The salutation is built from Brieftext, Anrede and Name1: "Sehr geehrte" + "Frau" +
        ' "Briefin".
        c.ExecuteNQ("INSERT INTO Anrede (Anrede, Brieftext, gvAnrede, gvName1) VALUES (?,?,?,?);", "Frau", "Sehr geehrte", True, True)
        c.CloseConnection()

        S.Auftrag("RES", "RES10", "02.12.2024", "03.12.2024", "DZ", "", "2", "", "Frau", "Erika", "Briefin", "", "Seeweg 1", "12345", "Seedorf", "Deutschland", "DE", "erika@example.org", "0170 1234", "", "False", "")

        c = S.Datenbank()
        Assert.Equal("Sehr geehrte Frau Briefin", c.ExecuteSCString("SELECT Briefanrede FROM Guests WHERE Name1='Briefin' AND GastArt=0"))
        c.CloseConnection()
    End Sub

    <Fact>
    Public Sub ResWithMissingFieldsIsAnsweredAsFailed()
        Dim c As clsConnectionOleDB = S.Datenbank()
        ' Counted first, because the shared database already holds other tests' reservations.
        Dim vorher As Integer = c.ExecuteSCInt("SELECT COUNT(*) FROM Reservations")
        c.CloseConnection()

        ' Only three of the RES fields are sent, so the order must fail without adding a
        ' reservation.
        Dim antwort As String = S.Auftrag("RES", "RES5", "10.09.2024", "12.09.2024", "DZ")

        Assert.Equal("Speichern gescheitert", antwort)
        c = S.Datenbank()
        Assert.Equal(vorher, c.ExecuteSCInt("SELECT COUNT(*) FROM Reservations"))
        c.CloseConnection()
    End Sub
End Class
