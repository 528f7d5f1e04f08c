' Starts the application: Main runs only when the command line contains LIZENZ. It resolves the
' base folder, checks that it can write there, opens the system database and builds the shared
' configuration, translation and message objects held in this module's fields. It then registers
' ErrorHandler and DialogEnde, shows the editor and runs a message loop with no main form, so
' closing the editor alone does not end it. Mu must exist before the error texts are translated,
' and ConSys is closed only after the loop returns.
Option Strict Off
Option Explicit On
Imports cDruckDocument
Friend Module modStart
#Region "Globale Schlüssel für URL Fehlerdocument"
       Friend MinDatum As Date = DateSerial(1900, 1, 1)

       Friend MaxDatum As Date = DateSerial(2070, 12, 31)
       Friend mNation As String = ""
       Friend mSprache As String = ""
#End Region
       Private ErrorText(8) As String


       Public AppPfad As String
       Friend iAppPfad As String
       Friend iAppPfadTemplate As String
       Friend ConSys As ClsConection
       Friend Fl As ClsFuncLib
       Friend Cnf As ClsConfiguration
       Friend Mu As clsMultiling
       Friend Mel As CMessage

       Friend gbl_ErrorBehandelt As Boolean

       Public Function Main() As Integer
           Dim LizenzParam As String

           LizenzParam = Microsoft.VisualBasic.Command()

           ' Without LIZENZ in the command line nothing is initialised, and Main returns its
           ' default value 0.
           If LizenzParam.IndexOf("LIZENZ") = -1 Then
           Else

               ' Basispfad setzen
               AppPfad = System.Windows.Forms.Application.StartupPath
               If Not AppPfad.EndsWith("\") Then AppPfad = AppPfad & "\"

               Dim T As System.IO.StreamReader
               Dim str_NetDrive As String = AppPfad & "NetDrive.Dat"
               Dim X As frmEditor

               ' If NetDrive.Dat exists and its first line is not empty, that line replaces the
               ' startup folder as the base path. For example, N:\Daten becomes N:\Daten\, so
               ' Layouts, Templates and the database are taken from there.
               If System.IO.File.Exists(str_NetDrive) Then
                   Dim str_GetString As String = "" ' Initialisieren

                   T = New System.IO.StreamReader(str_NetDrive) ' Datei öffnen
                   str_GetString = T.ReadLine() ' Einlesen
                   T.Close()

                   If str_GetString <> "" Then
                       AppPfad = str_GetString ' Einlesen des Laufwerks und setzen des Pfades

                       If Not AppPfad.EndsWith("\") Then AppPfad &= "\"
                   End If

               End If

               iAppPfad = AppPfad & "Layouts\"
               iAppPfadTemplate = AppPfad & "Templates\"

               ' Writes and deletes Test.sta to prove the base folder is writable. An IO or access
               ' error shows a message and stops start-up before any connection is opened.
               Try
                   Dim sTest As String = AppPfad & "Test.sta"
                   If System.IO.File.Exists(sTest) Then System.IO.File.Delete(sTest)
                   Dim W As IO.StreamWriter = New IO.StreamWriter(sTest)
                   W.Write(" ")
                   W.Close()
                   If System.IO.File.Exists(sTest) Then System.IO.File.Delete(sTest)
               Catch ex As Exception When TypeOf ex Is System.IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                   MsgBox("Zugriffsprobleme auf Laufwerk " & AppPfad & ". Das Programm kann nicht gestartet werden. Bitte wenden Sie sich an Ihren Systemadministrator!" & ex.Message, MsgBoxStyle.Information, "Fehlermeldung")
                   Exit Function
               End Try

               MakeConection()
               Cnf = New ClsConfiguration
               mSprache = Cnf.SystemSpracheWindows
               mNation = Cnf.NationKurzzeichen
               Mu = New clsMultiling
               Mel = New CMessage

               ' Only UI-thread exceptions reach ErrorHandler, and DialogEnde runs each time the
               ' message loop goes idle.
               AddHandler Application.ThreadException, AddressOf ErrorHandler
               AddHandler Application.Idle, AddressOf DialogEnde
               ErrorText(0) = Mu.TransText("Es ist ein Fehler aufgetreten. Bitte senden Sie das Fehlerprotokoll an SyreRio Solution. Sie helfen uns damit, zukünftig SyreRio noch zuverlässiger zu machen.")
               ErrorText(1) = Mu.TransText("Wenn eine Lösung des Problems vorliegt, erhalten Sie umgehend Hilfestellung. Beenden Sie danach das Programm und starten es erneut.")
               ErrorText(2) = Mu.TransText("Fehler ignorieren und weiter machen.")
               ErrorText(3) = Mu.TransText("Programm beenden und neu starten.")
               ErrorText(4) = Mu.TransText("Fehlerprotokoll zum Drucker senden.")
               ErrorText(5) = Mu.TransText("Fehlerprotokoll an SyreRio Solutions senden.")
               ErrorText(6) = Mu.TransText("Fehlermeldung")
               ErrorText(7) = Mu.TransText("Die Fehlermeldung konnte nicht gesendet werden. Prüfen Sie bitte Ihre Internetverbindung!")
               ErrorText(8) = Mu.TransText("Ein kurzer Hinweis über die letzte Aktion, die zu diesem Fehler geführt hat währe hilfreich. Wenn Sie Ihre E-Mail Adresse angeben, erhalten Sie Informationen über das weitere Vorgehen.")

               X = New frmEditor()

               ' SERVICE anywhere in the command line, e.g. LIZENZ SERVICE, switches the editor
               ' into service mode.
               If LizenzParam.IndexOf("SERVICE") > -1 Then
                   X.Service = True

               End If

               X.Show()

               ' Runs the message loop without a main form. It returns after Application.Exit, for
               ' instance from ErrorHandler.
               Application.Run()

               ConSys.CloseConection()
               If Not IsNothing(ConSys) Then ConSys = Nothing
               If Not IsNothing(Fl) Then Fl = Nothing
               If Not IsNothing(Cnf) Then Cnf = Nothing

           End If
       End Function
       ''' <summary>
       ''' A ResigoSystem.UDL file in the working folder takes precedence over the built-in Jet
       ''' connection string.
       ''' </summary>
       Private Sub MakeConection()
           ' Verbindungsparameter zusammensteln
           Dim sConnString As String
           Dim sUdlFile As String = "ResigoSystem.UDL"

           If System.IO.File.Exists(AppPfad & sUdlFile) Then
               sConnString = "File Name = " & AppPfad & sUdlFile
           Else
               ' Without the UDL file, the Jet database in the base folder is opened with the
               ' password from the SystemDBPassword app setting.
               sConnString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPfad & "ResiGoSystem.mdb;Jet OLEDB:Database Password=" & Configuration.ConfigurationManager.AppSettings("SystemDBPassword")
           End If

           ConSys = New ClsConection(sConnString)
           ConSys.OpenConection()
       End Sub
       Private Sub ErrorHandler(ByVal sender As Object, ByVal t As System.Threading.ThreadExceptionEventArgs)

           Dim bResponse As Boolean

           ' When gbl_ErrorBehandelt is set, the exception is passed over without a dialog and the
           ' flag is cleared, so one exception is skipped per setting.
           If gbl_ErrorBehandelt Then
               gbl_ErrorBehandelt = False
               Exit Sub
           End If

           ' An open transaction is rolled back before the dialog, so no partial write stays
           ' pending while the user decides.
           If Not IsNothing(ConSys) Then
               If ConSys.IsTransaction Then ConSys.TransactionRollBack()
           End If

           Dim X As FrmErrorPartner = New FrmErrorPartner
           bResponse = X.ErrorPartner(t, ErrorText)

           X.Close()

           ' A True answer from the error dialog ends the message loop, which lets Main close the
           ' connection.
           If bResponse Then
               Application.Exit()
           End If

       End Sub
       ''' <summary>
       ''' The dialogs end with Hide. Mono gives the windows that ShowDialog disabled back only when
       ''' the dialog is closed, so they are enabled here once the dialog above them is gone.
       ''' </summary>
       Friend Sub DialogEnde(ByVal sender As Object, ByVal e As EventArgs)
           ' Oben ends up as the last visible modal form in OpenForms order. With the editor and a
           ' shown FrmSpeichern, Oben is FrmSpeichern and only it is enabled. Once that dialog is
           ' hidden, Oben is Nothing and every open form, the editor included, is enabled again.
           Dim Oben As Form = Nothing
           For Each f As Form In Application.OpenForms
               If f.Modal AndAlso f.Visible Then Oben = f
           Next
           For Each f As Form In Application.OpenForms
               If Oben Is Nothing OrElse f Is Oben Then f.Enabled = True
           Next
       End Sub
   End Module
