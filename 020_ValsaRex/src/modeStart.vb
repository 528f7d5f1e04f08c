' Starts the application. It refuses to run when another process with the same name is active,
' reads the SERVICE and CID= switches from the command line, and checks that the startup folder is
' writable. It then opens the system and main database connections and builds the configuration,
' translation and message objects, which the rest of the program reaches through these module
' fields. After hooking the unhandled-exception handler and translating its texts, it runs the
' main form and closes both connections once that call returns.
Option Strict Off
Option Explicit On 
Imports System.Threading
Imports System.Windows.Forms
Imports ValsaRex.ClsConection

Module modeStart


    Friend AppPfad As String

    Friend ConSys As ClsConection
    Friend ConDB As ClsConection
    Friend Fl As New ClsFuncLib
    Friend Cnf As ClsConfiguration
    Friend Mu As clsMultiling
    Friend Mel As CMessage

    Friend gbl_ErrorBehandelt As Boolean

    Friend mNation As String = ""
    Friend mSprache As String = ""

    Friend MinDatum As Date = DateSerial(1900, 1, 1)
    Friend MaxDatum As Date = DateSerial(2070, 12, 31)

    Private silent As Boolean = True

    ''' <summary>
    ''' Nine slots; Main replaces the array with nine translated texts, and this order is the order
    ''' in which the error form receives them.
    ''' </summary>
    Private ErrorText(8) As String

    Public Function Main() As Integer

        If AppPrevInstance() Then
            Application.Exit()
            Exit Function
        End If

        Dim cid As String
        Dim i As Integer
        Dim cmd As String = Command()

        ' IndexOf is case-sensitive, so only an upper-case "SERVICE" anywhere in the command line
        ' turns silent off; the value is handed to StartWebres.
        If cmd.IndexOf("SERVICE") = -1 Then
            silent = True
        Else
            silent = False
        End If

        cid = "01"

        ' Exactly the two characters after "CID=" are taken, so "/CID=07 X" yields "07"; without
        ' the switch the default "01" stays.
        i = cmd.IndexOf("CID=")
        If i > -1 Then
            cid = cmd.Substring(i + 4, 2)
        End If

        AppPfad = Application.StartupPath
        ' Guarantees a trailing backslash so later code can append file names directly.
        If AppPfad.EndsWith("\") = False Then AppPfad = AppPfad & "\"

        Dim frm As Form1

        Try
            ' Write probe: a scratch file is created and removed again, and any failure ends Main
            ' before either connection is opened.
            Dim Temp As String = AppPfad & "Test.sta"
            If System.IO.File.Exists(Temp) Then
                System.IO.File.Delete(Temp)
            End If
            Dim FW As New System.IO.StreamWriter(Temp)
            FW.Write(" ")
            FW.Close()
            If System.IO.File.Exists(Temp) Then
                System.IO.File.Delete(Temp)
            End If
        Catch
            MsgBox("Zugriffsprobleme auf Laufwerk " & AppPfad & ". Das Programm kann nicht gestartet werden. Bitte wenden Sie sich an Ihren Systemadministrator!", MsgBoxStyle.Information, "Fehlermeldung")
            Exit Function
        End Try

        Call MakeConectionSys()
        Call MakeConectionDB()

        'Allgemeine Konfigurationsdaten laden:
        Cnf = New ClsConfiguration(cid)
        mSprache = Cnf.SystemSpracheWindows
        mNation = Cnf.NationKurzzeichen

        'Multilingverarbeitung initialisieren:
        Mu = New clsMultiling

        Mel = New CMessage()

        ' Registered before ErrorText is filled; the handler reads ErrorText when it runs.
        AddHandler Application.ThreadException, AddressOf ErrorHandler

        ErrorText = New String() _
        {Mu.TransText("Es ist ein Fehler aufgetreten. Bitte senden Sie das Fehlerprotokoll an SyreRio Solution. Sie helfen uns damit, zukünftig SyreRio noch zuverlässiger zu machen."), _
         Mu.TransText("Wenn eine Lösung des Problems vorliegt, erhalten Sie umgehend Hilfestellung. Beenden Sie danach das Programm und starten es erneut."), _
         Mu.TransText("Fehler ignorieren und weiter machen."), _
         Mu.TransText("Programm beenden und neu starten."), _
         Mu.TransText("Fehlerprotokoll zum Drucker senden."), _
         Mu.TransText("Fehlerprotokoll an SyreRio Solutions senden."), _
         Mu.TransText("Fehlermeldung"), _
         Mu.TransText("Die Fehlermeldung konnte nicht gesendet werden. Prüfen Sie bitte Ihre Internetverbindung!"), _
         Mu.TransText("Ein kurzer Hinweis über die letzte Aktion, die zu diesem Fehler geführt hat währe hilfreich. Wenn Sie Ihre E-Mail Adresse angeben, erhalten Sie Informationen über das weitere Vorgehen.")}

        frm = New Form1
        frm.StartWebres(silent)

        ' Reached only after StartWebres returns.
        Call ConSys.CloseConection()
        Call ConDB.CloseConection()

        If Not IsNothing(ConSys) Then ConSys = Nothing
        If Not IsNothing(ConDB) Then ConDB = Nothing
        If Not IsNothing(Fl) Then Fl = Nothing
        If Not IsNothing(Cnf) Then Cnf = Nothing
    End Function

    '----------------------------------------------------------------------
    '-- Testen, ob eine vorherige Instanz des Programms aktiv ist.       --
    '----------------------------------------------------------------------
    Private Function AppPrevInstance() As Boolean
        ' Counts processes sharing this executable's name, so more than one means another instance
        ' is running.
        If System.Diagnostics.Process.GetProcessesByName _
            (System.Diagnostics.Process.GetCurrentProcess.ProcessName).Length > 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub MakeConectionSys()

        Dim conStr As String

        Dim File As String = "ResigoSystem.UDL"

        ' A UDL file next to the program takes precedence; otherwise a Jet connection string is
        ' built with the password read from the application settings.
        If System.IO.File.Exists(AppPfad & File) Then
            conStr = "File Name = " & AppPfad & File
        Else
            conStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPfad & "ResiGoSystem.mdb;Jet OLEDB:Database Password=" & Configuration.ConfigurationManager.AppSettings("SystemDBPassword")
        End If
        ConSys = New ClsConection(conStr)
        Call ConSys.OpenConection()
    End Sub

    Private Sub MakeConectionDB()

        Dim conStr As String

        Dim File As String = "Resigo.UDL"

        If System.IO.File.Exists(AppPfad & File) Then
            conStr = "File Name = " & AppPfad & File
        Else
            conStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPfad & "ResiGo.mdb;Jet OLEDB:Database Password=" & Configuration.ConfigurationManager.AppSettings("DBPassword")
        End If
        ConDB = New ClsConection(conStr)
        Call ConDB.OpenConection()
    End Sub

    Private Sub ErrorHandler(ByVal sender As Object, ByVal t As ThreadExceptionEventArgs)
        ' A True flag means the current exception was already dealt with; it is reset so that only
        ' this one exception is skipped.
        If gbl_ErrorBehandelt Then
            gbl_ErrorBehandelt = False
            Exit Sub
        End If

        ' An open transaction on the system connection is rolled back before the error form
        ' appears, so partial changes are not kept.
        If Not IsNothing(ConSys) AndAlso ConSys.IsTransaction Then
            Call ConSys.TransactionRollBack()
        End If

        Dim myForm As FrmErrorPartner = New FrmErrorPartner()
        Dim result As Boolean = myForm.ErrorPartner(t, ErrorText)
        myForm.Close()

        ' When the error form returns True, the application exits; otherwise execution continues.
        If result Then Application.Exit()
    End Sub

End Module
