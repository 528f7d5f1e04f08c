Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Web.Script.Serialization

''' <summary>
''' What the tests stand on: a data folder of its own (NetDrive.Dat beside the test host points
''' PririBex there), with ResiGo.mdb, ResiGoSystem.mdb and Nordanex.mdb made by the Jet stand-in
''' from the schema scripts; one company (CID 01, working date 1 June 2024, last reservation number
''' 1000) with the double-room category DZ (rooms 101 and 102, Nordanex room 101) and the
''' single-room category EZ (room 201, Nordanex room 102), each with its logis article; NordanexConfig.ini
''' for hotel 4711 with fetching and booking on; the OTA stand-in (stubs/NordanexService) on a free
''' port, given the reservations of Reservierungen.json. The program's state is set up as
''' StartModulNordanex.Initialisierung sets it behind its command-line and instance checks.
''' </summary>
Public Class Stand
    Implements IDisposable

    Friend ReadOnly Arbeitsdatum As New Date(2024, 6, 1)
    Friend ReadOnly Ordner As String = Path.Combine(Path.GetTempPath(), "PririBex." & Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar
    Friend ReadOnly Log As String = Ordner & "Nordanex.log"
    Private ReadOnly NetDrive As String = Path.Combine(Windows.Forms.Application.StartupPath, "NetDrive.Dat")
    Private ReadOnly mServer As Process

    Public Sub New()
        Dim repo As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until File.Exists(Path.Combine(repo.FullName, "ResiGo.sln"))
            repo = repo.Parent
        Loop
        Directory.CreateDirectory(Ordner & "Sound")
        For Each Skript As String In {"ResiGo.sql", "ResiGoSystem.sql"}
            File.Copy(Path.Combine(repo.FullName, "019_ResiGo", "src", Skript), Ordner & Skript)
        Next
        File.Copy(Path.Combine(repo.FullName, "013_PririBex", "src", "Nordanex.sql"), Ordner & "Nordanex.sql")
        File.WriteAllText(NetDrive, Ordner & vbCrLf)

        Schreibe("INSERT INTO Companys (Companys_ID, CID, Name1, Arbeitsdatum, ReservierungsNr, Mwst1, VatName1) VALUES (?,?,?,?,?,?,?);", "01", "01", "Hotel am See", Arbeitsdatum, "1000", 7, "ermäßigt")
        Schreibe("INSERT INTO Hauptgruppen (Hauptgruppen_ID, Bereich, Bezeichnung, CID) VALUES (?,?,?,?);", "01LOG", 0, "Logis", "01")
        For Each k As Object() In {New Object() {"DZ", "Doppelzimmer", 2, 101, 90D}, New Object() {"EZ", "Einzelzimmer", 1, 102, 60D}}
            Schreibe("INSERT INTO Artikel (Artikel_ID, Bezeichnung, CID, HauptGruppen_ID, MwStKey, BasisPreis, InternetID) VALUES (?,?,?,?,?,?,?);", "01" & k(0), k(1), "01", "01LOG", 1, k(4), k(3))
            Schreibe("INSERT INTO Categorys (Categorys_ID, CID, Betten, Sondernutzen, WebresKennung, WebresProzent, WebresAnzahl) VALUES (?,?,?,?,?,?,?);", "01" & k(0), "01", k(2), False, k(3).ToString, False, 5)
        Next
        For Each r As Object() In {New Object() {"101", "DZ", 2}, New Object() {"102", "DZ", 2}, New Object() {"201", "EZ", 1}}
            Schreibe("INSERT INTO Rooms (Rooms_ID, CID, Roomname, Categorys_ID, Betten, RoomNr, Prioritaet, WarteZimmer) VALUES (?,?,?,?,?,?,?,?);", "01" & r(0), "01", r(0), "01" & r(1), r(2), CInt(r(0)), 1, False)
        Next
        File.WriteAllText(Ordner & "NordanexConfig.ini", "[Config]" & vbCrLf & "HotelID=4711" & vbCrLf & "HotelURL=127.0.0.1" & vbCrLf &
                          "Monate=1" & vbCrLf & "Intervall=5" & vbCrLf & "ResTrans=1" & vbCrLf & "Autobuchen=1" & vbCrLf)
        Reservierungen()

        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        mServer = Process.Start(New ProcessStartInfo("python3", String.Format("""{0}"" --port {1} --hotel 4711 --reservations ""{2}"" --log ""{3}""",
            Path.Combine(repo.FullName, "stubs", "NordanexService", "nordanexservice.py"), port, Ordner & "Reservierungen.json", Log)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        AddHandler mServer.OutputDataReceived, Sub(s, e) Return
        mServer.BeginOutputReadLine()
        Dim bereit As Boolean = False
        For i As Integer = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", port)
                    bereit = True
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        If Not bereit Then Throw New TimeoutException("OTA stand-in on port " & port)
        PririBex.My.MySettings.Default("NordanexServiceURL") = "http://127.0.0.1:" & port & "/cultswitch/processOTA"

        StartModulNordanex.pp = New clsNordanexParameter
        StartModulNordanex.pp.CID = "01"
        StartModulNordanex.DatinameConfig = StartModulNordanex.pp.Path & "NordanexConfig.ini"
        StartModulNordanex.Mu = New clsMultiling
        StartModulNordanex.Mel = New CMessage
        StartModulNordanex.pp.Usersprache = StartModulNordanex.pp.SystemSpracheNummer
        StartModulNordanex.pp.MakeSystemSpracheDisplay()
        StartModulNordanex.pp.GetZusatzWebParameter()
        StartModulNordanex.cConfig = New clsNordanexConfig(StartModulNordanex.DatinameConfig)
    End Sub

    ''' <summary>
    ''' The reservations the stand-in hands out, each a reservation as its file takes it (see
    ''' nordanexservice.py); every call replaces the list.
    ''' </summary>
    Friend Sub Reservierungen(ByVal ParamArray Liste As Dictionary(Of String, Object)())
        File.WriteAllText(Ordner & "Reservierungen.json", New JavaScriptSerializer().Serialize(Liste))
    End Sub

    ''' <summary>A booking of the double room for two from 10 to 13 June 2024, 300.00 in all.</summary>
    Friend Function Buchung(ByVal Typ As Integer) As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {
            {"ID", 5001}, {"Type", Typ}, {"CreateDateTime", "2024-05-17T10:00:00"}, {"RoomTypeCode", 101},
            {"RoomName", "Doppelzimmer Seeblick"}, {"NumberOfUnits", 1}, {"AmountAfterTax", "300.00"}, {"CurrencyCode", "EUR"},
            {"Start", "2024-06-10"}, {"End", "2024-06-13"}, {"Count", 2}, {"GivenName", "Max"}, {"Surname", "Muster"},
            {"Email", "max@muster.example"}, {"StreetNmbr", "Hauptstraße 1"}, {"CityName", "Köln"}, {"PostalCode", "50667"},
            {"CountryCode", "DE"}, {"Comment", "Ankunft spät"}}
    End Function

    ''' <summary>The requests the stand-in recorded, each as the JSON object of its log line.</summary>
    Friend Function Anfragen(ByVal Nachricht As String) As List(Of Dictionary(Of String, Object))
        Dim j As New JavaScriptSerializer()
        If Not File.Exists(Log) Then Return New List(Of Dictionary(Of String, Object))
        Return File.ReadAllLines(Log).Select(Function(z) j.Deserialize(Of Dictionary(Of String, Object))(z)) _
            .Where(Function(a) CStr(a("message")) = Nachricht).ToList
    End Function

    ''' <summary>
    ''' The main window as its Load leaves it: the set-up stands in for Initialisierung, and the
    ''' connections are closed as Load closes them (Load's icons, menu and texts stay unset).
    ''' </summary>
    Friend Function Hauptfenster() As FrmNordanex
        Dim f As New FrmNordanex
        StartModulNordanex.pp.ConDB.CloseConnection()
        StartModulNordanex.pp.ConSys.CloseConnection()
        StartModulNordanex.pp.ConNordanexDB.CloseConnection()
        Return f
    End Function

    ''' <summary>
    ''' One run of the timer's work: the interval is taken as passed (LastAction an hour back) and
    ''' Timer1_Tick runs as the timer raises it.
    ''' </summary>
    Friend Sub Takt(ByVal f As FrmNordanex)
        StartModulNordanex.cConfig.LastAktion = Now.AddHours(-1)
        Ereignis(f, "Timer1_Tick")
    End Sub

    ''' <summary>Raises one of the window's event handlers as its control does.</summary>
    Friend Sub Ereignis(ByVal f As Windows.Forms.Form, ByVal Handler As String)
        f.GetType().GetMethod(Handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {f, EventArgs.Empty})
    End Sub

    ''' <summary>A connection to one of the databases in the data folder.</summary>
    Friend Function Datenbank(Optional ByVal Name As String = "ResiGo") As clsConnectionOleDB
        Dim c As New clsConnectionOleDB("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Ordner & Name & ".mdb")
        c.OpenConnection()
        Return c
    End Function

    Friend Sub Schreibe(ByVal Sql As String, ByVal ParamArray Werte As Object())
        Dim c As clsConnectionOleDB = Datenbank()
        c.ExecuteNQ(Sql, Werte)
        c.CloseConnection()
    End Sub

    ''' <summary>The rows of a query as text values, column by column (dates as yyyy-MM-dd).</summary>
    Friend Function Zeilen(ByVal Name As String, ByVal Sql As String, ByVal ParamArray Werte As Object()) As List(Of String())
        Dim c As clsConnectionOleDB = Datenbank(Name)
        Dim Ergebnis As New List(Of String())
        Dim r As OleDb.OleDbDataReader = c.ReaderRead(Sql, Werte)
        While r.Read
            Dim z(r.FieldCount - 1) As String
            For i As Integer = 0 To r.FieldCount - 1
                If TypeOf r.GetValue(i) Is Date Then
                    z(i) = CDate(r.GetValue(i)).ToString("yyyy-MM-dd")
                Else
                    z(i) = Convert.ToString(r.GetValue(i), Globalization.CultureInfo.InvariantCulture)
                End If
            Next
            Ergebnis.Add(z)
        End While
        c.ReaderClos(r)
        c.CloseConnection()
        Return Ergebnis
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mServer.HasExited Then mServer.Kill()
        mServer.WaitForExit()
        For Each c As clsConnectionOleDB In {StartModulNordanex.pp.ConDB, StartModulNordanex.pp.ConSys, StartModulNordanex.pp.ConNordanexDB}
            c.CloseConnection()
        Next
        File.Delete(NetDrive)
        Directory.Delete(Ordner, True)
    End Sub
End Class
