' Represents a customer row of the Kunden table on top of the address fields inherited from
' ClsAdresse, and loads and saves it by its short name (Kurzname). Constructing with a short name
' calls GetKunde, which clears all fields, reads the matching row and sets mKundeInStamm to
' whether a row was found. SaveKunden decides between insert and update by looking the short name
' up, or generates one when none is given. It then hands that decision to SpeicherKunde, which
' writes every column plus a Soundex of Name1 and afterwards adds unseen Anrede and Titel values
' to their lookup tables. Most public setters raise mChangeKunde when the incoming value differs
' from the stored one, but loading writes the fields directly and raises nothing.
Option Strict On
Option Explicit On

Friend Class ClsKunde
	Inherits ClsAdresse

	Private mKurzname As String ' Kurzname des Kunden
	Private mBemerkung As String ' interne Bemerkung
	Private mTelefon As String  'Telefon
	Private mTeleFax As String  'Telefax
	Private mMobile As String ' Mobile
	Private meMail As String 'eMailAdresse
	Private mURL As String  'DomainName
	Private mGeburtsDatum As Date  ' Geburtsdatum Partner1
	Private mGeburtsOrt As String  ' Geburtsort Partner1
	Private mGeburtsDatumPartner As Date ' Geburtsdatum Partner2
	Private mGeburtsOrtPartner As String ' Geburtsort Partner2
	Private mPartnerVorname As String ' vorname Partner
	Private mPartnerName As String 'Userdefined 1
	Private mVonFirma As String 'Userdefined 4
	Private mStatus As String ' Status lt Mailingliste
	Private mKundenart As eKundenArt
	Private mRechnungAnFirma As Boolean
	Private mLetztesZimmer As String 'letz gebuchtes Zimmer
	Private mLetzteAbreise As Date 'Datum letzte Abreise
	Private mLetzterSchnittpreis As Decimal ' preis Me.letztesZimmer
	''' <summary>
	''' This flag says whether the short name exists in Kunden. GetKunde, SpeicherKunde and
	''' KurznameInStamm set it.
	''' </summary>
	Private mKundeInStamm As Boolean

	''' <summary>
	''' Setters set this to True and only the constructors set it to False. Neither loading nor
	''' saving resets it.
	''' </summary>
	Private mChangeKunde As Boolean

    Private mSteuerNr As String
	Private mVIPNr As Integer
	Private mVIPLogin As String
    Private mDebitorNr As String
  	Private mPassNr As String
	Private mPassTyp As String
	Private mAusgestelltVon As String
	Private mAusgestelltAm As Date
    '---Rabatt
    Private mRabatt As Single

    Private mUmsatzSteuerID As String
    Private mPreisliste As String

    ''' <summary>
    ''' Creates a blank customer without any database access, with KundenArt defaulting to Gast.
    ''' Unlike the other strings, mPartnerName and mPartnerVorname are not assigned here, so they
    ''' stay Nothing until a setter or GetKunde fills them.
    ''' </summary>
    Friend Sub New()
		MyBase.New()

        mKurzname = ""
        mBemerkung = ""
        mTelefon = ""
        mTeleFax = ""
        mMobile = ""
        meMail = ""
        mURL = ""
        mGeburtsDatum = MinDatum
        mGeburtsOrt = ""
        mGeburtsDatumPartner = MinDatum
        mGeburtsOrtPartner = ""
        mVonFirma = ""
        mStatus = ""
        mKundenart = eKundenArt.Gast

        mLetztesZimmer = ""
        mLetzteAbreise = MinDatum
        mLetzterSchnittpreis = 0
        mKundeInStamm = False

        mChangeKunde = False

        mSteuerNr = ""
        mVIPNr = 0
        mVIPLogin = ""
        mDebitorNr = ""

        mPassNr = ""
        mPassTyp = ""
        mAusgestelltVon = ""
        mAusgestelltAm = MinDatum

        mRabatt = 0.0

        mUmsatzSteuerID = ""
        mPreisliste = ""
    End Sub

    ''' <summary>
    ''' Applies the same defaults as the parameterless constructor and then loads by short name.
    ''' GetKunde's Boolean result is discarded, so callers learn whether the customer was found from
    ''' IstKundeInStamm or an empty Kurzname. An empty argument leaves the object at its defaults.
    ''' </summary>
    Friend Sub New(ByVal Kurzname As String)
        'Neuer Kunde

        MyBase.New()

        mKurzname = ""
        mBemerkung = ""
        mTelefon = ""
        mTeleFax = ""
        mMobile = ""
        meMail = ""
        mURL = ""
        mGeburtsDatum = MinDatum
        mGeburtsOrt = ""
        mGeburtsDatumPartner = MinDatum
        mGeburtsOrtPartner = ""
        mVonFirma = ""
        mStatus = ""
        mKundenart = eKundenArt.Gast

        mLetztesZimmer = ""
        mLetzteAbreise = MinDatum
        mLetzterSchnittpreis = 0
        mKundeInStamm = False

        mChangeKunde = False

        mSteuerNr = ""
        mVIPNr = 0
        mVIPLogin = ""
        mDebitorNr = ""

        mPassNr = ""
        mPassTyp = ""
        mAusgestelltVon = ""
        mAusgestelltAm = MinDatum

        mRabatt = 0.0

        mUmsatzSteuerID = ""
        mPreisliste = ""

        GetKunde(Kurzname)
    End Sub
	

	''' <summary>
	''' Returns False only when no short name can be determined, and True once SpeicherKunde has
	''' run. mitKurzname becomes SpeicherKunde's Neu argument: True leads to INSERT and False to
	''' UPDATE.
	''' </summary>
	Friend Function SaveKunden(ByVal Kurzname As String) As Boolean
        'Kurzname prüfen
		Dim mitKurzname As Boolean

		If Not Fl.IsLeerStr(Kurzname) Then
			' Suppose SaveKunden("MUELLER") is called. If the lookup gives an empty result,
			' mKurzname becomes "MUELLER" and the row is inserted. If a row exists, mKurzname
			' takes the stored value and the row is updated. The field is written directly, which
			' skips the Kurzname setter's upper-casing, length limit and change flag.
			mKurzname = Con.ExecuteSCString(Fl.ImplantSQL("SELECT Kurzname FROM Kunden WHERE Kurzname={$};", Kurzname))
            If Fl.IsLeerStr(mKurzname) Then
                mKurzname = Kurzname
                mitKurzname = True
            Else
                mitKurzname = False
            End If

        Else
            mitKurzname = True
            ' Without an argument, the short name is generated from Name1, Name2 and Vorname and
            ' always treated as new. If generation yields "", the check below returns False and
            ' nothing is written.
            mKurzname = Blog.Reservierung.Autokurzname(Name1, Name2, Vorname)
        End If

        If mKurzname = "" Then
            SaveKunden = False
        Else
            SpeicherKunde(mitKurzname)
            SaveKunden = True
        End If
	End Function
	''' <summary>
	''' Writes the whole object keyed on mKurzname, with Neu choosing INSERT or UPDATE. Afterwards
	''' the object counts as stored, and the Anrede and Titel lookup tables are maintained.
	''' mChangeKunde is left unchanged.
	''' </summary>
	Private Sub SpeicherKunde(ByVal Neu As Boolean)
		Dim PersistSQL As String
        Dim retval As Long


        'Firma Kürzel "VonFirma" prüfen 
        '----------------------------------------
        If mVonFirma <> "" Then
            ' VonFirma must name an existing Kunden short name, otherwise it is cleared before the
            ' write. For example, VonFirma "XYZ" with no Kunden row "XYZ" is saved as "".
            PersistSQL = Fl.ImplantSQL("Select count(Kurzname) as X FROM Kunden WHERE Kurzname={$};", mVonFirma)
            retval = Con.ExecuteSCInt(PersistSQL)
            If retval < 1 Then
                mVonFirma = ""
            End If ' Wenn kein Eintrag vorhanden ist -> Feld leer
        End If

        ' The Soundex of Name1 is computed once and written in both branches, so the Soundex
        ' column is refreshed on every save.
        Dim Sndx As String = Fl.Soundex(Me.Name1)

        If Not Neu Then 'altes Objekt ,also auch in DB updaten
            ' The placeholder order must match the argument order below one to one, with mKurzname
            ' last for the WHERE clause. Each placeholder symbol lines up with its argument's
            ' type: {@} for dates, {#} for Integer, {!} for Boolean, {€} for the Decimal price and
            ' {%} for the Single discount.
            PersistSQL = "UPDATE Kunden SET Anrede={$}, Titel={$}, Vorname={$}, Name1={$}, Name2={$}, Strasse={$}, Nation={$}, " & _
                         "Land={$}, Plz={$}, Ort={$}, Briefanrede={$}, Bemerkung={$}, " & _
                         "NationKurz={$}, LandKurz={$}, " & _
                         "Telefon={$}, Telefax={$}, Mobile={$}, Email={$}, Url={$}, " & _
                         "Status={$}, VonFirma={$}, " & _
                         "GeburtsDatum={@}, GeburtsDatumPartner={@}, Partnername={$}, PartnerVorname={$}, " & _
                         "KundenArt={#}, RechnungAnFirma={!}, LetztesZimmer={$}, LetzteAbreise={@}, LetzterSchnittpreis={€}," & _
                         "SteuerNr={$}, VIPNr={#}, VIPLogin={$}, DebitorNr={$}, " & _
                         "PassNr={$},PassTyp={$},AusgestelltAm={@},AusgestelltVon={$}," & _
                         "GeburtsOrt={$}, GeburtsOrtPartner={$}, Rabatt={%}, UmsatzSteuerID={$},Soundex={$} " & _
                         "WHERE Kurzname={$};" 'Soundex wird hier upgedated

            ' KundenArt is stored as its integer value, and GetKunde converts it back with CType.
            PersistSQL = Fl.ImplantSQL(PersistSQL, Anrede, Titel, Vorname, _
                                       Name1, Name2, Strasse, _
                                       Nation, Land, PLZ, _
                                       Ort, Briefanrede, Bemerkung, _
                                       NationKurz, LandKurz, _
                                       mTelefon, mTeleFax, mMobile, _
                                       meMail, mURL, mStatus, mVonFirma, mGeburtsDatum, _
                                       mGeburtsDatumPartner, mPartnerName, _
                                       mPartnerVorname, CInt(mKundenart), mRechnungAnFirma, mLetztesZimmer, _
                                       mLetzteAbreise, mLetzterSchnittpreis, mSteuerNr, _
                                       mVIPNr, mVIPLogin, mDebitorNr, _
                                       mPassNr, mPassTyp, mAusgestelltAm, mAusgestelltVon, _
                                       mGeburtsOrt, mGeburtsOrtPartner, mRabatt, _
                                       mUmsatzSteuerID, Sndx, _
                                       mKurzname)

            Con.ExecuteNQ(PersistSQL)

        Else 'neuer Kunde

            ' Kurzname comes first here. The column list, the VALUES placeholders and the argument
            ' list of the following call must all stay in the same order. Adding a column means
            ' inserting it at the same position in all three.
            PersistSQL = "INSERT INTO Kunden (Kurzname, Anrede, Titel, Vorname, " & _
                        "Name1, Name2, Strasse, Nation, Land, Plz, " & _
                        "Ort, Briefanrede, Bemerkung, " & _
                        "NationKurz, LandKurz, Telefon, TeleFax, Mobile, " & _
                        "eMail, URL, Status, VonFirma, GeburtsDatum, " & _
                        "GeburtsDatumPartner, PartnerName, PartnerVorname, " & _
                        "KundenArt, RechnungAnFirma, LetztesZimmer, LetzteAbreise, " & _
                        "LetzterSchnittpreis, SteuerNr, VIPNr, VIPLogin, " & _
                        "DebitorNr, PassNr, PassTyp, AusgestelltAm, AusgestelltVon, " & _
                        "GeburtsOrt, GeburtsOrtPartner,Rabatt,UmsatzSteuerID,Soundex) VALUES" & _
                        "({$},{$},{$},{$},{$},{$},{$},{$}, " & _
                        "{$},{$},{$},{$},{$},{$},{$}, " & _
                        "{$},{$},{$},{$},{$},{$}, " & _
                        "{$},{@},{@},{$},{$},{#},{!}, " & _
                        "{$},{@},{€},{$},{#},{$},{$}, " & _
                        "{$},{$},{@},{$},{$},{$},{%},{$},{$});"

            'Soundex wird hier mit eingefügt


            PersistSQL = Fl.ImplantSQL(PersistSQL, Kurzname, Anrede, Titel, Vorname, _
                                       Name1, Name2, Strasse, Nation, Land, PLZ, _
                                       Ort, Briefanrede, Bemerkung, _
                                       NationKurz, LandKurz, mTelefon, mTeleFax, mMobile, _
                                       meMail, mURL, mStatus, mVonFirma, mGeburtsDatum, _
                                       mGeburtsDatumPartner, mPartnerName, _
                                       mPartnerVorname, CInt(mKundenart), mRechnungAnFirma, mLetztesZimmer, _
                                       mLetzteAbreise, mLetzterSchnittpreis, mSteuerNr, _
                                       mVIPNr, mVIPLogin, mDebitorNr, _
                                       mPassNr, mPassTyp, AusgestelltAm, Me.AusgestelltVon, _
                                       mGeburtsOrt, Me.GeburtsOrtPartner, mRabatt, _
                                       mUmsatzSteuerID, _
                                       Sndx)

            Con.ExecuteNQ(PersistSQL)
        End If

        ' Marks the object as present in Kunden after either branch.
        mKundeInStamm = True

        ' This runs after the customer row is written. Its failures are logged inside it and do
        ' not abort the customer save.
        SaveAnredeTitel()

    End Sub

    Private Sub SaveAnredeTitel()
        Dim PersistSQL As String

        Try


        With Fl

            ' An empty Anrede is skipped. A value is inserted only when the lookup does not return
            ' the same text ignoring case. For example, "herr" adds nothing when "Herr" is stored.
            If Not .IsLeerStr(Me.Anrede) Then

                PersistSQL = .ImplantSQL("SELECT Anrede FROM Anrede WHERE Anrede={$};", Me.Anrede)
                If Con.ExecuteSCString(PersistSQL).ToUpper <> Me.Anrede.ToUpper Then
                    PersistSQL = .ImplantSQL("INSERT INTO Anrede (Anrede) VALUES({$});", Me.Anrede)
                    Con.ExecuteNQ(PersistSQL)
                End If

            End If

            If Not .IsLeerStr(Me.Titel) Then

                    PersistSQL = .ImplantSQL("SELECT Titel FROM Titel WHERE Titel={$};", Me.Titel)
                    If Con.ExecuteSCString(PersistSQL).ToUpper <> Me.Titel.ToUpper Then
                        PersistSQL = .ImplantSQL("INSERT INTO Titel (Titel) VALUES({$});", Me.Titel)
                        Con.ExecuteNQ(PersistSQL)
                    End If

            End If
        End With

        Catch
            ' Any exception from either lookup or insert lands here. Both steps share one Try, so
            ' a failure on Anrede also skips Titel. The log line includes both values.
            gbl_ErrorBehandelt = True
            Fl.SchreibProblemLog("Anrede oder Titel kann nicht gespeichert werden. Anrede: " & Me.Anrede & " Titel: " & Me.Titel)
        End Try
    End Sub
	
	''' <summary>
	''' Returns True only when at least one row was read. With an empty short name nothing is
	''' cleared or read, and both the result and mKundeInStamm become False.
	''' </summary>
	Friend Function GetKunde(ByVal Kurzname As String) As Boolean
        Dim PersistSQL As String
        Dim Ergebnis As OleDb.OleDbDataReader

		GetKunde = False 'nur auf True von unten


        If Not Fl.IsLeerStr(Kurzname) Then

            'Init Objekt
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

            mRabatt = 0.0

            mUmsatzSteuerID = ""
            mPreisliste = ""


            'Daten aus DB lesen
            Dim PersistFields As String = "Anrede,Titel,Vorname,Name1,Name2,Strasse," & _
                                          "Nation,Plz,Ort,Land,NationKurz,LandKurz,Briefanrede," & _
                                          "Kurzname,Bemerkung,Telefon,Telefax,Mobile,EMail,Url," & _
                                          "Status,Geburtsdatum,GeburtsDatumPartner, Partnername, Partnervorname, " & _
                                          "KundenArt,RechnungAnFirma, LetztesZimmer, LetzteAbreise, LetzterSchnittpreis, " & _
                                          "VonFirma, SteuerNr, VIPNr, VIPLogin, DebitorNr, Passnr, Passtyp, " & _
                                          "AusgestelltAm, AusgestelltVon, GeburtsOrt,GeburtsOrtPartner,Rabatt,UmsatzSteuerID, Preisliste"


            PersistSQL = Fl.ImplantSQL("SELECT " & PersistFields & " FROM Kunden " & _
                                       "WHERE Kurzname={$};", Kurzname)

            ' If no reader comes back, the loop is skipped and the result stays False.
            Ergebnis = Con.ReaderRead(PersistSQL)

            If Not IsNothing(Ergebnis) Then

                With Fl
                    'wird True wenn Objekt erzeugt werden kann.Wird von Fetch zurückgegebn.
                    Do While Ergebnis.Read

                        ' Every row sets the result and overwrites all fields, so if several rows
                        ' share the short name, the last one wins.
                        GetKunde = True

                        Me.Anrede = .GetString(0, Ergebnis)
                        Me.Titel = .GetString(1, Ergebnis)
                        Me.Vorname = .GetString(2, Ergebnis)
                        Me.Name1 = .GetString(3, Ergebnis)
                        Me.Name2 = .GetString(4, Ergebnis)
                        Me.Strasse = .GetString(5, Ergebnis)
                        Me.Nation = .GetString(6, Ergebnis)
                        Me.PLZ = .GetString(7, Ergebnis)
                        Me.Ort = .GetString(8, Ergebnis)
                        Me.Land = .GetString(9, Ergebnis)
                        Me.NationKurz = .GetString(10, Ergebnis)
                        Me.LandKurz = .GetString(11, Ergebnis)
                        Me.Briefanrede = .GetString(12, Ergebnis)

                        ' These fields are assigned directly, so loading bypasses the setters'
                        ' length limits and change tracking, and mChangeKunde keeps its value.
                        mKurzname = .GetString(13, Ergebnis)
                        mBemerkung = .GetString(14, Ergebnis)
                        mTelefon = .GetString(15, Ergebnis)
                        mTeleFax = .GetString(16, Ergebnis)
                        mMobile = .GetString(17, Ergebnis)
                        meMail = .GetString(18, Ergebnis)
                        mURL = .GetString(19, Ergebnis)
                        mStatus = .GetString(20, Ergebnis)
                        mGeburtsDatum = .GetDate(21, Ergebnis)
                        mGeburtsDatumPartner = .GetDate(22, Ergebnis)
                        mPartnerName = .GetString(23, Ergebnis)
                        mPartnerVorname = .GetString(24, Ergebnis)
                        ' This reverses the CInt conversion used in SpeicherKunde.
                        mKundenart = CType(.GetInt(25, Ergebnis), eKundenArt)
                        mRechnungAnFirma = .GetBool(26, Ergebnis)

                        mLetztesZimmer = .GetString(27, Ergebnis)
                        mLetzteAbreise = .GetDate(28, Ergebnis)
                        mLetzterSchnittpreis = .GetDec(29, Ergebnis)
                        mVonFirma = .GetString(30, Ergebnis)
                        mSteuerNr = .GetString(31, Ergebnis)
                        mVIPNr = .GetInt(32, Ergebnis)
                        mVIPLogin = .GetString(33, Ergebnis)
                        mDebitorNr = .GetString(34, Ergebnis)
                        mPassNr = .GetString(35, Ergebnis)
                        mPassTyp = .GetString(36, Ergebnis)
                        mAusgestelltAm = .GetDate(37, Ergebnis)
                        mAusgestelltVon = .GetString(38, Ergebnis)
                        mGeburtsOrt = .GetString(39, Ergebnis)
                        mGeburtsOrtPartner = .GetString(40, Ergebnis)
                        mRabatt = .GetSng(41, Ergebnis)
                        mUmsatzSteuerID = .GetString(42, Ergebnis)

                        mPreisliste = .GetString(43, Ergebnis)

                    Loop
                End With

                Con.ReaderClos(Ergebnis)

            End If

        End If
        ' Mirrors the result, including False for an empty argument or a missing row.
        mKundeInStamm = GetKunde

	End Function
	''' <summary>
	''' Counts rows with the current Kurzname: 0 gives False, and 1 or more gives True.
	''' IstKundeInStamm calls this on every read.
	''' </summary>
	Private Sub KurznameInStamm()
        Dim retval As Integer

        retval = Con.ExecuteSCInt(Fl.ImplantSQL("SELECT COUNT(Kurzname) FROM Kunden WHERE Kurzname={$};", Me.Kurzname))

        If retval > 0 Then
            mKundeInStamm = True
        Else
			mKundeInStamm = False
		End If
	End Sub
	
	''' <summary>
	''' Returns only the short name, which is "" for a blank customer.
	''' </summary>
	Public Overrides Function ToString() As String
		ToString = mKurzname
	End Function

    ''' <summary>
    ''' Unlike most setters in this class, this one applies no length limit and raises no change
    ''' flag.
    ''' </summary>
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
            mUmsatzSteuerID = Fl.TeststringLen(Value, 20)
        End Set
    End Property
    Public Property Rabatt() As Single
        Get
            Return mRabatt
        End Get
        Set(ByVal Value As Single)
            ' Values outside 0 to 100 become 0. For example, 150 is stored as 0, while 100 is
            ' kept.
            If Value > 100.0 Or Value < 0.0 Then Value = 0.0
            mRabatt = Value
        End Set
    End Property

    Public Property GeburtsOrtPartner() As String
        Get
            Return mGeburtsOrtPartner
        End Get
        Set(ByVal Value As String)
            ' Change detection compares the raw incoming value with the stored one before the
            ' length limit is applied. This pattern repeats in the setters below.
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
            If Value <> mVIPNr Then mChangeKunde = True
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
            If Value <> mLetzterSchnittpreis Then mChangeKunde = True
            mLetzterSchnittpreis = Value
        End Set
    End Property

    Public Property LetztesZimmer() As String
        Get
            Return mLetztesZimmer
        End Get
        Set(ByVal Value As String)
            If Value <> mLetztesZimmer Then mChangeKunde = True
            ' The room field is limited to 7 characters.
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
    ''' <summary>
    ''' Queries the database on every read and overwrites mKundeInStamm, so the result can differ
    ''' from the value GetKunde set at load time.
    ''' </summary>
    Public ReadOnly Property IstKundeInStamm() As Boolean
        Get
            KurznameInStamm()
            IstKundeInStamm = mKundeInStamm
        End Get
    End Property
    ''' <summary>
    ''' Becomes True once any tracked setter receives a differing value, and nothing in this class
    ''' resets it afterwards.
    ''' </summary>
    Public ReadOnly Property ChangeKunde() As Boolean
        Get
            ChangeKunde = mChangeKunde
        End Get
    End Property

    Public Property Kurzname() As String
        Get
            Return mKurzname
        End Get
        Set(ByVal Value As String)
            ' The comparison uses the raw value, so setting "abc" while "ABC" is stored flags a
            ' change even though the stored text ends up identical.
            If Value <> mKurzname Then mChangeKunde = True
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
            ' Normalised like Kurzname, with upper case and a limit of 16, because SpeicherKunde
            ' checks this value against Kunden short names.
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
    Public Property KundenArt() As eKundenArt
        Get
            Return mKundenart
        End Get
        Set(ByVal Value As eKundenArt)
            If Value <> mKundenart Then mChangeKunde = True
            mKundenart = Value
        End Set
    End Property
    Public Property RechnungAnFirma() As Boolean
        Get
            Return mRechnungAnFirma
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mRechnungAnFirma Then mChangeKunde = True
            mRechnungAnFirma = Value
        End Set
    End Property

End Class
