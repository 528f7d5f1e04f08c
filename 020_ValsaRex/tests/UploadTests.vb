Imports System.IO
Imports Xunit
Imports ValsaRex

''' <summary>
''' The Global upload as Form1 runs it: clsWebRessourcen collects free rooms and day prices per
''' category and day (GO) and sends the changed days by FTP (Save), here to the FTP stand-in.
''' Data: Daten.sql (two rooms, one reservation, a price list on the third day).
''' </summary>
Public Class UploadTests
    Implements IDisposable

    Private Const Port As Integer = 2132
    Private ReadOnly Ordner As String = NeuerOrdner("ValsaRex.Tests")
    Private ReadOnly FtpWurzel As String = NeuerOrdner("ValsaRex.Tests.Ftp")
    Private ReadOnly FtpLog As String = Ordner & "ftp.log"
    Private ReadOnly Ftp As Process
    Private ReadOnly Tag1 As Date = #12/14/2026#

    Public Sub New()
        Directory.CreateDirectory(FtpWurzel & "DataUpload")
        Ftp = StarteFtp(FtpWurzel, Port, FtpLog)
        LegeSchemaAn(Ordner)
        AppPfad = Ordner
        ConSys = New ClsConection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Ordner & "ResiGoSystem.mdb;Jet OLEDB:Database Password=SYSTEM_DB_PASSWORD")
        ConSys.OpenConection()
        ConDB = New ClsConection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Ordner & "ResiGo.mdb;Jet OLEDB:Database Password=MAIN_DB_PASSWORD")
        ConDB.OpenConection()
        For Each Anweisung As String In Anweisungen(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Daten.sql"))
            ConDB.ExecuteNQ(Anweisung)
        Next
        Cnf = New ClsConfiguration("01")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ConSys.CloseConection()
        ConDB.CloseConection()
        Beende(Ftp)
        Directory.Delete(Ordner, True)
        Directory.Delete(FtpWurzel, True)
    End Sub

    Private Function Senden() As String
        Dim cWR As New clsWebRessourcen(Tag1, Tag1.AddDays(2))
        cWR.HotelID = CStr(Cnf.GlobalID)
        cWR.MitPreise = Cnf.GlobalMitPreise
        cWR.MeldeTexte(New String(10) {})
        cWR.GO()
        Return cWR.Save()
    End Function

    Private Function Empfangen() As String
        Return File.ReadAllText(FtpWurzel & "DataUpload/resigo_7_geheim.txt")
    End Function

    <Fact>
    Public Sub SendsFreeRoomsAndDayPricesOfTwoRoomsOverThreeDays()
        Senden()

        ' Day, hotel, breakfast extra (1) at 12.50, category, free rooms, prices for 1-4 persons
        ' in cents (the fixed 150.00 for three), beds, currency.
        Assert.Equal(
            "14122026" & vbTab & "7" & vbTab & "1" & vbTab & "1250" & vbTab & "DZ" & vbTab & "2" & vbTab & "8000" & vbTab & "8000" & vbTab & "15000" & vbTab & "8000" & vbTab & "2" & vbTab & "EUR" & vbCrLf &
            "15122026" & vbTab & "7" & vbTab & "1" & vbTab & "1250" & vbTab & "DZ" & vbTab & "1" & vbTab & "8000" & vbTab & "8000" & vbTab & "15000" & vbTab & "8000" & vbTab & "2" & vbTab & "EUR" & vbCrLf &
            "16122026" & vbTab & "7" & vbTab & "1" & vbTab & "1250" & vbTab & "DZ" & vbTab & "1" & vbTab & "9500" & vbTab & "9500" & vbTab & "15000" & vbTab & "9500" & vbTab & "2" & vbTab & "EUR" & vbCrLf,
            Empfangen())
        Assert.True(File.Exists(FtpWurzel & "DataUpload/resigo_7_geheim.ok"))
        Assert.True(File.Exists(Ordner & "GlobalTrans.dat"))
    End Sub

    <Fact>
    Public Sub ANightPricedByAnArticleWithAPriceDateButNoNewPriceKeepsItsBasePrice()
        ConDB.ExecuteNQ("UPDATE Artikel SET AbDatum=#12/01/2026# WHERE Artikel_ID='01UE'")

        Senden()

        Assert.StartsWith("14122026" & vbTab & "7" & vbTab & "1" & vbTab & "1250" & vbTab & "DZ" & vbTab & "2" & vbTab & "8000" & vbTab & "8000" & vbTab & "15000" & vbTab & "8000" & vbTab, Empfangen())
    End Sub

    <Fact>
    Public Sub AUdlFileNamingSqlServerGivesAnSqlServerConnection()
        ' As ResiGo's Resigo.UDL beside the program names a server.
        File.WriteAllText(Ordner & "Resigo.UDL", "[oledb]" & vbCrLf & "; Everything after this line is an OLE DB initstring" & vbCrLf & "Provider=SQLOLEDB.1;Integrated Security=SSPI;Initial Catalog=ResiGo;Data Source=SERVER" & vbCrLf)

        Assert.True(New ClsConection("File Name = " & Ordner & "Resigo.UDL").IsSQLServer)
    End Sub

    <Fact>
    Public Sub ARoomWithTwoGuestRowsCountsOnce()
        For Each Gast As Integer In {2, 3}
            ConDB.ExecuteNQ("INSERT INTO Base (CID, Datum, Rooms_ID, GastID, AnzPers, Wartezimmer) VALUES ('01', #12/15/2026#, '01102', " & Gast & ", 1, False)")
        Next

        Senden()

        ' Room 101 (the reservation) and room 102 (two guests) are taken on the 15th: none free.
        Assert.Contains("15122026" & vbTab & "7" & vbTab & "1" & vbTab & "1250" & vbTab & "DZ" & vbTab & "0" & vbTab, Empfangen())
    End Sub

    <Fact>
    Public Sub SendsOnlyTheDaysThatChangedSinceTheLastUpload()
        Senden()
        ConDB.ExecuteNQ("INSERT INTO Base (CID, Datum, Rooms_ID, GastID, AnzPers, Wartezimmer) VALUES ('01', #12/14/2026#, '01102', 2, 1, False)")

        Senden()
        Assert.Equal("14122026" & vbTab & "7" & vbTab & "1" & vbTab & "1250" & vbTab & "DZ" & vbTab & "1" & vbTab & "8000" & vbTab & "8000" & vbTab & "15000" & vbTab & "8000" & vbTab & "2" & vbTab & "EUR" & vbCrLf, Empfangen())

        ' Nothing changed: nothing is sent.
        Dim Uploads As Integer = File.ReadAllLines(FtpLog).Length
        Assert.Equal("Keine Veränderungen", Senden())
        Assert.Equal(Uploads, File.ReadAllLines(FtpLog).Length)
    End Sub

    <Fact>
    Public Sub DaysOfAFailedUploadAreSentWithTheNext()
        ' The upload fails (the server has no folder for it): the days stay unsent.
        Directory.Delete(FtpWurzel & "DataUpload")
        Assert.NotEqual("Keine Veränderungen", Senden())
        Assert.False(File.Exists(Ordner & "GlobalTrans.dat"))

        Directory.CreateDirectory(FtpWurzel & "DataUpload")
        Senden()
        Assert.Equal(3, File.ReadAllLines(FtpWurzel & "DataUpload/resigo_7_geheim.txt").Length)
    End Sub

End Class
