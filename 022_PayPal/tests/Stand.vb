Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Web.Script.Serialization
Imports Xunit

''' <summary>
''' What the tests stand on: PayPal.exe running under Mono in a folder of its own, as installed,
''' beside ResiGo.mdb and ResiGoSystem.mdb made by the Jet stand-in from the main program's schema
''' scripts, and the payment-service stand-in (stubs/PaymentService) on a free port, which
''' PaypalConfig.Server points the program at. The service knows the sandbox app APP-1, the account
''' connected earlier (refresh token R-1), the location L-1 with the open tab T-1 of Max Gast and
''' the payment TX-1; its access tokens last one second, so PayPal refreshes its token on almost
''' every tick. The hotel has account 7 with two bookings and a cancelled one; PayPalCustomer
''' still holds tab T-0, which the service no longer lists.
''' The location also has the open tab T-2 of Eva Gast, whose photo the service no longer has.
''' </summary>
Public Class Stand
    Implements IDisposable

    Friend ReadOnly Programm As String = Path.Combine(Path.GetTempPath(), "PayPal." & Guid.NewGuid.ToString("N"))
    Friend ReadOnly Zustand As String = Path.Combine(Programm, "service.json")
    Friend ReadOnly Protokoll As String = Path.Combine(Programm, "service.log")
    Friend Const Foto As String = "iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAYAAAAfFcSJAAAADUlEQVR42mNk+M9QDwADhgGAWjR9awAAAABJRU5ErkJggg=="
    Private ReadOnly mDienst As Process
    Private ReadOnly mPayPal As Process

    Public Sub New()
        Dim Ausgabe As String = AppDomain.CurrentDomain.BaseDirectory
        Dim repo As New DirectoryInfo(Ausgabe)
        Do Until File.Exists(Path.Combine(repo.FullName, "ResiGo.sln"))
            repo = repo.Parent
        Loop
        Directory.CreateDirectory(Programm)
        For Each f As String In Directory.GetFiles(Ausgabe)
            If {".dll", ".exe", ".config", ".so", ".sql"}.Contains(Path.GetExtension(f)) Then File.Copy(f, Path.Combine(Programm, Path.GetFileName(f)))
        Next

        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim Port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim Server As String = "http://127.0.0.1:" & Port
        Dim Tab As New Dictionary(Of String, Object) From {{"id", "T-1"}, {"status", "open"}, {"customerId", "C-1"}, {"customerName", "Max Gast"},
            {"photoUrl", Server & "/photos/max.png"}, {"createDate", "2024-05-17T10:00:00"}, {"updateDate", "2024-05-17T10:05:00"}}
        Dim OhneFoto As New Dictionary(Of String, Object) From {{"id", "T-2"}, {"status", "open"}, {"customerName", "Eva Gast"}, {"photoUrl", Server & "/photos/eva.png"}}
        Dim Ort As New Dictionary(Of String, Object) From {{"id", "L-1"}, {"name", "Hotel am See"}, {"mobility", "fixed"}, {"availability", "closed"},
            {"address", New Dictionary(Of String, Object) From {{"line1", "Seestraße 1"}, {"city", "Seedorf"}, {"postalCode", "6900"}, {"country", "AT"}}},
            {"latitude", 47.5037215D}, {"longitude", 9.75D}, {"phoneNumber", "05574 1234"}}
        File.WriteAllText(Zustand, New JavaScriptSerializer().Serialize(New Dictionary(Of String, Object) From {
            {"clients", New Dictionary(Of String, Object) From {{"APP-1", "SECRET-1"}}},
            {"refresh_tokens", {"R-1"}},
            {"locations", {Ort}},
            {"tabs", New Dictionary(Of String, Object) From {{"L-1", {Tab, OhneFoto}}}},
            {"photos", New Dictionary(Of String, Object) From {{"max.png", Foto}}},
            {"expires_in", 1},
            {"sales", New Dictionary(Of String, Object) From {{"TX-1", New Dictionary(Of String, Object) From {{"state", "completed"}, {"amount", New Dictionary(Of String, Object) From {{"total", "95.00"}, {"currency", "EUR"}}}}}}}}))
        mDienst = Process.Start(New ProcessStartInfo("/usr/bin/python3", String.Format("""{0}"" --state ""{1}"" --port {2} --log ""{3}""", Path.Combine(repo.FullName, "stubs", "PaymentService", "paymentservice.py"), Zustand, Port, Protokoll)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        mDienst.BeginOutputReadLine()
        Dim bis As Date = Now.AddSeconds(10)
        Do
            Try
                Using c As New TcpClient("127.0.0.1", Port)
                End Using
                Exit Do
            Catch ex As SocketException When Now < bis
                Threading.Thread.Sleep(100)
            End Try
        Loop

        Schreibe("INSERT INTO PaypalConfig (TestAppID, TestRedirectUrl, TestAppClientID, TestAppClientSecret, RequestToken, Live, LocationID, MerchantMail, Server) VALUES (?,?,?,?,?,?,?,?,?);",
                 "APP-1", "http://hotel.example/paypal", "APP-1", "SECRET-1", "R-1", False, "L-1", "kasse@hotel.example", Server)
        Schreibe("INSERT INTO PayPalCustomer (ID, Status, CustomerName) VALUES (?,?,?);", "T-0", "open", "Erika Vorgestern")
        Schreibe("INSERT INTO Companys (Companys_ID, CID, Name1, StrasseNr, Ort, PLZ, NationKurz, Telefon) VALUES (?,?,?,?,?,?,?,?);", "01", "01", "Hotel am See", "Seeweg 1", "Seedorf", "6900", "AT", "05574 1234")
        Schreibe("INSERT INTO Buchungen (KontenID, Bezeichnung, Anzahl, EPreis, Storno) VALUES (?,?,?,?,?);", 7, "Zimmer", 2.0F, 80D, False)
        Schreibe("INSERT INTO Buchungen (KontenID, Bezeichnung, Anzahl, EPreis, Storno) VALUES (?,?,?,?,?);", 7, "Fruehstueck", 2.0F, 12.5D, False)
        Schreibe("INSERT INTO Buchungen (KontenID, Bezeichnung, Anzahl, EPreis, Storno) VALUES (?,?,?,?,?);", 7, "Minibar", 1.0F, 4D, True)

        Dim psi As New ProcessStartInfo("mono", "PayPal.exe") With {.UseShellExecute = False, .WorkingDirectory = Programm}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        mPayPal = Process.Start(psi)
    End Sub

    ''' <summary>A connection to the hotel database in the program's folder, as PayPal opens it.</summary>
    Friend Function Datenbank() As clsConnectionOleDB
        Dim c As New clsConnectionOleDB("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(Programm, "ResiGo.mdb"))
        c.OpenConnection()
        Return c
    End Function

    Friend Sub Schreibe(ByVal Sql As String, ByVal ParamArray Werte As Object())
        Dim c As clsConnectionOleDB = Datenbank()
        c.ExecuteNQ(Sql, Werte)
        c.CloseConnection()
    End Sub

    Friend Function Lies(ByVal Sql As String, ByVal ParamArray Werte As Object()) As String
        Dim c As clsConnectionOleDB = Datenbank()
        Dim Wert As String = c.ExecuteSCString(Sql, Werte)
        c.CloseConnection()
        Return Wert
    End Function

    ''' <summary>Erledigt, Error and Response of a job, as "True", "False" and the text.</summary>
    Friend Function Job(ByVal ID As Integer) As String()
        Dim c As clsConnectionOleDB = Datenbank()
        Dim r As OleDb.OleDbDataReader = c.ReaderRead("SELECT Erledigt, Error, Response FROM PayPalList WHERE ID=?;", ID)
        r.Read()
        Dim Werte() As String = {c.GetBool(0, r).ToString, c.GetBool(1, r).ToString, c.GetString(2, r)}
        c.ReaderClos(r)
        c.CloseConnection()
        Return Werte
    End Function

    ''' <summary>Queues a job in PayPalList as the main program does and returns its ID.</summary>
    Friend Function Auftrag(ByVal Typ As Integer, ByVal KontoNr As Integer, ByVal TabID As String, Optional ByVal OK As Boolean = True) As Integer
        Dim c As clsConnectionOleDB = Datenbank()
        Dim ID As Integer = c.ExecuteQKey("INSERT INTO PayPalList (KontoNr, TabID, Typ, Erledigt, Error, OK) VALUES (?,?,?,?,?,?);", KontoNr, TabID, Typ, False, False, OK)
        c.CloseConnection()
        Return ID
    End Function

    ''' <summary>Waits until PayPal has marked the job done or failed.</summary>
    Friend Sub WarteAufAuftrag(ByVal ID As Integer)
        WarteBis(Function() Job(ID).Contains("True"), "job " & ID)
    End Sub

    ''' <summary>Waits up to a minute for PayPal to end; True when it has.</summary>
    Friend Function WarteAufEnde() As Boolean
        Return mPayPal.WaitForExit(60000)
    End Function

    Friend Sub WarteBis(ByVal Bedingung As Func(Of Boolean), ByVal Was As String)
        Dim bis As Date = Now.AddSeconds(60)
        Do Until Bedingung() OrElse Now > bis OrElse mPayPal.HasExited
            Threading.Thread.Sleep(250)
        Loop
        Assert.False(mPayPal.HasExited, "PayPal has ended")
        Assert.True(Bedingung(), "waited in vain for " & Was)
    End Sub

    ''' <summary>The requests the stand-in received, oldest first.</summary>
    Friend Function Anfragen() As List(Of Dictionary(Of String, Object))
        Dim s As New JavaScriptSerializer
        If Not File.Exists(Protokoll) Then Return New List(Of Dictionary(Of String, Object))
        Return File.ReadAllLines(Protokoll).Select(Function(z) s.Deserialize(Of Dictionary(Of String, Object))(z)).ToList
    End Function

    ''' <summary>The stand-in's state as it stands now.</summary>
    Friend Function Dienst() As Dictionary(Of String, Object)
        Return New JavaScriptSerializer().Deserialize(Of Dictionary(Of String, Object))(File.ReadAllText(Zustand))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In {mPayPal, mDienst}
            If Not p.HasExited Then p.Kill()
            p.WaitForExit()
        Next
        Directory.Delete(Programm, True)
    End Sub
End Class
