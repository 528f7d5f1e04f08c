Imports System.IO
Imports Xunit

''' <summary>
''' Tripadvisor.exe run as it is started ("0/req/ans"): it posts the review requests of req.txt
''' to the review API named in tripadconfig.ini, here the stand-in stubs/ReviewApi, and writes
''' what went wrong to ans.txt.
''' </summary>
Public Class ReviewRequestTests
    Implements IDisposable

    ''' <summary>
    ''' The request that every run writes to req.txt. The first test checks it arrives at the API as
    ''' the request body, unchanged.
    ''' </summary>
    Private Const Anfrage As String = "{""location_id"":""4711"",""partner_request_id"":""1001"",""recipient"":""anna.berger@example.org"",""checkin"":""2026-12-10"",""checkout"":""2026-12-13"",""language"":""de""}"

    Private ReadOnly Repo As String = FindeRepo()
    ''' <summary>
    ''' The folder path ends in "/", so file names below are appended to it directly.
    ''' </summary>
    Private ReadOnly Ordner As String = Path.Combine(Path.GetTempPath(), "Tripadvisor.Tests." & Guid.NewGuid.ToString("N")) & "/"
    Private ReadOnly Log As String = Ordner & "review.log"
    Private ReadOnly Port As Integer
    Private ReadOnly Server As Process

    Public Sub New()
        Directory.CreateDirectory(Ordner)
        ' Copies the program, its config and libwin32stub.so from the repository's bin folder into
        ' a fresh folder for this test.
        For Each Datei As String In {"Tripadvisor.exe", "Tripadvisor.exe.config", "libwin32stub.so"}
            File.Copy(Path.Combine(Repo, "bin", Datei), Ordner & Datei)
        Next
        ' Binding to port 0 lets the system choose a free port, which is then released for the
        ' Python service to bind.
        Dim Frei As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Frei.Start()
        Port = CType(Frei.LocalEndpoint, Net.IPEndPoint).Port
        Frei.Stop()
        Server = Process.Start(New ProcessStartInfo("/usr/bin/python3", String.Format("""{0}"" --port {1} --log ""{2}""", Path.Combine(Repo, "stubs", "ReviewApi", "reviewapi.py"), Port, Log)) With {.UseShellExecute = False})
        ' Polls for up to 100 times 100 ms until the service accepts a connection. Each failed
        ' connect waits and tries again.
        For i As Integer = 1 To 100
            Try
                Using Verbindung As New Net.Sockets.TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Server.HasExited Then Server.Kill()
        Server.WaitForExit()
        Directory.Delete(Ordner, True)
    End Sub

    Private Shared Function FindeRepo() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until File.Exists(Path.Combine(d.FullName, "ResiGo.sln"))
            d = d.Parent
        Loop
        Return d.FullName
    End Function

    ''' <summary>
    ''' Writes tripadconfig.ini with the API key under test and the server address. AufPort 0 means
    ''' the port of the Python service.
    ''' </summary>
    Private Sub Starte(ByVal ApiKey As String, Optional ByVal AufPort As Integer = 0)
        File.WriteAllText(Ordner & "tripadconfig.ini", "[Daten]" & vbCrLf & "scenario=0" & vbCrLf & "location=4711" & vbCrLf & "partner=ResiGo" & vbCrLf &
                          "apikey=" & ApiKey & vbCrLf & "server=http://127.0.0.1:" & If(AufPort = 0, Port, AufPort) & vbCrLf)
        File.WriteAllText(Ordner & "req.txt", Anfrage)
        ' The argument "0/req/ans" names the request file req.txt and the answer file ans.txt in
        ' the program's folder.
        Dim Lauf As Process = Process.Start(New ProcessStartInfo("mono", """" & Ordner & "Tripadvisor.exe"" 0/req/ans") With {.UseShellExecute = False})
        ' Waits at most 60 seconds. The exit code must be 0 even when the API refuses the request.
        Assert.True(Lauf.WaitForExit(60000))
        Assert.Equal(0, Lauf.ExitCode)
    End Sub

    <Fact>
    Public Sub PostsTheReviewRequestForOneDepartedGuest()
        Starte("KEY123")

        ' The service logs one line per request it receives, so exactly one request was posted.
        Dim Empfangen As String = Assert.Single(File.ReadAllLines(Log))
        Assert.Contains("""path"": ""/api/partner/1.0/email_requests""", Empfangen)
        Assert.Contains("""key"": ""KEY123""", Empfangen)
        ' In the log line, the body appears as a JSON string, so every quote of the request is
        ' escaped with a backslash.
        Assert.Contains("""body"": """ & Anfrage.Replace("""", "\""") & """", Empfangen)
        ' When the request succeeds, the program writes no answer file.
        Assert.False(File.Exists(Ordner & "ans.txt"))
    End Sub

    <Fact>
    Public Sub RefusedRequestIsWrittenToTheAnswerFile()
        ' An empty key makes the service answer 403, and the program writes that error to ans.txt
        ' as JSON with code "99".
        Starte("")

        Assert.Single(File.ReadAllLines(Log))
        Assert.Equal("{""error"":{""message"":""The remote server returned an error: (403) Forbidden."",""code"":""99"",""type"":""""}}", File.ReadAllText(Ordner & "ans.txt"))
    End Sub

    <Fact>
    Public Sub AcceptedRequestWithoutAnswerBodyEndsWithoutError()
        ' An API that answers 201 with an empty body.
        Dim Frei As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Frei.Start()
        Dim LeerPort As Integer = CType(Frei.LocalEndpoint, Net.IPEndPoint).Port
        Frei.Stop()
        ' A local HTTP listener on its own free port takes the place of the review API for this
        ' test.
        Dim Leer As New Net.HttpListener
        Leer.Prefixes.Add("http://127.0.0.1:" & LeerPort & "/")
        Leer.Start()
        ' BeginGetContext accepts a single request and answers it with 201, closing the response
        ' without a body.
        Leer.BeginGetContext(Sub(a)
                                 Dim Anfrage As Net.HttpListenerContext = Leer.EndGetContext(a)
                                 Anfrage.Response.StatusCode = 201
                                 Anfrage.Response.Close()
                             End Sub, Nothing)

        ' The program is pointed at this listener instead of the Python service.
        Starte("KEY123", LeerPort)

        Assert.False(File.Exists(Ordner & "ans.txt"))
        ' No ans.txt means an empty 201 answer counts as success.
        Leer.Stop()
    End Sub

End Class
