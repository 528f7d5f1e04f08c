''' <summary>
''' Start-up and shared services for the program. Main checks for a single instance and a
''' command-line flag. It resolves AppPfad (optionally redirected through NetDrive.Dat), proves the
''' folder is writable, opens the system, main and signature database connections, builds Cnf, Mu,
''' Mel and Fl, and installs the global exception handler. It then runs FrmDialog and closes the
''' connections when the dialog ends. The other members (account lookup, balance recalculation,
''' working date, INI access, problem log) use the module-level ConDB and Cnf, so they may only run
''' after Main has set those up. gbl_ErrorBehandelt lets code that has already reported an exception
''' keep ErrorHandler from reporting it again.
''' </summary>
Module ModStart
#Region "Deklarationen und Properties"

    ''' <summary>
    ''' Both conversions write their result in place into the destination string. Callers must
    ''' therefore pass a buffer at least as long as the source.
    ''' </summary>
    Private Declare Function CharToOem Lib "user32" Alias "CharToOemA" (ByVal lpszSrc As String, ByVal lpszDst As String) As Integer 'convert ANSI to ASCC
    Private Declare Function OemToChar Lib "user32" Alias "OemToCharA" (ByVal lpszSrc As String, ByVal lpszDst As String) As Integer 'convert ASCCII to ANSI
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' The return value is the number of characters copied into the StringBuilder. INIGetValue uses
    ''' it to cut the buffer to the real value.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As Text.StringBuilder, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
    Private Declare Function WritePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Private Declare Function GetPrivateProfileSection Lib "kernel32" Alias "GetPrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpReturnedString As Text.StringBuilder, ByVal nSize As Int32, ByVal lpFileName As String) As Int32

    ''' <summary>
    ''' These are fixed module-wide date bounds, 1 Jan 1900 and 31 Dec 2070, built once when the
    ''' module initialises.
    ''' </summary>
    Friend MinDatum As DateTime = DateSerial(1900, 1, 1)
    Friend MaxDatum As DateTime = DateSerial(2070, 12, 31)

    ''' <summary>
    ''' Main opens these in the order system, main database, signature database. Every query helper
    ''' below uses ConDB, and GetKonto and GetArbeitsdatum also need Cnf.
    ''' </summary>
    Friend ConSys As ClsConection
    Friend ConDB As ClsConection
    Friend ConSig As ClsConection
    Friend Fl As ClsFuncLib
    Friend Cnf As ClsConfiguration
    Friend Mu As clsMultiling
    Friend Mel As CMessage

    Friend AppPfad As String

    ''' <summary>
    ''' Both stay empty until Main fills them from Cnf, which happens after the database connections
    ''' are open.
    ''' </summary>
    Friend mNation As String = ""
    Friend mSprache As String = ""
    ''' <summary>
    ''' Main builds these INI paths under AppPfad, so they follow any NetDrive.Dat redirection.
    ''' </summary>
    Friend mIniDateinameKasse As String = ""
    Friend mIniDateiNameTelefon As String = ""
    Friend mKassenInterfaceUniversal As Boolean = False
    Friend mTelefonInterface As Boolean = False

    Friend ini As New clsIniDateien
    ''' <summary>
    ''' This stays empty unless LocalWorkstationID.INI exists in the local start folder.
    ''' </summary>
    Friend iWorkstationID As String = ""
    ''' <summary>
    ''' Nine texts, indexes 0 to 8. Main fills them and ErrorHandler hands the whole array to the
    ''' error form.
    ''' </summary>
    Dim ErrorText(8) As String

    ''' <summary>
    ''' This is a one-shot suppression flag. Main and the column comparer set it after handling an
    ''' exception themselves. ErrorHandler clears it and skips exactly one report.
    ''' </summary>
    Friend gbl_ErrorBehandelt As Boolean
    ''' <summary>
    ''' Set where the signature program is to keep the TSE open between requests; DalmeLin never
    ''' holds it, so each request lets it close.
    ''' </summary>
    Friend gbl_TSE_ConnectionHold As Boolean
    Friend gbl_LokalerExeStartPfad As String

    ''' <summary>
    ''' The members take the values 0 to 3 in declaration order.
    ''' </summary>
    Friend Enum KontoTypen
        Gast
        Besteller
        Gruppe
        Passant
    End Enum

    ''' <summary>
    ''' Gutschrift is pinned to 2, so no member has the value 1. Auslage through Gutschein continue
    ''' as 3 to 6.
    ''' </summary>
    Friend Enum eBuchArten
        Artikel
        Gutschrift = 2
        Auslage
        Tip
        aConto
        Gutschein
    End Enum

    Public Enum eTabelle
        ProcessUndBuchungen
        BillsUndBillItems
    End Enum

    Public Enum eStatus
        KeinFehler  'Kein Fehler aufgetreten
        TempAusfall 'Temporärer Ausfall der Störung
        PerAusfall  'Permanenter Ausfall der Störung
    End Enum

    ''' <summary>
    ''' Main writes this single space into Test.sta as its write probe.
    ''' </summary>
    Friend Const B1 As String = " "
#End Region

#Region "Hauptfunktion"
    ''' <summary>
    ''' The return value is never assigned, so every exit path, early or normal, returns 0.
    ''' </summary>
    Function Main() As Integer
        Application.EnableVisualStyles()

        ' The instance check runs before anything else, so a second copy ends without opening any
        ' database.
        If AppPrevInstance() Then
            Application.Exit()
            Exit Function
        End If

        ' Command() returns the raw argument string. IndexOf is case-sensitive, so without the
        ' exact text "LIZENZ" the program ends silently.
        Dim str As String = Command()
        If str.IndexOf("LIZENZ") = -1 Then
            Exit Function
        End If

        ' The company ID defaults to "01". Exactly two characters are taken after "CID=", so
        ' "CID=07" gives "07" and "CID=123" gives "12".
        Dim sCID As String = "01"
        Dim i As Integer = str.IndexOf("CID=")
        If i > -1 Then
            sCID = str.Substring(i + 4, 2)
        End If

        ' A trailing backslash is enforced so that file names can be appended directly, for
        ' example AppPfad & "ResiGo.mdb".
        AppPfad = Application.StartupPath
        If Not AppPfad.EndsWith("\") Then AppPfad &= "\"

        ' The unredirected start folder is kept here. LocalWorkstationID.INI is read from this
        ' folder, not from AppPfad.
        gbl_LokalerExeStartPfad = AppPfad

        ' If NetDrive.Dat exists, its first line, when not empty, replaces AppPfad. All databases,
        ' INI files and the problem log then move to that folder.
        Dim strFlashPfad As String = AppPfad & "NetDrive.Dat"

        If IO.File.Exists(strFlashPfad) Then
            Dim sInhalt As String = ""
            Dim FileObject As IO.StreamReader
            FileObject = New IO.StreamReader(strFlashPfad)
            sInhalt = FileObject.ReadLine
            FileObject.Close()
            If sInhalt <> "" Then
                AppPfad = sInhalt
                If Not AppPfad.EndsWith("\") Then AppPfad &= "\"
            End If
        End If

        ' Creating and deleting Test.sta checks that AppPfad is writable before any connection is
        ' tried. Only IOException and its subclasses are caught here.
        Try
            Dim sSchreibText As String = AppPfad & "Test.sta"
            If IO.File.Exists(sSchreibText) Then
                IO.File.Delete(sSchreibText)
            End If
            Dim file As System.IO.StreamWriter
            file = New System.IO.StreamWriter(sSchreibText)
            file.Write(B1)
            file.Close()
            If IO.File.Exists(sSchreibText) Then
                IO.File.Delete(sSchreibText)
            End If
        Catch ex As System.IO.IOException
            gbl_ErrorBehandelt = True
            Dim mText1, mText2, mText3 As String
            ' The language is chosen from the first two letters of the culture name: de, es, pt,
            ' pl or it, and English otherwise. The exception text is appended directly after the
            ' sentence.
            If Application.CurrentCulture.Name.Substring(0, 2) = "de" Then
                mText1 = "Zugriffsprobleme auf Laufwerk "
                mText2 = ". Das Programm kann nicht gestartet werden. Bitte wenden Sie sich an Ihren Systemadministrator!" & ex.Message
                mText3 = "Fehlermeldung"
            ElseIf Application.CurrentCulture.Name.Substring(0, 2) = "es" Then
                mText1 = "Problemas de acceso a la unidad "
                mText2 = ". El programa no se puede iniciar. ¡Póngase en contacto con su administrador de sistema!" & ex.Message
                mText3 = "Aviso de erro"
            ElseIf Application.CurrentCulture.Name.Substring(0, 2) = "pt" Then
                mText1 = "Problema de acesso à unidade "
                mText2 = ". Não é possível iniciar o programa. Por favor, contate o administrador do sistema!" & ex.Message
                mText3 = "Aviso de erro"
            ElseIf Application.CurrentCulture.Name.Substring(0, 2) = "pl" Then
                mText1 = "Problem z dostepem do dysku "
                mText2 = ". Nie mozna uruchomic programu. Prosze sie zwrócic do swojego administratora systemu!" & ex.Message
                mText3 = "Wystapil blad"
            ElseIf Application.CurrentCulture.Name.Substring(0, 2) = "it" Then
                mText1 = "Problemi d’accesso a disco "
                mText2 = ". Impossibile avviare l’applicazione. Per favore contatti il suo amministratore di sistema!" & ex.Message
                mText3 = "Messaggio errore"
            Else
                mText1 = "Access problems on disk drive "
                mText2 = ". The program cannot be started. Please, contact your system administrator!" & ex.Message
                mText3 = "Error message"
            End If
            MessageBox.Show(mText1 & AppPfad & mText2, mText3, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Jumping to EndProg skips all further setup, and Main returns 0.
            GoTo EndProg
        End Try

        ' The three connections are opened in this order. A failure in any of them produces the
        ' same database message, without saying which connection failed.
        Try
            MakeConectionSys()
            MakeConectionDB()
            MakeConectionSignatur()
        Catch ex As Exception
            gbl_ErrorBehandelt = True
            Dim mText1, mText2, mText3 As String
            ' Unlike the drive message above, this message has only German and Spanish texts.
            ' Every other culture gets English.
            If Application.CurrentCulture.Name.Substring(0, 2) = "de" Then
                mText1 = "Zugriffsprobleme auf Datenbank. "
                mText2 = "SyreRio kann keine Verbindung zur Datenbank herstellen. Bitte prüfen Sie die Netzwerkverbindung oder die Zugriffsrechte auf die Datenbank."
                mText3 = "Fehlermeldung"
            ElseIf Application.CurrentCulture.Name.Substring(0, 2) = "es" Then
                mText1 = "Problemas de acceso a la unidad."
                mText2 = "SyreRio no puede hacer conexión con el banco de datos. Compruebe la conexión de red o los derechos de acceso al banco de datos."
                mText3 = "Aviso de erro"
            Else
                mText1 = "Access problems on Database."
                mText2 = "SyreRio can produce no connection with the data bank. Please, check the network connection or the access rights for the data bank."
                mText3 = "Error message"
            End If
            MessageBox.Show(mText1 & mText2, mText3, MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo EndProg
        End Try

        ' Cnf is built from the two-character company ID. Its CID later filters the queries in
        ' GetKonto and GetArbeitsdatum.
        Cnf = New ClsConfiguration(sCID)

        mSprache = Cnf.SystemSpracheWindows
        mNation = Cnf.NationKurzzeichen

        Mu = New clsMultiling
        Mel = New CMessage
        Fl = New ClsFuncLib()
        ' The handler is attached only after Mu, Mel and Fl exist. Exceptions raised earlier are
        ' covered only by the local Try blocks above.
        AddHandler Application.ThreadException, AddressOf ErrorHandler
        '*************** Text aus .DLL anpassen
        ErrorText(0) = Mu.TransText("Es ist ein Fehler aufgetreten. Bitte senden Sie das Fehlerprotokoll an SyreRio Solution. Sie helfen uns damit, zukünftig SyreRio noch zuverlässiger zu machen.")
        ErrorText(1) = Mu.TransText("Wenn eine Lösung des Problems vorliegt, erhalten Sie umgehend Hilfestellung. Beenden Sie danach das Programm und starten es erneut.")
        ErrorText(2) = Mu.TransText("Fehler ignorieren und weiter machen.")
        ErrorText(3) = Mu.TransText("Programm beenden und neu starten.")
        ErrorText(4) = Mu.TransText("Fehlerprotokoll zum Drucker senden.")
        ErrorText(5) = Mu.TransText("Fehlerprotokoll an SyreRio Solutions senden.")
        ErrorText(6) = Mu.TransText("Fehlermeldung")
        ErrorText(7) = Mu.TransText("Die Fehlermeldung konnte nicht gesendet werden. Prüfen Sie bitte Ihre Internetverbindung!")
        ErrorText(8) = Mu.TransText("Ein kurzer Hinweis über die letzte Aktion, die zu diesem Fehler geführt hat währe hilfreich. Wenn Sie Ihre E-Mail Adresse angeben, erhalten Sie Informationen über das weitere Vorgehen.")

        mIniDateinameKasse = AppPfad & "SyreRioPOS.ini"
        mIniDateiNameTelefon = AppPfad & "SyreRioTEL.ini"

        ' This file is read from gbl_LokalerExeStartPfad, so the workstation ID stays local even
        ' when NetDrive.Dat redirects AppPfad.
        Dim sIniName As String = gbl_LokalerExeStartPfad & "LocalWorkstationID.INI"
        If IO.File.Exists(sIniName) Then
            Dim sSect As String = "Workstation"
            iWorkstationID = ini.INIGetValue(sIniName, sSect, "WorkstationID")
        End If

        ' Application.Run blocks until the dialog closes. Only then does the teardown below run.
        Dim FrmDialog As New FrmDialog
        Application.Run(FrmDialog)

        ConSys.CloseConection()
        ConDB.CloseConection()
        ConSig.CloseConection()

        If Not IsNothing(ConSys) Then
            ConSys = Nothing
        End If
        If Not IsNothing(ConDB) Then
            ConDB = Nothing
        End If
        If Not IsNothing(Fl) Then
            Fl = Nothing
        End If
        If Not IsNothing(Cnf) Then
            Cnf = Nothing
        End If

EndProg:
    End Function
    ''' <summary>
    ''' The count includes this process itself, so a value above 1 means another copy is running.
    ''' Any process with the same name counts, wherever it was started from.
    ''' </summary>
    Private Function AppPrevInstance() As Boolean
        If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then
            AppPrevInstance = True
        Else
            AppPrevInstance = False
        End If
    End Function


#End Region

#Region "Systemverbindungen"
    ''' <summary>
    ''' A ResigoSystem.UDL in AppPfad takes precedence over the built-in Jet connection string.
    ''' The Jet 4.0 OLE DB provider exists only for 32-bit processes.
    ''' </summary>
    Private Sub MakeConectionSys()

        ' "File Name = <path>" is the OLE DB connection-string form that loads the settings from a
        ' UDL file. The fallback password comes from the SystemDBPassword app setting.
        Dim ConString As String
        Dim Udl As String = "ResigoSystem.UDL"
        If (System.IO.File.Exists(AppPfad & Udl)) Then
            ConString = "File Name = " & AppPfad & Udl
        Else
            ConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPfad & "ResiGoSystem.mdb;Jet OLEDB:Database Password=" & Configuration.ConfigurationManager.AppSettings("SystemDBPassword")
        End If
        ConSys = New ClsConection(ConString)
        ConSys.OpenConection()
    End Sub
    ''' <summary>
    ''' This follows the same pattern as MakeConectionSys, using Resigo.UDL, ResiGo.mdb and the
    ''' DBPassword app setting.
    ''' </summary>
    Private Sub MakeConectionDB()
        Dim ConString As String
        Dim Udl As String = "Resigo.UDL"
        If (System.IO.File.Exists(AppPfad & Udl)) Then
            ConString = "File Name = " & AppPfad & Udl
        Else
            ConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPfad & "ResiGo.mdb;Jet OLEDB:Database Password=" & Configuration.ConfigurationManager.AppSettings("DBPassword")
        End If

        ConDB = New ClsConection(ConString)
        ConDB.OpenConection()
    End Sub
    ''' <summary>
    ''' The signature database has no UDL override. It is always ResiGoSignatur.mdb in AppPfad, with
    ''' the password from SignaturDBPassword.
    ''' </summary>
    Private Sub MakeConectionSignatur()
        Dim ConString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPfad & "ResiGoSignatur.mdb;Jet OLEDB:Database Password=" & Configuration.ConfigurationManager.AppSettings("SignaturDBPassword")
        ConSig = New ClsConection(ConString)
        ConSig.OpenConection()
    End Sub
#End Region

#Region "Globale Fehlerbehandlung"
    ''' <summary>
    ''' The handler runs for unhandled UI-thread exceptions. In order, it honours the one-shot flag,
    ''' rolls back an open transaction on ConSys only, then shows FrmErrorPartner. If the form
    ''' returns True, the application exits.
    ''' </summary>
    Private Sub ErrorHandler(ByVal sender As Object, ByVal t As System.Threading.ThreadExceptionEventArgs)

        If gbl_ErrorBehandelt Then
            gbl_ErrorBehandelt = False
            Exit Sub
        End If

        If Not IsNothing(ConSys) Then
            If ConSys.IsTransaction Then
                ConSys.TransactionRollBack()
            End If
        End If

        Dim FrmError As New FrmErrorPartner
        Dim Ende As Boolean = FrmError.ErrorPartner(t, ErrorText)
        FrmError.Close()
        If Ende = True Then
            Application.Exit()
        End If

    End Sub
#End Region

#Region "Ansi Ascii Konvertierung"
    ''' <summary>
    ''' The output buffer is pre-filled with spaces to the input's length, because CharToOem writes
    ''' in place. The result therefore has the same length as the input.
    ''' </summary>
    Function Ansi2Ascii(ByVal TextZeile As String) As String
        Dim mText As String = TextZeile
        Dim mZeile As String = Space(Len(mText))
        CharToOem(mText, mZeile)
        Ansi2Ascii = mZeile
    End Function
    Function Ascii2Ansi(ByVal TextZeile As String) As String
        Dim mText As String = TextZeile
        Dim mZeile As String = Space(Len(mText))
        OemToChar(mText, mZeile)
        Ascii2Ansi = mZeile
    End Function
#End Region

#Region "Neu für Ini Datei"
    ''' <summary>
    ''' This is a thin wrapper over WritePrivateProfileString, which creates the file, section or
    ''' key as needed. The return value is ignored.
    ''' </summary>
    Sub INISetValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String, ByVal Value As String)
        WritePrivateProfileString(Sect, Key, Value, IniName)
    End Sub
    ''' <summary>
    ''' The buffer holds 255 characters, so longer values come back truncated. A missing key returns
    ''' an empty string, because the default is empty and rc is then 0.
    ''' </summary>
    Function INIGetValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As String
        Dim rc As Int32
        Dim buffer As New Text.StringBuilder(255)
        rc = GetPrivateProfileString(Sect, Key, "", buffer, buffer.Capacity, IniName)
        INIGetValue = buffer.ToString.Substring(0, rc)
    End Function
    Sub INIDeleteKey(ByVal IniName As String, ByVal Sect As String, ByVal Key As String)
        Dim rc As Integer
        rc = WritePrivateProfileString(Sect, Key, "", IniName)
    End Sub
    Sub INIDeleteSection(ByVal IniName As String, ByVal Sect As String)
        Dim rc As Integer
        rc = WritePrivateProfileString(Sect, "", "", IniName)
    End Sub
#End Region

#Region "Konto ermitteln"
    ''' <summary>
    ''' Returns the open (unbilled) account to charge for a guest, creating one where the rules
    ''' allow. A missing or inactive guest gives 0. A payer status of 1 routes to the group guest
    ''' that shares the same ReservNr. A payer status of 0 without an account gets a new account of
    ''' its own.
    ''' </summary>
    Function GetKonto(ByVal GastID As Integer) As Integer
        Dim KontoNr As Integer
        Dim SQL As String
        Dim Drd As OleDb.OleDbDataReader
        Dim ZahlerStatus As Integer = 0
        Dim GastIDGruppe As Integer = 0
        Dim Reservnr As String = ""
        Dim Anrede As String = ""
        Dim Titel As String = ""
        Dim Vorname As String = ""
        Dim Name1 As String = ""
        Dim Name2 As String = ""
        Dim Strasse As String = ""
        Dim Nation As String = ""
        Dim PLZ As String = ""
        Dim Ort As String = ""
        Dim Land As String = ""
        Dim LandKurz As String = ""
        Dim NationKurz As String = ""

        KontoNr = 0

        ' This confirms the guest exists. A result of 0 ends the lookup with 0.
        SQL = ConDB.ImplantSQL("SELECT GastID FROM Guests WHERE GastID={#};", GastID)
        GastID = ConDB.ExecuteSCInt(SQL)

        If GastID = 0 Then Return 0

        'Konto des Gastes
        SQL = "SELECT Guests.ZahlerStatus, Guests.ReservNr, Konten.KontoID FROM Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID " &
              "WHERE Guests.GastID={#} AND Konten.Berechnet={!} AND Guests.CID={$} AND Guests.GInaktiv={!};"
        ' The query looks for an unbilled account of this active guest in the current company. If
        ' several rows match, the last one read wins.
        SQL = ConDB.ImplantSQL(SQL, GastID, False, Cnf.CID, False)
        Drd = ConDB.ReaderRead(SQL)
        While Drd.Read
            ZahlerStatus = ClsFuncLib.GetInt(0, Drd)
            Reservnr = ClsFuncLib.GetString(1, Drd)
            KontoNr = ClsFuncLib.GetInt(2, Drd)
        End While
        ConDB.ReaderClos(Drd)

        ' Even without an account, ZahlerStatus and ReservNr are still needed to decide whether
        ' the charge goes to the group.
        If KontoNr = 0 Then
            SQL = "SELECT Guests.ZahlerStatus, Guests.ReservNr FROM Guests WHERE Guests.GastID={#} AND Guests.CID={$} AND Guests.GInaktiv={!};"
            SQL = ConDB.ImplantSQL(SQL, GastID, Cnf.CID, False)
            Drd = ConDB.ReaderRead(SQL)
            While Drd.Read
                ZahlerStatus = ClsFuncLib.GetInt(0, Drd)
                Reservnr = ClsFuncLib.GetString(1, Drd)
            End While
            ConDB.ReaderClos(Drd)
        End If

        'Gruppen ID ermitteln
        If ZahlerStatus = 1 Then
            ' The group is the guest with GastArt=1 under the same ReservNr, and only the first
            ' row is used. If no row is found, KontoNr keeps the guest's own account from the
            ' earlier query.
            SQL = "SELECT Konten.KontoID, Guests.GastID FROM Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID " &
                  "WHERE Guests.CID={$} AND Guests.ReservNr={$} AND Guests.GastArt=1 AND Konten.Berechnet={!} AND Guests.GInaktiv={!};"
            SQL = ConDB.ImplantSQL(SQL, Cnf.CID, Reservnr, False, False)
            Drd = ConDB.ReaderRead(SQL)
            If Drd.Read Then
                KontoNr = ClsFuncLib.GetInt(0, Drd)
                GastIDGruppe = ClsFuncLib.GetInt(1, Drd)
            End If
            ConDB.ReaderClos(Drd)

            'GastID der Gruppe ermitteln
            If GastIDGruppe = 0 Or KontoNr = 0 Then
                SQL = "SELECT Guests.GastID FROM Guests WHERE Guests.CID={$} AND Guests.ReservNr={$} AND Guests.GastArt=1 AND Guests.GInaktiv={!};"
                SQL = ConDB.ImplantSQL(SQL, Cnf.CID, Reservnr, False)
                Drd = ConDB.ReaderRead(SQL)
                If Drd.Read Then
                    GastIDGruppe = ClsFuncLib.GetInt(0, Drd)
                End If
                ConDB.ReaderClos(Drd)
            End If

            'Neues Konto eintragen
            If KontoNr = 0 And GastIDGruppe <> 0 Then
                ' A new account is created for the group guest by copying its name and address
                ' fields. If no group guest exists, nothing is created and the current KontoNr is
                ' returned.
                SQL = "SELECT Anrede, Titel, Vorname, Name1, Name2, Strasse, Nation, PLZ, Ort, Land, LandKurz, NationKurz FROM Guests WHERE GastID={#};"
                SQL = ConDB.ImplantSQL(SQL, GastIDGruppe)
                Drd = ConDB.ReaderRead(SQL)
                If Drd.Read Then
                    Anrede = ClsFuncLib.GetString(0, Drd)
                    Titel = ClsFuncLib.GetString(1, Drd)
                    Vorname = ClsFuncLib.GetString(2, Drd)
                    Name1 = ClsFuncLib.GetString(3, Drd)
                    Name2 = ClsFuncLib.GetString(4, Drd)
                    Strasse = ClsFuncLib.GetString(5, Drd)
                    Nation = ClsFuncLib.GetString(6, Drd)
                    PLZ = ClsFuncLib.GetString(7, Drd)
                    Ort = ClsFuncLib.GetString(8, Drd)
                    Land = ClsFuncLib.GetString(9, Drd)
                    LandKurz = ClsFuncLib.GetString(10, Drd)
                    NationKurz = ClsFuncLib.GetString(11, Drd)
                End If
                ConDB.ReaderClos(Drd)

                Dim aKonto As New ClsKonto
                With aKonto
                    .Anrede = Anrede
                    .Titel = Titel
                    .Vorname = Vorname
                    .Name1 = Name1
                    .Name2 = Name2
                    .Strasse = Strasse
                    .Nation = Nation
                    .PLZ = PLZ
                    .Ort = Ort
                    .Land = Land
                    .LandKurz = LandKurz
                    .NationKurz = NationKurz
                    .GastID = GastIDGruppe
                End With
                aKonto.SaveKonto(False)
                KontoNr = aKonto.KontoNr
            End If

            ' With ZahlerStatus 1 the function always returns here. The code below never runs for
            ' group payers.
            Return KontoNr
        End If

        ' Only ZahlerStatus 0 creates an account for the guest itself. Any other status with no
        ' account returns 0.
        If ZahlerStatus = 0 And KontoNr = 0 Then
            SQL = "SELECT Anrede, Titel, Vorname, Name1, Name2, Strasse, Nation, PLZ, Ort, Land, LandKurz, NationKurz FROM Guests WHERE GastID={#};"
            SQL = ConDB.ImplantSQL(SQL, GastID)
            Drd = ConDB.ReaderRead(SQL)
            If Drd.Read Then
                Anrede = ClsFuncLib.GetString(0, Drd)
                Titel = ClsFuncLib.GetString(1, Drd)
                Vorname = ClsFuncLib.GetString(2, Drd)
                Name1 = ClsFuncLib.GetString(3, Drd)
                Name2 = ClsFuncLib.GetString(4, Drd)
                Strasse = ClsFuncLib.GetString(5, Drd)
                Nation = ClsFuncLib.GetString(6, Drd)
                PLZ = ClsFuncLib.GetString(7, Drd)
                Ort = ClsFuncLib.GetString(8, Drd)
                Land = ClsFuncLib.GetString(9, Drd)
                LandKurz = ClsFuncLib.GetString(10, Drd)
                NationKurz = ClsFuncLib.GetString(11, Drd)
            End If
            ConDB.ReaderClos(Drd)

            Dim aKonto As New ClsKonto
            With aKonto
                .Anrede = Anrede
                .Titel = Titel
                .Vorname = Vorname
                .Name1 = Name1
                .Name2 = Name2
                .Strasse = Strasse
                .Nation = Nation
                .PLZ = PLZ
                .Ort = Ort
                .Land = Land
                .LandKurz = LandKurz
                .NationKurz = NationKurz
                .GastID = GastID
            End With

            ' The new account number is read from aKonto after SaveKonto.
            aKonto.SaveKonto(False)
            KontoNr = aKonto.KontoNr
        End If
        Return KontoNr

    End Function
#End Region

#Region "Saldo-Neuberechnung Total bei Konto"
    ''' <summary>
    ''' Recalculates balances in two steps. The first is the account balance, the sum of Epreis
    ''' times Anzahl over non-cancelled bookings. The second is the guest balance, the sum of all
    ''' the guest's unbilled account balances. The account must be updated first so the guest sum
    ''' includes its new value. Example: bookings 2×5.00 and 1×−3.00 give 7.00, and with another
    ''' open account at 10.00 the guest gets 17.00.
    ''' </summary>
    Public Sub SaldoEintragenTotal(ByVal GastID As Integer, ByVal KontoNr As Integer)

        Dim SQL As String
        Dim Saldo As Decimal = 0
        Dim Drd As OleDb.OleDbDataReader

        SQL = "SELECT Sum([Epreis]*[Anzahl]) AS Saldo FROM Buchungen WHERE KontenID ={#} AND Storno ={!};"
        SQL = ConDB.ImplantSQL(SQL, KontoNr, False)
        Drd = ConDB.ReaderRead(SQL)
        If Drd.Read Then
            Saldo = CDec(ClsFuncLib.GetDbl(0, Drd))
        End If

        ConDB.ReaderClos(Drd)

        SQL = "UPDATE Konten SET Saldo={€} WHERE KontoID={#};"
        SQL = ConDB.ImplantSQL(SQL, Saldo, KontoNr)
        ConDB.ExecuteNQ(SQL)

        SQL = ConDB.ImplantSQL("SELECT SUM(Saldo) AS Saldo FROM Konten WHERE Berechnet={!} AND GastID={#};", False, GastID)

        Drd = ConDB.ReaderRead(SQL)
        If Drd.Read Then
            Saldo = ClsFuncLib.GetDec(0, Drd)
        End If
        ConDB.ReaderClos(Drd)

        ' GastID is concatenated into the text directly. Only Saldo is inserted through
        ' ImplantSQL.
        SQL = "UPDATE Guests SET Saldo={€} WHERE GastID=" & GastID.ToString & ";"
        SQL = ConDB.ImplantSQL(SQL, Saldo)
        ConDB.ExecuteNQ(SQL)

    End Sub
#End Region

#Region "Arbeitsdatum ermitteln"
    ''' <summary>
    ''' If no company row matches Cnf.CID, Cnf.Arbeitsdatum keeps its previous value.
    ''' </summary>
    Public Sub GetArbeitsdatum()
        Dim SQL As String

        SQL = "SELECT Arbeitsdatum FROM Companys WHERE CID ={$}; "
        SQL = ConDB.ImplantSQL(SQL, Cnf.CID)
        Dim Drd As OleDb.OleDbDataReader = ConDB.ReaderRead(SQL)
        If Drd.Read Then
            Cnf.Arbeitsdatum = ClsFuncLib.GetDate(0, Drd)
        End If
        ConDB.ReaderClos(Drd)

    End Sub
#End Region

#Region "Problemlog Schreiben"
    ''' <summary>
    ''' Each call appends one line of date, time and text to ProblemLog.txt in AppPfad, creating the
    ''' file if needed. Date and time use the current culture's formats.
    ''' </summary>
    Public Sub SchreibProblemLog(ByVal LogText As String)
        Dim w As IO.StreamWriter = IO.File.AppendText(AppPfad & "ProblemLog.txt")
        w.WriteLine("{0} {1} {2}", DateTime.Now.ToShortDateString, DateTime.Now.ToLongTimeString, LogText)
        w.Flush()
        w.Close()
    End Sub
#End Region

End Module
