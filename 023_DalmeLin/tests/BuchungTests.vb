Imports System.IO
Imports Xunit

''' <summary>
''' The postings of the till and telephone interfaces, through clsResigoPOSUniversal and
''' ClsResigoTelefon as FrmDialog's timer calls them, with their settings in SyreRioPOS.ini and
''' SyreRioTEL.ini (written through the Win32 stand-in's profile functions).
''' </summary>
<Collection("DalmeLin")>
Public Class BuchungTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a fresh instance for every Fact, so each test begins here with StarteProgramm
    ''' and ends in Dispose with BeendeProgramm, even when an assertion fails. The Collection
    ''' attribute keeps these tests from running in parallel with others in the same collection.
    ''' </summary>
    Public Sub New()
        StarteProgramm()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        BeendeProgramm()
    End Sub

    ''' <summary>Till 0 posts its first two amounts as the articles BAR and REST.</summary>
    Private Sub KasseEinrichten()
        ' This section is for till number 00, the "00" that Umsatzzeile writes. Item1/Text1 belong
        ' to a line's first amount and Item2/Text2 to its second. Name is the value the tests
        ' later expect in Buchungen.Users_ID.
        Dim Abschnitt As String = "CashRegisterNo00"
        INISetValue(mIniDateinameKasse, Abschnitt, "Name", "Bar")
        INISetValue(mIniDateinameKasse, Abschnitt, "Umsatz", "1")
        INISetValue(mIniDateinameKasse, Abschnitt, "Item1", "BAR")
        INISetValue(mIniDateinameKasse, Abschnitt, "Text1", "Getränke")
        INISetValue(mIniDateinameKasse, Abschnitt, "Item2", "REST")
        INISetValue(mIniDateinameKasse, Abschnitt, "Text2", "Speisen")
    End Sub

    ''' <summary>A line of 67 characters: room, guest number, four amounts, date, till number.</summary>
    Private Function Umsatzzeile(ByVal Zimmer As String, ByVal Gast As Integer, ByVal Betrag1 As String, Optional ByVal Betrag2 As String = "0.00") As String
        ' The widths are 5+10+1+10+10+10+10+8+2+1 = 67. For room "101" and amount "12.50", the
        ' line starts "  101", then the guest number right-aligned in 10, one blank, then "
        ' 12.50". The third and fourth amounts are always 0.00, the till is always 00, and the
        ' date is always Arbeitsdatum.
        Return Zimmer.PadLeft(5) & Gast.ToString.PadLeft(10) & " " & Betrag1.PadLeft(10) & Betrag2.PadLeft(10) &
               "0.00".PadLeft(10) & "0.00".PadLeft(10) & Arbeitsdatum.ToString("yyyyMMdd") & "00" & " "
    End Function

    ''' <summary>The field positions of a call line (1-based start, length) under [Splitting].</summary>
    Private Sub TelefonEinrichten(ByVal Dauer As Boolean, ByVal ParamArray Felder As Object())
        INISetValue(mIniDateiNameTelefon, "FILE", "FileName", AppPfad & "TELEFON.DAT")
        INISetValue(mIniDateiNameTelefon, "Splitting", "PriceUnity", "TEL")
        INISetValue(mIniDateiNameTelefon, "Splitting", "DateFormat", "DD.MM.YYYY")
        INISetValue(mIniDateiNameTelefon, "Splitting", "ConversationDurationTransfer", If(Dauer, "1", "0"))
        ' Felder alternates key and value, so it must hold an even count; with an odd count,
        ' Felder(i + 1) runs past the end. CStr turns integers into text, so 12 becomes "12".
        For i As Integer = 0 To Felder.Length - 1 Step 2
            INISetValue(mIniDateiNameTelefon, "Splitting", CStr(Felder(i)), CStr(Felder(i + 1)))
        Next
    End Sub

    ''' <summary>Extension 1-3, number 5-16, units 18-21, date 23-32, start 34-41, duration 43-50.</summary>
    Private Sub TelefonStandard()
        ' Trace of "201 089123456789 0004 17.05.2024 10:15:00 00:03:40": columns 1-3 give 201,
        ' 5-16 the 12-digit number, 18-21 "0004" and 23-32 the date. Columns 34, 37 and 40 hold
        ' the start. Because Dauer is True, the end fields at 43, 46 and 49 read 00:03:40 as a
        ' length, not a clock time.
        TelefonEinrichten(True, "BranchNoFrom", 1, "BranchNoLen", 3, "PhoneNumberFrom", 5, "PhoneNumberLen", 12,
                          "UnitiesFrom", 18, "UnitiesLen", 4, "DateFrom", 23, "DateLen", 10,
                          "StartTimeHourFrom", 34, "StartTimeHourLen", 2, "StartTimeMinuteFrom", 37, "StartTimeMinuteLen", 2,
                          "StartTimeSecondFrom", 40, "StartTimeSecondLen", 2, "EndTimeHourFrom", 43, "EndTimeHourLen", 2,
                          "EndTimeMinuteFrom", 46, "EndTimeMinuteLen", 2, "EndTimeSecondFrom", 49, "EndTimeSecondLen", 2)
    End Sub

    Private Function OffenesKonto() As Integer
        ' Rows(0) throws if guest 1 has no unbilled account, so every test that calls this also
        ' checks that an open account exists.
        Return CInt(Lies("SELECT KontoID FROM Konten WHERE GastID=1 AND Berechnet=False").Rows(0)(0))
    End Function

    <Fact>
    Public Sub SalesFileWithTwoLinesForARoomPostsTwoChargesOnTheGuestsAccount()
        KasseEinrichten()
        ' Each line carries only a first amount, so both are expected as Item1 (BAR, Getränke);
        ' the zero second amount is expected to give no REST row.
        Dim Datei As String = SchreibeDatei("OSUMSATZ.DAT", Umsatzzeile("101", GastID, "12.50"), Umsatzzeile("101", GastID, "8.90"))

        ' A return of 0 means every line was posted. Other tests here expect 1 for a line without
        ' a date and 4 for a guest without an account.
        Assert.Equal(0, New clsResigoPOSUniversal().ReadFile(Datei))

        ' ORDER BY BuchID keeps the rows in the file's line order, which the per-row price checks
        ' below depend on.
        Dim t As DataTable = Lies("SELECT KontenID, BuchGastID, Rooms_ID, Artikel_ID, Bezeichnung, Anzahl, EPreis, Users_ID, GPreis FROM Buchungen ORDER BY BuchID")
        Assert.Equal(2, t.Rows.Count)
        For Each r As DataRow In t.Rows
            Assert.Equal(OffenesKonto(), CInt(r("KontenID")))
            Assert.Equal(GastID, CInt(r("BuchGastID")))
            Assert.Equal("01101", r("Rooms_ID"))
            Assert.Equal("01BAR", r("Artikel_ID"))
            Assert.Equal("Getränke", r("Bezeichnung"))
            Assert.Equal("Bar", r("Users_ID"))
        Next
        Assert.Equal(12.5D, t.Rows(0)("EPreis"))
        Assert.Equal(8.9D, t.Rows(1)("EPreis"))
        Assert.Equal(8.9D, t.Rows(1)("GPreis"))
        ' The account and the guest balance are both expected to hold the sum 12.50 + 8.90 =
        ' 21.40.
        Assert.Equal(21.4D, Lies("SELECT Saldo FROM Konten").Rows(0)(0))
        Assert.Equal(21.4D, Lies("SELECT Saldo FROM Guests WHERE GastID=1").Rows(0)(0))
        ' The file is taken away, so the next poll does not post it again.
        Assert.False(File.Exists(Datei))
    End Sub

    <Fact>
    Public Sub AnAccountLoadedAndSavedAgainKeepsItsStoredBillNumber()
        KasseEinrichten()
        Assert.Equal(0, New clsResigoPOSUniversal().ReadFile(SchreibeDatei("OSUMSATZ.DAT", Umsatzzeile("101", GastID, "12.50"))))
        ' Writes a bill number with the two-character "01" prefix straight into the table, without
        ' going through ClsKonto.
        Schreibe("UPDATE Konten SET BillNr=?, BillDate=? WHERE KontoID=?", "01004711", Arbeitsdatum, OffenesKonto())

        Dim Konto As New ClsKonto(OffenesKonto())
        ' After loading, the number appears without its first two characters: "01004711" becomes
        ' "004711".
        Assert.Equal("004711", Konto.BillNr)
        Konto.SaveKonto()

        ' After SaveKonto, the stored value still carries the prefix once, so a load and save
        ' neither drops nor doubles it.
        Assert.Equal("01004711", Lies("SELECT BillNr FROM Konten").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub AnAccountWithABookingOlderThanThirtySecondsReportsIt()
        KasseEinrichten()
        Assert.Equal(0, New clsResigoPOSUniversal().ReadFile(SchreibeDatei("OSUMSATZ.DAT", Umsatzzeile("101", GastID, "12.50"))))
        ' Backdates every booking by five minutes, well past the thirty seconds named in the test.
        Schreibe("UPDATE Buchungen SET Buchdatum=?", Now.AddMinutes(-5))

        Assert.True(New ClsKonto(OffenesKonto()).CheckTSE_ArticleSend())
    End Sub

    <Fact>
    Public Sub ALineWithoutADateStopsTheSalesFileWhichIsKeptAsAnErrorFile()
        KasseEinrichten()
        ' Blanks only the eight date characters, so the line stays 67 long and every other field
        ' keeps its position.
        Dim Ohne As String = Umsatzzeile("101", GastID, "8.90").Replace(Arbeitsdatum.ToString("yyyyMMdd"), Space(8))
        Dim Datei As String = SchreibeDatei("OSUMSATZ.DAT", Umsatzzeile("101", GastID, "12.50"), Ohne)

        ' A return of 1 signals the date error, yet the line before it is still posted, as the
        ' next assertion shows.
        Assert.Equal(1, New clsResigoPOSUniversal().ReadFile(Datei))

        Assert.Equal(12.5D, Lies("SELECT EPreis FROM Buchungen").Rows(0)(0))
        ' No working copy named Datei & "temp" may remain; instead, exactly one OSERROR*.ERR file
        ' is expected in AppPfad.
        Assert.False(File.Exists(Datei & "temp"))
        Assert.Single(Directory.GetFiles(AppPfad, "OSERROR*.ERR"))
    End Sub

    <Fact>
    Public Sub InAustriaTheWindowsTimerPostsTheSalesFile()
        ' Set before the form is shown, so the timer's signature-unit check finds the Austrian
        ' unit.
        Schreibe("UPDATE Companys SET SignaturUnit=?", ClsFuncLib.eSignaturUnit.SignaturAT)
        KasseEinrichten()
        INISetValue(mIniDateinameKasse, "INParms", "DataPath", AppPfad)
        INISetValue(mIniDateinameKasse, "INParms", "DataName", "OSUMSATZ.DAT")
        ' A one-second interval lets the poll happen well within the ten-second wait below.
        INISetValue(mIniDateinameKasse, "INParms", "IntervalSec", "1")
        Dim Datei As String = SchreibeDatei("OSUMSATZ.DAT", Umsatzzeile("101", GastID, "12.50"))
        ' FrmDialog as Main runs it: its timer checks the signature unit, then reads the file.
        Using f As New FrmDialog
            f.Show()
            Dim Ende As Date = Now.AddSeconds(10)
            ' A Windows Forms timer fires only while messages are pumped, hence DoEvents. The loop
            ' ends when the file is gone or after 10 seconds, and Sleep keeps it from spinning at
            ' full speed.
            Do While File.Exists(Datei) AndAlso Now < Ende
                Windows.Forms.Application.DoEvents()
                Threading.Thread.Sleep(50)
            Loop
        End Using
        ' If the timer never read the file in time, the loop ends with the file still present and
        ' this fails.
        Assert.False(File.Exists(Datei))
        Assert.Equal(12.5D, Lies("SELECT EPreis FROM Buchungen").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub CallRecordPostsATelephoneChargeOnTheGuestInTheRoom()
        TelefonStandard()
        Dim Datei As String = SchreibeDatei("TELEFON.DAT", "201 089123456789 0004 17.05.2024 10:15:00 00:03:40")

        Assert.Equal(0, New ClsResigoTelefon().ReadFileTelefon(Datei))

        Dim t As DataTable = Lies("SELECT KontenID, BuchGastID, Rooms_ID, Artikel_ID, Bezeichnung, Anzahl, EPreis, Hauptgruppen_ID, GPreis FROM Buchungen")
        Assert.Equal(1, t.Rows.Count)
        Assert.Equal(OffenesKonto(), CInt(t.Rows(0)("KontenID")))
        Assert.Equal("01101", t.Rows(0)("Rooms_ID"))
        Assert.Equal("01TEL", t.Rows(0)("Artikel_ID"))
        Assert.Equal("Telefon", t.Rows(0)("Bezeichnung"))
        ' Anzahl holds the unit count 4 as a Single.
        Assert.Equal(4.0F, t.Rows(0)("Anzahl"))
        ' No amount in the line: the units are charged at the article's price.
        Assert.Equal(0.25D, t.Rows(0)("EPreis"))
        ' 4 units × 0.25 = 1.00, which also becomes the guest's balance.
        Assert.Equal(1D, t.Rows(0)("GPreis"))
        Assert.Equal("01TEL", t.Rows(0)("Hauptgruppen_ID"))
        Assert.Equal(1D, Lies("SELECT Saldo FROM Guests WHERE GastID=1").Rows(0)(0))
        ' After reading, exactly one file is expected in the TELARC folder under AppPfad.
        Assert.Single(Directory.GetFiles(AppPfad & "TELARC"))
    End Sub

    <Fact>
    Public Sub CallRecordWithoutADateIsStillPostedUnderADayOnlyFormat()
        TelefonStandard()
        ' This format has no four-digit year; the test expects the call to be posted anyway.
        INISetValue(mIniDateiNameTelefon, "Splitting", "DateFormat", "DD.Mon.YY")
        ' The logger wrote extension, number and units only; the date field lies past the line end.
        Dim Datei As String = SchreibeDatei("TELEFON.DAT", "201 089123456789 0004")

        Assert.Equal(0, New ClsResigoTelefon().ReadFileTelefon(Datei))

        Dim t As DataTable = Lies("SELECT GPreis FROM Buchungen")
        Assert.Equal(1, t.Rows.Count)
        ' The same 4 × 0.25 = 1.00 is expected as with a full date.
        Assert.Equal(1D, t.Rows(0)("GPreis"))
    End Sub

    <Fact>
    Public Sub LinesForAnUnknownGuestOrAnEmptyRoomAreRefused()
        KasseEinrichten()
        Dim Datei As String = SchreibeDatei("OSUMSATZ.DAT", Umsatzzeile("109", 99, "5.00"), Umsatzzeile("101", GastID, "3.20"))
        ' No account for guest 99: that line is left out, the file goes on.
        Assert.Equal(4, New clsResigoPOSUniversal().ReadFile(Datei))
        ' Only the 3.20 line is posted, so refusing one line does not stop the lines after it.
        Dim t As DataTable = Lies("SELECT BuchGastID, EPreis FROM Buchungen")
        Assert.Equal(1, t.Rows.Count)
        Assert.Equal(3.2D, t.Rows(0)("EPreis"))

        TelefonStandard()
        Datei = SchreibeDatei("TELEFON.DAT", "299 089123456789 0004 17.05.2024 10:15:00 00:03:40",
                                             "202 089123456789 0002 17.05.2024 11:00:00 00:01:00")
        Dim Telefon As New ClsResigoTelefon
        ' Extension 299 belongs to no room, nobody is checked in to room 102: nothing is posted,
        ' and room 102 is listed for message 141.
        Assert.Equal(5, Telefon.ReadFileTelefon(Datei))
        ' NichtBelegteZimmer holds the room number as text.
        Assert.Equal("102", Telefon.NichtBelegteZimmer)
        ' The single row is the 3.20 till posting from above; neither call line added one.
        Assert.Equal(1, Lies("SELECT COUNT(*) FROM Buchungen").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub FieldPositionSettingsReadTheCallFilesColumns()
        ' Another logger: date, start, end, number, units, amount and extension, end time instead of duration.
        TelefonEinrichten(False, "DateFrom", 1, "DateLen", 10, "StartTimeHourFrom", 12, "StartTimeHourLen", 2,
                          "StartTimeMinuteFrom", 15, "StartTimeMinuteLen", 2, "StartTimeSecondFrom", 18, "StartTimeSecondLen", 2,
                          "EndTimeHourFrom", 21, "EndTimeHourLen", 2, "EndTimeMinuteFrom", 24, "EndTimeMinuteLen", 2,
                          "EndTimeSecondFrom", 27, "EndTimeSecondLen", 2, "PhoneNumberFrom", 30, "PhoneNumberLen", 10,
                          "UnitiesFrom", 41, "UnitiesLen", 5, "TotalpriceFrom", 47, "TotalpriceLen", 4, "BranchNoFrom", 52, "BranchNoLen", 3)
        ' Trace: columns 1-10 give the date, 12/15/18 the start 10:58:30, 21/24/27 the end
        ' 11:02:10, 30-39 the number, 41-45 "00012", 47-50 "3,60" with a comma as decimal sign,
        ' and 52-54 extension 201.
        Dim Datei As String = SchreibeDatei("TELEFON.DAT", "17.05.2024 10:58:30 11:02:10 0899876543 00012 3,60 201")

        Assert.Equal(0, New ClsResigoTelefon().ReadFileTelefon(Datei))

        Dim t As DataTable = Lies("SELECT GastID, Room, Nebenstelle, Einheiten, Betrag, Dauer, Amtsnummer, Datum, BeginZeit, DauerZeit FROM Telefonate")
        Assert.Equal(1, t.Rows.Count)
        Dim r As DataRow = t.Rows(0)
        Assert.Equal(GastID, CInt(r("GastID")))
        Assert.Equal("101", r("Room"))
        Assert.Equal(201, CInt(r("Nebenstelle")))
        Assert.Equal(12, CInt(r("Einheiten")))
        Assert.Equal(3.6D, r("Betrag"))
        ' With Dauer False the end is a clock time, so 11:02:10 − 10:58:30 = 3 min 40 s = 220
        ' seconds, also stored as "00:03:40" in DauerZeit.
        Assert.Equal(220, CInt(r("Dauer")))
        Assert.Equal("0899876543", r("Amtsnummer"))
        ' Datum is expected to be Arbeitsdatum, not the 17.05.2024 written in the line.
        Assert.Equal(Arbeitsdatum, r("Datum"))
        Assert.Equal("10:58:30", r("BeginZeit"))
        Assert.Equal("00:03:40", r("DauerZeit"))
        Dim b As DataRow = Lies("SELECT Anzahl, EPreis FROM Buchungen").Rows(0)
        Assert.Equal(12.0F, b("Anzahl"))
        ' When the line carries an amount, the unit price is amount ÷ units: 3.60 / 12 = 0.30.
        Assert.Equal(0.3D, b("EPreis"))
    End Sub

End Class
