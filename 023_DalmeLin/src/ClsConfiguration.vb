' Builds the runtime settings for one company. The constructor stores the CID and then calls
' NationEinstellungen and GetCompany in that order. NationEinstellungen copies country display
' texts from every installed Windows culture into the Countrys table through ModStart.ConSys. It
' then takes the separators, currency symbol and system language number from the current culture.
' GetCompany reads the company's row from Companys through ModStart.ConDB and replaces the Mwst
' collection. Nothing reloads after construction.
Imports UniNum

Public Class ClsConfiguration

#Region "Private Declarations"

	''' <summary>
	''' Key for both Companys queries; assigning CID later does not reread the company row or Mwst.
	''' </summary>
	Private mCID As String
	Private mNetto As Boolean
	Private mArbeitsdatum As Date
	Private mCurrencySymbol As String
	Private mDecimalSeparator As String
	Private mGroupSeparator As String
	Private mNationKurzZeichen As String
	Private mSystemSpracheNummer As Integer
	Private mSystemSpracheWindows As String
	Private mSystemSpracheDisplay As String
	''' <summary>
	''' Created with the configuration and used here only to turn the Windows language code into a
	''' language number.
	''' </summary>
	Private mSprachen As New clsSprachen
	Private mSpracheUser As Integer
	Private mDateSeparator As String
	Private mTimeSeparator As String

	''' <summary>
	''' These defaults stay when GetCompany finds no row; mWebres and mResiGo are not read from the
	''' database at all.
	''' </summary>
	Private mWebresMonate As Integer = 0
	Private mWebresID As Integer = 0
	Private mWebresMitPreise As Boolean = False
	Private mWebresValuta As String = "EUR"
	Private mWebres As Boolean = False
	Private mResiGo As Boolean = False



#End Region

#Region "Properties Public"


	''' <summary>
	''' Both separators are filled once from the current culture in NationEinstellungen.
	''' </summary>
	Public ReadOnly Property TimeSeparator() As String
		Get
			Return mTimeSeparator
		End Get
	End Property

	Public ReadOnly Property DateSeparator() As String
		Get
			Return mDateSeparator
		End Get
	End Property

	Public Property ResiGo() As Boolean
		Get
			Return mResiGo
		End Get
		Set(ByVal value As Boolean)
			mResiGo = value
		End Set
	End Property

	Public Property Webres() As Boolean
		Get
			Return mWebres
		End Get
		Set(ByVal value As Boolean)
			mWebres = value
		End Set
	End Property


	Public Property WebresValuta() As String
		Get
			Return mWebresValuta
		End Get
		Set(ByVal Value As String)
			mWebresValuta = Value
		End Set
	End Property

	Public Property WebresMitPreise() As Boolean
		Get
			Return mWebresMitPreise
		End Get
		Set(ByVal Value As Boolean)
			mWebresMitPreise = Value
		End Set
	End Property

	Public Property WebresID() As Integer
		Get
			Return mWebresID
		End Get
		Set(ByVal Value As Integer)
			mWebresID = Value
			' Webres follows the ID on every assignment: 12 makes it True and 0 makes it False,
			' overriding an earlier Webres setting.
			If mWebresID <> 0 Then
				mWebres = True
			Else
				mWebres = False
			End If
		End Set
	End Property

	Public Property WebresMonate() As Integer
		Get
			Return mWebresMonate
		End Get
		Set(ByVal Value As Integer)
			mWebresMonate = Value
		End Set
	End Property

	''' <summary>
	''' Settings depend on the culture at construction time; a later culture change is not picked
	''' up.
	''' </summary>
	Public Sub New(ByVal CID As String)
		mCID = CID
		Call NationEinstellungen()
		Call GetCompany()
	End Sub

#End Region

#Region "Properties Intern"


	Public Property Arbeitsdatum() As Date
		Get
			Return mArbeitsdatum
		End Get
		Set(ByVal Value As Date)
			mArbeitsdatum = Value
		End Set
	End Property

	Public Property CID() As String
		Get
			Return mCID
		End Get
		Set(ByVal Value As String)
			mCID = Value
		End Set
	End Property
	''' <summary>
	''' Read only; False when the company row is missing.
	''' </summary>
	Friend ReadOnly Property Netto() As Boolean
		Get
			Return mNetto
		End Get
	End Property

	''' <summary>
	''' Starts equal to SystemSpracheNummer, as set at the end of NationEinstellungen.
	''' </summary>
	Friend Property UserSprache() As Integer
		Get
			Return mSpracheUser
		End Get
		Set(ByVal Value As Integer)
			mSpracheUser = Value
		End Set
	End Property

	Friend Property SystemSpracheNummer() As Integer
		Get
			Return mSystemSpracheNummer
		End Get
		Set(ByVal Value As Integer)
			mSystemSpracheNummer = Value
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

	Friend Property SystemSpracheWindows() As String
		Get
			Return mSystemSpracheWindows
		End Get
		Set(ByVal Value As String)
			mSystemSpracheWindows = Value
		End Set
	End Property


	Friend Property NationKurzzeichen() As String
		Get
			Return mNationKurzZeichen
		End Get
		Set(ByVal Value As String)
			mNationKurzZeichen = Value
		End Set
	End Property

	Friend Property GroupSeparator() As String
		Get
			Return mGroupSeparator
		End Get
		Set(ByVal Value As String)
			mGroupSeparator = Value
		End Set
	End Property
	

	Friend Property DecimalSeparator() As String
		Get
			Return mDecimalSeparator
		End Get
		Set(ByVal Value As String)
			mDecimalSeparator = Value
		End Set
	End Property


	Friend Property CurrencySymbol() As String
		Get
			Return mCurrencySymbol
		End Get
		Set(ByVal Value As String)
			mCurrencySymbol = Value
		End Set
	End Property

#End Region

#Region "Diverse Funktionen allgemein"

	''' <summary>
	''' Runs a database update for each usable installed culture before reading the current culture,
	''' so construction touches Countrys every time.
	''' </summary>
	Private Sub NationEinstellungen()

		Dim Nation As System.Globalization.CultureInfo
		Dim s As String
		Dim Zeichen As String
		Dim NationCode As String
		Dim iPosBeg As Integer
		Dim iPosEnd As Integer
		Dim DisplayText As String
		' Stellt das Landeskürzel der Nation ein
		Dim getCult As System.Globalization.CultureInfo()

		' Alle Namen zu den Nationen ergänzen
		getCult = System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.InstalledWin32Cultures)
		For Each Nation In getCult
			NationCode = Nation.Name
			' Shorter names are skipped because the two-character Substring below needs at least
			' two letters; the invariant culture's empty name falls here.
			If NationCode.Length >= 2 Then
				' These four would yield the codes ES or AL and write over the rows for those
				' codes, so they are excluded.
				If NationCode <> "ca-ES" And NationCode <> "eu-ES" And NationCode <> "gl-ES" And NationCode <> "sq-AL" Then
					' InStrRev is 1-based, so Substring starts right after the last hyphen: "de-DE" gives
					' InStrRev 3 and "DE". Without a hyphen InStrRev is 0 and the first two letters are
					' taken, so "de" gives "de".
					Zeichen = NationCode.Substring(InStrRev(NationCode, "-"), 2)
					DisplayText = Nation.DisplayName
					' Takes the text inside the last parentheses: "German (Germany)" gives iPosBeg
					' 8 and iPosEnd 15, so Substring(8, 7) is "Germany".
					iPosBeg = InStrRev(DisplayText, "(")
					iPosEnd = InStrRev(DisplayText, ")") - 1
					' Without parentheses iPosBeg is 0 and iPosEnd is -1, so no update is made.
					If iPosEnd > iPosBeg Then
						DisplayText = DisplayText.Substring(iPosBeg, iPosEnd - iPosBeg)
						Dim sSQL As String
						' Several cultures share a country code, so the same row can be written
						' more than once, and the last culture enumerated wins.
						sSQL = ModStart.ConSys.ImplantSQL("UPDATE Countrys set DisplayText ={$} WHERE Kurzform={$};", DisplayText, Zeichen)
						ModStart.ConSys.ExecuteNQ(sSQL)
					End If
				End If
			End If
		Next Nation

		' Expects a name of the form language-region: "de-DE" gives NationKurzzeichen "DE" and
		' SystemSpracheWindows "DE".
		NationCode = Application.CurrentCulture.Name
		mNationKurzZeichen = NationCode.Substring(InStrRev(NationCode, "-"), 2)
		s = NationCode.Substring(0, InStr(NationCode, "-") - 1)
		mSystemSpracheWindows = s.ToUpper
		' A language not in clsSprachen gives 0, the same number as Deutsch.
		mSystemSpracheNummer = mSprachen.GetNummerFromKurzForm(mSystemSpracheWindows)
		mDateSeparator = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
		mTimeSeparator = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator
		With System.Globalization.CultureInfo.CurrentCulture.NumberFormat
			mCurrencySymbol = .CurrencySymbol
			' The currency separators are used, not the general number separators.
			mDecimalSeparator = .CurrencyDecimalSeparator
			mGroupSeparator = .CurrencyGroupSeparator
		End With

		' Zunächst die Benutzersprache Default Systemsprache setzen.
		mSpracheUser = mSystemSpracheNummer
	End Sub

	''' <summary>
	''' The column indexes below follow the SELECT order. The reader is closed whether or not a row
	''' was found.
	''' </summary>
	Private Sub GetCompany()
		Dim sSQL As String
		sSQL = "SELECT Arbeitsdatum, Netto, WebresMonate, WebresID, WebresMitPreise, WebresValuta FROM Companys WHERE CID ={$}; "
		sSQL = ModStart.ConDB.ImplantSQL(sSQL, mCID)
		Dim Reader As OleDb.OleDbDataReader = ModStart.ConDB.ReaderRead(sSQL)
		If Reader.Read Then
			mArbeitsdatum = ClsFuncLib.GetDate(0, Reader)
			mNetto = ClsFuncLib.GetBool(1, Reader)
			mWebresMonate = ClsFuncLib.GetInt(2, Reader)
			' Assigned to the field directly, bypassing the WebresID setter, so mWebres is not
			' derived from the loaded ID.
			mWebresID = ClsFuncLib.GetInt(3, Reader)
			mWebresMitPreise = ClsFuncLib.GetBool(4, Reader)
			mWebresValuta = ClsFuncLib.GetString(5, Reader)
		End If
		ModStart.ConDB.ReaderClos(Reader)

		' Each call replaces the collection with a fresh one loaded for the current mCID.
		If Mwst IsNot Nothing Then
			Mwst = Nothing
		End If
		Mwst = New ClsMwStS(mCID)

	End Sub
#End Region

	''' <summary>
	''' Set only by GetCompany; Nothing before the constructor reaches it.
	''' </summary>
	Friend Mwst As ClsMwStS

End Class
