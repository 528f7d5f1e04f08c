''' <summary>
''' Gathers program-wide settings built once at start-up: the data folder, three OleDb connections,
''' the Windows language and separators, and the help file, plus company data and a ClsMwStS object
''' on request. The constructor fixes the folder first and opens the system database next. It opens
''' the main database and reads the language settings only if that succeeded, and it tries the
''' Nordanex database whenever the system one opened. Connection failures do not raise an error;
''' their messages are kept in StatusSysDB and StatusDB. Company data stays empty until
''' GetZusatzWebParameter runs, and language display names until MakeSystemSpracheDisplay runs.
''' </summary>
Public Class clsNordanexParameter
    Private mPath As String
    Private mConSYS As clsConnectionOleDB
    Private mConDB As clsConnectionOleDB
    Private mNordanexDB As clsConnectionOleDB
    Private mErrorBehandelt As Boolean = False
    Private mVersion As Integer = 0
    Private mHelpBase As String = "" '* Hilfedateiname
    Private mHelpSprachverweis As String = "" '* Hilfedateiname
    Private mSystemSpracheDisplay As String = "" '* Name der gültigen Sprache (aus Sprachtabelle)
    Private mSystemSpracheWindows As String = "" '* Name der Windows Sprache
    Private mSystemSpracheNummer As Integer = 0 '* Nummer der Sprache in der Sprachtabelle
    Private mNationKurzZeichen As String = "" '* Nationalkürzel
    Private mSprachen As clsSprachen
    Private mUsersprache As Integer '* Userssprache
    Private mLokalerExeStartPfad As String = "" '* lokaler Pfade der Start-EXCE
    Private mComputerName As String = "" '* lokaler Computername
    Private mCurrencySymbol As String = "" '* lokales CURRENCY-symbol
    Private mDecimalSeparator As String = "" '* lokales Dezimaltrennzeichen
    Private mGroupSeparator As String = "" '* lokales Tausendertrennzeichen
    Private mDateSeparator As String = "" '* lokales Date-Trennzeichen
    Private mTimeSeparator As String = "" '* lokales Time-Trennzeichen
    Private mStatusDB As String = "" '* enthält den Status bei der Öffnung der DB
    Private mStatusSysDB As String = "" '* enthält den Status bei der Öffnung der System DB
    ''' <summary>
    ''' The company key used by GetCompany; it starts as "01" until CID is set.
    ''' </summary>
    Private mCID As String = "01" '* CurrentCompany
    Private mCompanysID As String = "" '* CurrentCompanysID
    Private mArbeitsdatum As Date
    Private mKassenID As String = ""
    Private mWorkStationsID As String = ""
    Private mUsersID As String = ""
    Private mNetto As Boolean = False
    Private mMwst As ClsMwStS
    Private mFirmaName1 As String = ""
    Private mFirmaEmail As String = ""
    Private mFirmaTelefon As String = ""

    ''' <summary>
    ''' Order matters here: mPath must be final before any connection or help-file lookup, since all
    ''' of them build file names from it.
    ''' </summary>
    Friend Sub New()
        mPath = Application.StartupPath
        If Not mPath.EndsWith("\") Then
            mPath &= "\"
        End If
        ' Keeps the start-up folder even if NetDrive.Dat later moves mPath elsewhere.
        mLokalerExeStartPfad = mPath

        Dim strDatei As String
        Dim sr As IO.StreamReader

        ' Only the first line of NetDrive.Dat is read. An empty first line leaves the start-up
        ' folder in place; otherwise that line becomes the folder for all database and help files,
        ' with a trailing backslash added.
        Dim d As String = mPath & "NetDrive.Dat"
        If System.IO.File.Exists(d) Then
            Dim p As String = ""
            sr = New System.IO.StreamReader(d)
            p = sr.ReadLine
            If p <> "" Then
                mPath = p
                If Not mPath.EndsWith("\") Then
                    mPath &= "\"
                End If
            End If
            sr.Close()
        End If

        '''
        ''  Verbindungsaufbau SYS-Datenbank
        '''
        If Me.MakeConectionSys Then
            If Me.MakeConectionDB Then '** nur wenn die DB erreichbar ist
                ' mSprachen is created only here, so it stays Nothing when either database fails.
                ' In that case the language and separator fields set by NationSymbole keep their
                ' empty defaults.
                mSprachen = New clsSprachen
                NationSymbole()
            End If
            ' Attempted whenever the system database opened, even if the main one failed; its
            ' result is not checked.
            Me.MakeConectionNordanexDB()
        End If
        ' Looks for the help file in the Windows language, e.g. "ZenlaZo_DE.chm", then for
        ' "ZenlaZo_EN.chm". HelpBase is empty when neither exists.
        strDatei = mPath & "ZenlaZo_" & mSystemSpracheWindows & ".chm"
        If Not System.IO.File.Exists(strDatei) Then
            strDatei = mPath & "ZenlaZo_EN" & ".chm"
        End If
        If Not System.IO.File.Exists(strDatei) Then
            mHelpBase = ""
        Else
            mHelpBase = strDatei
        End If
    End Sub
    ''' <summary>
    ''' Picks the connection by which file exists in mPath: an attached ResiGo.mdf on the local SQL
    ''' Express instance first, then a ResiGo.UDL link file, else the Jet ResiGo.mdb with the
    ''' password from settings. Only OleDbException is caught; its message goes to StatusDB and the
    ''' function returns False.
    ''' </summary>
    Private Function MakeConectionDB() As Boolean
        Dim ErfolgreichOpen As Boolean = True
        Dim UDL As String = "ResiGo.UDL"
        Dim ConnectionString As String = ""
        Try
            If System.IO.File.Exists(mPath & "ResiGo.mdf") Then
                ConnectionString = "Provider=SQLNCLI.1;" & _
                                   "Integrated Security=SSPI;" & _
                                   "Persist Security Info=False;" & _
                                   "User ID=sa;" & _
                                   "Data Source=.\sqlexpress;" & _
                                   "AttachDBFilename=" & mPath & "ResiGo.mdf"
            ElseIf System.IO.File.Exists(mPath & UDL) Then
                ConnectionString = "File Name = " & mPath & UDL
            Else
                ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mPath & "ResiGo.mdb" _
                                   & ";Jet OLEDB:Database Password=" & My.Settings.DBPassword
            End If

            ' mConDB is assigned before opening, so after a failed open it is set but not open.
            mConDB = New clsConnectionOleDB(ConnectionString)
            mConDB.OpenConnection()
        Catch ex As OleDb.OleDbException
            mStatusDB = ex.Message
            ErfolgreichOpen = False
        End Try
        MakeConectionDB = ErfolgreichOpen
    End Function
    ''' <summary>
    ''' Same pattern for the system database, without the mdf option: the UDL file if present, else
    ''' the password-protected Jet ResiGoSystem.mdb.
    ''' </summary>
    Private Function MakeConectionSys() As Boolean
        Dim ErfolgreichOpen As Boolean = True
        Dim UDL As String = "ResiGoSystem.UDL"
        Dim ConnectionString As String = ""
        Try
            If System.IO.File.Exists(mPath & UDL) Then
                ConnectionString = "File Name = " & mPath & UDL
            Else
                ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & mPath & "ResiGoSystem.mdb" _
                                   & ";Jet OLEDB:Database Password=" & My.Settings.SystemDBPassword
            End If
            mConSYS = New clsConnectionOleDB(ConnectionString)
            mConSYS.OpenConnection()
        Catch ex As OleDb.OleDbException
            ErfolgreichOpen = False
            mStatusSysDB = ex.Message '** wird auf das Startformular übertragen
        End Try
        MakeConectionSys = ErfolgreichOpen
    End Function
    ''' <summary>
    ''' Same three-way choice as MakeConectionDB, applied to the Nordanex files; the Jet fallback
    ''' carries no password.
    ''' </summary>
    Private Function MakeConectionNordanexDB() As Boolean
        Dim ErfolgreichOpen As Boolean = True
        Dim UDL As String = "Nordanex.UDL"
        Dim ConnectionString As String = ""
        Try
            If System.IO.File.Exists(mPath & "Nordanex.mdf") Then
                ConnectionString = "Provider=SQLNCLI.1;" & _
                                   "Integrated Security=SSPI;" & _
                                   "Persist Security Info=False;" & _
                                   "User ID=sa;" & _
                                   "Data Source=.\sqlexpress;" & _
                                   "AttachDBFilename=" & mPath & "Nordanex.mdf"
            ElseIf System.IO.File.Exists(mPath & UDL) Then
                ConnectionString = "File Name = " & mPath & UDL
            Else
                ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mPath & "Nordanex.mdb"
            End If

            mNordanexDB = New clsConnectionOleDB(ConnectionString)
            mNordanexDB.OpenConnection()
        Catch ex As OleDb.OleDbException
            ' Shares StatusDB with the main database, so a Nordanex failure overwrites any message
            ' left by MakeConectionDB.
            mStatusDB = ex.Message
            ErfolgreichOpen = False
        End Try
        MakeConectionNordanexDB = ErfolgreichOpen
    End Function
    Private Sub NationSymbole()
        Dim l As String
        ' For "de-DE", InStrRev gives the 1-based position 3, which as a 0-based start picks the
        ' two characters after the hyphen, "DE". InStr also gives 3, so the language is
        ' Substring(0, 2) = "de", upper-cased to "DE" and mapped to 0. For "zh-Hans-CN", the
        ' nation comes from the last hyphen ("CN") and the language from the first ("ZH"), which
        ' maps to 1. A name without a hyphen makes Substring raise.
        Dim n As String = System.Windows.Forms.Application.CurrentCulture.Name
        If n <> "" Then
            '** Nation - genau 2 stellig
            mNationKurzZeichen = n.Substring(InStrRev(n, "-"), 2)
            '** Sprache - bis zum "-"
            l = n.Substring(0, InStr(n, "-") - 1)
            mSystemSpracheWindows = l.ToUpper
            mSystemSpracheNummer = mSprachen.GetNummerFromKurzForm(mSystemSpracheWindows)
        End If
        ' The separators come from the currency format, not from the general number format.
        With System.Globalization.CultureInfo.CurrentCulture.NumberFormat
            mCurrencySymbol = .CurrencySymbol
            mDecimalSeparator = .CurrencyDecimalSeparator
            mGroupSeparator = .CurrencyGroupSeparator
        End With
        mDateSeparator = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
        mTimeSeparator = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator
        ' The user language starts as the system language and can be changed later through
        ' Usersprache.
        mUsersprache = mSystemSpracheNummer
        mComputerName = My.Computer.Name
    End Sub
    ''' <summary>
    ''' Sets each language's display name from Mu.TransText of its German name and keeps the one
    ''' matching the system language. It needs mSprachen, which exists only when both databases
    ''' opened.
    ''' </summary>
    Friend Sub MakeSystemSpracheDisplay()
        Dim n As String = ""
        Dim Sp As clsSprache
        For Each Sp In mSprachen
            Sp.NameDisplay = Mu.TransText(Sp.NameDeutsch)
            If Sp.Nummer = mSystemSpracheNummer Then mSystemSpracheDisplay = Sp.NameDisplay
        Next
    End Sub

#Region "Eigenschaften"

    ''' <summary>
    ''' Public entry that loads or reloads company data and the ClsMwStS object; call it after CID
    ''' is set and the main database is open.
    ''' </summary>
    Public Sub GetZusatzWebParameter()
        GetCompany()
    End Sub
    Private Sub GetCompany()
        Dim rdr As OleDb.OleDbDataReader
        Dim SQL As String

        ' ImplantSQL replaces {$} with the current CID, for example "01".
        SQL = "SELECT Arbeitsdatum, Netto,Name1,Email,Telefon FROM Companys WHERE CID ={$}; "
        SQL = ConDB.ImplantSQL(SQL, mCID)
        rdr = pp.ConDB.ReaderRead(SQL)
        ' With no matching company row, the working date, the Netto flag and the company fields
        ' keep their previous values.
        If rdr.Read Then
            Arbeitsdatum = pp.ConDB.GetDate(0, rdr)
            mNetto = pp.ConDB.GetBool(1, rdr)
            mFirmaName1 = pp.ConDB.GetString(2, rdr)
            mFirmaEmail = pp.ConDB.GetString(3, rdr)
            mFirmaTelefon = pp.ConDB.GetString(4, rdr)

        End If
        ConDB.ReaderClos(rdr)

        ' A new ClsMwStS is built for the current CID on every call, so changing CID and calling
        ' again replaces it.
        If mMwst IsNot Nothing Then
            mMwst = Nothing
        End If
        mMwst = New ClsMwStS(mCID)
    End Sub
    Public Property FirmaName1() As String
        Get
            Return mFirmaName1
        End Get
        Set(ByVal value As String)
            mFirmaName1 = value
        End Set
    End Property
    Public Property FirmaTelefon() As String
        Get
            Return mFirmaTelefon
        End Get
        Set(ByVal value As String)
            mFirmaTelefon = value
        End Set
    End Property
    Public Property FirmaEmail() As String
        Get
            Return mFirmaEmail
        End Get
        Set(ByVal value As String)
            mFirmaEmail = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing until GetZusatzWebParameter has run.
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
    ''' <summary>
    ''' The full path of the help file, or empty when neither the language-specific file nor the EN
    ''' file exists.
    ''' </summary>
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
    Friend ReadOnly Property ComputerName() As String
        Get
            Return mComputerName
        End Get
    End Property
    Friend Property CompanysID() As String
        Get
            CompanysID = mCompanysID
        End Get
        Set(ByVal Value As String)
            mCompanysID = Value
        End Set
    End Property
    Friend Property KassenID() As String
        Get
            KassenID = mKassenID
        End Get
        Set(ByVal Value As String)
            mKassenID = Value
        End Set
    End Property
    Friend Property WorkStationsID() As String
        Get
            WorkStationsID = mWorkStationsID
        End Get
        Set(ByVal Value As String)
            mWorkStationsID = Value
        End Set
    End Property
    Friend Property UsersID() As String
        Get
            UsersID = mUsersID
        End Get
        Set(ByVal Value As String)
            mUsersID = Value
        End Set
    End Property
    Friend Property Arbeitsdatum() As Date
        Get
            Arbeitsdatum = mArbeitsdatum
        End Get
        Set(ByVal Value As Date)
            mArbeitsdatum = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting CID alone does not reload company data; GetZusatzWebParameter must run again.
    ''' </summary>
    Friend Property CID() As String
        Get
            CID = mCID
        End Get
        Set(ByVal Value As String)
            mCID = Value
        End Set
    End Property
    Friend ReadOnly Property SystemSpracheWindows() As String
        Get
            SystemSpracheWindows = mSystemSpracheWindows
        End Get
    End Property

    Friend ReadOnly Property LokalerExeStartPfad() As String
        Get
            LokalerExeStartPfad = mLokalerExeStartPfad
        End Get
    End Property
    Friend Property Version() As Integer
        Get
            Version = mVersion
        End Get
        Set(ByVal Value As Integer)
            mVersion = Value
        End Set
    End Property
    Friend ReadOnly Property NationKurzzeichen() As String
        Get
            NationKurzzeichen = mNationKurzZeichen
        End Get
    End Property
    Friend ReadOnly Property StatusSysDB() As String
        Get
            StatusSysDB = mStatusSysDB
        End Get
    End Property
    ''' <summary>
    ''' Holds the last error from either the main or the Nordanex database; it is empty when both
    ''' opened.
    ''' </summary>
    Friend ReadOnly Property StatusDB() As String
        Get
            StatusDB = mStatusDB
        End Get
    End Property
    Friend ReadOnly Property DecimalSeparator() As String
        Get
            DecimalSeparator = mDecimalSeparator
        End Get
    End Property
    Friend Property ErrorBehandelt() As Boolean
        Get
            ErrorBehandelt = mErrorBehandelt
        End Get
        Set(ByVal Value As Boolean)
            mErrorBehandelt = Value
        End Set
    End Property
    Friend ReadOnly Property ConSys() As clsConnectionOleDB
        Get
            ConSys = mConSYS
        End Get
    End Property
    ''' <summary>
    ''' Nothing when the system database failed, since the main connection is then never created.
    ''' </summary>
    Friend ReadOnly Property ConDB() As clsConnectionOleDB
        Get
            ConDB = mConDB
        End Get
    End Property
    ''' <summary>
    ''' Likewise Nothing when the system database failed; set but not open when only its own open
    ''' failed.
    ''' </summary>
    Friend ReadOnly Property ConNordanexDB() As clsConnectionOleDB
        Get
            ConNordanexDB = mNordanexDB
        End Get
    End Property

    Friend Property Usersprache() As Integer
        Get
            Usersprache = mUsersprache
        End Get
        Set(ByVal Value As Integer)
            mUsersprache = Value
        End Set
    End Property
    ''' <summary>
    ''' Empty until MakeSystemSpracheDisplay finds the system language.
    ''' </summary>
    Friend Property SystemSpracheDisplay() As String
        Get
            SystemSpracheDisplay = mSystemSpracheDisplay
        End Get
        Set(ByVal Value As String)
            mSystemSpracheDisplay = Value
        End Set
    End Property
    Friend Property SystemSpracheNummer() As Integer
        Get
            SystemSpracheNummer = mSystemSpracheNummer
        End Get
        Set(ByVal Value As Integer)
            mSystemSpracheNummer = Value
        End Set
    End Property
    ''' <summary>
    ''' Either the start-up folder or the folder named in NetDrive.Dat, in both cases ending in a
    ''' backslash.
    ''' </summary>
    Friend ReadOnly Property Path() As String
        Get
            Path = mPath
        End Get
    End Property
#End Region

End Class
