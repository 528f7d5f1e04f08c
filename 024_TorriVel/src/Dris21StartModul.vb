' Starts the application and holds its shared state: the parameter object pp, the translation and
' message objects, the configuration and the date bounds other classes read. Initialisierung must
' run first: it sets TLS 1.2, requires the client ID on the command line, refuses a second running
' copy, checks that the data path is writable and that the databases open, and only then prepares
' the error texts. Unhandled UI-thread exceptions go to ErrorHandler, which shows the error dialog
' and may end the program. The account methods recompute stored balances, account first and guest
' second.
Imports UniNum.UNINUM
Imports System.IO
Imports System.Security.Authentication
Module Dris21StartModul
    Friend pp As clsDirs21Parameter
    Friend Mu As clsMultiling, Mel As CMessage
    Friend Fl As New FunctionLib
    Friend Const B1 As String = " "
    Friend cConfig As clsDirs21Config
    Friend DatinameConfig As String = ""
    Friend NichtFragen As Boolean = False
    Friend SQLStringSave As String = ""
    Friend Const SEMI As String = ";"
    ''' <summary>
    ''' MinDatum also marks whether a date has been set: ClsFreeRooms treats a Date not after it as
    ''' no day read yet.
    ''' </summary>
    Friend MinDatum As Date = DateSerial(1900, 1, 1), MaxDatum As Date = DateSerial(2070, 12, 31)
    ''' <summary>
    ''' Initialisierung fills slots 0 to 9, and ErrorHandler passes the whole array to the error
    ''' dialog.
    ''' </summary>
    Friend ErrorText(10) As String
    Private Const _Tls12 As SslProtocols = CType(&HC00, SslProtocols)
    Private Const Tls12 As Net.SecurityProtocolType = CType(_Tls12, Net.SecurityProtocolType)


    Friend Function Initialisierung() As Boolean
        Dim mInit As Boolean = True
        ' Set before any other step, so every connection opened later in the process uses this
        ' protocol.
        Net.ServicePointManager.SecurityProtocol = Tls12

        ' The whole command line becomes the client ID pp.CID; without one the program does not
        ' start.
        Dim CommandPar As String = Command()
        If CommandPar = "" Then
            mInit = False
            Return mInit
        End If

        ' Checked before any file or database access, so a second copy quits without touching
        ' either.
        Dim pevInst As Boolean = AppPrevInstance()
        If pevInst Then
            mInit = False
            Return mInit
        End If
        Application.EnableVisualStyles()
        Dim Neti As String = Application.StartupPath
        If Not Neti.EndsWith("\") Then Neti = Neti + "\"
        ' When NetDrive.Dat exists and its first line is not empty, that line replaces the program
        ' folder as the data path, with a trailing backslash added if missing.
        Dim cFile As String = Neti & "NetDrive.Dat"
        If IO.File.Exists(cFile) Then
            Dim Inhalt As String = ""
            Dim cr As New System.IO.StreamReader(cFile)
            Inhalt = cr.ReadLine
            If Inhalt <> "" Then
                Neti = Inhalt
                If Not Neti.EndsWith("\") Then Neti = Neti + "\"
            End If
            cr.Close()
        End If
        ' Mu does not exist yet, so the startup messages choose their language from the first two
        ' letters of the culture name; languages without a branch get English.
        Dim Sprache As String = Application.CurrentCulture.Name.Substring(0, 2)
        Dim Fehlertext As String, Fehler As String, Caption As String
        ' A test file is written and deleted to prove write access; any failure stops startup with
        ' a message naming the path.
        Try
            Dim Dateiname As String = Neti & "Test.sta"
            If IO.File.Exists(Dateiname) Then File.Delete(Dateiname)
            Dim Od As New StreamWriter(Dateiname)
            Od.Write(" ")
            Od.Close()
            If IO.File.Exists(Dateiname) Then File.Delete(Dateiname)
        Catch
            If Sprache = "de" Then
                Fehler = "Zugriffsprobleme auf Laufwerk "
                Fehlertext = ". Das Programm kann nicht gestartet werden. Bitte wenden Sie sich an Ihren Systemadministrator!"
                Caption = "Fehlermeldung"
            ElseIf Sprache = "es" Then
                Fehler = "Problemas de acceso a la unidad "
                Fehlertext = ". El programa no se puede iniciar. ¡Póngase en contacto con su administrador de sistema!"
                Caption = "Aviso de erro"
            ElseIf Sprache = "it" Then
                Fehler = "Problemi d’accesso a disco "
                Fehlertext = ". Impossibile avviare l’applicazione. Per favore contatti il suo amministratore di sistema!"
                Caption = "Messaggio errore"
            Else
                Fehler = "Access problems on disk drive "
                Fehlertext = ". The program cannot be started. Please, contact your system administrator!"
                Caption = "Error message"
            End If
            MessageBox.Show(Fehler & Neti & Fehlertext, Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        pp = New clsDirs21Parameter
        pp.CID = CommandPar
        DatinameConfig = pp.Path & "Dirs21Config.ini"
        Dim DBStatus As String = ""
        ' StatusSysDB is checked first; only when it is empty are Mu and Mel created and StatusDB
        ' checked. Startup returns whenever DBStatus is set, so the code after this block only
        ' runs with Mu created.
        If pp.StatusSysDB <> "" Then
            DBStatus = pp.StatusSysDB
        Else
            Mu = New clsMultiling
            If pp.StatusDB <> "" Then DBStatus = pp.StatusDB
            Mel = New CMessage
        End If
        If DBStatus <> "" Then
            If Sprache = "de" Then
                Fehler = "Zugriffsprobleme auf Datenbank."
                Caption = "Fehlermeldung"
            ElseIf Sprache = "es" Then
                Fehler = "Problemas de acceso a la unidad."
                Caption = "Aviso de erro"
            Else
                Fehler = "Access problems on Database."
                Caption = "Error message"
            End If
            MessageBox.Show(Fehler & DBStatus, Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            mInit = False
            Return mInit
        End If
        pp.Usersprache = pp.SystemSpracheNummer
        ' From here on, unhandled exceptions on the UI thread reach ErrorHandler instead of the
        ' default dialog.
        AddHandler Application.ThreadException, AddressOf ErrorHandler
        Dim nErr As Integer = 0
        ' Texts are translated into consecutive slots in a fixed order, with slot 2 left empty;
        ' moving a text changes the slot the error dialog receives it in.
        ErrorText(nErr) = Mu.TransText("Es ist ein Fehler aufgetreten. Bitte senden Sie uns das Fehlerprotokoll. " &
                                        "Sie helfen uns damit, zukünftig ZenlaZo noch zuverlässiger zu machen.")
        nErr = nErr + 1
        ErrorText(nErr) = Mu.TransText("Wenn eine Lösung des Problems vorliegt, erhalten Sie umgehend Hilfestellung. " &
                                        "Beenden Sie danach das Programm und starten es erneut.")
        nErr = nErr + 1
        ErrorText(nErr) = ""
        nErr = nErr + 1
        ErrorText(nErr) = Mu.TransText("Programm beenden und neu starten.")
        nErr = nErr + 1
        ErrorText(nErr) = Mu.TransText("Fehlerprotokoll zum Drucker senden.")
        nErr = nErr + 1
        ErrorText(nErr) = Mu.TransText("Fehlerprotokoll als E-Mail senden.")
        nErr = nErr + 1
        ErrorText(nErr) = Mu.TransText("Fehlermeldung")
        nErr = nErr + 1
        ErrorText(nErr) = Mu.TransText("Die Fehlermeldung konnte nicht gesendet werden. Prüfen Sie bitte Ihre Internetverbindung!")
        nErr = nErr + 1
        ErrorText(nErr) = Mu.TransText("Ein kurzer Hinweis über die letzte Aktion, die zu diesem Fehler geführt hat ist hilfreich. " &
                                       "Wenn Sie Ihre E-Mail Adresse angeben, erhalten Sie Informationen über " &
                                       "das weitere Vorgehen.")
        nErr = nErr + 1
        ErrorText(nErr) = Mu.TransText("E-Mail")
        pp.MakeSystemSpracheDisplay()
        pp.GetZusatzWebParameter()
        Return mInit
    End Function
    Private Function AppPrevInstance() As Boolean
        Dim strProcessName As String = Process.GetCurrentProcess().ProcessName

        ' The current process is in this list too, so more than one entry means another copy is
        ' running.
        Dim prcList() As Process = Process.GetProcessesByName(strProcessName)
        If prcList.Length > 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' ErrorBehandelt makes the handler skip one call: it is set when closing after an error
    ''' throws, and the next exception is then ignored and the flag cleared.
    ''' </summary>
    Private Sub ErrorHandler(ByVal sender As Object, ByVal t As Threading.ThreadExceptionEventArgs)
        If pp.ErrorBehandelt = True Then
            pp.ErrorBehandelt = False
            Exit Sub
        End If
        Dim Beenden As Boolean = False
        If Not IsNothing(pp) Then
            If pp.ConDB.IsTransaction = True Then

            End If

        End If
        Dim NewDlg As New FrmErrorPartner
        ' The Boolean returned by ErrorPartner decides whether the program is closed.
        Beenden = NewDlg.ErrorPartner(t, ErrorText)

        NewDlg.Close()
        Try
            If Beenden = True Then
                ' NichtFragen is set before FrmSylaza closes, so any code reading it during that
                ' close already sees True.
                NichtFragen = True
                FrmSylaza.Close()
                Application.Exit()
            End If
        Catch
            pp.ErrorBehandelt = True
        End Try
    End Sub

#Region "Methoden für die Konten"
    ''' <summary>
    ''' Guest IDs below 1 and negative account numbers leave the balances untouched.
    ''' </summary>
    Friend Sub SaldoEintragen(ByVal GastID As Integer, ByVal KontoNr As Integer)
        If GastID < 1 Or KontoNr < 0 Then
            Exit Sub
        End If
        SaldoEintragenTotal(GastID, KontoNr)
    End Sub

    Friend Sub SaldoEintragen(ByVal KontoNr As Integer)
        If KontoNr < 0 Then Exit Sub
        ' The owning guest is looked up from the account; a result of 0 or less stops before any
        ' update.
        Dim GastID As Integer = pp.ConDB.ExecuteSCInt("Select GastID FROM Konten WHERE KontoID=" & KontoNr.ToString & ";")
        If GastID <= 0 Then Exit Sub
        SaldoEintragenTotal(GastID, KontoNr)
    End Sub

    ''' <summary>
    ''' Writes the account balance first, then sums the stored balances of the guest's accounts, so
    ''' the guest total already includes the new value; swapping the steps would leave the guest one
    ''' update behind. Only bookings with Storno False count, and only accounts with Berechnet False
    ''' enter the guest total. Example: bookings of 50 and -20 give the account 30; with another
    ''' open account at 10 the guest gets 40.
    ''' </summary>
    Friend Sub SaldoEintragenTotal(ByVal GastID As Integer, ByVal KontoNr As Integer)
        Dim Sql As String, R As OleDb.OleDbDataReader
        Dim kSaldo As Decimal = 0

        ' Zunächst die Konten rauskriegen
        Sql = "SELECT Sum(GPreis) AS Saldo FROM Buchungen WHERE KontenID ={#} AND Storno ={!};"
        Sql = pp.ConDB.ImplantSQL(Sql, KontoNr, False)
        R = pp.ConDB.ReaderRead(Sql)
        If R.Read Then kSaldo = pp.ConDB.GetDec(0, R)
        pp.ConDB.ReaderClos(R)
        Sql = "UPDATE Konten SET Saldo={€} WHERE KontoID={#};"
        Sql = pp.ConDB.ImplantSQL(Sql, kSaldo, KontoNr)
        pp.ConDB.ExecuteNQ(Sql)
        Sql = pp.ConDB.ImplantSQL("SELECT SUM(Saldo) AS Saldo FROM Konten WHERE Berechnet={!} AND GastID={#};",
                                  False, GastID)
        R = pp.ConDB.ReaderRead(Sql)
        If R.Read Then kSaldo = pp.ConDB.GetDec(0, R)
        pp.ConDB.ReaderClos(R)
        Sql = "UPDATE Guests SET Saldo={€} WHERE GastID=" & GastID.ToString & ";"
        Sql = pp.ConDB.ImplantSQL(Sql, kSaldo)
        pp.ConDB.ExecuteNQ(Sql)
    End Sub
#End Region
#Region "enums"
    Friend Enum Gastarten
        Gast
        Besteller
        Gruppe
        Passant
        ''' <summary>
        ''' Sperre is fixed at 9, so values 4 to 8 belong to no member.
        ''' </summary>
        Sperre = 9
        ''' <summary>
        ''' The booking record of a reservation, stored as GastArt 1 like Besteller.
        ''' </summary>
        Buchung = 1
    End Enum
    ''' <summary>
    ''' Status of a booking read from Lanlavik, as stored in Lanlavik.mdb: the values of the
    ''' service's ReservationStatus (Active, Cancelled, NoShow, Modified).
    ''' </summary>
    Friend Enum D21ResStates
        NewEvent = 0
        CancelledEvent = 1
        NoShowEvent = 2
        ChangeEvent = 3
    End Enum
    Friend Enum HauptgruppenArten
        Logis
        Food
        Beverage
        NonFood
    End Enum
    ''' <summary>
    ''' KontoTypen lists the first four Gastarten in the same order, so their values 0 to 3 match.
    ''' </summary>
    Friend Enum KontoTypen
        Gast
        Besteller
        Gruppe
        Passant
    End Enum
    Friend Enum ZahlArten
        Bar
        Kreditkarte
        Debitor
        Scheck
        Gutschein
    End Enum

    Friend Enum Zahlerstatus
        GastZahlt
        BestellerZahlt
        ExtrasSelbst
    End Enum
    Friend Enum eBuchArten
        Artikel
        ''' <summary>
        ''' Gutschrift is fixed at 2, so no member has 1 and the members after it run 3 to 6.
        ''' </summary>
        Gutschrift = 2
        Auslage
        Tip
        aConto
        Gutschein
    End Enum
    Friend Enum eKundenArt
        Gast
        Firma
        Vermittler
        Anfrage
    End Enum

#End Region
End Module
