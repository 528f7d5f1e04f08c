' Loads a sales article from an OLE DB database by its internet ID, holds the fields of a web
' reservation, and keeps the global state and startup and error handling of the web program.
' Initialisierung must run first. It allows only one running process, picks a working drive from
' the startup folder or the first line of NetDrive.Dat, and checks that it can write there. It
' then creates the shared pp, Mu and Mel objects and installs a thread exception handler.
' ClsWebArtikel reads through pp.ConDB using pp.CID, so it needs that setup to have succeeded.
Imports System.Data.OleDb
Imports System.IO

''' <summary>
''' Holds one article row joined to its main group. The row is read once, in the constructor, and
''' Geladen reports whether a row matched.
''' </summary>
Public Class ClsWebArtikel
#Region "Variablen"
  Private mArtikel As String = ""
  Private mBezeichnung As String = ""
  Private mHauptgruppe As String = ""
  Private mRechnungZusatztext As String = ""
  Private mBestaetigungZusatztext As String = ""
  Private mHauptgrRechnungsTex As String = ""
  ''' <summary>
  ''' Logis is enum value 0, so an article that was never loaded reports Logis.
  ''' </summary>
  Private mHauptgrBereich As HauptgruppenArten = HauptgruppenArten.Logis
  Private mMwstKey As Integer = 0
  Private mMwstKeyZusatz As Integer = 0
  Private mBasispreis As Decimal = 0
  Private mBasispreisAB As Decimal = 0
  Private mBasisPreisAbDatum As Date = MinDatum
  Private mRabatt As Boolean = False
  Private mFixpreis As Boolean = False
  Private mProPerson As Boolean = False
  Private mFS As Boolean = False
  Private mMEan As Boolean = False
  Private mMEab As Boolean = False
  Private mSO As Boolean = False
  Private mAE As Boolean = False
  Private mPauschale As Boolean = False
  Private mInternetID As Integer = 0
  ''' <summary>
  ''' Only LoadArtikel sets this to True, from inside its read loop, so it stays False when no row
  ''' matches.
  ''' </summary>
  Private mGeladen As Boolean = False
#End Region
#Region "Methoden"
  ''' <summary>
  ''' An InternetID of 0 skips the query, leaving every field at its default and Geladen False.
  ''' </summary>
  Friend Sub New(ByVal InternetID As Integer)
    MyBase.New()
    mInternetID = InternetID
    mGeladen = False
    If mInternetID <> 0 Then
      LoadArtikel()
      ' Clearing mArtikel when nothing was read keeps Artikel empty for an unloaded article.
      If mGeladen = False Then
        mArtikel = ""
      End If
    End If
  End Sub

  ''' <summary>
  ''' The numeric indexes passed to the Get calls below follow the column order of Felder, from
  ''' Artikel_ID at 0 to HGRechtext at 22. Reordering or inserting a column means remapping every
  ''' index.
  ''' </summary>
  Private Sub LoadArtikel()
    Dim Felder As String = "Artikel.Artikel_ID, Artikel.HauptGruppen_ID, Artikel.Bezeichnung, " _
                         & "Artikel.MwStKey, Artikel.MwStKeyZusatz, Artikel.BasisPreis, Artikel.AbDatum, " _
                         & "Artikel.BasisPreisAb, Artikel.Rabatt, Artikel.FixPreis, Artikel.FS, " _
                         & " Artikel.MEan, Artikel.MEab, Artikel.AE, Artikel.SO, Artikel.ProPerson, " _
                         & "Artikel.Zusatztext, Artikel.ztBestaetigung, Artikel.ztRechnung, Artikel.Pauschale," _
                         & "Artikel.InternetID, Hauptgruppen.Bereich, Hauptgruppen.Bezeichnung AS HGRechtext"
    Dim myString As String = "SELECT " & Felder & " FROM Hauptgruppen " _
               & "INNER JOIN Artikel ON Hauptgruppen.Hauptgruppen_ID = Artikel.HauptGruppen_ID " _
               & "WHERE Artikel.CID={$} AND Artikel.InternetID={#};"
    ' The {$} and {#} markers are filled by ImplantSQL from pp.CID and mInternetID.
    myString = pp.ConDB.ImplantSQL(myString, pp.CID, mInternetID)
    Dim myReader As OleDbDataReader = pp.ConDB.ReaderRead(myString)
    Dim myConOleDB As clsConnectionOleDB
    Dim Textfeld As String
    Dim ReKZ As Boolean
    Dim BeKZ As Boolean
    ' With zero rows the loop is skipped; with several rows each one overwrites the fields, so the
    ' last row wins.
    While myReader.Read
      myConOleDB = pp.ConDB
      ReKZ = myConOleDB.GetBool(18, myReader)
      BeKZ = myConOleDB.GetBool(17, myReader)
      Textfeld = myConOleDB.GetString(16, myReader)
      ' Routing of Zusatztext: the ztRechnung flag puts it on the invoice only, and ztBestaetigung
      ' puts it on the confirmation only. If both flags are set, the second block runs last, so
      ' only the confirmation keeps the text. With neither flag, non-empty text goes to both.
      If ReKZ Then
        mRechnungZusatztext = Textfeld
        mBestaetigungZusatztext = ""
      End If
      If BeKZ Then
        mRechnungZusatztext = ""
        mBestaetigungZusatztext = Textfeld
      End If
      ' With neither flag and an empty text, both fields keep their previous values.
      If Textfeld <> "" And ReKZ = False And BeKZ = False Then
        mBestaetigungZusatztext = Textfeld
        mRechnungZusatztext = Textfeld
      End If
      ' Substring(2) drops the first two characters, so "01K100" becomes "K100". An ID shorter
      ' than two characters raises ArgumentOutOfRangeException.
      mArtikel = myConOleDB.GetString(0, myReader).Substring(2)
      mHauptgruppe = myConOleDB.GetString(1, myReader).Substring(2)
      mBezeichnung = myConOleDB.GetString(2, myReader)
      mMwstKey = myConOleDB.GetInt(3, myReader)
      mMwstKeyZusatz = myConOleDB.GetInt(4, myReader)
      mBasispreis = myConOleDB.GetDec(5, myReader)
      ' Column 7 (BasisPreisAb) feeds the price and column 6 (AbDatum) feeds the date, so these
      ' indexes are not in field order.
      mBasispreisAB = myConOleDB.GetDec(7, myReader)
      mBasisPreisAbDatum = myConOleDB.GetDate(6, myReader)
      mRabatt = myConOleDB.GetBool(8, myReader)
      mFixpreis = myConOleDB.GetBool(9, myReader)
      mProPerson = myConOleDB.GetBool(15, myReader)
      mFS = myConOleDB.GetBool(10, myReader)
      mMEan = myConOleDB.GetBool(11, myReader)
      mMEab = myConOleDB.GetBool(12, myReader)
      mSO = myConOleDB.GetBool(14, myReader)
      mAE = myConOleDB.GetBool(13, myReader)
      mPauschale = myConOleDB.GetBool(19, myReader)
      mHauptgrRechnungsTex = myConOleDB.GetString(22, myReader)
      ' The integer is cast without checking. Values 0 to 3 map to Logis through NonFood, and any
      ' other number is stored as an undefined enum value.
      mHauptgrBereich = CType(myConOleDB.GetInt(21, myReader), HauptgruppenArten)
      ' mInternetID is overwritten from the row, which matches the value already used in the WHERE
      ' clause.
      mInternetID = myConOleDB.GetInt(20, myReader)
      mGeladen = True
      myConOleDB = Nothing
    End While
    ' The reader is closed only after the loop; an exception inside the loop leaves it open.
    pp.ConDB.ReaderClos(myReader)
  End Sub

#End Region
#Region "Beneteden"
  Friend Property InternetID() As Integer
    Get
      Return mInternetID
    End Get
    Set(ByVal value As Integer)
      mInternetID = value
    End Set
  End Property
  Friend Property BestaetigungsZusatztext() As String
    Get
      Return mBestaetigungZusatztext
    End Get
    Set(ByVal value As String)
      mBestaetigungZusatztext = value
    End Set
  End Property
  Friend Property RechnungZusatztext() As String
    Get
      Return mRechnungZusatztext
    End Get
    Set(ByVal value As String)
      mRechnungZusatztext = value
    End Set
  End Property
  Friend ReadOnly Property Geladen() As Boolean
    Get
      Return mGeladen
    End Get
  End Property

  ''' <summary>
  ''' The setter passes the value through Fl.TeststringLen with limit 10. LoadArtikel writes the
  ''' fields directly and so bypasses these limits.
  ''' </summary>
  Friend Property Artikel As String
    Get
      Return mArtikel
    End Get
    Set(ByVal value As String)
      mArtikel = Fl.TeststringLen(value, 10)
    End Set
  End Property
  Friend Property Bezeichnung() As String
    Get
      Return mBezeichnung
    End Get
    Set(ByVal value As String)
      mBezeichnung = Fl.TeststringLen(value, 50)
    End Set
  End Property
  Friend Property Hauptgruppe() As String
    Get
      Return mHauptgruppe
    End Get
    Set(ByVal value As String)
      mHauptgruppe = Fl.TeststringLen(value, 20)
    End Set
  End Property
  Friend Property HauptgruppenRechnungsText() As String
    Get
      Return mHauptgrRechnungsTex
    End Get
    Set(ByVal value As String)
      mHauptgrRechnungsTex = Fl.TeststringLen(value, 50)
    End Set
  End Property
  Friend Property HauptgruppenBereich() As HauptgruppenArten
    Get
      Return mHauptgrBereich
    End Get
    Set(ByVal value As HauptgruppenArten)
      mHauptgrBereich = value
    End Set
  End Property

  Friend Property BasisPreis() As Decimal
    Get
      Return mBasispreis
    End Get
    Set(ByVal value As Decimal)
      mBasispreis = value
    End Set
  End Property
  ''' <summary>
  ''' Exposes the Decimal mBasispreisAB, read from column BasisPreisAb. The matching date is exposed
  ''' through NeuerPreisAbDatum.
  ''' </summary>
  Friend Property BasisPreisAbDatum() As Decimal
    Get
      Return mBasispreisAB
    End Get
    Set(ByVal value As Decimal)
      mBasispreisAB = value
    End Set
  End Property
  Friend Property NeuerPreisAbDatum() As Date
    Get
      Return mBasisPreisAbDatum
    End Get
    Set(ByVal value As Date)
      mBasisPreisAbDatum = value
    End Set
  End Property
  Friend Property MwStSchluessel() As Integer
    Get
      Return mMwstKey
    End Get
    Set(ByVal value As Integer)
      mMwstKey = value
    End Set
  End Property
  Friend Property MwStSchluesselZusatz() As Integer
    Get
      Return mMwstKeyZusatz
    End Get
    Set(ByVal value As Integer)
      mMwstKeyZusatz = value
    End Set
  End Property
  ''' <summary>
  ''' Each of these flag properties maps to one column: SO, MEan, MEab, FS, AE, ProPerson, FixPreis,
  ''' Pauschale and Rabatt.
  ''' </summary>
  Friend Property MitSonderleistung() As Boolean
    Get
      Return mSO
    End Get
    Set(ByVal value As Boolean)
      mSO = value
    End Set
  End Property
  Friend Property MittagAmAnreiseTag() As Boolean
    Get
      Return mMEan
    End Get
    Set(ByVal value As Boolean)
      mMEan = value
    End Set
  End Property
  Friend Property MittagAmAbreiseTag() As Boolean
    Get
      Return mMEab
    End Get
    Set(ByVal value As Boolean)
      mMEab = value
    End Set
  End Property
  Friend Property MitFruestueck() As Boolean
    Get
      Return mFS
    End Get
    Set(ByVal value As Boolean)
      mFS = value
    End Set
  End Property
  Friend Property MitAbendessen() As Boolean
    Get
      Return mAE
    End Get
    Set(ByVal value As Boolean)
      mAE = value
    End Set
  End Property
  Friend Property ProPerson() As Boolean
    Get
      Return mProPerson
    End Get
    Set(ByVal value As Boolean)
      mProPerson = value
    End Set
  End Property
  Friend Property Fixpreis() As Boolean
    Get
      Return mFixpreis
    End Get
    Set(ByVal value As Boolean)
      mFixpreis = value
    End Set
  End Property
  Friend Property Pauschale() As Boolean
    Get
      Return mPauschale
    End Get
    Set(ByVal value As Boolean)
      mPauschale = value
    End Set
  End Property
  Friend Property RabattElaubt() As Boolean
    Get
      Return mRabatt
    End Get
    Set(ByVal value As Boolean)
      mRabatt = value
    End Set
  End Property
#End Region
End Class
''' <summary>
''' Plain public fields with no validation. Optionsdatum starts at MinDatum and OptionGesetzt starts
''' at False.
''' </summary>
Public Class ClsWEBReservierung
#Region "Variablen"
  Public Anreise As Date
  Public Abreise As Date
  Public Kategorie As String = ""
  Public Zimmer As String = ""
  Public Personen As Integer = 0
  Public Fixpreis As Decimal = 0
  Public Anrede As String = ""
  Public Vorname As String = ""
  Public Name1 As String = ""
  Public Name2 As String = ""
  Public Strasse As String = ""
  Public PLZ As String = ""
  Public Ort As String = ""
  Public Nation As String = ""
  Public NationKurz As String = ""
  Public Email As String = ""
  Public Mobile As String = ""
  Public Bemerkung As String = ""
  Public Optionsdatum As Date = MinDatum
  Public OptionGesetzt As Boolean = False
#End Region
#Region "Methoden"
  Public Sub New()
    MyBase.New()
  End Sub

#End Region
End Class


''' <summary>
''' Globals shared by the whole program. pp, Mu, Mel and cConfig stay Nothing until they are
''' assigned, the first three in Initialisierung.
''' </summary>
Module StartWEB
#Region "Variablen"
  Friend pp As clsWEBParameter
  Friend Mu As clsMultiling
  Friend Fl As New FunctionLib
  Friend Mel As CMessage
  Friend MinDatum As Date = DateSerial(1900, 1, 1)
  Friend MaxDatum As Date = DateSerial(2070, 12, 31)
  Friend Const B1 As String = " "
  ''' <summary>
  ''' Declares eleven slots, 0 to 10. Initialisierung fills 0 to 9, and the whole array is handed to
  ''' FrmErrorPartner.
  ''' </summary>
  Friend ErrorText(10) As String
  Friend cConfig As clsWEBConfig
  Friend DatinameConfig As String = ""
  Friend NichtFragen As Boolean = False
  Friend Const SEMI As String = ";"
  Friend lay As clsLayout
  Friend SQLStringSave As String = ""
#End Region
#Region "Methoden"
  ''' <summary>
  ''' Returns False, and the caller should stop, when another process has the same name, when the
  ''' drive probe fails, or when pp reports a database status. pp, Mu and Mel are usable only after
  ''' a True result.
  ''' </summary>
  Friend Function Initialisierung() As Boolean
    Dim ret As Boolean = True
    ' The company ID is always "01" here, and LoadArtikel filters by it.
    Dim CID As String = "01"
    Dim LW As String
    Dim NetDriveFile As String
    Dim Msg As String
    Dim CaptionMessage As String
    Dim Notlage As String
    If AppPrevInstance() = True Then
      ret = False
      Initialisierung = ret
      Exit Function
    End If
    Application.EnableVisualStyles()
    LW = Application.StartupPath
    ' A trailing backslash is added so file names can be appended directly to LW.
    If LW.EndsWith("\") = False Then
      LW = LW & "\"
    End If
    NetDriveFile = LW & "NetDrive.Dat"
    ' A non-empty first line of NetDrive.Dat replaces the startup folder. For an empty file,
    ' ReadLine returns Nothing, which VB compares equal to "", so the startup folder is kept.
    If File.Exists(NetDriveFile) Then
      Dim ErsteZeile As String = ""
      Dim SR As StreamReader = New StreamReader(NetDriveFile)
      ErsteZeile = SR.ReadLine
      If ErsteZeile <> "" Then
        LW = ErsteZeile
        If LW.EndsWith("\") = False Then
          LW = LW & "\"
        End If
      End If
      SR.Close()
    End If
    Dim AppCU As System.Globalization.CultureInfo = Application.CurrentCulture
    ' The first two letters of the culture name, such as "de" from "de-CH", choose the message
    ' language before Mu exists.
    Dim AppSprache As String = AppCU.Name.Substring(0, 2)
    Try
      ' A write probe: create Test.sta, write one blank, then delete it. Any exception shows a
      ' localized error and returns False.
      Dim sf As String = LW & "Test.sta"
      If File.Exists(sf) Then
        File.Delete(sf)
      End If
      Dim st As New System.IO.StreamWriter(sf)
      st.Write(StartWEB.B1)
      st.Close()
      If File.Exists(sf) Then
        File.Delete(sf)
      End If
    Catch
      If AppSprache = "de" Then
        Msg = "Zugriffsprobleme auf Laufwerk "
        Notlage = ". Das Programm kann nicht gestartet werden. Bitte wenden Sie sich an Ihren Systemadministrator!"
        CaptionMessage = "Fehlermeldung"
      ElseIf AppSprache = "es" Then
        Msg = "Problemas de acceso a la unidad "
        Notlage = ". El programa no se puede iniciar. ¡Póngase en contacto con su administrador de sistema!"
        CaptionMessage = "Aviso de erro"
      ElseIf AppSprache = "it" Then
        Msg = "Problemi d’accesso a disco "
        Notlage = ". Impossibile avviare l’applicazione. Per favore contatti il suo amministratore di sistema!"
        CaptionMessage = "Messaggio errore"
      Else
        Msg = "Access problems on disk drive "
        Notlage = ". The program cannot be started. Please, contact your system administrator!"
        CaptionMessage = "Error message"
      End If
      MessageBox.Show(Msg & LW & Notlage, CaptionMessage, MessageBoxButtons.OK, MessageBoxIcon.Error)
      ret = False
      Initialisierung = ret
      Exit Function
    End Try
    pp = New clsWEBParameter
    pp.CID = CID
    DatinameConfig = pp.Path & "WEBConfig.ini"
    Notlage = ""
    ' When the system database status is non-empty, Mu and Mel are never created. The status text
    ' is appended to the error shown below.
    If pp.StatusSysDB <> "" Then
      Notlage = pp.StatusSysDB
    Else
      Mu = New clsMultiling
      If pp.StatusDB <> "" Then
        Notlage = pp.StatusDB
      End If
      Mel = New CMessage
    End If
    If Notlage <> "" Then
      If AppSprache = "de" Then
        Msg = "Zugriffsprobleme auf Datenbank."
        CaptionMessage = "Fehlermeldung"
      ElseIf AppSprache = "es" Then
        Msg = "Problemas de acceso a la unidad."
        CaptionMessage = "Aviso de erro"
      Else
        Msg = "Access problems on Database."
        CaptionMessage = "Error message"
      End If
      MessageBox.Show(Msg & Notlage, CaptionMessage, MessageBoxButtons.OK, MessageBoxIcon.Error)
      ret = False
      Initialisierung = ret
      Exit Function
    Else
      ' The user language is set from the system language only once both status checks pass.
      pp.Usersprache = pp.SystemSpracheNummer
    End If

    ' Globalen Errorhandler setzten 
    AddHandler Application.ThreadException, AddressOf ErrorHandler
    ' Setzen der Fehlermeldungen
    ErrorText(0) = Mu.TransText("Es ist ein Fehler aufgetreten. Bitte senden Sie uns das Fehlerprotokoll. Sie helfen uns damit, zukünftig ZenlaZo noch zuverlässiger zu machen.")
    ErrorText(1) = Mu.TransText("Wenn eine Lösung des Problems vorliegt, erhalten Sie umgehend Hilfestellung. Beenden Sie danach das Programm und starten es erneut.")
    ' Slot 2 is deliberately left empty.
    ErrorText(2) = ""
    ErrorText(3) = Mu.TransText("Programm beenden und neu starten.")
    ErrorText(4) = Mu.TransText("Fehlerprotokoll zum Drucker senden.")
    ErrorText(5) = Mu.TransText("Fehlerprotokoll als E-Mail senden.")
    ErrorText(6) = Mu.TransText("Fehlermeldung")
    ErrorText(7) = Mu.TransText("Die Fehlermeldung konnte nicht gesendet werden. Prüfen Sie bitte Ihre Internetverbindung!")
    ErrorText(8) = Mu.TransText("Ein kurzer Hinweis über die letzte Aktion, die zu diesem Fehler geführt hat ist hilfreich. Wenn Sie Ihre E-Mail Adresse angeben, erhalten Sie Informationen über das weitere Vorgehen.")
    ErrorText(9) = Mu.TransText("E-Mail")
    ' These calls run only after pp passed its status checks and the error texts were set.
    pp.MakeSystemSpracheDisplay()
    pp.GetZusatzWebParameter()
    Initialisierung = ret
  End Function
  ''' <summary>
  ''' The current process counts itself, so a count above 1 means another process with the same name
  ''' is running.
  ''' </summary>
  Private Function AppPrevInstance() As Boolean
    If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then
      AppPrevInstance = True
      Exit Function
    End If
    AppPrevInstance = False
  End Function
  ''' <summary>
  ''' The values are stored as integers in Hauptgruppen.Bereich; Logis is 0, and the others follow
  ''' as 1 to 3.
  ''' </summary>
  Friend Enum HauptgruppenArten
    Logis = 0
    Food
    Beverage
    NonFood
  End Enum

  ''' <summary>
  ''' ErrorBehandelt is set when the shutdown in the Catch below fails. The next thread exception is
  ''' then ignored once, and the flag is cleared.
  ''' </summary>
  Private Sub ErrorHandler(ByVal sender As Object, ByVal t As System.Threading.ThreadExceptionEventArgs)
    ' Ups- hier ist was schief gelaufen.... 
    If pp.ErrorBehandelt = True Then
      pp.ErrorBehandelt = False
      Exit Sub
    End If
    Dim Beenden As Boolean = False
    If IsNothing(pp) = False Then
      Dim IsTrans As Boolean = pp.ConDB.IsTransaction
    End If
    Dim ErrorPartner As New FrmErrorPartner
    ' The dialog's return value decides whether to quit. If so, NichtFragen is set True before the
    ' main form is closed and the application exits.
    Beenden = ErrorPartner.ErrorPartner(t, ErrorText)
    ErrorPartner.Close()
    Try
      If Beenden = True Then
        NichtFragen = True
        FrmSyreRioWEB.Close()
        Application.Exit()
      End If
    Catch
      pp.ErrorBehandelt = True
    End Try
  End Sub

#End Region
End Module
