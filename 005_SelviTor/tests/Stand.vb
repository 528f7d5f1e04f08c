Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

''' <summary>
''' What the tests stand on: SelviTor.exe running under Mono in a folder of its own, as installed,
''' beside ResiGo.mdb and ResiGoSystem.mdb made by the Jet stand-in from the main program's schema
''' scripts, with one company (CID 01, sales force HOTEL1), one double room 101 in category DZ whose
''' service is the article LOGIS at 80.00 a night, and VDaten pointing its web FTP at the local FTP
''' server (stubs/FtpServer) on a free port. The web front end's side is played by dropping
''' Auftrag.txt and Auftrag.OK into SYRERIO/HOTEL1/ and waiting for the answer pair.
''' </summary>
Public Class Stand
    Implements IDisposable

    Friend Const SalesForce As String = "HOTEL1"
    Friend ReadOnly Arbeitsdatum As New Date(2024, 5, 17)
    Friend ReadOnly Programm As String = Path.Combine(Path.GetTempPath(), "SelviTor." & Guid.NewGuid.ToString("N"))
    Friend ReadOnly FtpWurzel As String = Path.Combine(Programm, "ftp")
    Friend ReadOnly Ordner As String = Path.Combine(FtpWurzel, "SYRERIO", SalesForce)
    Private ReadOnly mFtp As Process
    Private ReadOnly mSelviTor As Process

    Public Sub New()
        Dim repo As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until File.Exists(Path.Combine(repo.FullName, "ResiGo.sln"))
            repo = repo.Parent
        Loop
        Directory.CreateDirectory(Path.Combine(FtpWurzel, "SYRERIO"))
        For Each f As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            If f.EndsWith(".dll") OrElse f.EndsWith(".exe") OrElse f.EndsWith(".config") OrElse f.EndsWith(".so") Then
                File.Copy(f, Path.Combine(Programm, Path.GetFileName(f)))
            End If
        Next
        For Each Skript As String In {"ResiGo.sql", "ResiGoSystem.sql"}
            File.Copy(Path.Combine(repo.FullName, "019_ResiGo", "src", Skript), Path.Combine(Programm, Skript))
        Next

        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        mFtp = Process.Start(New ProcessStartInfo("/usr/bin/python3", String.Format("""{0}"" ""{1}"" --port {2}", Path.Combine(repo.FullName, "stubs", "FtpServer", "ftpserver.py"), FtpWurzel, port)) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        mFtp.BeginOutputReadLine()
        mFtp.BeginErrorReadLine()

        Dim v As New clsVDaten.clsVDaten
        v.FTPWeb.Hostname = "ftp://127.0.0.1:" & port & "/"
        v.FTPWeb.Username = "web"
        v.FTPWeb.Passwort = "web"
        v.Save(Path.Combine(Programm, "VDaten"))

        Schreibe("INSERT INTO Companys (Companys_ID, CID, Name1, Arbeitsdatum, ReservierungsNr, WebSalesForce, Mwst1, VatName1) VALUES (?,?,?,?,?,?,?,?);", "01", "01", "Hotel am See", Arbeitsdatum, "1000", SalesForce, 7, "ermäßigt")
        Schreibe("INSERT INTO Hauptgruppen (Hauptgruppen_ID, Bereich, Bezeichnung, CID) VALUES (?,?,?,?);", "01LOG", 0, "Logis", "01")
        Schreibe("INSERT INTO Artikel (Artikel_ID, Bezeichnung, CID, HauptGruppen_ID, MwStKey, BasisPreis) VALUES (?,?,?,?,?,?);", "01LOGIS", "Übernachtung", "01", "01LOG", 1, 80D)
        Schreibe("INSERT INTO Categorys (Categorys_ID, CID, Betten, ALeistung1, ALeistung2) VALUES (?,?,?,?,?);", "01DZ", "01", 2, "01LOGIS", "01LOGIS")
        Schreibe("INSERT INTO Rooms (Rooms_ID, CID, Roomname, Categorys_ID, Betten, RoomNr, Prioritaet) VALUES (?,?,?,?,?,?,?);", "01101", "01", "101", "01DZ", 2, 101, 1)

        Dim psi As New ProcessStartInfo("mono", "SelviTor.exe") With {.UseShellExecute = False, .WorkingDirectory = Programm}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        mSelviTor = Process.Start(psi)
    End Sub

    ''' <summary>A connection to the hotel database in the program's folder, as SelviTor opens it.</summary>
    Friend Function Datenbank() As clsConnectionOleDB
        Dim c As New clsConnectionOleDB("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(Programm, "ResiGo.mdb"))
        c.OpenConnection()
        Return c
    End Function

    Private Sub Schreibe(ByVal Sql As String, ByVal ParamArray Werte As Object())
        Dim c As clsConnectionOleDB = Datenbank()
        c.ExecuteNQ(Sql, Werte)
        c.CloseConnection()
    End Sub

    ''' <summary>
    ''' Drops an order as the web front end does (Auftrag.txt, then Auftrag.OK) with the answer name
    ''' on its second line, waits for the answer's .OK and returns the answer's .TXT.
    ''' </summary>
    Friend Function Auftrag(ByVal Art As String, ByVal Antwort As String, ByVal ParamArray Zeilen As String()) As String
        Directory.CreateDirectory(Ordner)
        File.WriteAllLines(Path.Combine(Ordner, "Auftrag.txt"), {Art, Antwort}.Concat(Zeilen))
        File.WriteAllText(Path.Combine(Ordner, "Auftrag.OK"), " ")
        Dim ok As String = Path.Combine(Ordner, Antwort & ".OK")
        Dim bis As Date = Now.AddSeconds(60)
        Do Until File.Exists(ok) OrElse Now > bis OrElse mSelviTor.HasExited
            Threading.Thread.Sleep(200)
        Loop
        Assert.False(mSelviTor.HasExited, "SelviTor has ended")
        Assert.True(File.Exists(ok), "no answer to " & Art)
        Threading.Thread.Sleep(300)
        Return File.ReadAllText(Path.Combine(Ordner, Antwort & ".TXT"))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In {mSelviTor, mFtp}
            If Not p.HasExited Then p.Kill()
            p.WaitForExit()
        Next
        Directory.Delete(Programm, True)
    End Sub
End Class
