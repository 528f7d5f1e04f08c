' Starts the application and holds module-wide state that other code reads, such as pp, Fl, Mu and
' Mel. Initialisierung must run first. It refuses to start while another copy is running, finds
' the data folder, checks that the folder is writable, then creates pp and loads its data. Any
' failure shows a message chosen from the current culture and returns False. Only a successful
' start attaches ErrorHandler to Application.ThreadException, so unhandled UI-thread exceptions
' are then shown as messages.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Threading
Imports Microsoft.Win32

Module PBSignaturStartModul

    Friend pp As ClsProgrammParameter
    ''' <summary>
    ''' One shared FunctionLib instance, so its IsRappenrundung setting applies to every caller that
    ''' uses Fl.
    ''' </summary>
    Friend Fl As New FunctionLib
    ''' <summary>
    ''' A single space; it is also the content written to the write-test file.
    ''' </summary>
    Friend Const B1 As String = " "
    Friend MinDatum As Date = DateSerial(1900, 1, 1)
    Friend MaxDatum As Date = DateSerial(2070, 12, 31)
    Friend colMyPrinters As ArrayList
    Friend Mu As clsMultiling
    Friend Mel As CMessage
    ''' <summary>
    ''' VB array bounds: ErrorText has 11 slots (0 to 10) and txfeld has 30 (0 to 29).
    ''' </summary>
    Friend ErrorText(10) As String
    Friend txfeld(29) As String
    '---Initialisierung ---------------------------------------------
    Friend Function Initialisierung() As Boolean
        Dim Result As Boolean = True
        ' Returns before anything is set up, so pp, Mu, Mel and the exception handler stay unset.
        If AppPrevInstance() = True Then
            Result = False
            Return Result
        End If
        Application.EnableVisualStyles()
        Dim MainPath As String = Application.StartupPath
        If MainPath.EndsWith("\") = False Then MainPath = MainPath & "\"
        ' The first line of NetDrive.Dat, if non-empty, replaces the start folder and gets a
        ' trailing backslash. Below, MainPath is used only for the write test and the error text,
        ' while pp is loaded from its own Path.
        Dim NetDriveFile As String = MainPath & "NetDrive.Dat"
        If System.IO.File.Exists(NetDriveFile) Then
            Dim Line As String = ""
            Dim SR As New IO.StreamReader(NetDriveFile)
            Line = SR.ReadLine
            If Line <> "" Then
                MainPath = Line
                If MainPath.EndsWith("\") = False Then MainPath = MainPath & "\"
            End If
            SR.Close()
        End If
        ' First two letters of the culture name; "de-CH" gives "de".
        Dim LandKz As String = Application.CurrentCulture.Name.Substring(0, 2)
        '--- Test auf Zugriffsrechte auf die Lw
        Try
            ' Writes and deletes a one-space file. Any exception, such as missing rights or a
            ' missing folder, ends start-up with a message naming MainPath.
            Dim TestFile As String = MainPath & "Test.sta"
            If System.IO.File.Exists(TestFile) Then System.IO.File.Delete(TestFile)
            Dim SW As New System.IO.StreamWriter(TestFile)
            SW.Write(B1)
            SW.Close()
            If System.IO.File.Exists(TestFile) Then System.IO.File.Delete(TestFile)
        Catch
            Dim MeldungsText1 As String
            Dim MeldungsText2 As String
            Dim MeldungsText3 As String
            If LandKz = "de" Then
                MeldungsText1 = "Zugriffsprobleme auf Laufwerk "
                MeldungsText2 = ". Das Programm kann nicht gestartet werden. Bitte wenden Sie sich an Ihren Systemadministrator!"
                MeldungsText3 = "Fehlermeldung"
            ElseIf LandKz = "es" Then
                MeldungsText1 = "Problemas de acceso a la unidad "
                MeldungsText2 = ". El programa no se puede iniciar. ¡Póngase en contacto con su administrador de sistema!"
                MeldungsText3 = "Aviso de erro"
            ElseIf LandKz = "it" Then
                MeldungsText1 = "Problemi d’accesso a disco "
                MeldungsText2 = ". Impossibile avviare l’applicazione. Per favore contatti il suo amministratore di sistema!"
                MeldungsText3 = "Messaggio errore"
            Else
                MeldungsText1 = "Access problems on disk drive "
                MeldungsText2 = ". The program cannot be started. Please, contact your system administrator!"
                MeldungsText3 = "Error message"
            End If
            Dim MsgText As String = MeldungsText1 & MainPath & MeldungsText2
            MessageBox.Show(MsgText, MeldungsText3, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Result = False
            Return Result
        End Try

        ' Mu and Mel are created only when StatusSysDB is empty. A StatusDB error still creates
        ' both, but start-up then fails anyway.
        pp = New ClsProgrammParameter
        pp.verDaten = New clsVDaten.clsVDaten
        pp.verDaten.Load(pp.Path, "VDaten")
        Dim ErrorMsg As String = ""
        If pp.StatusSysDB <> "" Then
            ErrorMsg = pp.StatusSysDB
        Else
            Mu = New clsMultiling
            If pp.StatusDB <> "" Then
                ErrorMsg = pp.StatusDB
            End If
            Mel = New CMessage
        End If
        ' The status text is appended directly after the sentence. Only German and Spanish have
        ' their own texts here, so Italian falls back to English.
        If ErrorMsg <> "" Then '------ Nicht angemeldet----------------------------------------------------------
            Dim MeldungsText1 As String
            Dim MeldungsText3 As String
            If LandKz = "de" Then
                MeldungsText1 = "Zugriffsprobleme auf Datenbank."
                MeldungsText3 = "Fehlermeldung"
            ElseIf LandKz = "es" Then
                MeldungsText1 = "Problemas de acceso a la unidad."
                MeldungsText3 = "Aviso de erro"
            Else
                MeldungsText1 = "Access problems on Database."
                MeldungsText3 = "Error message"
            End If
            Dim MsgText As String = MeldungsText1 & ErrorMsg
            MessageBox.Show(MsgText, MeldungsText3, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Result = False
        Else '------------ Anwendung initialisieren -------------------------------------------------------------
            ' Attached only after a successful start, so pp has been created by the time
            ' ErrorHandler runs.
            AddHandler Application.ThreadException, AddressOf ErrorHandler
            pp.MakeSystemSpracheDisplay()
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Counts processes with this process's name, including this one, so more than one means
    ''' another copy is running. Any other process with the same executable name also counts.
    ''' </summary>
    Private Function AppPrevInstance() As Boolean
        Dim result As Boolean

        Dim ThisProcessName As String = Process.GetCurrentProcess.ProcessName
        Dim ProcessesByName As Process() = Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)
        If ProcessesByName.Length > 1 Then
            result = True   'There is already an instance of this Process running.
        Else
            result = False  'There was no previously running instance.
        End If

        Return result
    End Function

    Private Sub ErrorHandler(ByVal sender As Object, ByVal t As ThreadExceptionEventArgs)
        ' ErrorBehandelt is a one-shot flag: when it is set, the next exception is swallowed
        ' without a message and the flag is cleared.
        If pp.ErrorBehandelt = True Then pp.ErrorBehandelt = False : Exit Sub
        MessageBox.Show(t.Exception.Message, "Error message", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Dim Ende As Boolean = False
        If IsNothing(pp) = False Then
            If pp.ConDB.IsTransaction = True Then
            End If
        End If
        Try
            If Ende Then
                FrmSignatur.Close()
                Application.Exit()
            End If

        Catch
            ' If closing fails, the flag lets the next exception pass without a message.
            pp.ErrorBehandelt = True
        End Try
    End Sub

End Module
