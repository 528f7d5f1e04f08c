' Central parameter object of the application. The constructor resolves the data folder, opens the
' system connection and then the main connection over OLE DB, builds the language list, reads
' language and separators from the current culture, and picks a help file. GetZusatzWebParameter
' is called afterwards to load the company row and a new ClsMwStS for the current CID. The
' language list exists only when both connections opened, and MakeSystemSpracheDisplay depends on
' it. Arbeitsdatum is read again from the database on every get, through StartWEB.pp.ConDB rather
' than this instance's own connection.
Imports System.IO
Imports System.Data.SqlClient
Imports SelviTor.BTBvb_Reservation
Imports System.Data.OleDb

Public Class clsWEBParameter
    ''' <summary>
    ''' Data folder, always ending in a backslash. It starts as the exe folder and may be redirected
    ''' by NetDrive.Dat.
    ''' </summary>
    Dim mPath As String

    Dim mConSYS As clsConnectionOleDB
    Dim mConDB As clsConnectionOleDB

    Dim mErrorBehandelt As Boolean = False

    Dim mVersion As Integer = 0
    Dim mHelpBase As String = ""

    Dim mHelpSprachverweis As String = ""

    Dim mSystemSpracheDisplay As String = ""
    Dim mSystemSpracheWindows As String = ""
    Dim mSystemSpracheNummer As Integer = 0
    Dim mNationKurzZeichen As String = ""

    ''' <summary>
    ''' Keeps the exe folder even after mPath has been redirected.
    ''' </summary>
    Dim mLokalerExeStartPfad As String = ""

    Dim mSprachen As clsSprachen
    Dim mUsersprache As Integer
    Dim mCurrencySymbol As String = ""
    Dim mDecimalSeparator As String = ""
    Dim mGroupSeparator As String = ""
    Dim mDateSeparator As String = ""
    Dim mTimeSeparator As String = ""

    Dim mStatusDB As String = ""
    Dim mStatusSysDB As String = ""
    ''' <summary>
    ''' Company key used in the WHERE clause of GetCompany and RefreshArbeitsdatum; it defaults to
    ''' "01".
    ''' </summary>
    Dim mCID As String = "01"


    Dim mCompanysID As String = ""
    Dim mArbeitsdatum As Date
    Dim mKassenID As String = ""
    Dim mWorkStationsID As String = ""
    Dim mUsersID As String = ""
    Dim mNetto As Boolean = False
    Dim mMwst As ClsMwStS

    Dim mFirmaName1 As String = ""
    Dim mFirmaEmail As String = ""
    Dim mFirmaTelefon As String = ""

    Friend Sub New()
        ' The trailing backslash is added so that later concatenations such as mPath &
        ' "ResiGo.mdb" form valid paths.
        mPath = System.Windows.Forms.Application.StartupPath
        If Not mPath.EndsWith("\") Then
            mPath += "\"
        End If

        mLokalerExeStartPfad = mPath

        ' A non-empty first line of NetDrive.Dat beside the exe replaces the data folder, so
        ' "X:\Daten" becomes "X:\Daten\". An empty line, or an empty file where ReadLine returns
        ' Nothing (which VB compares equal to ""), keeps the exe folder.
        Dim strCfgNetDrive As String = mPath & "NetDrive.Dat"
        If File.Exists(strCfgNetDrive) Then
            Dim texttoRead As String = ""
            Dim myStream As New StreamReader(strCfgNetDrive)
            texttoRead = myStream.ReadLine
            If Not texttoRead = "" Then
                mPath = texttoRead
                If Not mPath.EndsWith("\") Then
                    mPath += "\"
                End If
            End If
            myStream.Close()
        End If


        ' Because of AndAlso, the main connection is tried only after the system connection
        ' succeeded. If either one fails, mSprachen stays Nothing and the language and separator
        ' fields keep their defaults.
        If MakeConectionSys() AndAlso MakeConectionDB() Then
            mSprachen = New clsSprachen
            NationSymbole()
        End If
        Dim tt As String
        ' The help file is chosen by the Windows language code, for example "DE" gives
        ' PosBill_DE.chm in the data folder. Otherwise it falls back to PosBill_EN.chm, and to ""
        ' if neither file exists. After a failed connection the code is "", so the first name
        ' tried is "PosBill_.chm".
        tt = mPath & "PosBill_" & mSystemSpracheWindows & ".chm"  '12.02.2009
        If Not File.Exists(tt) Then
            tt = mPath & "PosBill_EN.chm"
        End If
        If Not File.Exists(tt) Then
            mHelpBase = ""
        Else
            mHelpBase = tt

        End If
    End Sub

#Region "Properties"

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
        Set(ByVal value As String)
            mCompanysID = value
        End Set
    End Property

    Friend Property KassenID() As String
        Get
            Return mKassenID
        End Get
        Set(ByVal value As String)
            mKassenID = value
        End Set
    End Property

    Friend Property WorkStationsID() As String
        Get
            Return mWorkStationsID
        End Get
        Set(ByVal value As String)
            mWorkStationsID = value
        End Set
    End Property

    Friend Property UsersID() As String
        Get
            Return mUsersID
        End Get
        Set(ByVal value As String)
            mUsersID = value
        End Set
    End Property
    ''' <summary>
    ''' Every read queries the database again, so a value set through the setter is replaced on the
    ''' next get.
    ''' </summary>
    Friend Property Arbeitsdatum() As Date
        Get
            RefreshArbeitsdatum()
            Return mArbeitsdatum
        End Get
        Set(ByVal value As Date)
            mArbeitsdatum = value
        End Set
    End Property

    Friend Property CID() As String
        Get
            Return mCID
        End Get
        Set(ByVal value As String)
            mCID = value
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
            Version = mVersion
        End Get
        Set(ByVal value As Integer)
            mVersion = value
        End Set
    End Property

    Friend ReadOnly Property NationKurzzeichen() As String
        Get
            NationKurzzeichen = mNationKurzZeichen
        End Get
    End Property

    Friend ReadOnly Property StatusSysDB() As String
        Get
            Return mStatusSysDB
        End Get
    End Property

    Friend ReadOnly Property StatusDB() As String
        Get
            Return mStatusDB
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
        Set(ByVal value As Boolean)
            mErrorBehandelt = value
        End Set
    End Property

    Friend ReadOnly Property ConSys() As clsConnectionOleDB
        Get
            Return mConSYS
        End Get
    End Property


    Friend ReadOnly Property ConDB() As clsConnectionOleDB
        Get
            Return mConDB
        End Get
    End Property


    Friend Property Usersprache() As Integer
        Get
            Return mUsersprache
        End Get
        Set(ByVal value As Integer)
            mUsersprache = value
        End Set
    End Property


    Friend Property SystemSpracheDisplay() As String
        Get
            Return mSystemSpracheDisplay
        End Get
        Set(ByVal value As String)
            mSystemSpracheDisplay = value
        End Set
    End Property

    Friend Property SystemSpracheNummer() As Integer
        Get
            Return mSystemSpracheNummer
        End Get
        Set(ByVal value As Integer)
            mSystemSpracheNummer = value
        End Set
    End Property

    Friend ReadOnly Property Path() As String
        Get
            Return mPath
        End Get
    End Property
#End Region

#Region "Functions"

    ''' <summary>
    ''' Picks the database in this order: an attached ResiGo.mdf, then a ResiGo.UDL link file, then
    ''' a Jet ResiGo.mdb whose password comes from application settings. It returns True unless an
    ''' OleDbException occurs; in that case the message is stored in mStatusDB and False is
    ''' returned. Other exception types reach the constructor.
    ''' </summary>
    Private Function MakeConectionDB() As Boolean
        MakeConectionDB = True

        Dim DBName As String = "ResiGo.UDL"
        Dim strConDB As String = ""

        Try
            If File.Exists(mPath & "ResiGo.mdf") Then
                strConDB = "Provider=SQLNCLI.1;Integrated Security=SSPI;Persist Security Info=False;User ID=sa;Data Source=.\sqlexpress;AttachDBFilename=" & mPath & "ResiGo.mdf"
            ElseIf File.Exists(mPath & DBName) Then
                strConDB = "File Name = " & mPath & DBName
            Else
                strConDB = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mPath & "ResiGo.mdb;Jet OLEDB:Database Password=" & Configuration.ConfigurationManager.AppSettings("DBPassword")
            End If

            mConDB = New clsConnectionOleDB(strConDB)

            mConDB.OpenConnection()

        Catch err As OleDbException
            mStatusDB = err.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same pattern for the system database: the UDL link file if present, otherwise the Jet .mdb
    ''' with its password from application settings. An OleDbException sets mStatusSysDB and returns
    ''' False.
    ''' </summary>
    Private Function MakeConectionSys() As Boolean
        MakeConectionSys = True

        Dim sysDBName As String = "ResiGoSystem.UDL"
        Dim strConSys As String = ""

        Try
            If File.Exists(mPath & sysDBName) Then
                strConSys = "File Name = " & mPath & sysDBName
            Else
                strConSys = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & mPath & "ResiGoSystem.mdb;Jet OLEDB:Database Password=" & Configuration.ConfigurationManager.AppSettings("SystemDBPassword")
            End If

            mConSYS = New clsConnectionOleDB(strConSys)

            mConSYS.OpenConnection()

        Catch err As OleDbException
            MakeConectionSys = False
            mStatusSysDB = err.Message
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Reads language and country from the culture name, and the separators from the culture's
    ''' formats. For "de-AT", the last hyphen-separated part gives "AT", and the first part
    ''' gives "de", which is stored as "DE" with language number 0.
    ''' </summary>
    Private Sub NationSymbole()

        Dim mSprache As String
        Dim test As String
        Dim teile() As String

        ' A neutral culture such as "de" has no hyphen, so mNationKurzZeichen stays "" while the
        ' language is still read from the first part.
        test = Application.CurrentCulture.Name
        If test <> "" Then
            teile = test.Split("-"c)
            If teile.Length > 1 Then mNationKurzZeichen = teile(teile.Length - 1)
            mSprache = teile(0)
            mSystemSpracheWindows = mSprache.ToUpper
            ' A language outside the catalogue, for example "pl", maps to 1 because of the
            ' fallback in GetNummerFromKurzForm.
            mSystemSpracheNummer = mSprachen.GetNummerFromKurzForm(mSystemSpracheWindows)
        End If

        Dim zw As Globalization.NumberFormatInfo = Globalization.CultureInfo.CurrentCulture.NumberFormat()

        mCurrencySymbol = zw.CurrencySymbol()

        mDecimalSeparator = zw.CurrencyDecimalSeparator
        mGroupSeparator = zw.CurrencyGroupSeparator
        zw = Nothing

        mDateSeparator = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
        mTimeSeparator = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator

        ' The user language starts equal to the system language number; later changes through
        ' Usersprache do not touch the system values.
        mUsersprache = mSystemSpracheNummer
    End Sub

    ''' <summary>
    ''' Needs mSprachen, which exists only after both connections opened; For Each over Nothing
    ''' would throw. Overwriting NameDisplay with the translated name also changes what GetNummer
    ''' matches, so after this call GetNummer expects translated names.
    ''' </summary>
    Friend Sub MakeSystemSpracheDisplay()
        For Each einSprache As clsSprache In mSprachen
            einSprache.NameDisplay = StartWEB.Mu.TransText(einSprache.NameDeutsch)
            ' Wir benötigen den String "Deutsch" in der Übersetzungsdatei für eine Übersetzung von "Deutsch"
            If (einSprache.Nummer = mSystemSpracheNummer) Then
                mSystemSpracheDisplay = einSprache.NameDisplay
            End If
        Next
    End Sub

#End Region
    Sub GetZusatzWebParameter()
        Call GetCompany()
    End Sub

    Private Sub GetCompany()

        ' The readers below use column ordinals 0 to 5, so the order of the SELECT list must stay
        ' in step with the GetDate, GetBool and GetString indices.
        Dim mSQL As String = "SELECT Arbeitsdatum, " & _
                            "Netto,Name1,Email,Telefon,Companys_ID " & _
                            "FROM Companys WHERE CID ={$}; "

        mSQL = ConDB.ImplantSQL(mSQL, CID)
        Dim read As OleDbDataReader
        read = StartWEB.pp.ConDB.ReaderRead(mSQL)
        If read.Read() Then
            ' Only the first row is used. If no row matches the CID, all fields keep their
            ' previous values.
            Arbeitsdatum = StartWEB.pp.ConDB.GetDate(0, read)
            mNetto = StartWEB.pp.ConDB.GetBool(1, read)
            mFirmaName1 = StartWEB.pp.ConDB.GetString(2, read)
            mFirmaEmail = StartWEB.pp.ConDB.GetString(3, read)
            mFirmaTelefon = StartWEB.pp.ConDB.GetString(4, read)

            mCompanysID = StartWEB.pp.ConDB.GetString(5, read)
        End If
        ConDB.ReaderClos(read)
        ' A new ClsMwStS for mCID replaces the old one on every call, even when no company row was
        ' found.
        If Not mMwst Is Nothing Then
            mMwst = Nothing
        End If
        mMwst = New ClsMwStS(mCID)
    End Sub

    Private Sub RefreshArbeitsdatum()
        ' The result of OpenConnection is kept, and the connection is closed afterwards only when
        ' that result was True.
        Dim mOpen As Boolean = StartWEB.pp.ConDB.OpenConnection

        mArbeitsdatum = StartWEB.pp.ConDB.ExecuteSCDate(StartWEB.pp.ConDB.ImplantSQL("SELECT Arbeitsdatum FROM Companys Where CID={$};", CID))

        If mOpen Then
            StartWEB.pp.ConDB.CloseConnection()
        End If
    End Sub
End Class
