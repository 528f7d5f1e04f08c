' Holds the program-wide shared state (parameter object, translation and message objects, error
' texts, date limits) and runs the startup checks. Initialisierung refuses a second running
' instance, finds the working drive path, probes write access there, then creates the parameter
' object and checks its database status. Only after those succeed does it register the global
' thread-exception handler and fill ErrorText with translated strings. ErrorHandler depends on pp
' and ErrorText having been set by Initialisierung, and uses pp.ErrorBehandelt as a one-shot flag
' shared across its calls.
Imports System.Threading
Imports System.Web.UI
Imports Newtonsoft.Json.Linq
Imports System.Math
Imports System.IO
Imports System.Data.Odbc
Module PBPayPalStartModul

    Friend Fl As New FunctionLib
    Friend pp As ClsPayPalParameter
    ''' <summary>
    ''' Eleven slots (0 to 10); Initialisierung fills 0 to 9, and the whole array is handed to the
    ''' error dialog.
    ''' </summary>
    Friend ErrorText(10) As String

    Friend Mu As clsMultiling
    Friend Mel As CMessage
    Friend Const B1 As String = " "


    Friend txfeld(29) As String
    Friend MinDatum As Date = DateSerial(1900, 1, 1)
    Friend MaxDatum As Date = DateSerial(2070, 12, 31)
    Friend colMyPrinters As ArrayList
    Friend Config As clsConfig


    Friend Function Initialisierung() As Boolean
        Dim Sprache As String
        Dim txt1, txt2, txt3 As String

        ' Returning False tells the caller not to start; every failure path below returns early.
        Dim ok = True

        'check App Prev Instance
        If AppPrevInstance() Then
            ok = False
            Return ok
        End If
        Application.EnableVisualStyles()

        Dim NetDrive As String
        Dim Filename As String
        Dim sr As StreamReader

        ' The drive path defaults to the executable's folder, for example "C:\App" becomes
        ' "C:\App\" and the file read is "C:\App\NetDrive.Dat"; a non-empty first line in that
        ' file replaces it and also gets a trailing backslash.
        NetDrive = Application.StartupPath
        If Not NetDrive.EndsWith("\") Then
            NetDrive = NetDrive & "\"
        End If
        Filename = NetDrive & "NetDrive.Dat"
        If File.Exists(Filename) Then
            Dim str As String = ""
            sr = New StreamReader(Filename)
            str = sr.ReadLine()
            If str <> "" Then
                NetDrive = str
                If Not NetDrive.EndsWith("\") Then
                    NetDrive = NetDrive & "\"
                End If
            End If
            sr.Close()
        End If

        ' ### Prüfen auf Zugriffsberechtigung
        Sprache = Application.CurrentCulture.Name.Substring(0, 2)

        ' Write-access probe: removes any leftover Test.sta, writes a single space, then deletes
        ' the file again; any exception counts as missing access and aborts startup with a
        ' localized message.
        Try
            Dim path = NetDrive & "Test.sta"
            If IO.File.Exists(path) Then
                IO.File.Delete(path)
            End If

            Dim sw As New StreamWriter(path)
            sw.Write(" ")
            sw.Close()
            If IO.File.Exists(path) Then
                IO.File.Delete(path)
            End If
        Catch
            '--- Keine Zugriffsberechtigung
            If Sprache = "de" Then
                txt1 = "Zugriffsprobleme auf Laufwerk "
                txt2 = ". Das Programm kann nicht gestartet werden. Bitte wenden Sie sich an Ihren Systemadministrator!"
                txt3 = "Fehlermeldung"
            ElseIf Sprache = "es" Then
                txt1 = "Problemas de acceso a la unidad "
                txt2 = ". El programa no se puede iniciar. ¡Póngase en contacto con su administrador de sistema!"
                txt3 = "Aviso de erro"
            ElseIf Sprache = "it" Then
                txt1 = "Problemi d’accesso a disco "
                txt2 = ". Impossibile avviare l’applicazione. Per favore contatti il suo amministratore di sistema!"
                txt3 = "Messaggio errore"
            Else
                txt1 = "Access problems on disk drive "
                txt2 = ". The program cannot be started. Please, contact your system administrator!"
                txt3 = "Error message"
            End If
            MessageBox.Show(txt1 & NetDrive & txt2, txt3, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ok = False
            Return ok
        End Try

        pp = New ClsPayPalParameter     '-- Systemparameter
        Dim Fehlertext As String = ""

        ' When the system database status is non-empty, Mu and Mel are not created; startup then
        ' returns False below, so they are never used on that path.
        If pp.StatusSysDB <> "" Then
            Fehlertext = pp.StatusSysDB
        Else
            Mu = New clsMultiling
            If pp.StatusDB <> "" Then
                Fehlertext = pp.StatusDB
            End If
            Mel = New CMessage
        End If

        If Fehlertext <> "" Then
            If Sprache = "de" Then
                txt1 = "Zugriffsprobleme auf Datenbank."
                txt3 = "Fehlermeldung"
            ElseIf Sprache = "es" Then
                txt1 = "Problemas de acceso a la unidad."
                txt3 = "Aviso de erro"
            Else
                txt1 = "Access problems on Database."
                txt3 = "Error message"
            End If
            MessageBox.Show(txt1 & Fehlertext, txt3, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ok = False
            Return ok
        End If


        ' Registered only after pp and Mu exist, because the handler reads pp and the error texts
        ' below need Mu for translation.
        AddHandler Application.ThreadException, AddressOf ErrorHandler

        ErrorText(0) = Mu.TransText("Es ist ein Fehler aufgetreten. Bitte senden Sie uns das Fehlerprotokoll. Sie helfen uns damit, zukünftig ZenlaZo noch zuverlässiger zu machen.")
        ErrorText(1) = Mu.TransText("Wenn eine Lösung des Problems vorliegt, erhalten Sie umgehend Hilfestellung. Beenden Sie danach das Programm und starten es erneut.")
        ErrorText(2) = Mu.TransText("Fehler ignorieren und weiter machen.")
        ErrorText(3) = Mu.TransText("Programm beenden und neu starten.")
        ErrorText(4) = Mu.TransText("Fehlerprotokoll zum Drucker senden.")

        ErrorText(5) = Mu.TransText("Fehlerprotokoll als E-Mail senden.")
        ErrorText(6) = Mu.TransText("Fehlermeldung")
        ErrorText(7) = Mu.TransText("Die Fehlermeldung konnte nicht gesendet werden. Prüfen Sie bitte Ihre Internetverbindung!")
        ErrorText(8) = Mu.TransText("Ein kurzer Hinweis über die letzte Aktion, die zu diesem Fehler geführt hat ist hilfreich. Wenn Sie Ihre E-Mail Adresse angeben, erhalten Sie Informationen über das weitere Vorgehen.")
        ErrorText(9) = Mu.TransText("E-Mail")

        pp.MakeSystemSpracheDisplay()

        Return ok

    End Function

    ''' <summary>
    ''' Check Prev Instance
    ''' </summary>
    ''' <returns>True, if another instance is running, otherwise false</returns>
    Private Function AppPrevInstance() As Boolean
        Dim AProcecList() As Diagnostics.Process

        ' The returned list includes the current process, so a length above one means another
        ' process with the same name is running.
        AProcecList = System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess().ProcessName)

        If AProcecList.Length > 1 Then

            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Globaler Errorhandler 
    ''' </summary>
    Private Sub ErrorHandler(ByVal sender As Object, _
   ByVal t As System.Threading.ThreadExceptionEventArgs)

        ' Set when shutting down failed in a previous call; the next exception is swallowed once
        ' and the flag is cleared.
        If pp.ErrorBehandelt Then
            pp.ErrorBehandelt = False
            Exit Sub
        End If
        Dim exitprog As Boolean = False
        If Not IsNothing(pp) Then
            Dim con As ConODBC = pp.ConDB
            Dim tr As Boolean = con.IsTransaction
        End If

        Dim fep As New FrmErrorPartner

        ' The dialog receives the exception and the translated texts and returns whether the user
        ' chose to end the program.
        exitprog = fep.ErrorPartner(t, ErrorText)

        fep.Close()

        ' If closing the main form or exiting throws, the flag makes the handler ignore the
        ' exception that follows.
        Try
            If exitprog Then
                FrmPayPal.Close()
                Application.Exit()
            End If

        Catch
            pp.ErrorBehandelt = True

        End Try


    End Sub


End Module
