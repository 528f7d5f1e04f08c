' Holds one customer record: address data inherited from the base class, plus contact details,
' partner and birth data, passport data, tax and debtor numbers, the last stay and a discount, all
' read from and written to the Kunden table. GetKunde, used by the key constructor, fills the
' fields straight from a SELECT. Property setters limit input to column widths and raise a shared
' change flag. SaveKunden decides between update and insert and finds or generates the key;
' SpeicherKunde writes the row and then SaveAnredeTitel adds unknown salutations and titles to
' their lookup tables. mKundeInStamm records whether the key exists in the table.
Option Strict Off
Option Explicit On 
Friend Class ClsKunde
	Inherits ClsAdresse
	''' <summary>
	''' Key of the Kunden row. The Kurzname setter stores it uppercased and cut to 16 characters,
	''' while SaveKunden and GetKunde assign this field directly.
	''' </summary>
	Private mKurzname As String = "" 'Hauptschlüssel
	Private mBemerkung As String = ""
	Private mTelefon As String = "" 'Telefon Nummern
	Private mTeleFax As String = ""
	Private mMobile As String = ""
	Private meMail As String = "" 'eMail
	Private mURL As String = "" 'Url
	''' <summary>
	''' MinDatum is also the value GetKunde resets every date field to before loading.
	''' </summary>
	Private mGeburtsDatum As Date = MinDatum 'Von
	Private mGeburtsOrt As String = ""
	Private mGeburtsDatumPartner As Date = MinDatum 'Von
	Private mGeburtsOrtPartner As String = ""
	Private mPartnerVorname As String
	Private mPartnerName As String
	''' <summary>
	''' Holds the Kurzname of another Kunden row. It is stored uppercased with the same 16-character
	''' limit as the key, and SpeicherKunde blanks it before writing if no such row exists.
	''' </summary>
	Private mVonFirma As String = "" 'Name des Firmenkunden
	Private mStatus As String = "" '( eingabefeld: freies Textdefault "MWST, MBG ''Kunde seit:" & Jahr der Zugangsanlage & 0815 Bemerkung)
	Private mKundenart As Dris21StartModul.eKundenArt = eKundenArt.Gast 'Default = Gast
	Private mRechnungAnFirma As Boolean 'Wenn 'X', 'on) Rechnungsempfaenger ist die Firma 'vonFirma'
	Private mLetztesZimmer As String = "" 'Kuerzel des Letztes Zimmer
    Private mLetzteAbreise As Date = MinDatum 'Abreise Letztes Zimmer 
    Private mLetzterSchnittpreis As Decimal = 0
	''' <summary>
	''' Set by GetKunde from the lookup result and to True after SpeicherKunde writes;
	''' IstKundeInStamm refreshes it from the database on every read.
	''' </summary>
	Private mKundeInStamm As Boolean = False
    ''' <summary>
    ''' Raised by setters when the new value differs from the stored one. No member here sets it
    ''' back to False, so once raised it stays True for the object's lifetime. The KundenPreisliste,
    ''' UmsatzSteuerID and Rabatt setters do not touch it.
    ''' </summary>
    Private mChangeKunde As Boolean = False
	Private mSteuerNr As String = "" 'String 20
	Private mVIPNr As Integer = 0 ' 0 = Normal, 1 = Bronce, 2 = Silber, 3= Gold, 4= Platin
	Private mVIPLogin As String = "" 'String login
	Private mDebitorNr As String = "" 'Debitoren Nr., String 10
	Private mPassNr As String = ""
	Private mPassTyp As String = ""
	Private mAusgestelltVon As String = ""
	Private mAusgestelltAm As Date = MinDatum
    Private mRabatt As Single = 0 'Rabatt im % eingegeben wird in Preis umgerechnet
    Private mUmsatzSteuerID As String = ""
    Private mPreisliste As String = ""

    Public Property KundenPreisliste() As String
        Get
            Return mPreisliste
        End Get
        Set(ByVal Value As String)
            mPreisliste = Value
        End Set
    End Property


    Public Property UmsatzSteuerID() As String
        Get
            Return mUmsatzSteuerID
        End Get
        Set(ByVal Value As String)
            ' Passed through Fl.TeststringLen with limit 20, the same width SteuerNr and Status
            ' use.
            mUmsatzSteuerID = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Public Property Rabatt() As Single
        Get
            Return mRabatt
        End Get
        Set(ByVal Value As Single)
            ' Out-of-range input is replaced by 0, not clamped: 150 and -5 both store 0, while 0
            ' and 100 are kept.
            If Value > 100 Or Value < 0 Then Value = 0
            mRabatt = Value
        End Set
    End Property

    Public Property GeburtsOrtPartner() As String
        Get
            Return mGeburtsOrtPartner
        End Get
        Set(ByVal Value As String)
            ' Most setters below follow this pattern: raise the change flag first, then store the
            ' value limited by Fl.TeststringLen to the column width, 50 here.
            If Value <> mGeburtsOrtPartner Then mChangeKunde = True
            mGeburtsOrtPartner = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property GeburtsOrt() As String
        Get
            Return mGeburtsOrt
        End Get
        Set(ByVal Value As String)
            If Value <> mGeburtsOrt Then mChangeKunde = True
            mGeburtsOrt = Fl.TeststringLen(Value, 50)
        End Set
    End Property

	Public Property PassNummer() As String 
		Get
			Return mPassNr
		End Get
		Set(ByVal Value As String)
			If Value <> mPassNr Then mChangeKunde = True
			mPassNr = Fl.TeststringLen(Value, 50)
		End Set
	End Property

	Public Property AusgestelltVon() As String 
		Get
			Return mAusgestelltVon
		End Get
		Set(ByVal Value As String)
			If Value <> mAusgestelltVon Then mChangeKunde = True
			mAusgestelltVon = Fl.TeststringLen(Value, 50)
		End Set
	End Property
	Public Property AusgestelltAm() As Date 
		Get
			Return mAusgestelltAm
		End Get
		Set(ByVal Value As Date)
			If Value <> mAusgestelltAm Then mChangeKunde = True
			mAusgestelltAm = Value
		End Set
	End Property

	Public Property PassTyp() As String 
		Get
			Return mPassTyp
		End Get
		Set(ByVal Value As String)
			If Value <> mPassTyp Then mChangeKunde = True
			mPassTyp = Fl.TeststringLen(Value, 50)
		End Set
	End Property
	Public Property PartnerName() As String 
		Get
			Return mPartnerName
		End Get
		Set(ByVal Value As String)
			If Value <> mPartnerName Then mChangeKunde = True
			mPartnerName = Fl.TeststringLen(Value, 50)
		End Set
	End Property
	Public Property PartnerVorName() As String 
		Get
			Return mPartnerVorname
		End Get
		Set(ByVal Value As String)
			If Value <> mPartnerVorname Then mChangeKunde = True
			mPartnerVorname = Fl.TeststringLen(Value, 50)
		End Set
	End Property
	Public Property SteuerNr() As String 
		Get
			Return mSteuerNr
		End Get
		Set(ByVal Value As String)
			If Value <> mSteuerNr Then mChangeKunde = True
			mSteuerNr = Fl.TeststringLen(Value, 20)
		End Set
	End Property

	Public Property VIPNr() As Integer 
		Get
			Return mVIPNr
		End Get
		Set(ByVal Value As Integer)
			If Not Value = mVIPNr Then mChangeKunde = True
			mVIPNr = Value
		End Set
	End Property

	Public Property VIPLogin() As String 
		Get
			Return mVIPLogin
		End Get
		Set(ByVal Value As String)
            If Value <> mVIPLogin Then mChangeKunde = True
            mVIPLogin = Fl.TeststringLen(Value, 20)
		End Set
	End Property

	Public Property DebitorNr() As String 
		Get
			Return mDebitorNr
		End Get
		Set(ByVal Value As String)
            If Value <> mDebitorNr Then mChangeKunde = True
            mDebitorNr = Fl.TeststringLen(Value, 10)
		End Set
	End Property

    Public Property LetzterSchnittpreis() As Decimal 
		Get
			Return mLetzterSchnittpreis
		End Get
        Set(ByVal Value As Decimal)
            If Not Value = mLetzterSchnittpreis Then mChangeKunde = True
            mLetzterSchnittpreis = Value
		End Set
	End Property
	Public Property LetztesZimmer() As String 
		Get
			Return mLetztesZimmer
		End Get
		Set(ByVal Value As String)
            If Value <> mLetztesZimmer Then mChangeKunde = True
            ' Limit of 7 characters, kept in step with the LetztesZimmer column written by
            ' SpeicherKunde.
            mLetztesZimmer = Fl.TeststringLen(Value, 7)
		End Set
	End Property

	Public Property LetzteAbreise() As Date 
		Get
			Return mLetzteAbreise
		End Get
		Set(ByVal Value As Date)
			If Value <> mLetzteAbreise Then mChangeKunde = True
			mLetzteAbreise = Value
		End Set
	End Property

	Public ReadOnly Property IstKundeInStamm() As Boolean
		Get
			' Each read runs a COUNT query on the current key, so the result reflects the table at
			' that moment rather than the state at load time.
			KurznameInStamm
			Return mKundeInStamm
		End Get
	End Property

	Public ReadOnly Property ChangeKunde() As Boolean 
		Get
			Return mChangeKunde
		End Get
	End Property

	Public Property Kurzname() As String 
		Get
			Return mKurzname
		End Get
		Set(ByVal Value As String)
            If Value <> mKurzname Then mChangeKunde = True
            ' Uppercased before the limit is applied, so "Müller" is stored as "MÜLLER"; key
            ' lookups elsewhere compare against this form.
            mKurzname = Fl.TeststringLen(Value.ToUpper, 16)
		End Set
	End Property

	Public Property Bemerkung() As String 
		Get
			Return mBemerkung
		End Get
		Set(ByVal Value As String)
            If Value <> mBemerkung Then mChangeKunde = True
            mBemerkung = Fl.TeststringLen(Value, 255)
		End Set
	End Property

	Public Property Telefon() As String 
		Get
			Return mTelefon
		End Get
		Set(ByVal Value As String)
            If Value <> mTelefon Then mChangeKunde = True
            mTelefon = Fl.TeststringLen(Value, 50)
		End Set
	End Property
	Public Property TeleFax() As String 
		Get
			Return mTeleFax
		End Get
		Set(ByVal Value As String)
            If Value <> mTeleFax Then mChangeKunde = True
            mTeleFax = Fl.TeststringLen(Value, 50)
		End Set
	End Property
	Public Property Mobile() As String 
		Get
			Return mMobile
		End Get
		Set(ByVal Value As String)
            If Value <> mMobile Then mChangeKunde = True
            mMobile = Fl.TeststringLen(Value, 50)
		End Set
	End Property

	Public Property EMail() As String 
		Get
			Return meMail
		End Get
		Set(ByVal Value As String)
            If Value <> meMail Then mChangeKunde = True
            meMail = Fl.TeststringLen(Value, 100)
		End Set
	End Property
	Public Property URL() As String 
		Get
			Return mURL
		End Get
		Set(ByVal Value As String)
            If Value <> mURL Then mChangeKunde = True
            mURL = Fl.TeststringLen(Value, 100)
		End Set
	End Property

	Public Property GeburtsDatum() As Date 
		Get
			Return mGeburtsDatum
		End Get
		Set(ByVal Value As Date)
			If Value <> mGeburtsDatum Then mChangeKunde = True
			mGeburtsDatum = Value
		End Set
	End Property
	Public Property GeburtsDatumPartner() As Date 
		Get
			Return mGeburtsDatumPartner
		End Get
		Set(ByVal Value As Date)
			If Value <> mGeburtsDatumPartner Then mChangeKunde = True
			mGeburtsDatumPartner = Value
		End Set
	End Property
	Public Property VonFirma() As String 
		Get
			Return mVonFirma
		End Get
		Set(ByVal Value As String)
            If Value <> mVonFirma Then mChangeKunde = True
            ' Same uppercase and 16-character rule as Kurzname, because the value is another
            ' customer's key.
            mVonFirma = Fl.TeststringLen(Value.ToUpper, 16)
		End Set
	End Property
	Public Property Status() As String 
		Get
			Return mStatus
		End Get
		Set(ByVal Value As String)
            If Value <> mStatus Then mChangeKunde = True
            mStatus = Fl.TeststringLen(Value, 20)
		End Set
	End Property
	Public Property KundenArt() As Dris21StartModul.eKundenArt 
		Get
			Return mKundenart
		End Get
		Set(ByVal Value As Dris21StartModul.eKundenArt)
            If Not Value = mKundenart Then mChangeKunde = True
            mKundenart = Value
		End Set
	End Property
	Public Property RechnungAnFirma() As Boolean 
		Get
			Return mRechnungAnFirma
		End Get
		Set(ByVal Value As Boolean)
            If Not Value = mRechnungAnFirma Then mChangeKunde = True
            mRechnungAnFirma = Value
		End Set
	End Property
	
	Friend Sub New()
		MyBase.New()
	End Sub
	
	''' <summary>
	''' If the key is blank or not found, GetKunde leaves the defaults in place and mKundeInStamm
	''' False.
	''' </summary>
	Friend Sub New(ByVal Kurzname As String)
		MyBase.New()
		GetKunde(Kurzname)
	End Sub
	
	''' <summary>
	''' Returns False only when no key can be found or built; otherwise it writes the row and
	''' returns True. A non-blank argument that matches an existing row leads to an UPDATE, anything
	''' else to an INSERT.
	''' </summary>
	Friend Function SaveKunden(ByVal Kurzname As String) As Boolean
		Dim Neu As Boolean
		If Not Fl.IsLeerStr(Kurzname) Then
            ' An empty scalar result is treated as "no such row"; on a match, mKurzname takes the
            ' spelling stored in the table.
            mKurzname = pp.ConDB.ExecuteSCString(pp.ConDB.ImplantSQL("SELECT Kurzname FROM Kunden WHERE Kurzname={$};", Kurzname))
            If Fl.IsLeerStr(mKurzname) Then
                ' Direct field assignment bypasses the setter, so a new key is written exactly as
                ' passed, without uppercasing or truncation.
                mKurzname = Kurzname
                Neu = True
            Else
                ' Speicher geänderte
                Neu = False
			End If
		Else
			Neu = True
			' The key is generated from the inherited name fields, so Name1 must be set before a
			' keyless save.
			mKurzname = Autokurzname(Name1, Name2, Vorname)
		End If
        
		' Autokurzname returns an empty string only when Name1 is blank, and in that case nothing
		' is written.
		If mKurzname = "" Then Return False
		SpeicherKunde(Neu)
		Return True
	End Function
	
	''' <summary>
	''' Tries candidate keys in order and returns the first one with no row in Kunden: Name1, then
	''' Name1 plus Name2, then those plus Vorname, each uppercased, trimmed and cut to 16
	''' characters. After that it tries Name1 with a counter of 1 to 99. Blank Name1 yields an empty
	''' string.
	''' </summary>
	Friend Function Autokurzname(ByVal Name1 As String, ByVal Name2 As String, ByVal Vorname As String) As String
		Const SQLCount As String = "SELECT COUNT(Kurzname) FROM Kunden WHERE Kurzname={$};"
		Dim Zaehler As Integer
		Dim Kuerzel As String = ""
		
		If Fl.IsLeerStr(Name1) Then Return ""
		'1.
		Kuerzel = Name1.ToUpper.Trim
        If Kuerzel.Length > 16 Then Kuerzel = Kuerzel.Substring(0, 16)
        ' The GoTo leaves Zaehler at 0, so the check at Kontrolle passes and the current candidate
        ' is returned.
        If pp.ConDB.ExecuteSCInt(pp.ConDB.ImplantSQL(SQLCount, Kuerzel)) <= 0 Then GoTo Kontrolle
		
		'2.
		Kuerzel = Kuerzel & " " & Name2.ToUpper
		' With an empty Name2, Trim removes the added blank and the candidate equals step 1, so
		' the same query simply repeats.
		Kuerzel = Kuerzel.Trim
		If Kuerzel.Length > 16 Then Kuerzel = Kuerzel.Substring(0, 16)
		
		If pp.ConDB.ExecuteSCInt(pp.ConDB.ImplantSQL(SQLCount, Kuerzel)) <= 0 Then GoTo Kontrolle
		
		'3.
		Kuerzel = Kuerzel & " " & Vorname.ToUpper
		Kuerzel = Kuerzel.Trim
		If Kuerzel.Length > 16 Then Kuerzel = Kuerzel.Substring(0, 16)
		If pp.ConDB.ExecuteSCInt(pp.ConDB.ImplantSQL(SQLCount, Kuerzel)) <= 0 Then GoTo Kontrolle
		
		' Durchzählen von Kurzname1 z.B. Sachs bis Sachs99
		For Zaehler = 1 To 99
            Kuerzel = Name1.ToUpper.Trim
			' Room is left for the counter within 14 characters. For example, Zaehler 1 keeps at
			' most 13 name characters plus "1", and Zaehler 10 keeps 12 plus "10". "SACHS" becomes
			' "SACHS1", then "SACHS2", and so on.
			If Kuerzel.Length > 14 - Zaehler.ToString.Length Then Kuerzel = Kuerzel.Substring(0, 14 - Zaehler.ToString.Length)
			Kuerzel = Kuerzel & Zaehler.ToString
            If pp.ConDB.ExecuteSCInt(pp.ConDB.ImplantSQL(SQLCount, Kuerzel)) = 0 Then Exit For
		Next 
		
Kontrolle: 
		' Prüfen ob noch ein Counter übrig ist.
		If Zaehler >= 99 Then Return "Unbekannt"
		Return Kuerzel
	End Function
	
	
	''' <summary>
	''' Baut aus dem Namen einen Schlüssel mit höchstens 20 Zeichen. Ermöglicht Ähnlichkeitsuche nach Namen
	''' </summary>
	Friend Function Soundex(ByVal strName As String) As String
        Const BfpvZiffer As Integer = 1
        Const CgjkqsxzZiffer As Integer = 2
        Const DtZiffer As Integer = 3
        Const LZiffer As Integer = 4
        Const MnZiffer As Integer = 5
        Const RZiffer As Integer = 6
        Const ScharfesSZiffer As Integer = 22


        Dim Akt As String
        Dim Soundex1 As String 'Zwischenspeicher
        Dim Soundex2 As String 'Ergebnisspeicher
        Dim Pos As Integer

        ' A blank or whitespace-only name gives an empty key.
        If strName.Trim.Length = 0 Then Return ""
        Soundex1 = ""
        Soundex2 = ""
        strName = strName.ToUpper
        Soundex1 = strName.Substring(0, 1)
        Soundex2 = Soundex1

        'Alle Buchstaben vergleichen welche im Soundexcode 9 abgeändert werden.
        For Pos = 1 To strName.Length - 1
            Akt = strName.Substring(Pos, 1)
            ' Characters not listed, such as vowels, H, W, Y, digits and blanks, add nothing. They
            ' therefore do not separate equal digits: in "Lalli" both L codes become adjacent 4s
            ' and merge.
            Select Case Akt
                Case "b", "B", "f", "F", "p", "P", "v", "V"
                    Soundex1 = Soundex1 & BfpvZiffer
                Case "c", "C", "g", "G", "j", "J", "k", "K", "q", "Q", "s", "S", "x", "X", "z", "Z"
                    Soundex1 = Soundex1 & CgjkqsxzZiffer
                Case "d", "D", "t", "T"
                    Soundex1 = Soundex1 & DtZiffer
                Case "l", "L"
                    Soundex1 = Soundex1 & LZiffer
                Case "m", "M", "n", "N"
                    Soundex1 = Soundex1 & MnZiffer
                Case "r", "R"
                    Soundex1 = Soundex1 & RZiffer
                Case "ß"
                    ' Adds two digits "22", which the collapse step reduces to a single 2, merging
                    ' with a neighbouring S or C code as well.
                    Soundex1 = Soundex1 & ScharfesSZiffer
            End Select
        Next

        'Gleiche Ziffern hintereinander in eine Ziffer umwandeln
        For Pos = 1 To Soundex1.Length - 1
            ' Each character is compared with its predecessor in the uncollapsed string, so runs
            ' such as "33" keep only their first digit.
            If Soundex1.Substring(Pos - 1, 1) <> Soundex1.Substring(Pos, 1) Then
                Soundex2 = Soundex2 & Soundex1.Substring(Pos, 1)
            End If
        Next

        ' Caps the key at 20 characters, the limit stated in the summary.
        If Soundex2.Length > 20 Then Soundex2 = Soundex2.Substring(0, 20)
        Return Soundex2
	End Function
	
	
	''' <summary>
	''' Writes every field to Kunden as an UPDATE keyed on mKurzname or as an INSERT, then records
	''' the row as existing and maintains the lookup tables. It depends on SaveKunden having settled
	''' mKurzname and Neu beforehand.
	''' </summary>
	Private Sub SpeicherKunde(ByVal Neu As Boolean)
		Dim SQL As String
		Dim Soundex7Stellig As String
		If Not mVonFirma = "" Then
            SQL = pp.ConDB.ImplantSQL("Select count(Kurzname) as X FROM Kunden WHERE Kurzname={$};", mVonFirma)
            ' A company reference is only written if a Kunden row with that key exists; otherwise
            ' it is cleared in the object too.
            If pp.ConDB.ExecuteSCInt(SQL) < 1 Then mVonFirma = ""
		End If
		' The phonetic key of Name1 is stored in the Soundex column so similar names can be found
		' later.
		Soundex7Stellig = Soundex(Name1)
		
		If Neu = False Then


            SQL = "UPDATE Kunden SET Anrede={$}, Titel={$}, Vorname={$}, Name1={$}, Name2={$}, Strasse={$}, Nation={$}, Land={$}, Plz={$}, Ort={$}, Briefanrede={$}, Bemerkung={$}, NationKurz={$}, LandKurz={$}, Telefon={$}, Telefax={$}, Mobile={$}, Email={$}, Url={$}, Status={$}, VonFirma={$}, GeburtsDatum={@}, GeburtsDatumPartner={@}, Partnername={$}, PartnerVorname={$}, KundenArt={#}, RechnungAnFirma={!}, LetztesZimmer={$}, LetzteAbreise={@}, LetzterSchnittpreis={€},SteuerNr={$}, VIPNr={#}, VIPLogin={$}, DebitorNr={$}, PassNr={$},PassTyp={$},AusgestelltAm={@},AusgestelltVon={$},GeburtsOrt={$}, GeburtsOrtPartner={$}, Rabatt={%}, UmsatzSteuerID={$},Soundex={$} WHERE Kurzname={$};"
            ' Arguments must follow the placeholders one for one. Each marker matches its
            ' argument's type: {@} for dates, {#} for integers including the enum via CInt, {!}
            ' for the boolean, {€} for the decimal and {%} for the single. The key comes last for
            ' the WHERE clause.
            SQL = pp.ConDB.ImplantSQL(SQL, Anrede, Titel, Vorname, Name1, Name2, Strasse, Nation, Land, PLZ, Ort, Briefanrede, Bemerkung, NationKurz, LandKurz, mTelefon, mTeleFax, mMobile, meMail, mURL, mStatus, mVonFirma, mGeburtsDatum, mGeburtsDatumPartner, mPartnerName, mPartnerVorname, CInt(mKundenart), mRechnungAnFirma, mLetztesZimmer, mLetzteAbreise, mLetzterSchnittpreis, mSteuerNr, mVIPNr, mVIPLogin, mDebitorNr, mPassNr, mPassTyp, mAusgestelltAm, mAusgestelltVon, mGeburtsOrt, mGeburtsOrtPartner, mRabatt, mUmsatzSteuerID, Soundex7Stellig, mKurzname)
            pp.ConDB.ExecuteNQ(SQL)

        Else
            SQL = "INSERT INTO Kunden (Kurzname, Anrede, Titel, Vorname, Name1, Name2, Strasse, Nation, Land, Plz, Ort, Briefanrede, Bemerkung, NationKurz, LandKurz, Telefon, TeleFax, Mobile, eMail, URL, Status, VonFirma, GeburtsDatum, GeburtsDatumPartner, PartnerName, PartnerVorname, KundenArt, RechnungAnFirma, LetztesZimmer, LetzteAbreise, LetzterSchnittpreis, SteuerNr, VIPNr, VIPLogin, DebitorNr, PassNr, PassTyp, AusgestelltAm, AusgestelltVon, GeburtsOrt, GeburtsOrtPartner,Rabatt,UmsatzSteuerID,Soundex) VALUES({$},{$},{$},{$},{$},{$},{$},{$}, {$},{$},{$},{$},{$},{$},{$}, {$},{$},{$},{$},{$},{$}, {$},{@},{@},{$},{$},{#},{!}, {$},{@},{€},{$},{#},{$},{$}, {$},{$},{@},{$},{$},{$},{%},{$},{$});"

            ' Here the key comes first, matching the column list; Kurzname and the property forms
            ' used for some fields return the same backing fields.
            SQL = pp.ConDB.ImplantSQL(SQL, Kurzname, Anrede, Titel, Vorname, Name1, Name2, Strasse, Nation, Land, PLZ, Ort, Briefanrede, Bemerkung, NationKurz, LandKurz, mTelefon, mTeleFax, mMobile, meMail, mURL, mStatus, mVonFirma, mGeburtsDatum, mGeburtsDatumPartner, mPartnerName, mPartnerVorname, CInt(mKundenart), mRechnungAnFirma, mLetztesZimmer, mLetzteAbreise, mLetzterSchnittpreis, mSteuerNr, mVIPNr, mVIPLogin, mDebitorNr, mPassNr, mPassTyp, AusgestelltAm, AusgestelltVon, mGeburtsOrt, GeburtsOrtPartner, mRabatt, mUmsatzSteuerID, Soundex7Stellig)
            pp.ConDB.ExecuteNQ(SQL)
        End If

        mKundeInStamm = True
        ' Runs only after the customer row is written, so a new salutation or title entered with
        ' the customer is offered from then on.
        SaveAnredeTitel()
    End Sub

    ''' <summary>
    ''' Adds the current Anrede and Titel to their lookup tables when they are non-blank and not yet
    ''' present. Any exception is swallowed, so a failure here never reaches SaveKunden's caller.
    ''' </summary>
    Private Sub SaveAnredeTitel()
        Try
            Dim SQL As String
            With pp.ConDB
                If Not .IsLeerStr(Anrede) Then
                    SQL = .ImplantSQL("SELECT Anrede FROM Anrede WHERE Anrede={$};", Anrede)

                    ' Both sides are compared in capitals, so a stored entry that differs only in
                    ' case counts as present and is not inserted again.
                    If Not pp.ConDB.ExecuteSCString(SQL).ToUpper = Anrede.ToUpper Then
                        SQL = .ImplantSQL("INSERT INTO Anrede (Anrede) VALUES({$});", Anrede)
                        pp.ConDB.ExecuteNQ(SQL)
                    End If
                End If
                If Not .IsLeerStr(Titel) Then
                    SQL = .ImplantSQL("SELECT Titel FROM Titel WHERE Titel={$};", Titel)
                    If Not pp.ConDB.ExecuteSCString(SQL).ToUpper = Titel.ToUpper Then
                        SQL = .ImplantSQL("INSERT INTO Titel (Titel) VALUES({$});", Titel)
                        pp.ConDB.ExecuteNQ(SQL)
                    End If
                End If
            End With

        Catch
            ' Nur zur Sicherheit dass ordnungsgemäss Beendet wird
        End Try

    End Sub

	''' <summary>
	''' Returns True when at least one row matched. All fields are cleared before the query, so an
	''' unknown key leaves defaults rather than the previous customer's data. A blank key changes no
	''' fields and just sets mKundeInStamm to False.
	''' </summary>
	Friend Function GetKunde(ByVal Kurzname As String) As Boolean
		Dim SQL As String
		Dim r As OleDb.OleDbDataReader
		Dim Cursor As String
		Dim Ret As Boolean = False
			
		If Not Fl.IsLeerStr(Kurzname) Then
			Anrede = ""
			Titel = ""
			Vorname = ""
			Name1 = ""
			Name2 = ""
			Strasse = ""
			Nation = ""
			PLZ = ""
			Ort = ""
			Briefanrede = ""
			Land = ""
			NationKurz = ""
			LandKurz = ""
			mKurzname = ""
			mBemerkung = ""
			mTelefon = ""
			mTeleFax = ""
			mMobile = ""
			meMail = ""
			mURL = ""
			mStatus = ""
			mGeburtsDatum = MinDatum
			mGeburtsDatumPartner = MinDatum
			mPartnerName = ""
			mPartnerVorname = ""
			mKundenart = eKundenArt.Gast
			mRechnungAnFirma = False
			mVonFirma = ""
			mLetztesZimmer = ""
			mLetzteAbreise = MinDatum
			mLetzterSchnittpreis = 0
			mVonFirma = ""
			mSteuerNr = ""
			mVIPNr = 0
			mVIPLogin = ""
			mDebitorNr = ""
			mGeburtsOrt = ""
			mGeburtsOrtPartner = ""
			mPassNr = ""
			mPassTyp = ""
			mAusgestelltVon = ""
			mAusgestelltAm = MinDatum
			mGeburtsOrt = ""
			mGeburtsOrtPartner = ""
			mRabatt = 0
            mUmsatzSteuerID = ""
            ' The position of each column here is the index read below; adding or moving a column
            ' means shifting every later index.
            Cursor = "Anrede,Titel,Vorname,Name1,Name2,Strasse,Nation,Plz,Ort,Land,NationKurz,LandKurz,Briefanrede,Kurzname,Bemerkung,Telefon,Telefax,Mobile,EMail,Url,Status,Geburtsdatum,GeburtsDatumPartner, Partnername, Partnervorname, KundenArt,RechnungAnFirma, LetztesZimmer, LetzteAbreise, LetzterSchnittpreis, VonFirma, SteuerNr, VIPNr, VIPLogin, DebitorNr, Passnr, Passtyp, AusgestelltAm, AusgestelltVon, GeburtsOrt,GeburtsOrtPartner,Rabatt,UmsatzSteuerID, Preisliste"
            SQL = pp.ConDB.ImplantSQL("SELECT " & Cursor & " FROM Kunden WHERE Kurzname={$};", Kurzname)
                

			r = pp.ConDB.ReaderRead(SQL)
                
            ' If no reader is returned, Ret stays False and the cleared fields remain.
            If Not IsNothing(r) Then
                With pp.ConDB
                    Do While r.Read
                        Ret = True
                        'Hier müssen dann private Variablen aufgerufen werden wegen Status Bit
                        Anrede = .GetString(0, r)
                        Titel = .GetString(1, r)
                        Vorname = .GetString(2, r)
                        Name1 = .GetString(3, r)
                        Name2 = .GetString(4, r)
                        Strasse = .GetString(5, r)
                        Nation = .GetString(6, r)
                        PLZ = .GetString(7, r)
                        Ort = .GetString(8, r)
                        Land = .GetString(9, r)
                        NationKurz = .GetString(10, r)
                        LandKurz = .GetString(11, r)
                        Briefanrede = .GetString(12, r)
                        mKurzname = .GetString(13, r)
                        mBemerkung = .GetString(14, r)
                        mTelefon = .GetString(15, r)
                        mTeleFax = .GetString(16, r)
                        mMobile = .GetString(17, r)
                        meMail = .GetString(18, r)
                        mURL = .GetString(19, r)
                        mStatus = .GetString(20, r)
                        mGeburtsDatum = .GetDate(21, r)
                        mGeburtsDatumPartner = .GetDate(22, r)
                        mPartnerName = .GetString(23, r)
                        mPartnerVorname = .GetString(24, r)
                        ' The stored integer is converted to the customer-type enum implicitly,
                        ' which Option Strict Off allows.
                        mKundenart = .GetInt(25, r)
                        mRechnungAnFirma = .GetBool(26, r)
                        mLetztesZimmer = .GetString(27, r)
                        mLetzteAbreise = .GetDate(28, r)
                        mLetzterSchnittpreis = .GetDec(29, r)
                        mVonFirma = .GetString(30, r)
                        mSteuerNr = .GetString(31, r)
                        mVIPNr = .GetInt(32, r)
                        mVIPLogin = .GetString(33, r)
                        mDebitorNr = .GetString(34, r)
                        mPassNr = .GetString(35, r)
                        mPassTyp = .GetString(36, r)
                        mAusgestelltAm = .GetDate(37, r)
                        mAusgestelltVon = .GetString(38, r)
                        mGeburtsOrt = .GetString(39, r)
                        mGeburtsOrtPartner = .GetString(40, r)
                        mRabatt = .GetSng(41, r)
                        mUmsatzSteuerID = .GetString(42, r)
                        mPreisliste = .GetString(43, r)

                            
                    Loop
                End With
                ' Closed only on the path where a reader was obtained.
                pp.ConDB.ReaderClos(r)
            End If


		End If
		
		' Stores the lookup result so that IstKundeInStamm and the object agree right after
		' loading.
		mKundeInStamm = Ret
		Return Ret
	End Function
	
	''' <summary>
	''' Counts rows with the current key, so a changed but unsaved Kurzname reports False until it
	''' is saved.
	''' </summary>
	Private Sub KurznameInStamm()
		Dim SQL As String
        SQL = pp.ConDB.ImplantSQL("SELECT COUNT(Kurzname) FROM Kunden WHERE Kurzname={$};", Kurzname)
        If pp.ConDB.ExecuteSCInt(SQL) > 0 Then
            mKundeInStamm = True
        Else
			mKundeInStamm = False
		End If
	End Sub
	
	''' <summary>
	''' Returns the key, which is empty for a new customer before SaveKunden has assigned one.
	''' </summary>
	Public Overrides Function ToString() As String
		Return mKurzname
	End Function
	
End Class
