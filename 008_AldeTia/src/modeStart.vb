''' <summary>
''' Starts the program: it refuses to run a second copy, requires a LIZENZ command-line switch,
''' checks that the program folder is writable, opens the two database connections and builds the
''' shared configuration, translation and message objects. It then runs the main form until it
''' returns and afterwards closes the connections and clears the globals. The globals declared here
''' are shared with the rest of the program. Unhandled UI-thread exceptions go to ErrorHandler,
''' which rolls back any open system-database transaction and lets the user choose whether to quit.
''' </summary>
Module modeStart

#Region "Private Variablen"

    ' Enthält die Fehlermeldungen, mehrsprachigkeitsfähig
    Private ErrorText(8) As String
    ''' <summary>
    ''' Set in Main from the command line: True when SERVICE is absent, False when it is present,
    ''' then handed to StartWebres.
    ''' </summary>
    Private silent As Boolean = True
#End Region
#Region "Globale Variablen"

    Friend MinDatum As Date = DateSerial(1900, 1, 1)
    Friend MaxDatum As Date = DateSerial(2070, 12, 31)
    Friend mNation As String = ""
    Friend mSprache As String = ""
    ''' <summary>
    ''' Created when the module loads and set to Nothing at the end of Main.
    ''' </summary>
    Friend Fl As New ClsFuncLib
    Friend AppPfad As String
    Friend ConSys As ClsConection
    Friend ConDB As ClsConection
    Friend Cnf As ClsConfiguration
    Friend Mu As clsMultiling
    Friend Mel As CMessage
#End Region

#Region "Properties"

    ''' <summary>
    ''' When True, ErrorHandler ignores the next exception once and clears the flag.
    ''' </summary>
    Friend gbl_ErrorBehandelt As Boolean

#End Region
#Region "Funktionen"

    'Wird nur gestartet, wenn das Programm vom Start aktiviert wurde
    Public Function Main() As Integer

        'Prüfen ob die Software bereits in einer anderen Instanz läuft
        If AppPrevInstance() Then
            ' A second copy quits here without opening any connection.
            System.Windows.Forms.Application.Exit()
        Else
            'Überprüft ob LIZENZ übergeben wurde.
            Dim ln As String
            ln = Command() 'Übergabeparameter LICENSE
            ' Without LIZENZ anywhere in the command line, Main returns without starting anything.
            If ln.IndexOf("LIZENZ") <> -1 Then 'Lizenzdatei wurde übergeben, OK, starten
                If ln.IndexOf("SERVICE") = -1 Then 'is ned da, d.h. nicht als Service laufen lassen
                    silent = True
                Else
                    silent = False
                End If

                Dim LizNr As String
                ' Default licence number. For "LIZENZ CID=07", IndexOf finds the C, and +4 skips
                ' "CID=", so the two characters "07" are taken.
                LizNr = "01"
                Dim ind As Integer
                ind = ln.IndexOf("CID=")
                If ind > -1 Then
                    LizNr = ln.Substring(ind + 4, 2)
                End If

                AppPfad = System.Windows.Forms.Application.StartupPath
                ' The trailing backslash lets file names be appended directly, so "C:\App" becomes
                ' "C:\App\Test.sta".
                If Not AppPfad.EndsWith("\") Then AppPfad &= "\"
                ' Creates and deletes a one-character file, so any missing write permission
                ' surfaces here and not later.
                Try 'TESTET OB SKHREIBRECHTE DA SIND
                    Dim Testfile As String = AppPfad & "Test.sta"
                    If System.IO.File.Exists(Testfile) Then System.IO.File.Delete(Testfile)
                    Dim mySW As New System.IO.StreamWriter(Testfile)
                    mySW.Write(" ")
                    mySW.Close()
                    If System.IO.File.Exists(Testfile) Then System.IO.File.Delete(Testfile)
                Catch
                    MsgBox("Zugriffsprobleme auf Laufwerk " & AppPfad & ". Das Programm kann nicht gestartet werden. Bitte wenden Sie sich an Ihren Systemadministrator!", MsgBoxStyle.Information, "Fehlermeldung")
                    ' Exits before any connection is opened, so nothing needs closing.
                    Exit Function
                End Try

                'Datenbankenverbindung herstellen
                MakeConectionSys()
                MakeConectionDB()

                'Zuerst die Konfigurationsdatei herstellen.
                Cnf = New ClsConfiguration(LizNr)

                ' Cnf must exist before these values are read, so its construction has to come
                ' first.
                mSprache = Cnf.SystemSpracheWindows
                mNation = Cnf.NationKurzzeichen

                'Ressourcen für das Modul
                Mu = New clsMultiling
                Mel = New CMessage


                'Event-Handler instanzieren - wird danach automatisch aufgerufen
                AddHandler System.Windows.Forms.Application.ThreadException, New System.Threading.ThreadExceptionEventHandler(AddressOf ErrorHandler)

                ' The slot order is fixed because the whole array is passed to ErrorPartner. Mu
                ' must already exist to translate the texts.
                ErrorText(0) = Mu.TransText("Es ist ein Fehler aufgetreten. Bitte senden Sie das Fehlerprotokoll an SyreRio Solution. Sie helfen uns damit, zukünftig SyreRio noch zuverlässiger zu machen.")
                ErrorText(1) = Mu.TransText("Wenn eine Lösung des Problems vorliegt, erhalten Sie umgehend Hilfestellung. Beenden Sie danach das Programm und starten es erneut.")
                ErrorText(2) = Mu.TransText("Fehler ignorieren und weiter machen.")
                ErrorText(3) = Mu.TransText("Programm beenden und neu starten.")
                ErrorText(4) = Mu.TransText("Fehlerprotokoll zum Drucker senden.")
                ErrorText(5) = Mu.TransText("Fehlerprotokoll an SyreRio Solutions senden.")
                ErrorText(6) = Mu.TransText("Fehlermeldung")
                ErrorText(7) = Mu.TransText("Die Fehlermeldung konnte nicht gesendet werden. Prüfen Sie bitte Ihre Internetverbindung!")
                ErrorText(8) = Mu.TransText("Ein kurzer Hinweis über die letzte Aktion, die zu diesem Fehler geführt hat währe hilfreich. Wenn Sie Ihre E-Mail Adresse angeben, erhalten Sie Informationen über das weitere Vorgehen.")

                'Hauptform erzeugen
                Dim f As New FrmWebRes


                'starten
                f.StartWebres(silent)

                'Verbindung freigeben
                Call ConSys.CloseConection()
                ' Reached only after StartWebres returns, so both connections stay open for the
                ' whole run of the main form.
                Call ConDB.CloseConection()

                'Objekte freigeben
                If Not IsNothing(ConSys) Then ConSys = Nothing
                If Not IsNothing(ConDB) Then ConDB = Nothing
                If Not IsNothing(Fl) Then Fl = Nothing
                If Not IsNothing(Cnf) Then Cnf = Nothing
            End If

        End If
    End Function

    ''' <summary>
    ''' The process list includes the current process, so a count above one means another process
    ''' with the same name is running. Two copies give a length of 2 and so True.
    ''' </summary>
    Private Function AppPrevInstance() As Boolean
        Dim procArray() As Process
        procArray = System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)
        If procArray.Length > 1 Then Return True Else Return False
    End Function

    Private Sub MakeConectionSys()
        Dim DBLokation As String
        Const FName As String = "ResigoSystem.UDL"

        ' An existing UDL file in the program folder takes precedence. Otherwise a Jet connection
        ' string to the .mdb file is built, with the password from the app setting
        ' SystemDBPassword.
        If System.IO.File.Exists(AppPfad & FName) Then
            DBLokation = "File Name = " & AppPfad & FName
        Else
            DBLokation = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                        "Data Source=" & AppPfad & "ResiGoSystem.mdb;" & _
                        "Jet OLEDB:Database Password=" & Configuration.ConfigurationManager.AppSettings("SystemDBPassword")
        End If
        ' The connection is opened immediately and kept in the shared ConSys.
        ConSys = New ClsConection(DBLokation)
        ConSys.OpenConection()
    End Sub

    Private Sub MakeConectionDB()
        Dim DBLokation As String
        Const FName As String = "Resigo.UDL"

        ' Same scheme as MakeConectionSys, but with its own UDL and .mdb names and the DBPassword
        ' setting.
        If System.IO.File.Exists(AppPfad & FName) Then
            DBLokation = "File Name = " & AppPfad & FName
        Else
            DBLokation = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                        "Data Source=" & AppPfad & "ResiGo.mdb;" & _
                        "Jet OLEDB:Database Password=" & Configuration.ConfigurationManager.AppSettings("DBPassword")
        End If
        ConDB = New ClsConection(DBLokation)
        ConDB.OpenConection()

    End Sub

    'Behandelt die Fehler während der Ausführung
    Private Sub ErrorHandler(ByVal sender As Object, ByVal t As System.Threading.ThreadExceptionEventArgs)

        'Fehler wurde bereits durch Message behandelt und manuell ausgelöst
        If gbl_ErrorBehandelt Then
            ' Clearing the flag means only that one exception, already reported elsewhere, is
            ' skipped.
            gbl_ErrorBehandelt = False
            Exit Sub
        End If

        ' AndAlso skips the check when ConSys is Nothing. Only the system connection's transaction
        ' is rolled back, and this happens before the dialog appears.
        If Not IsNothing(ConSys) AndAlso ConSys.IsTransaction Then ConSys.TransactionRollBack()

        Dim myError As New FrmErrorPartner
        Dim BeendenApp As Boolean

        ' Shows the error dialog with the translated texts. It returns True when the application
        ' should end.
        BeendenApp = myError.ErrorPartner(t, ErrorText)
        myError.Close()

        If BeendenApp Then System.Windows.Forms.Application.Exit()
    End Sub

#End Region


End Module
