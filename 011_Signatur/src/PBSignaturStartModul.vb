' Startup module for the signing program: it holds globals shared across the program (program
' parameters, language and message objects, date limits, text arrays) and runs the startup checks.
' Initialisierung refuses to start if another copy is running, picks the working folder, tests
' write access there, then builds the program parameters and checks the database status. Every
' failure shows a message in the user's language and returns False, so callers should continue
' only on True. ErrorHandler is attached only after every check passes, and the ErrorBehandelt
' flag lets it skip one exception.
Imports clsVDaten

Module PBSignaturStartModul
    Friend pp As ClsProgrammParameter
    Friend Const B1 As String = " "

    Friend colMyPrinters As ArrayList

    Friend Mu As clsMultiling
    Friend Mel As CMessage

    Friend Fl As New FunctionLib
    Friend MinDatum As Date = DateSerial(1900, 1, 1)
    Friend MaxDatum As Date = DateSerial(2070, 12, 31)
    ''' <summary>
    ''' VB array sizes give the upper bound, so ErrorText holds 11 entries (0 to 10) and txfeld
    ''' holds 30 (0 to 29).
    ''' </summary>
    Friend ErrorText(10) As String
    Friend txfeld(29) As String

    Friend Function Initialisierung() As Boolean

        ' Stays True unless a check below fails; every early exit returns it as False.
        Dim SigniereInst As Boolean = True
        If AppPrevInstance() Then
            SigniereInst = False
            Initialisierung = SigniereInst
            Exit Function
        End If
        Application.EnableVisualStyles()
        Dim StartPath As String = Application.StartupPath
        ' The trailing backslash lets file names be added directly, e.g. "C:\App" becomes
        ' "C:\App\".
        If Not StartPath.EndsWith("\") Then StartPath = StartPath & "\"
        Dim NetDrivePfad As String = StartPath & "NetDrive.Dat"
        If IO.File.Exists(NetDrivePfad) Then
            Dim NetDrive As String = ""
            ' Only the first line is read. An empty file or a blank first line compares equal to
            ' "" in VB, so the startup folder is kept.
            Dim objReader As New System.IO.StreamReader(NetDrivePfad)
            NetDrive = objReader.ReadLine
            If NetDrive <> "" Then
                StartPath = NetDrive
                If Not StartPath.EndsWith("\") Then StartPath = StartPath & "\"
            End If
            objReader.Close()
        End If
        Dim ersPath As String
        Dim Txt As String
        Dim Txt1 As String
        Dim Txt2 As String
        ' Two-letter language code, e.g. "de-AT" gives "de". It picks the fixed texts used before
        ' the language object exists.
        Dim ACulture As String = Application.CurrentCulture.Name.Substring(0, 2)

        Try
            ' Writes one space to Test.sta and deletes it again. Any exception, such as a missing
            ' drive or no write or delete rights, jumps to Catch.
            Dim Testdatei As String = StartPath & "Test.sta"
            If IO.File.Exists(Testdatei) Then
                IO.File.Delete(Testdatei)
            End If
            Dim objWriter As New System.IO.StreamWriter(Testdatei)
            objWriter.Write(B1)
            objWriter.Close()

            If IO.File.Exists(Testdatei) Then
                IO.File.Delete(Testdatei)
            End If

        Catch
            If ACulture = "de" Then
                ersPath = "Zugriffsprobleme auf Laufwerk "
                Txt1 = ". Das Programm kann nicht gestartet werden. Bitte wenden Sie sich an Ihren Systemadministrator!"
                Txt2 = "Fehlermeldung"
            ElseIf ACulture = "es" Then
                ersPath = "Problemas de acceso a la unidad "
                Txt1 = ". El programa no se puede iniciar. ¡Póngase en contacto con su administrador de sistema!"
                Txt2 = "Aviso de erro"
            ElseIf ACulture = "it" Then
                ersPath = "Problemi d’accesso a disco "
                Txt1 = ". Impossibile avviare l’applicazione. Per favore contatti il suo amministratore di sistema!"
                Txt2 = "Messaggio errore"
            Else
                ersPath = "Access problems on disk drive "
                Txt1 = ". The program cannot be explained. Please, contact your system administrator!"
                Txt2 = "Error message"
            End If
            MessageBox.Show(ersPath & StartPath & Txt1, Txt2, MessageBoxButtons.OK, MessageBoxIcon.Error)
            SigniereInst = False
            Initialisierung = SigniereInst
            Exit Function
        End Try

        pp = New ClsProgrammParameter
        pp.verDaten = New clsVDaten.clsVDaten
        pp.verDaten.Load(pp.Path, "VDaten")


        Dim Meldung As String = ""
        ' An empty StatusSysDB means the system database is usable. Only then are Mu and Mel
        ' created, but a StatusDB text still aborts startup.
        If pp.StatusSysDB = "" Then
            Mu = New clsMultiling
            If pp.StatusDB <> "" Then
                Meldung = pp.StatusDB
            End If
            Mel = New CMessage
        Else
            Meldung = pp.StatusSysDB
        End If
        If Meldung <> "" Then
            If ACulture = "de" Then
                Txt = "Zugriffsprobleme auf Datenbank."
                Txt2 = "Fehlermeldung"
            ElseIf ACulture = "es" Then
                Txt = "Problemas de acceso a la unidad."
                Txt2 = "Aviso de erro"
            Else
                Txt = "Access problems on Database."
                Txt2 = "Error message"
            End If
            ' The status text is added straight after the fixed message, with no separator.
            MessageBox.Show(Txt & Meldung, Txt2, MessageBoxButtons.OK, MessageBoxIcon.Error)
            SigniereInst = False
            Initialisierung = SigniereInst
            Exit Function
        End If
        AddHandler Application.ThreadException, AddressOf ErrorHandler

        pp.MakeSystemSpracheDisplay()

        Initialisierung = SigniereInst

    End Function
    Private Function AppPrevInstance() As Boolean

        ' Matches by process name, which includes this process itself, so a count above 1 means
        ' another copy is running.
        If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then
            AppPrevInstance = True
        Else
            AppPrevInstance = False
        End If

    End Function
    Private Sub ErrorHandler(ByVal sender As Object, ByVal t As System.Threading.ThreadExceptionEventArgs)

        ' One-shot suppression: when the flag is set, this exception is ignored and the flag is
        ' cleared for the next one.
        If pp.ErrorBehandelt Then
            pp.ErrorBehandelt = False
            Exit Sub
        End If
        MessageBox.Show(t.Exception.Message, "Error message", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Dim BeendeProgramm As Boolean = False

        If Not IsNothing(pp) Then
            If pp.ConDB.IsTransaction Then
            End If

        End If

        Try
            If BeendeProgramm Then
                FrmSignatur.Close()
                Application.Exit()
            End If
        Catch

            pp.ErrorBehandelt = True


        End Try
    End Sub

    Enum eSignierTyp
        Kein = 0
        Fiskaltrust = 1
        Atrust = 2
    End Enum
    ''' <summary>
    ''' The values are set explicitly, from 0 to 3, with 0 meaning no error.
    ''' </summary>
    Enum eStatus
        KeinFehler = 0
        TempAusfall = 1
        PerAusfall = 2
        SammelBeleg = 3
    End Enum
End Module
