Imports System.IO

''' <summary>
''' What the tests stand on: the SOAP stand-in stubs/TorriVelService on a free port, and a data
''' folder with ResiGo.mdb (holding Daten.sql), ResiGoSystem.mdb and Lanlavik.mdb, made by the Jet
''' stand-in from the schema scripts, and Dirs21Config.ini. TorriVel's data folder is its program
''' folder (Application.StartupPath), so its jobs run in a process started from the data folder
''' (Lauf.vb); the tests look at the databases and at what the stand-in received.
''' </summary>
Friend Module Stand

    Friend ReadOnly Repo As String = FindeRepo()
    Friend ReadOnly Ausgabe As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar

    Private Function FindeRepo() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until File.Exists(Path.Combine(d.FullName, "ResiGo.sln"))
            d = d.Parent
        Loop
        Return d.FullName
    End Function

    ''' <summary>A new data folder with the schema scripts, the test data, Dirs21Config.ini and the job runner.</summary>
    Friend Function NeuerOrdner() As String
        Dim Ordner As String = Path.Combine(Path.GetTempPath(), "TorriVel.Tests." & Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Ordner)
        For Each Datei As String In {"ResiGo.sql", "ResiGoSystem.sql", "Lanlavik.sql", "TorriVel.Tests.exe"}
            File.Copy(Ausgabe & Datei, Ordner & Datei)
        Next
        File.WriteAllText(Ordner & "Dirs21Config.ini", "[Config]" & vbLf & "HotelID=4711" & vbLf & "PW=geheim" & vbLf &
                          "Monate=1" & vbLf & "Intervall=1" & vbLf & "MitPreis=1" & vbLf & "Autobuchen=1" & vbLf & "ResTrans=1" & vbLf)
        Dim Zeilen = File.ReadAllLines(Ausgabe & "Daten.sql").Where(Function(z) Not z.TrimStart.StartsWith("--"))
        For Each Anweisung As String In String.Join(vbLf, Zeilen).Split({";" & vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Ausfuehren(Ordner, Anweisung.Trim.TrimEnd(";"c))
        Next
        Return Ordner
    End Function

    ''' <summary>
    ''' Runs handlers of TorriVel's main form (Timer1_Tick, btnReservierunglesen_Click) in a process
    ''' started from the data folder, as the program does for company 01 against the stand-in.
    ''' </summary>
    Friend Sub Lauf(ByVal Ordner As String, ByVal Port As Integer, ByVal ParamArray Handler() As String)
        Dim psi As New ProcessStartInfo("mono", String.Format("--debug ""{0}TorriVel.Tests.exe"" {1} {2}", Ordner, Port, String.Join(" ", Handler))) With {
            .UseShellExecute = False, .RedirectStandardError = True, .WorkingDirectory = Ordner}
        psi.EnvironmentVariables("MONO_PATH") = Ausgabe.TrimEnd(Path.DirectorySeparatorChar)
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(psi)
            Dim Fehler As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New Exception("TorriVel job failed: " & Fehler)
        End Using
    End Sub

    Friend Function FreierPort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim Port As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Return Port
    End Function

    ''' <summary>Starts the SOAP stand-in with the hotel file and waits until it answers.</summary>
    Friend Function StarteDienst(ByVal Hotel As String, ByVal Port As Integer, ByVal Log As String) As Process
        Dim Server As Process = Process.Start(New ProcessStartInfo("/usr/bin/python3",
            String.Format("""{0}"" ""{1}"" --port {2} --log ""{3}""", Path.Combine(Repo, "stubs", "TorriVelService", "torrivelservice.py"), Hotel, Port, Log)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        For i As Integer = 1 To 100
            Try
                Using Verbindung As New Net.Sockets.TcpClient("127.0.0.1", Port)
                    Return Server
                End Using
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Server.Kill()
        Throw New TimeoutException("SOAP stand-in on port " & Port)
    End Function

    Friend Sub Beende(ByVal Server As Process)
        If Not Server.HasExited Then Server.Kill()
        Server.WaitForExit()
    End Sub

    ''' <summary>The stand-in's state (pending and committed UIDs, availability) as JSON text.</summary>
    Friend Function DienstStand(ByVal Port As Integer) As String
        Using w As New Net.WebClient
            Return w.DownloadString("http://127.0.0.1:" & Port & "/state")
        End Using
    End Function

    ''' <summary>Hands the stand-in another booking (JSON) to answer with.</summary>
    Friend Sub GibBuchung(ByVal Port As Integer, ByVal Json As String)
        Using w As New Net.WebClient
            w.Encoding = Text.Encoding.UTF8
            w.UploadString("http://127.0.0.1:" & Port & "/bookings", Json)
        End Using
    End Sub

    Private Function Verbindung(ByVal Ordner As String, ByVal Datenbank As String) As OleDb.OleDbConnection
        Dim c As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Ordner & Datenbank)
        c.Open()
        Return c
    End Function

    ''' <summary>One statement on ResiGo.mdb of the data folder.</summary>
    Friend Sub Ausfuehren(ByVal Ordner As String, ByVal Sql As String)
        Using c As OleDb.OleDbConnection = Verbindung(Ordner, "ResiGo.mdb"), cmd As New OleDb.OleDbCommand(Sql, c)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>One value of a query on a database of the data folder.</summary>
    Friend Function Wert(ByVal Ordner As String, ByVal Datenbank As String, ByVal Sql As String, ByVal ParamArray Werte() As Object) As Object
        Using c As OleDb.OleDbConnection = Verbindung(Ordner, Datenbank), cmd As New OleDb.OleDbCommand(Sql, c)
            For Each w As Object In Werte
                cmd.Parameters.AddWithValue("?", w)
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

End Module
