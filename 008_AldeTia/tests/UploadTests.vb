Imports System.IO
Imports Xunit
Imports AldeTia

''' <summary>
''' The Webres upload as FrmWebRes runs it: clsWebRessourcen collects free rooms and day prices per
''' category and day (GO) and sends the changed days as fixed-width records by FTP, with the
''' progress window (SaveWebres), here to the FTP stand-in. Data: Daten.sql (two rooms, one
''' reservation, a price list on the third day).
''' </summary>
Public Class UploadTests
    Implements IDisposable

    Private Const Port As Integer = 2131
    Private ReadOnly Ordner As String = NeuerOrdner("AldeTia.Tests")
    Private ReadOnly FtpWurzel As String = NeuerOrdner("AldeTia.Tests.Ftp")
    Private ReadOnly FtpLog As String = Ordner & "ftp.log"
    Private ReadOnly Ftp As Process

    Public Sub New()
        Ftp = StarteFtp(FtpWurzel, Port, FtpLog)
        LegeSchemaAn(Ordner)
        Dim Sys As New ClsConection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Ordner & "ResiGoSystem.mdb;Jet OLEDB:Database Password=<password>")
        Sys.OpenConection()
        Dim DB As New ClsConection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Ordner & "ResiGo.mdb;Jet OLEDB:Database Password=<password>")
        DB.OpenConection()
        For Each Anweisung As String In Anweisungen(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Daten.sql"))
            DB.ExecuteNQ(Anweisung)
        Next
        ConSys = Sys
        ConDB = DB
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ConSys.CloseConection()
        ConDB.CloseConection()
        Beende(Ftp)
        Directory.Delete(Ordner, True)
        Directory.Delete(FtpWurzel, True)
    End Sub

    ''' <summary>One upload of the 14th to the 16th, as FrmWebRes runs it.</summary>
    Private Sub LadeHoch()
        AppPfad = Ordner
        Cnf = New ClsConfiguration("01")
        Dim cWR As New clsWebRessourcen(#12/14/2026#, #12/16/2026#)
        cWR.HotelID = CStr(Cnf.WebresID)
        cWR.MitPreise = Cnf.WebresMitPreise
        cWR.MeldeTexte(New String(10) {})
        cWR.GO()
        cWR.SaveWebres()
    End Sub

    <Fact>
    Public Sub SendsFreeRoomsAndDayPricesOfTwoRoomsOverThreeDays()
        LadeHoch()

        ' Day, hotel, breakfast extra (1) at 12.50, category, free rooms, prices for 1-4 persons
        ' in cents (the fixed 150.00 for three), beds, currency, each field at its width.
        Assert.Equal(
            "14122026" & "4711" & "1" & "01250" & " DZ" & "0002" & "008000" & "008000" & "015000" & "008000" & "02" & "EUR " & vbCrLf &
            "15122026" & "4711" & "1" & "01250" & " DZ" & "0001" & "008000" & "008000" & "015000" & "008000" & "02" & "EUR " & vbCrLf &
            "16122026" & "4711" & "1" & "01250" & " DZ" & "0001" & "009500" & "009500" & "015000" & "009500" & "02" & "EUR " & vbCrLf,
            File.ReadAllText(FtpWurzel & "<ACCOUNT_ID>_4711.txt"))
        Assert.True(File.Exists(FtpWurzel & "<ACCOUNT_ID>_4711.ok"))
        Assert.True(File.Exists(Ordner & "WebTrans.dat"))
    End Sub

    <Fact>
    Public Sub ARoomWithTwoGuestRowsCountsOnce()
        For Each Gast As Integer In {2, 3}
            ConDB.ExecuteNQ("INSERT INTO Base (CID, Datum, Rooms_ID, GastID, AnzPers, Wartezimmer) VALUES ('01', #12/15/2026#, '01102', " & Gast & ", 1, False)")
        Next
        LadeHoch()

        ' Room 101 (the reservation) and room 102 (two guests) are taken on the 15th: none free.
        Assert.Contains("15122026" & "4711" & "1" & "01250" & " DZ" & "0000", File.ReadAllText(FtpWurzel & "<ACCOUNT_ID>_4711.txt"))
    End Sub

    <Fact>
    Public Sub FailedUploadKeepsTheDaysForTheNextRun()
        Beende(Ftp)
        LadeHoch()

        ' The FTP server is gone: no state is saved, so the next run sends the same days again.
        Assert.False(File.Exists(Ordner & "WebTrans.dat"))
    End Sub

    ''' <summary>A client with a folder lists that folder on the FTP stand-in, not its root.</summary>
    <Fact>
    Public Sub FileListOfAClientWithAFolderListsThatFolder()
        Directory.CreateDirectory(FtpWurzel & "Web")
        File.WriteAllText(Path.Combine(FtpWurzel & "Web", "a.txt"), "")

        Assert.Equal("a.txt", New clsFTPClient("127.0.0.1:" & Port, "Web", "test", "test").Filelist()(0))
    End Sub

    <Fact>
    Public Sub RunWithoutLicenceDoesNothing()
        ' A program folder as installed, with the databases and the FTP stand-in set, in which a run
        ' with LIZENZ uploads at once (no SERVICE: silent).
        ConSys.CloseConection()
        ConDB.CloseConection()
        For Each Datei As String In Directory.GetFiles(Path.Combine(Repo, "bin"))
            If Not File.Exists(Ordner & Path.GetFileName(Datei)) AndAlso Not Path.GetFileName(Datei).StartsWith("AldeTia.exe") Then
                Process.Start("ln", String.Format("-s ""{0}"" ""{1}""", Datei, Ordner)).WaitForExit()
            End If
        Next
        File.Copy(Path.Combine(Repo, "bin", "AldeTia.exe"), Ordner & "AldeTia.exe")
        File.WriteAllText(Ordner & "AldeTia.exe.config", File.ReadAllText(Path.Combine(Repo, "bin", "AldeTia.exe.config")).Replace("ftp.webres.net", "127.0.0.1:" & Port))

        Dim Lauf As Process = Process.Start(New ProcessStartInfo("mono", """" & Ordner & "AldeTia.exe"" CID=01") With {.UseShellExecute = False})
        Assert.True(Lauf.WaitForExit(60000))
        Assert.Equal(0, Lauf.ExitCode)
        Assert.Empty(Directory.GetFiles(FtpWurzel))
        Assert.False(File.Exists(Ordner & "WebTrans.dat"))
    End Sub

End Class
