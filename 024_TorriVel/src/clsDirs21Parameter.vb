' Holds the runtime parameters of the program. On construction it settles the base directory,
' opens OLE DB connections to a system database, the ResiGo database and the Lanlavik database,
' and builds the language table. It also reads culture-dependent symbols from the Windows settings
' and picks a help file. Company data and the VAT list are loaded later by GetZusatzWebParameter
' for the current CID. Everything is exposed through properties, some of which callers can write.
Imports System.Data.OleDb
Public Class clsDirs21Parameter

#Region "Fields"
    ''' <summary>
    ''' Base directory for every database and help file name; after the constructor it always ends
    ''' with a backslash.
    ''' </summary>
    Private mPath As String
    Private mConSYS As clsConnectionOleDB
    Private mConDB As clsConnectionOleDB
    Private mConD21DB As clsConnectionOleDB
    Private mErrorBehandelt As Boolean = False
    Private mVersion As Integer = 0
    Private mHelpBase As String = ""
    Private mHelpSprachverweis As String = ""
    Private mSystemSpracheDisplay As String = ""
    Private mSystemSpracheWindows As String = ""
    ''' <summary>
    ''' Stays 0, the DE entry, when the culture name is empty or NationSymbole never runs.
    ''' </summary>
    Private mSystemSpracheNummer As Integer = 0
    Private mNationKurzZeichen As String = ""

    Private mSprachen As clsSprachen
    ''' <summary>
    ''' Starts as the system language number in NationSymbole; callers may change it independently
    ''' afterwards.
    ''' </summary>
    Private mUsersprache As Integer
    Private mLokalerExeStartPfad As String = ""
    Private mCurrencySymbol As String = ""
    Private mDecimalSeparator As String = ""
    Private mGroupSeparator As String = ""
    Private mDateSeparator As String = ""
    Private mTimeSeparator As String = ""
    Private mStatusDB As String = ""
    Private mStatusSysDB As String = ""

    ''' <summary>
    ''' Company key used in the WHERE CID clause of GetCompany and passed to the VAT list.
    ''' </summary>
    Private mCID As String = "01"
    Private mCompanysID As String = ""
    Private mArbeitsdatum As Date
    Private mKassenID As String = ""
    Private mWorkStationsID As String = ""
    Private mUsersID As String = ""

    'Bestellparameter
    Private mNetto As Boolean = False
    'Bestellparameter
    Private mMwst As ClsMwStS

    'Firmaparameter
    Private mFirmaName1 As String = ""
    Private mFirmaEmail As String = ""
    Private mFirmaTelefon As String = ""

    'Rechnungsparameter
    Private mDoppelterNummernKreis As Boolean
    Private mKassenbuch As Boolean = True
    Private mStornoNachAbschluss As Boolean = False
#End Region

    Friend Sub New()
        mPath = Application.StartupPath
        ' Every file name below is appended directly, so the separator is needed: "C:\App" becomes
        ' "C:\App\" and "ResiGo.mdf" then lands inside that folder.
        If mPath.EndsWith("\") = False Then mPath &= "\"

        ' Keeps the executable folder even when NetDrive.Dat redirects mPath to another directory.
        mLokalerExeStartPfad = mPath

        'ist an einen Laufwerksnamen gebunden, welcher bei jedem Terminal
        'unterschiedlich ist
        Dim DrivenamePfad As String = mPath & "NetDrive.Dat"

        ' Only the first line counts. An empty first line leaves mPath at the startup folder,
        ' while a line such as "N:\Daten" makes it "N:\Daten\".
        If System.IO.File.Exists(DrivenamePfad) = True Then
            Dim LineName As String = ""
            Dim myReader As New System.IO.StreamReader(DrivenamePfad)
            LineName = myReader.ReadLine

            If LineName <> "" Then
                mPath = LineName
                If mPath.EndsWith("\") = False Then mPath &= "\"
            End If
            myReader.Close()
        End If

        ' The ResiGo connection alone gates mSprachen and NationSymbole, so mSprachen stays
        ' Nothing when it fails. The Lanlavik result is ignored here and only shows up in
        ' StatusDB.
        If Me.MakeConectionSys = True Then
            If Me.MakeConectionDB = True Then
                mSprachen = New clsSprachen
                Me.NationSymbole()
            End If
           Me.MakeConectionD21DB()
        End If

        '1. Versuch Sprache der Windowsversion, 2. Versuch = EN, 3. kein Verweis
        Dim HelpPath As String = mPath & "PosBill_" & mSystemSpracheWindows & ".chm"
        If System.IO.File.Exists(HelpPath) = False Then HelpPath = mPath & "PosBill_EN.chm"
        If System.IO.File.Exists(HelpPath) = False Then
            mHelpBase = ""
            Exit Sub
        End If

        mHelpBase = HelpPath
    End Sub

    ''' <summary>
    ''' Source priority is ResiGo.mdf, then ResiGo.UDL, then the password-protected ResiGo.mdb. Only
    ''' an OleDbException is caught, turning into False with the message in StatusDB; any other
    ''' exception reaches the constructor.
    ''' </summary>
    Private Function MakeConectionDB() As Boolean
        Dim UDLName As String
        Dim DBPfad As String
        MakeConectionDB = True
        UDLName = "ResiGo.UDL"

        Try
            'ist eine mdf-Datei im Hostverzeichnis
            If System.IO.File.Exists(mPath & "ResiGo.mdf") Then
                DBPfad = "Provider=SQLNCLI.1;Integrated Security=SSPI;Persist Security Info=False;User ID=sa;Data Source=.\sqlexpress;AttachDBFilename=" & mPath & "ResiGo.mdf"
                'ist eine udl - Datei im Hostverzeichnis
            ElseIf System.IO.File.Exists(mPath & UDLName) Then
                'ist eine udl - Datei im Hostverzeichnis
                DBPfad = ("File Name = " & mPath & UDLName)
                'default mdb - Datei im Hostverzeichnis
            Else
                DBPfad = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mPath & "ResiGo.mdb;Jet OLEDB:Database Password=" & My.Settings.DBPassword
            End If
            ' mConDB is assigned before opening, so after a failed open it still refers to the
            ' unopened connection object.
            mConDB = New clsConnectionOleDB(DBPfad)
            mConDB.OpenConnection()
        Catch exp As OleDbException
            mStatusDB = exp.Message
            MakeConectionDB = False
        End Try
    End Function

    ''' <summary>
    ''' There is no mdf option here: ResiGoSystem.UDL if present, otherwise the Jet
    ''' ResiGoSystem.mdb. When this returns False the constructor skips the main database, the
    ''' languages and the Lanlavik database, and the reason is in StatusSysDB.
    ''' </summary>
    Private Function MakeConectionSys() As Boolean
        Dim DBPfad As String
        Dim SystemDBPfad As String = ""
        Dim UDLName As String
        'Wird in der ini-File erzeugt.
        UDLName = "ResiGoSystem.UDL"

        Try
            'ist eine udl - File im Hostverzeichnis
            If System.IO.File.Exists(mPath & UDLName) Then
                SystemDBPfad = "File Name = " & mPath & UDLName
                'default mdb - Datei
            Else
                SystemDBPfad = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & mPath & "ResiGoSystem.mdb;Jet OLEDB:Database Password=" & My.Settings.SystemDBPassword
            End If

            DBPfad = SystemDBPfad

            mConSYS = New clsConnectionOleDB(DBPfad)
            mConSYS.OpenConnection()
            ' True is set only after OpenConnection returned; on an OleDbException mConSYS keeps
            ' the object whose open failed.
            MakeConectionSys = True
        Catch Exp As OleDbException
            MakeConectionSys = False
            mStatusSysDB = Exp.Message
        End Try
    End Function

    ''' <summary>
    ''' Same source order as the main database, using the Lanlavik file names.
    ''' </summary>
    Private Function MakeConectionD21DB() As Boolean
        Dim DBPfad As String
        Dim UDLName As String
        MakeConectionD21DB = True
        'Wird in der ini-File erzeugt.
        UDLName = "Lanlavik.UDL"

        Try
            'ist eine mdf-Datei im Hostverzeichnis
            If System.IO.File.Exists(mPath & "Lanlavik.mdf") Then
                DBPfad = "Provider=SQLNCLI.1;Integrated Security=SSPI;Persist Security Info=False;User ID=sa;Data Source=.\sqlexpress;AttachDBFilename=" & mPath & "Lanlavik.mdf"
                'ist eine udl - Datei im Hostverzeichnis
            ElseIf System.IO.File.Exists(mPath & UDLName) Then
                'ist eine udl - Datei im Hostverzeichnis
                DBPfad = ("File Name = " & mPath & UDLName)
                'default mdb - Datei im Hostverzeichnis
            Else
                ' Unlike the two other Jet fallbacks, no database password is passed here.
                DBPfad = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mPath & "Lanlavik.mdb"
            End If
            mConD21DB = New clsConnectionOleDB(DBPfad)
            mConD21DB.OpenConnection()
        Catch Exp As OleDbException
            ' Shares the StatusDB field with the ResiGo connection; because this runs later, its
            ' message replaces an earlier one.
            mStatusDB = Exp.Message
            MakeConectionD21DB = False
        End Try
        Return MakeConectionD21DB
    End Function

    ''' <summary>
    ''' Called only from the constructor after mSprachen exists, because the language number comes
    ''' from its code lookup.
    ''' </summary>
    Private Sub NationSymbole()
        Dim SystemLang As String
        Dim KurzL As String

        'Fremdsprachenkennzeichen (DE) oder (IT) wird aus der Systen-Region geholt
        SystemLang = System.Windows.Forms.Application.CurrentCulture.Name
        ' An empty culture name skips the language part and leaves the number at 0. For example,
        ' "pt-BR" gives code "PT", nation "BR" and number 1 through the lookup fallback.
        If SystemLang <> "" Then
            ' For "de-CH" the last part is "CH" (also after a script part); a name without a
            ' hyphen keeps the region. The first part, "de", is stored as "DE".
            Dim Teile() As String = SystemLang.Split("-"c)
            If Teile.Length > 1 Then mNationKurzZeichen = Teile(Teile.Length - 1)
            KurzL = Teile(0)
            mSystemSpracheWindows = KurzL.ToUpper
            mSystemSpracheNummer = mSprachen.GetNummerFromKurzForm(mSystemSpracheWindows)
        End If

        ' These currency, number and date separators are read whatever the culture name was.
        mCurrencySymbol = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol
        mDecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
        mGroupSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyGroupSeparator
        mDateSeparator = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
        mTimeSeparator = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator
        mUsersprache = mSystemSpracheNummer
    End Sub

    ''' <summary>
    ''' Replaces each display name with Mu.TransText applied to the German name and remembers the
    ''' one whose number matches the system language. It needs mSprachen, which exists only when the
    ''' ResiGo connection opened. Afterwards, clsSprachen.GetNummer expects these new names.
    ''' </summary>
    Friend Sub MakeSystemSpracheDisplay()
        Dim Auto As clsSprache
        For Each Auto In mSprachen
            Auto.NameDisplay = Mu.TransText(Auto.NameDeutsch)
            If Auto.Nummer = mSystemSpracheNummer Then
                mSystemSpracheDisplay = Auto.NameDisplay
            End If
        Next
    End Sub

#Region "Company"
   
    ''' <summary>
    ''' Call again after changing CID to refresh both the company fields and the VAT list.
    ''' </summary>
    Public Sub GetZusatzWebParameter()
        GetCompany()
    End Sub

    Private Sub GetCompany()
        Dim SQL As String
        Dim User As OleDbDataReader

        ' Columns 0 to 7 are read by position below, so the SELECT order and the Get calls must
        ' change together.
        SQL = "SELECT Arbeitsdatum, Netto,Name1,Email,Telefon,DoppelterNummernKreis,Kassenbuch,StornoNachAbschluss " &
                 "FROM Companys " &
                 "WHERE CID ={$}; "

        SQL = ConDB.ImplantSQL(SQL, mCID)

        User = pp.ConDB.ReaderRead(SQL)

        ' Without a matching row the company fields keep their previous values, but the VAT list
        ' below is still rebuilt.
        If User.Read = True Then
            Arbeitsdatum = pp.ConDB.GetDate(0, User)
            mNetto = pp.ConDB.GetBool(1, User)
            mFirmaName1 = pp.ConDB.GetString(2, User)
            mFirmaEmail = pp.ConDB.GetString(3, User)
            mFirmaTelefon = pp.ConDB.GetString(4, User)
            mDoppelterNummernKreis = pp.ConDB.GetBool(5, User)
            mKassenbuch = pp.ConDB.GetBool(6, User)
            mStornoNachAbschluss = pp.ConDB.GetBool(7, User)
        End If
        ConDB.ReaderClos(User)

        If Not mMwst Is Nothing Then
            mMwst = Nothing
        End If
        ' Built anew from the current mCID; the previous list object is dropped, not refilled.
        mMwst = New ClsMwStS(mCID)

    End Sub
#End Region

#Region " Properties"

    Public Property DoppelterNummernKreis() As Boolean
        Get
            Return mDoppelterNummernKreis
        End Get
        Set(ByVal Value As Boolean)
            mDoppelterNummernKreis = Value
        End Set
    End Property

    Public Property FirmaName1() As String
        Get
            Return mFirmaName1
        End Get
        Set(ByVal Value As String)
            mFirmaName1 = Value
        End Set
    End Property

    Public Property FirmaTelefon() As String
        Get
            Return mFirmaTelefon
        End Get
        Set(ByVal Value As String)
            mFirmaTelefon = Value
        End Set
    End Property

    Public Property FirmaEmail() As String
        Get
            Return mFirmaEmail
        End Get
        Set(ByVal Value As String)
            mFirmaEmail = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing before the first GetZusatzWebParameter call.
    ''' </summary>
    Friend ReadOnly Property Mwst() As ClsMwStS
        Get
            Return mMwst
        End Get
    End Property

    Friend ReadOnly Property Netto() As Boolean
        Get
            Return mNetto
        End Get
    End Property

    Friend ReadOnly Property HelpBase() As String
        Get
            Return mHelpBase
        End Get
    End Property

    Friend ReadOnly Property CurrencySymbol() As String
        Get
            Return mCurrencySymbol
        End Get
    End Property

    Friend Property CompanysID() As String
        Get
            Return mCompanysID
        End Get
        Set(ByVal Value As String)
            mCompanysID = Value
        End Set
    End Property

    Friend Property KassenID() As String
        Get
            Return mKassenID
        End Get
        Set(ByVal Value As String)
            mKassenID = Value
        End Set
    End Property

    Friend Property WorkStationsID() As String
        Get
            Return mWorkStationsID
        End Get
        Set(ByVal Value As String)
            mWorkStationsID = Value
        End Set
    End Property

    Friend Property UsersID() As String
        Get
            Return mUsersID
        End Get
        Set(ByVal Value As String)
            mUsersID = Value
        End Set
    End Property

    Friend Property Arbeitsdatum() As Date
        Get
            Return mArbeitsdatum
        End Get
        Set(ByVal Value As Date)
            mArbeitsdatum = Value
        End Set
    End Property

    ''' <summary>
    ''' A new value only takes effect at the next GetZusatzWebParameter call.
    ''' </summary>
    Friend Property CID() As String
        Get
            Return mCID
        End Get
        Set(ByVal Value As String)
            mCID = Value
        End Set
    End Property

    Friend ReadOnly Property SystemSpracheWindows() As String
        Get
            Return mSystemSpracheWindows
        End Get
    End Property

    Friend ReadOnly Property LokalerExeStartPfad() As String
        Get
            Return mLokalerExeStartPfad
        End Get
    End Property

    Friend Property Version() As Integer
        Get
            Return mVersion
        End Get
        Set(ByVal Value As Integer)
            mVersion = Value
        End Set
    End Property

    Friend ReadOnly Property NationKurzzeichen() As String
        Get
            Return mNationKurzZeichen
        End Get
    End Property

    Friend ReadOnly Property StatusSysDB() As String
        Get
            Return mStatusSysDB
        End Get
    End Property

    ''' <summary>
    ''' Holds the latest OleDbException message from the ResiGo or Lanlavik connection, and stays
    ''' empty if neither failed.
    ''' </summary>
    Friend ReadOnly Property StatusDB() As String
        Get
            Return mStatusDB
        End Get
    End Property

    Friend ReadOnly Property DecimalSeparator() As String
        Get
            Return mDecimalSeparator
        End Get
    End Property

    Friend Property ErrorBehandelt() As Boolean
        Get
            Return mErrorBehandelt
        End Get
        Set(ByVal Value As Boolean)
            mErrorBehandelt = Value
        End Set
    End Property

    Friend ReadOnly Property ConSys() As clsConnectionOleDB
        Get
            Return mConSYS
        End Get
    End Property

    ''' <summary>
    ''' Nothing when the system connection failed, because the ResiGo connection is then never
    ''' attempted.
    ''' </summary>
    Friend ReadOnly Property ConDB() As clsConnectionOleDB
        Get
            Return mConDB
        End Get
    End Property

    ''' <summary>
    ''' Also Nothing when the system connection failed.
    ''' </summary>
    Friend ReadOnly Property ConD21DB() As clsConnectionOleDB
        Get
            Return mConD21DB
        End Get
    End Property

    Friend Property Usersprache() As Integer
        Get
            Return mUsersprache
        End Get
        Set(ByVal Value As Integer)
            mUsersprache = Value
        End Set
    End Property

    Friend Property SystemSpracheDisplay() As String
        Get
            Return mSystemSpracheDisplay
        End Get
        Set(ByVal Value As String)
            mSystemSpracheDisplay = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the number does not update SystemSpracheDisplay; MakeSystemSpracheDisplay derives
    ''' the display name from it.
    ''' </summary>
    Friend Property SystemSpracheNummer() As Integer
        Get
            Return mSystemSpracheNummer
        End Get
        Set(ByVal Value As Integer)
            mSystemSpracheNummer = Value
        End Set
    End Property

    ''' <summary>
    ''' May differ from LokalerExeStartPfad when NetDrive.Dat named another folder.
    ''' </summary>
    Friend ReadOnly Property Path() As String
        Get
            Return mPath
        End Get
    End Property

    Public Property Kassenbuch As Boolean
        Get
            Return mKassenbuch
        End Get
        Set(ByVal Value As Boolean)
            mKassenbuch = Value
        End Set
    End Property

    Public Property StornoNachAbschluss As Boolean
        Get

            Return mStornoNachAbschluss
        End Get
        Set(ByVal Value As Boolean)
            mStornoNachAbschluss = Value
        End Set
    End Property


#End Region


End Class
