' Gathers program-wide settings once, at construction: the base path, the database connections,
' language and number formats from the current culture, and the help file location. Properties
' then hand these values out. The path is resolved first, from the startup folder or the first
' line of NetDrive.Dat, because every connection and file lookup builds on it. The system
' connection is opened before the main one, and the languages and culture symbols are set up only
' when both succeed. The signature connection is opened only when its database file exists.
' CMessage reads ConSys and Usersprache through pp.
Option Explicit On
Option Strict On

Imports ZenteLor.Funktionen.Tools
Imports System.IO
Imports System.Data.OleDb
Imports clsConnection.clsConnection

Imports System.Globalization

Friend Class ClsProgrammParameter

    ''' <summary>
    ''' Always ends with a backslash after construction; it is the base folder for the databases,
    ''' FrontLayout and the help files.
    ''' </summary>
    Private mPath As String
    Private mConSYS As clsConnection.clsConnection
    Private mConDB As clsConnection.clsConnection
    Private mConSig As clsConnection.clsConnection
	Private mErrorBehandelt As Boolean = False
	Private mVersion As Integer = 0
    Private mHelpBase As String = ""
	Private mHelpSprachverweis As String = ""
	Private mSystemSpracheDisplay As String = ""
	Private mSystemSpracheWindows As String = ""
	Private mSystemSpracheNummer As Integer = 0
	Private mNationKurzZeichen As String = ""

	Private mSprachen As clsSprachen													'Array der Sprachen
	Private mUsersprache As Integer														'usersprache
	Private mLokalerExeStartPfad As String = ""
	Private mComputerName As String = ""
	Private mCurrencySymbol As String = "" 'Währungssymbol, das erste Symbol der Systemdefinition
	Private mDecimalSeparator As String = "" 'Dezimalseparator
	Private mGroupSeparator As String = "" 'Tausender trennzeichen
	Private mDateSeparator As String = "" 'Trennzeichen für das Datumsformat
	Private mTimeSeparator As String = "" 'Trennzeichen für das Zeitformat

	Private mFrontLayoutPfad As String = ""

	Private mStatusDB As String = "" 'zur Speicherung der aufgetretenen Fehler bei der DB-Verbindung
	Private mStatusSysDB As String = "" 'zur Speicherung der aufgetretenen Fehler bei der sys-DB-Verbindung

	Private mNationen As ClsNationen 'Die Klasse mit den Länderinformationen (Nations-Klasse)

    Private mIsFiskaltrust As Boolean = False

    Friend verDaten As clsVDaten.clsVDaten

    Friend Sub New()
        mPath = Application.StartupPath
        ' The trailing backslash lets later code append file names directly.
        If Not mPath.EndsWith("\") Then mPath &= "\"

        'lokalen Exe Pfad merken
        mLokalerExeStartPfad = mPath

        'Liegt eine Netzwerk-Laufwerkszuordnung vor ?
        Dim strNetDrive As String = mPath & "NetDrive.Dat"
        ' Only the first line of NetDrive.Dat is used, and an empty line keeps the startup folder;
        ' mLokalerExeStartPfad keeps the local folder in both cases.
        If File.Exists(strNetDrive) Then
            Dim strServerPfad As String = ""
            Dim s As New StreamReader(strNetDrive)
            strServerPfad = s.ReadLine()
            If Not strServerPfad = "" Then
                mPath = strServerPfad
                If Not mPath.EndsWith("\") Then mPath &= "\"
            End If
            s.Close()
        End If

        ' FrontLayout is created under the resolved path, so when NetDrive.Dat is present it lies
        ' in the server folder.
        mFrontLayoutPfad = mPath & "FrontLayout"
        If Not My.Computer.FileSystem.DirectoryExists(mFrontLayoutPfad) Then
            My.Computer.FileSystem.CreateDirectory(mFrontLayoutPfad)
        End If
        If Not mFrontLayoutPfad.EndsWith("\") Then mFrontLayoutPfad &= "\"

        ' Because of AndAlso, the main database is tried only after the system connection
        ' succeeded; if either fails, mSprachen stays Nothing and the language and culture fields
        ' keep their empty defaults.
        If MakeConectionSys() AndAlso MakeConectionDB() Then
            mSprachen = New clsSprachen
            NationSymbole()
            ' Opened only when the signature database file exists in the resolved folder.
            If File.Exists(mPath & "ResiGoSignatur.mdb") Then MakeConectionSig()
        End If

		'Hilfedatei setzen
		Dim StrBASchalter As String															'Sprache des Betriebssystems
		Dim hFile As String
		StrBASchalter = mSystemSpracheWindows
		' With system language DE the first candidate ends in 'DE.chm'; the English file is the
		' fallback, and HelpBase stays empty when neither exists.
		hFile = mPath & "resigo" & StrBASchalter & ".chm"
		If Not File.Exists(hFile) Then hFile = mPath & "resigo_EN.chm"

		If Not File.Exists(hFile) Then
			'wenn das Hilfedokument NICHT existiert, dann einfach nichts tun !
			mHelpBase = ""
		Else
			mHelpBase = hFile
		End If

        mNationen = New ClsNationen() 'kann nicht in clsVar, da in Bereiche Design, Steuerung, Signatur.... zugegriffen werden muss und auch hier die Verbindung zur Datenbank benötigt wird.

    End Sub

    ''' <summary>
    ''' Each connection is tried twice. A second failure stores the error text in mStatusDB
    ''' (mStatusSysDB for the system database) and returns False. The main and signature
    ''' connection methods write to the same mStatusDB.
    ''' </summary>
    Private Function MakeConectionSig() As Boolean
        MakeConectionSig = True
        Dim erst As Boolean = True
        Do
            Try
                mConSig = New clsConnection.clsConnection(mPath, "ResiGoSignatur")
                If mConSig.iError <> "" Then
                    If erst Then
                        erst = False
                        Continue Do
                    Else
                        mStatusDB = mConSig.iError
                        Return False
                    End If
                End If
            Catch ex As Exception
                If erst Then
                    erst = False
                    Continue Do
                Else
                    mStatusDB = ex.Message
                    Return False
                End If
            End Try
            ' Reached only on success; after a first failure, Continue Do jumps back for a single
            ' retry.
            Exit Do
        Loop
    End Function

    Private Function MakeConectionDB() As Boolean
        MakeConectionDB = True
        Dim erst As Boolean = True
        Do
            Try
                mConDB = New clsConnection.clsConnection(mPath, "ResiGo")
                If mConDB.iError <> "" Then
                    If erst Then
                        erst = False
                        Continue Do
                    Else
                        mStatusDB = mConDB.iError
                        Return False
                    End If
                End If
            Catch ex As Exception
                If erst Then
                    erst = False
                    Continue Do
                Else
                    mStatusDB = ex.Message
                    Return False
                End If
            End Try
            Exit Do
        Loop
    End Function

    Private Function MakeConectionSys() As Boolean
        MakeConectionSys = True
        Dim erst As Boolean = True
        Do
            Try
                mConSYS = New clsConnection.clsConnection(mPath, "ResiGoSystem")
                If mConSYS.iError <> "" Then
                    If erst Then
                        erst = False
                        Continue Do
                    Else
                        mStatusSysDB = mConSYS.iError
                        Return False
                    End If
                End If
            Catch ex As Exception
                If erst Then
                    erst = False
                    Continue Do
                Else
                    mStatusSysDB = ex.Message
                    Return False
                End If
            End Try
            Exit Do
        Loop
    End Function

    ''' <summary>
    ''' For the culture 'de-DE', InStr returns 3 (1-based), so Substring(3, 2) gives 'DE' as the
    ''' nation code, and Substring(0, 2) gives 'de', which is upper-cased to 'DE'. The method must
    ''' run after mSprachen is created, because it looks up the language number there.
    ''' </summary>
    Private Sub NationSymbole()
        Dim str As String = Application.CurrentCulture.Name
        mNationKurzZeichen = str.Substring(InStr(str, "-"), 2)
        Dim strSprache As String = str.Substring(0, InStr(str, "-") - 1)
        mSystemSpracheWindows = strSprache.ToUpper

        mSystemSpracheNummer = mSprachen.GetNummerFromKurzForm(mSystemSpracheWindows)

        ' The decimal and group separators come from the currency format, not the general number
        ' format.
        With CultureInfo.CurrentCulture.NumberFormat 'Daten zu Dezimalzahlen ermitteln
            mCurrencySymbol = .CurrencySymbol
            mDecimalSeparator = .CurrencyDecimalSeparator
            mGroupSeparator = .CurrencyGroupSeparator
        End With

        mDateSeparator = CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
        mTimeSeparator = CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator


        ' ###############################################################
        '### CODE WENN MANDANT ALS FESTE SPRACHE VERWENDET WIRD !!!!!
        ' ###############################################################
        mUsersprache = mSystemSpracheNummer

        mComputerName = My.Computer.Name

    End Sub

    ''' <summary>
    ''' Sets each language's display name to its German name and records the one whose number
    ''' matches the system language; it needs mSprachen, which exists only when both connections
    ''' opened.
    ''' </summary>
    Friend Sub MakeSystemSpracheDisplay()

        For Each item As clsSprache In mSprachen
            item.NameDisplay = item.NameDeutsch
            If item.Nummer = mSystemSpracheNummer Then mSystemSpracheDisplay = item.NameDisplay
        Next

    End Sub

    ''' <summary>
    ''' Reads the stored signing type through pp.ConDB and returns True only when it equals the
    ''' requested enum value.
    ''' </summary>
    Friend Function Signature_GetSignierungTyp(ByVal pSignature As eSignierTyp) As Boolean
        Signature_GetSignierungTyp = False
        Dim SqlStr As String = "SELECT Fiskaltyp FROM Fiskal"
        Dim sigtyp As Integer = pp.ConDB.ExecuteSCInt(SqlStr)
        If pSignature = sigtyp Then Return True
    End Function

	Friend Property IsFiskaltrust As Boolean
		Get
			Return mIsFiskaltrust
		End Get
		Set(Value As Boolean)
			mIsFiskaltrust = Value
		End Set
	End Property

	''' <summary>When True, the TSE steps are written to TSE_Signatur.txt (pro.CommandList_Save).</summary>
	Friend Property TSELog As Boolean

	''' <summary>
	''' Empty when no help file was found.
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

	Friend ReadOnly Property SystemSpracheWindows() As String
		Get
			Return mSystemSpracheWindows
		End Get
	End Property
	Friend ReadOnly Property Nationen() As ClsNationen
		Get
			Return mNationen
		End Get
	End Property

	Friend ReadOnly Property LokalerExeStartPfad() As String
		Get
			LokalerExeStartPfad = mLokalerExeStartPfad
		End Get
	End Property
	Friend Property Version() As Integer
		Get
			Return Me.mVersion
		End Get
		Set(ByVal value As Integer)
			Me.mVersion = value
		End Set
	End Property
	Friend ReadOnly Property NationKurzzeichen() As String
		Get
			Return mNationKurzZeichen
		End Get
	End Property

	''' <summary>
	''' Error text from the second failed attempt to open the system connection; empty on success.
	''' </summary>
	Friend ReadOnly Property StatusSysDB() As String
		Get
			Return mStatusSysDB
		End Get
	End Property
	''' <summary>
	''' Empty unless the main or the signature connection failed twice.
	''' </summary>
	Friend ReadOnly Property StatusDB() As String
		Get
			Return mStatusDB
		End Get
	End Property
	Friend ReadOnly Property FrontLayoutPfad() As String
		Get
			Return mFrontLayoutPfad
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
		Set(ByVal value As Boolean)
			mErrorBehandelt = value
		End Set
	End Property

	Friend ReadOnly Property ConSys As clsConnection.clsConnection
		Get
			Return mConSYS
		End Get
	End Property

	Friend ReadOnly Property ConDB As clsConnection.clsConnection
		Get
			Return mConDB
		End Get
	End Property

	Friend ReadOnly Property ConSig As clsConnection.clsConnection
		Get
			Return mConSig
		End Get
	End Property


	''' <summary>
	''' Starts as the system language number found in NationSymbole.
	''' </summary>
	Friend Property Usersprache() As Integer
		Get
			Return Me.mUsersprache
		End Get
		Set(ByVal value As Integer)
			Me.mUsersprache = value
		End Set
	End Property
	Friend Property SystemSpracheDisplay() As String
		Get
			Return Me.mSystemSpracheDisplay
		End Get
		Set(ByVal value As String)
			Me.mSystemSpracheDisplay = value
		End Set
	End Property
	Friend Property SystemSpracheNummer() As Integer
		Get
			Return Me.mSystemSpracheNummer
		End Get
		Set(ByVal value As Integer)
			Me.mSystemSpracheNummer = value
		End Set
	End Property

	''' <summary>
	''' May point to the server folder named in NetDrive.Dat, whereas LokalerExeStartPfad always
	''' holds the startup folder.
	''' </summary>
	Friend ReadOnly Property Path() As String
		Get
			Return mPath
		End Get
	End Property

End Class
