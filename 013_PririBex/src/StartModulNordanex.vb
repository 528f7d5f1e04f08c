''' <summary>
''' Sets up the shared globals, the startup routine, unhandled-error reporting and small helper
''' functions. Initialisierung must run first and succeed. It takes the client id from the command
''' line, refuses a second running instance, chooses and tests a working folder, creates pp, and
''' then creates Mu and Mel only if the database status is clear. Until then pp, Mu and Mel are
''' Nothing. ErrorHandler depends on pp and on the ErrorText array filled during startup. The
''' timestamp, hash and ping functions use none of this state.
''' </summary>
Friend Module StartModulNordanex

    Friend pp As clsNordanexParameter
    Friend Mu As clsMultiling
    Friend Mel As CMessage
    Friend Const B1 As String = " "
    Friend cConfig As clsNordanexConfig
    Friend Fl As New FunctionLib
    ''' <summary>
    ''' Serves as the starting value of the price date in ClsWebArtikel.
    ''' </summary>
    Friend MinDatum As Date = DateSerial(1900, 1, 1)
    Friend MaxDatum As Date = DateSerial(2070, 12, 31)

    ''' <summary>
    ''' Has eleven slots, 0 to 10. Initialisierung fills 0 to 9, and ErrorHandler passes the whole
    ''' array to FrmErrorPartner.ErrorPartner.
    ''' </summary>
    Friend ErrorText(10) As String

    'For Errorhandler
    Friend DatinameConfig As String = ""
    Friend NichtFragen As Boolean = False
    ''' <summary>
    ''' Sine and duty code are stored wrapped in double quotes, while the secure key is stored
    ''' without quotes.
    ''' </summary>
    Friend NordanexParamAgentSine As String = """" & My.Settings.NordanexAgentSine & """"
    Friend NordanexParamAgentDutyCode As String = """" & My.Settings.NordanexAgentDutyCode & """"
    Friend NordanexParamSecureKey As String = My.Settings.NordanexSecureKey

    Friend Function Initialisierung() As Boolean
        Dim text As String

        Dim StC As String  'Sprache wegen displaymeldungen
        Dim StCaption As String
        Dim StText As String

        Initialisierung = True

        ' The whole command line becomes pp.CID later on. With no arguments, startup stops without
        ' a message.
        text = Command()
        If text = "" Then
            Initialisierung = False
            Exit Function
        End If

        ' Any other process with the same name counts as a previous instance.
        If AppPrevInstance() Then
            Initialisierung = False
            Exit Function
        End If

        System.Windows.Forms.Application.EnableVisualStyles()

        ' Start Laufwerk ermitteln
        Dim strLaufwerkDiesesPrograms As String
        Dim SR As System.IO.StreamReader
        Dim DiesesExe As String
        ' The working folder is the exe folder unless NetDrive.Dat there has a non-empty first
        ' line, which then replaces it. A trailing backslash is added in both cases so that file
        ' names can be appended directly.
        strLaufwerkDiesesPrograms = System.Windows.Forms.Application.StartupPath
        If Not strLaufwerkDiesesPrograms.EndsWith("\") Then
            strLaufwerkDiesesPrograms &= "\"
        End If

        DiesesExe = strLaufwerkDiesesPrograms & "NetDrive.Dat"
        If System.IO.File.Exists(DiesesExe) Then
            Dim NetDrive As String = ""
            SR = New System.IO.StreamReader(DiesesExe)
            NetDrive = SR.ReadLine
            If NetDrive <> "" Then
                strLaufwerkDiesesPrograms = NetDrive
                If Not strLaufwerkDiesesPrograms.EndsWith("\") Then
                    strLaufwerkDiesesPrograms &= "\"
                End If
            End If
            SR.Close()
        End If
        'Ende Laufwerk ermitteln

        StC = System.Windows.Forms.Application.CurrentCulture.Name.Substring(0, 2)

        ' Zugriff auf Laufwerk testen
        Try
            ' Writing and deleting Test.sta shows that the folder is writable. On any exception, a
            ' message is shown in German, Spanish, Italian or English, chosen by the first two
            ' letters of the culture name, and startup fails.
            Dim Diname2 As String = strLaufwerkDiesesPrograms & "Test.sta"
            If System.IO.File.Exists(Diname2) Then
                System.IO.File.Delete(Diname2)
            End If
            Dim mySR As New System.IO.StreamWriter(Diname2)
            mySR.Write(" ")
            mySR.Close()
            If System.IO.File.Exists(Diname2) Then
                System.IO.File.Delete(Diname2)
            End If
            ' gut, Laufwerk ist zugreifbar
        Catch
            If StC = "de" Then
                StText = "Zugriffsprobleme auf Laufwerk "
                StCaption = ". Das Programm kann nicht gestartet werden. Bitte wenden Sie sich an Ihren Systemadministrator!"
                text = "Fehlermeldung"
            ElseIf StC = "es" Then
                StText = "Problemas de acceso a la unidad "
                StCaption = ". El programa no se puede iniciar. ¡Póngase en contacto con su administrador de sistema!"
                text = "Aviso de erro"
            ElseIf StC = "it" Then
                StText = "Problemi d’accesso a disco "
                StCaption = ". Impossibile avviare l’applicazione. Per favore contatti il suo amministratore di sistema!"
                text = "Messaggio errore"
            Else
                StText = "Access problems on disk drive "
                StCaption = ". The program cannot be started. Please, contact your system administrator!"
                text = "Error message"
            End If

            System.Windows.Forms.MessageBox.Show(StText & strLaufwerkDiesesPrograms & StCaption, text, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            Initialisierung = False
            Exit Function
        End Try
        ' Ende Zugriff auf Laufwerk testen

        pp = New clsNordanexParameter
        ' text still holds the command line here. Afterwards it is reused to collect database
        ' status messages.
        pp.CID = text
        DatinameConfig = pp.Path & "NordanexConfig.ini"

        ' Zugriff auf SystemDB testen

        text = ""
        ' A non-empty StatusSysDB skips creating Mu and Mel. Otherwise StatusDB is checked. Either
        ' message aborts startup, which also ensures Mu exists before the ErrorText lines call it.
        If pp.StatusSysDB <> "" Then
            text = pp.StatusSysDB
        Else
            Mu = New clsMultiling
            If pp.StatusDB <> "" Then
                text = pp.StatusDB
            End If

            Mel = New CMessage
        End If

        If text <> "" Then
            If StC = "de" Then
                StText = "Zugriffsprobleme auf Datenbank."
                StCaption = "Fehlermeldung"
            ElseIf StC = "es" Then
                StText = "Problemas de acceso a la unidad."
                StCaption = "Aviso de erro"
            Else
                StText = "Access problems on Database."
                StCaption = "Error message"
            End If

            System.Windows.Forms.MessageBox.Show(StText & text, StCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Initialisierung = False
            Exit Function
        End If

        pp.Usersprache = pp.SystemSpracheNummer
        ' ----------------------------------
        ' Errorhandler

        AddHandler System.Windows.Forms.Application.ThreadException, AddressOf ErrorHandler
        ErrorText(0) = Mu.TransText("Es ist ein Fehler aufgetreten. Bitte senden Sie uns das Fehlerprotokoll. Sie helfen uns damit, zukünftig PosBill noch zuverlässiger zu machen.")
        ErrorText(1) = Mu.TransText("Wenn eine Lösung des Problems vorliegt, erhalten Sie umgehend Hilfestellung. Beenden Sie danach das Programm und starten es erneut.")
        ErrorText(2) = ""
        ErrorText(3) = Mu.TransText("Programm beenden und neu starten.")
        ErrorText(4) = Mu.TransText("Fehlerprotokoll zum Drucker senden.")
        ErrorText(5) = Mu.TransText("Fehlerprotokoll als E-Mail senden.")
        ErrorText(6) = Mu.TransText("Fehlermeldung")
        ErrorText(7) = Mu.TransText("Die Fehlermeldung konnte nicht gesendet werden. Prüfen Sie bitte Ihre Internetverbindung!")
        ErrorText(8) = Mu.TransText("Ein kurzer Hinweis über die letzte Aktion, die zu diesem Fehler geführt hat ist hilfreich. Wenn Sie Ihre E-Mail Adresse angeben, erhalten Sie Informationen über das weitere Vorgehen.")
        ErrorText(9) = Mu.TransText("E-Mail")
        ' ---------------------------------
        pp.MakeSystemSpracheDisplay()
        pp.GetZusatzWebParameter()

    End Function

    ''' <summary>
    ''' Counts every process with this program's name, including the current one, so a count above
    ''' one means another instance is running.
    ''' </summary>
    Private Function AppPrevInstance() As Boolean

        If System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName).Length > 1 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Handles unhandled exceptions on the UI thread by showing FrmErrorPartner. When the form
    ''' returns True, NichtFragen is set before the main form closes and the application exits. If
    ''' that shutdown throws, ErrorBehandelt is set, and the next exception only clears the flag and
    ''' returns without showing the form.
    ''' </summary>
    Private Sub ErrorHandler(ByVal sender As Object, ByVal t As System.Threading.ThreadExceptionEventArgs)
        Dim ErrorObj As Boolean
        If pp.ErrorBehandelt = True Then
            pp.ErrorBehandelt = False
            Exit Sub
        End If
        ErrorObj = False

        If Not IsNothing(pp) Then
            If pp.ConDB.IsTransaction = True Then
            End If
        End If

        Dim FrmError As New FrmErrorPartner
        ErrorObj = FrmError.ErrorPartner(t, ErrorText)
        FrmError.Close()
        Try
            If ErrorObj = True Then
                StartModulNordanex.NichtFragen = True
                My.Forms.FrmNordanex.Close()
                Call System.Windows.Forms.Application.Exit()
            End If
        Catch
            pp.ErrorBehandelt = True
        End Try
    End Sub

    ''' <summary>
    ''' Produces the local time as yyyy-MM-ddTHH:mm:ss, padded to two digits per part and wrapped in
    ''' double quotes.
    ''' </summary>
    Public Function GetTimeStamp() As String
        Dim ts As New System.Text.StringBuilder()
        ts.Append(Chr(34))
        ts.Append(System.DateTime.Now.Year.ToString)
        ts.Append("-")
        ts.Append(System.DateTime.Now.Month.ToString.PadLeft(2, CType("0", Char)))
        ts.Append("-")
        ts.Append(System.DateTime.Now.Day.ToString.PadLeft(2, CType("0", Char)))
        ts.Append("T")
        ts.Append(System.DateTime.Now.Hour.ToString.PadLeft(2, CType("0", Char)))
        ts.Append(":")
        ts.Append(System.DateTime.Now.Minute.ToString.PadLeft(2, CType("0", Char)))
        ts.Append(":")
        ts.Append(System.DateTime.Now.Second.ToString.PadLeft(2, CType("0", Char)))
        ts.Append(Chr(34))

        Return ts.ToString()
    End Function

    Public Function ComputeMD5(ByVal str As String) As String
        ' ISO-8859-1 maps each byte to one character, so the result is the 16 raw hash bytes as a
        ' 16-character string, not hex.
        Return ComputeMD5(str, System.Text.Encoding.GetEncoding("iso-8859-1"))
    End Function

    Private Function ComputeMD5(ByVal str As String, ByVal encoding As System.Text.Encoding) As String
        Dim bytes() As Byte = encoding.GetBytes(str)
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim hash() As Byte = md5.ComputeHash(bytes)
        Return encoding.GetString(hash)
    End Function

    Public Function ping(ByVal ip As String) As Boolean
        Dim t1 As String = ""
        If ip.ToLower.IndexOf("http://") > -1 Then
            t1 = ip.Substring(7)
        Else
            t1 = ip
        End If
        ping = False
        Try
            'nun wird ein Ping an die IP Adresse in Variable "ip" unternommen
            ping = My.Computer.Network.Ping(t1)
        Catch pingex As System.Exception
            ping = False
        End Try
    End Function

    ''' <summary>
    ''' Hex gives uppercase digits without a leading zero, so single digits are padded: byte 10
    ''' gives "A", which is stored as "0A". The 20 SHA-1 bytes give 40 characters. Non-ASCII
    ''' characters become "?" before hashing.
    ''' </summary>
    Function SHA1StringHash(ByVal strString As String) As String
        Dim SHA1Obj As New System.Security.Cryptography.SHA1CryptoServiceProvider
        Dim bytValue As Byte()
        Dim bytHash As Byte()
        Dim strTemp As String = ""
        Dim strReturn As String = ""

        bytValue = System.Text.Encoding.ASCII.GetBytes(strString)
        bytHash = SHA1Obj.ComputeHash(bytValue)

        For bytCount As Integer = 0 To bytHash.Length - 1
            strTemp = Hex(bytHash(bytCount))
            If Len(strTemp) = 1 Then
                strTemp = "0" & strTemp
            End If
            strReturn &= strTemp
        Next

        Return strReturn
    End Function

    ''' <summary>
    ''' The values match the Hauptgruppen.Bereich numbers that ClsWebArtikel casts to this type.
    ''' </summary>
    Friend Enum HauptgruppenArten
        Logis = 0
        Food = 1
        Beverage = 2
        NonFood = 3
    End Enum
End Module
