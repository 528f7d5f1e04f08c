Imports System.IO

''' <summary>
''' What the tests stand on: the repository, the local FTP stand-in (stubs/FtpServer) and a program
''' folder with ResiGo.mdb and ResiGoSystem.mdb made by the Jet stand-in from the schema scripts.
''' </summary>
Friend Module Stand

    Friend ReadOnly Repo As String = FindeRepo()

    Private Function FindeRepo() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until File.Exists(Path.Combine(d.FullName, "ResiGo.sln"))
            d = d.Parent
        Loop
        Return d.FullName
    End Function

    ''' <summary>A new empty folder, ending in its separator as the program's AppPfad does.</summary>
    Friend Function NeuerOrdner(ByVal Name As String) As String
        Dim Ordner As String = Path.Combine(Path.GetTempPath(), Name & "." & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Ordner)
        Return Ordner & Path.DirectorySeparatorChar
    End Function

    ''' <summary>The schema scripts beside the databases, which the Jet stand-in makes on first open.</summary>
    Friend Sub LegeSchemaAn(ByVal Ordner As String)
        For Each Skript As String In {"ResiGo.sql", "ResiGoSystem.sql"}
            File.Copy(Path.Combine(Repo, "019_ResiGo", "src", Skript), Ordner & Skript)
        Next
    End Sub

    ''' <summary>The statements of a script: each ends with ";" at a line end, "--" lines are left out.</summary>
    Friend Function Anweisungen(ByVal Skript As String) As List(Of String)
        Dim Zeilen = File.ReadAllLines(Skript).Where(Function(z) Not z.TrimStart.StartsWith("--"))
        Return String.Join(vbLf, Zeilen).Split({";" & vbLf}, StringSplitOptions.RemoveEmptyEntries) _
            .Select(Function(a) a.Trim.TrimEnd(";"c)).Where(Function(a) a <> "").ToList
    End Function

    ''' <summary>Starts the FTP stand-in on the port and waits until it answers.</summary>
    Friend Function StarteFtp(ByVal Wurzel As String, ByVal Port As Integer, ByVal Log As String) As Process
        Dim Server As Process = Process.Start(New ProcessStartInfo("/usr/bin/python3",
            String.Format("""{0}"" ""{1}"" --port {2} --log ""{3}""", Path.Combine(Repo, "stubs", "FtpServer", "ftpserver.py"), Wurzel, Port, Log)) With {.UseShellExecute = False})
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
        Throw New TimeoutException("FTP stand-in on port " & Port)
    End Function

    Friend Sub Beende(ByVal Server As Process)
        If Not Server.HasExited Then Server.Kill()
        Server.WaitForExit()
    End Sub

End Module
