Imports System.Reflection

''' <summary>
''' The job runner the tests start from a data folder: TorriVel.Tests.exe PORT HANDLER... sets up
''' the program as Dris21StartModul.Initialisierung and FrmSylaza_Load do after the command line
''' (company 01, the service at 127.0.0.1:PORT) and runs the handlers of FrmSylaza in turn, each as
''' a later run of the timer on the same day.
''' </summary>
Friend Module LaufModul

    Friend Function Main(ByVal args() As String) As Integer
        pp = New clsDirs21Parameter
        pp.CID = "01"
        DatinameConfig = pp.Path & "Dirs21Config.ini"
        Mu = New clsMultiling
        Mel = New CMessage
        pp.Usersprache = pp.SystemSpracheNummer
        pp.MakeSystemSpracheDisplay()
        pp.GetZusatzWebParameter()
        pp.ConDB.CloseConnection()
        pp.ConSys.CloseConnection()
        pp.ConD21DB.CloseConnection()
        cConfig = New clsDirs21Config(DatinameConfig)
        TorriVel.My.MyProject.WebServices.DIRS21PMSInterfaceVersion20.Url = "http://127.0.0.1:" & args(0) & "/PMSInterface.asmx"
        Dim Ergebnis As Integer = 0
        Using Form As New FrmSylaza
            For Each Handler As String In args.Skip(1)
                cConfig.LastAktion = Today
                ' An exception ends the handler, as the program's error handler does, and the next
                ' one runs; the runner then ends with 1 and the exceptions on stderr.
                Try
                    If Handler.StartsWith("Konto:") Then
                        ' Konto:GastID adds an account to the guest's accounts (ClsKonten.AddNew).
                        pp.ConDB.OpenConnection()
                        Call New ClsKonten(CInt(Handler.Substring(6))).AddNew()
                        pp.ConDB.CloseConnection()
                    Else
                        GetType(FrmSylaza).GetMethod(Handler, BindingFlags.Instance Or BindingFlags.NonPublic) _
                            .Invoke(Form, New Object() {Form, EventArgs.Empty})
                    End If
                Catch ex As TargetInvocationException
                    Console.Error.WriteLine(Handler & ": " & ex.InnerException.ToString)
                    Ergebnis = 1
                End Try
            Next
        End Using
        Return Ergebnis
    End Function

End Module
