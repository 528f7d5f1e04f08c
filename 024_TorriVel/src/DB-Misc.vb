' Holds data classes for articles and guest history, each reading or writing its own database rows
' through pp.ConDB. clsarticleResiGo loads one article together with its main group in its
' constructor. SetzZusatzPropertys then derives the current base price and a tax and net split for
' each of two tax keys, and a clsArrangements list is built for the article afterwards.
' ClsGruppenFixleistungen is a typed list whose ClsGruppenFixleistung items keep their total price
' in step with unit price and quantity. ClsHistorie saves itself by update or insert and keeps the
' new identity, and ClsHistories fills a list of them from the rows matching one short name.
Option Strict Off
Option Explicit On 

''' <summary>
''' Article record read from the Artikel and Hauptgruppen tables; the fields keep their defaults
''' (empty strings, zero prices, the Logis area) until LoadArtikel finds a row.
''' </summary>
Friend Class clsarticleResiGo

	Private mArtikel As String = ""
	Private mBezeichnung As String = ""
	Private mHauptgruppe As String = ""
	Private mRechnungZusatztext As String = ""
    Private mBestaetigungZusatztext As String = ""
	Private mHauptgrRechnungsTex As String = ""
    Private mHauptgrBereich As Dris21StartModul.HauptgruppenArten = Dris21StartModul.HauptgruppenArten.Logis
	Private mMwstKey As Integer = 0
	Private mMwstKeyZusatz As Integer = 0
	Private mBasispreis As Decimal = 0
    Private mBasispreisAB As Decimal = 0
    ''' <summary>
    ''' Date from which mBasispreisAB replaces mBasispreis in SetzZusatzPropertys; starts at
    ''' MinDatum.
    ''' </summary>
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
    ''' <summary>
    ''' Price chosen by SetzZusatzPropertys; every tax and net field below is derived from it, and
    ''' they go stale if their inputs change without another call to that method.
    ''' </summary>
    Private mBasisPreisAktuell As Decimal = 0
    Private mMwstProzent As Single = 0
    Private mMwstBetrag As Decimal = 0
    Private mNettoBetrag As Decimal = 0
    ''' <summary>
    ''' The Zusatz fields are a second, independent split of the same current price under the second
    ''' tax key, not an amount added to the first split.
    ''' </summary>
    Private mMwstProzentZusatz As Single = 0
    Private mMwstBetragZusatz As Decimal = 0
    Private mNettoBetragZusatz As Decimal = 0
    Private mArtikelGeladen As Boolean = False

	Private mIsArrangemntsEnthalten As Boolean = False
	Private mArrangements As clsArrangements = Nothing

	''' <summary>
	''' Fülllt die Artikel Variablen
	''' </summary>
	Friend Sub New()
		' Nothing is loaded here, so Arrangements stays Nothing and the derived prices stay zero
		' until SetzZusatzPropertys is called; callers must not assume a list exists.
		mArtikelGeladen = False
		mArrangements = Nothing
		mIsArrangemntsEnthalten = False
	End Sub

	''' <summary>
	''' Konstruktor des ResiGoArtikels. In basis muss der Basispreis enthalten sein-47
	''' </summary>
	''' <param name="Artikel">Artikel nummer mit Vorzeichen</param>
	Friend Sub New(ByVal Artikel As String)
		' Stored first because LoadArtikel builds its lookup key from mArtikel.
		mArtikel = Artikel
        mArtikelGeladen = False

        LoadArtikel()

        ' A miss is signalled by an empty Artikel and ArtikelGeladen False; Arrangements was still
        ' built in LoadArtikel with the requested number.
        If Not mArtikelGeladen Then mArtikel = ""
	End Sub

	''' <summary>
	''' Lädt den Artikel
	''' </summary>
	Private Sub LoadArtikel()
        ' The position of each field in this list is the index read below (0 Artikel_ID up to 21
        ' HGRechtext); inserting or reordering a field shifts every later GetXxx index.
        Dim FieldsArtikel As String = "Artikel.Artikel_ID, Artikel.HauptGruppen_ID, Artikel.Bezeichnung, Artikel.MwStKey, Artikel.MwStKeyZusatz, Artikel.BasisPreis, Artikel.AbDatum, Artikel.BasisPreisAb, Artikel.Rabatt, Artikel.FixPreis, Artikel.FS, " & _
                                      " Artikel.MEan, Artikel.MEab, Artikel.AE, Artikel.SO, Artikel.ProPerson, Artikel.Zusatztext, Artikel.ztBestaetigung, Artikel.ztRechnung, Artikel.Pauschale, " & _
                                      "Hauptgruppen.Bereich, Hauptgruppen.Bezeichnung AS HGRechtext"

        ' The inner join means an article whose main group row is missing is not found at all.
        ' Arguments are filled in placeholder order, first the CID, then the stored key, which
        ' carries pp.CID in front of the article number.
        Dim strSql As String = "SELECT " & FieldsArtikel & " FROM Hauptgruppen INNER JOIN Artikel ON Hauptgruppen.Hauptgruppen_ID = Artikel.HauptGruppen_ID WHERE Artikel.CID={$} AND Artikel.Artikel_ID={$} ORDER BY Artikel_ID;"
        strSql = pp.ConDB.ImplantSQL(strSql, pp.CID, pp.CID & mArtikel)


        Dim dr As OleDb.OleDbDataReader = pp.ConDB.ReaderRead(strSql)
        ' The key should match at most one row; if several came back, each would overwrite the
        ' fields and the last one would win.
        While dr.Read

            With pp.ConDB
                Dim bZtRechnung As Boolean = .GetBool(18, dr)
                Dim bztBestaetigung As Boolean = .GetBool(17, dr)
                Dim ztText As String = .GetString(16, dr)

                ' In a single-line If, every statement after Then depends on the flag. When both
                ' flags are set, the next statement runs last, so the text ends up only on the
                ' confirmation.
                If bZtRechnung Then mRechnungZusatztext = ztText : mBestaetigungZusatztext = ""
                If bztBestaetigung Then mRechnungZusatztext = "" : mBestaetigungZusatztext = ztText

                ' With neither flag set, non-empty text goes to both targets; empty text leaves
                ' both fields as they were.
                If ztText <> "" And Not bZtRechnung And Not bztBestaetigung Then
                    mBestaetigungZusatztext = ztText
                    mRechnungZusatztext = ztText
                End If

                ' Substring(2) drops the first two characters of the stored key, which matches the
                ' query key only when pp.CID is two characters long; a key shorter than two
                ' characters throws ArgumentOutOfRangeException. The main group ID is stripped the
                ' same way.
                mArtikel = .GetString(0, dr).Substring(2)
                mHauptgruppe = .GetString(1, dr).Substring(2)
                mBezeichnung = .GetString(2, dr)
                mMwstKey = .GetInt(3, dr)
                mMwstKeyZusatz = .GetInt(4, dr)
                mBasispreis = .GetDec(5, dr)
                mBasispreisAB = .GetDec(7, dr)
                mBasisPreisAbDatum = .GetDate(6, dr)
                mRabatt = .GetBool(8, dr)
                mFixpreis = .GetBool(9, dr)
                mProPerson = .GetBool(15, dr)
                mFS = .GetBool(10, dr)
                mMEan = .GetBool(11, dr)
                mMEab = .GetBool(12, dr)
                mSO = .GetBool(14, dr)
                mAE = .GetBool(13, dr)
                mPauschale = .GetBool(19, dr)

                mHauptgrRechnungsTex = .GetString(21, dr)
                ' An Integer is assigned straight to the enum, which Option Strict Off allows as
                ' an implicit conversion.
                mHauptgrBereich = .GetInt(20, dr)
                mArtikelGeladen = True
            End With

            ' Runs after the fields are set, because it reads the prices, AbDatum and both tax
            ' keys that were just loaded.
            SetzZusatzPropertys()

        End While

        ' Closed after the loop on both the found and the not-found path, before the arrangements
        ' are read.
        pp.ConDB.ReaderClos(dr)


        ' Built even when no article row was found, using mArtikel as it stands (the requested
        ' number in that case); IsArrangemntsEnthalten only records whether the list has any
        ' entries.
        mArrangements = New clsArrangements(mArtikel)
        If mArrangements.Count = 0 Then
            mIsArrangemntsEnthalten = False
        Else
            mIsArrangemntsEnthalten = True
        End If
    End Sub

    ''' <summary>
    ''' Recomputes every derived price field from the stored base prices, AbDatum and tax keys, so
    ''' it must run again after any of those change through properties; it also overwrites both
    ''' percentages from pp.Mwst. Example: Basispreis 100 and BasisPreisAb 110, with pp.Arbeitsdatum
    ''' on or after AbDatum, gives 110; a BasisPreisAb of 0 keeps 100 whatever the date.
    ''' </summary>
    Friend Sub SetzZusatzPropertys()
        'Preise Aktualisieren
        'Basispreis
        If mBasispreisAB <> 0 And pp.Arbeitsdatum >= mBasisPreisAbDatum Then
            mBasisPreisAktuell = mBasispreisAB
        Else
            mBasisPreisAktuell = mBasispreis
        End If
        ' Each key is looked up in pp.Mwst and its Prozent is copied in as a Single.
        mMwstProzent = pp.Mwst.Item(mMwstKey).Prozent
        mMwstProzentZusatz = pp.Mwst.Item(mMwstKeyZusatz).Prozent
        'Basis MwSt und Betrag berechnen
        Dim dec As Decimal = 0
        ' In net mode the price excludes tax and the tax is added on top: 100.00 at 19 % gives
        ' 19.00.
        If pp.Netto Then
            dec = mBasisPreisAktuell * CDec(mMwstProzent) / 100
        Else
            ' mMwstProzent is a Single, so it is converted to Decimal first and these expressions
            ' are evaluated in Decimal. Example for
            ' gross prices: 119.00 at 19 % gives 119 / 119 * 19 = 19.00 tax.
            dec = mBasisPreisAktuell / (100 + CDec(mMwstProzent)) * CDec(mMwstProzent)
        End If
        ' Decimal.Round to two places uses banker's rounding (midpoint to even), so 0.125 becomes
        ' 0.12 and 0.135 becomes 0.14.
        mMwstBetrag = Decimal.Round(dec, 2)

        'MwsT Zusatz und Betrag berechnen
        Dim decZusatz As Decimal = 0
        If pp.Netto Then
            decZusatz = mBasisPreisAktuell * CDec(mMwstProzentZusatz) / 100
        Else
            ' Same gross formula with the second rate: 107.00 at 7 % gives 107 / 107 * 7 = 7.00.
            decZusatz = mBasisPreisAktuell / (100 + CDec(mMwstProzentZusatz)) * CDec(mMwstProzentZusatz)
        End If
        mMwstBetragZusatz = Decimal.Round(decZusatz, 2)

        ' Net mode keeps the whole price as the net amount for both keys. In gross mode the net is
        ' the price minus the rounded tax, so net plus tax always adds back to the gross price
        ' exactly: 100.00 at 7 % gives tax 6.54 (from 6.5420…) and net 93.46.
        If pp.Netto Then
            mNettoBetrag = mBasisPreisAktuell
            mNettoBetragZusatz = mBasisPreisAktuell
        Else
            'langer weg wegen rundungsdiferenz
            mNettoBetrag = mBasisPreisAktuell - mMwstBetrag
            mNettoBetragZusatz = mBasisPreisAktuell - mMwstBetragZusatz

        End If

    End Sub

    ''' <summary>
    ''' True when the article's clsArrangements holds at least one entry; only LoadArtikel sets it,
    ''' so it stays False for an article made with the empty constructor.
    ''' </summary>
    Friend ReadOnly Property IsArrangemntsEnthalten() As Boolean
        Get
            Return mIsArrangemntsEnthalten
        End Get
    End Property

	''' <summary>
	''' Filled by LoadArtikel from Zusatztext according to the ztBestaetigung and ztRechnung flags;
	''' setting it leaves the invoice text untouched.
	''' </summary>
	Friend Property BestaetigungsZusatztext() As String
		Get
            Return mBestaetigungZusatztext
		End Get
		Set(ByVal Value As String)
            mBestaetigungZusatztext = Value
		End Set
	End Property

    Friend Property RechnungZusatztext() As String
        Get
            Return mRechnungZusatztext
        End Get
        Set(ByVal Value As String)
            mRechnungZusatztext = Value
        End Set
    End Property

    ''' <summary>
    ''' False until LoadArtikel reads a row; the one-argument constructor clears Artikel while it
    ''' stays False.
    ''' </summary>
    Friend ReadOnly Property ArtikelGeladen() As Boolean
        Get
            Return mArtikelGeladen
        End Get
    End Property

    ''' <summary>
    ''' Artikelnummer dieses ResiGo Artikels mit Vorzeichen wenn gesetzt automatische pauschalen Errechnung für Hauptgruppen=Logis
    ''' </summary>
	''' <value>mit Vorzeichen</value>
	''' <returns>mit Vorzeichen</returns>
	Friend Property Artikel() As String
		Get
			Artikel = mArtikel
		End Get
		Set(ByVal Value As String)
			' Setting the number does not reload the article; prices, texts and Arrangements keep
			' the values of the earlier load.
			mArtikel = Fl.TeststringLen(Value, 10)
		End Set
	End Property
    ''' <summary>
    ''' Artikelbezeichnung 
    ''' </summary>
	Friend Property Bezeichnung() As String
		Get
			Bezeichnung = mBezeichnung
		End Get
		Set(ByVal Value As String)
			mBezeichnung = Fl.TeststringLen(Value, 50)
		End Set
	End Property
    ''' <summary>
    ''' Artikelhauptgruppe beziehungsweise Typ
    ''' </summary>
	Friend Property Hauptgruppe() As String
		Get
			Hauptgruppe = mHauptgruppe
		End Get
		Set(ByVal Value As String)
			mHauptgruppe = Fl.TeststringLen(Value, 20)
		End Set
	End Property


	''' <summary>
	''' Gibt den in den Hauptgruppen hinterlegten Text für die Rechnung zurück
	''' </summary>
	Friend Property HauptgruppenRechnungsText() As String
		Get
			HauptgruppenRechnungsText = mHauptgrRechnungsTex
		End Get
		Set(ByVal Value As String)
			mHauptgrRechnungsTex = Fl.TeststringLen(Value, 50)
		End Set
	End Property

    ''' <summary>
    '''  Artikelbereich beziehungsweise Haupgruppen.Bereich
    ''' </summary>
    Friend Property HauptgruppenBereich() As Dris21StartModul.HauptgruppenArten
        Get
            Return mHauptgrBereich
        End Get
        Set(ByVal Value As Dris21StartModul.HauptgruppenArten)
            mHauptgrBereich = Value
        End Set
    End Property
    ''' <summary>
    ''' Artikelbasispreis
    ''' </summary>
	Friend Property BasisPreis() As Decimal
		Get
			basisPreis = mBasispreis
		End Get
        Set(ByVal Value As Decimal)
            ' Changing it leaves BasisPreisAktuell and the tax fields as they are until
            ' SetzZusatzPropertys runs.
            mBasispreis = Value
        End Set
    End Property
    ''' <summary>
    ''' Basispreis über  KategorienPreise errechnet werden und AbDatum ermittelt werden
    ''' </summary>
    Friend Property BasisPreisAktuell() As Decimal
        Get
            BasisPreisAktuell = mBasisPreisAktuell
        End Get
        Set(ByVal Value As Decimal)
            ' A value set here is replaced by the next SetzZusatzPropertys call and does not
            ' update the tax or net amounts.
            mBasisPreisAktuell = Value
        End Set
    End Property

    ''' <summary>
    ''' Despite its name this holds the later price (mBasispreisAB) as a Decimal; the date it
    ''' applies from is NeuerPreisAbDatum.
    ''' </summary>
    Friend Property BasisPreisAbDatum() As Decimal
        Get
            Return mBasispreisAB
        End Get
        Set(ByVal Value As Decimal)
            mBasispreisAB = Value
        End Set
    End Property

    ''' <summary>
    ''' SetzZusatzPropertys compares this date inclusively with pp.Arbeitsdatum to decide whether
    ''' BasisPreisAbDatum takes over.
    ''' </summary>
    Friend Property NeuerPreisAbDatum() As Date
        Get
            NeuerPreisAbDatum = mBasisPreisAbDatum
        End Get
        Set(ByVal Value As Date)
            mBasisPreisAbDatum = Value
        End Set
    End Property
    ''' <summary>
    ''' Nettobetrag der in me.basisPreisAktuell beinhaltet ist nach abzug einer MwSt. InClusive je nach einstellung der pp.Netto
    ''' </summary>
    Friend Property NettoBetrag() As Decimal
        Get
            NettoBetrag = mNettoBetrag
        End Get
        Set(ByVal Value As Decimal)
            mNettoBetrag = Value
        End Set
    End Property
    ''' <summary>
    ''' Mehrwertsteuerbetrag der im me.BasisPreisAktuel beinhaltet ist Inclusive/Exclusive der Daten pp.Netto
    ''' </summary>
    Friend Property MwstBetrag() As Decimal
        Get
            MwstBetrag = mMwstBetrag
        End Get
        Set(ByVal Value As Decimal)
            mMwstBetrag = Value
        End Set
    End Property


    ''' <summary>
    ''' Key into pp.Mwst; a change reaches MwStProzent and the amounts only after
    ''' SetzZusatzPropertys runs.
    ''' </summary>
    Friend Property MwStSchluessel() As Integer
        Get
            MwStSchluessel = mMwstKey
        End Get
        Set(ByVal Value As Integer)
            mMwstKey = Value
        End Set
    End Property
    ''' <summary>
    ''' Mehrwersteuer%
    ''' </summary>
    Friend Property MwStProzent() As Single
        Get
            MwStProzent = mMwstProzent
        End Get
        Set(ByVal Value As Single)
            mMwstProzent = Value
        End Set
    End Property

    ''' <summary>
    ''' Mehrwertsteuerschlüssel Zusatz
    ''' </summary>
    ''' <remarks>vorheriger name MwStKey3</remarks>
    Friend Property MwStSchluesselZusatz() As Integer
        Get
            MwStSchluesselZusatz = mMwstKeyZusatz
        End Get
        Set(ByVal Value As Integer)
            mMwstKeyZusatz = Value
        End Set
    End Property
    ''' <summary>
    ''' Mehrwertsteuer% Zusatz
    ''' </summary>
    ''' <remarks>vorherige name mwstProzent3</remarks>
    Friend Property MwStProzentZusatz() As Single
        Get
            MwStProzentZusatz = mMwstProzentZusatz
        End Get
        Set(ByVal Value As Single)
            mMwstProzentZusatz = Value
        End Set
    End Property
    ''' <summary>
    ''' Mehrwertsteuerbetrag Zusatz
    ''' </summary>
    ''' <remarks>vorheriger Name  mwstBetrag3</remarks>
    Friend Property MwstBetragZusatz() As Decimal
        Get
            MwstBetragZusatz = mMwstBetragZusatz
        End Get
        Set(ByVal Value As Decimal)
            mMwstBetragZusatz = Value
        End Set
    End Property
    ''' <summary>
    ''' Nettobetrag Zusatz nach abzug der Mwst3 von me.BAsispreiA
    ''' </summary>
    ''' <remarks>bisheriger name  NetstoPreis3 </remarks>
    Friend Property NettoBetragZusatz() As Decimal
        Get
            NettoBetragZusatz = mNettoBetragZusatz
        End Get
        Set(ByVal Value As Decimal)
            mNettoBetragZusatz = Value
        End Set
    End Property

    ''' <summary>
    ''' With Sonderleistung
    ''' </summary>
    Friend Property MitSonderleistung() As Boolean
        Get
            MitSonderleistung = mSO
        End Get
        Set(ByVal Value As Boolean)
            mSO = Value
        End Set
    End Property
    ''' <summary>
    ''' Get-Set Mittagsessen am Anreisetag
    ''' </summary>
    Friend Property MittagAmAnreiseTag() As Boolean
        Get
            MittagAmAnreiseTag = mMEan
        End Get
        Set(ByVal Value As Boolean)
            mMEan = Value
        End Set
    End Property
    ''' <summary>
    ''' Get-Set Mittagsessen am Abreisetag
    ''' </summary>
    Friend Property MittagAmAbreiseTag() As Boolean
        Get
            MittagAmAbreiseTag = mMEab
        End Get
        Set(ByVal Value As Boolean)
            mMEab = Value
        End Set
    End Property
    ''' <summary>
    ''' With FS
    ''' </summary>
    Friend Property MitFruestueck() As Boolean
        Get
            MitFruestueck = mFS
        End Get
        Set(ByVal Value As Boolean)
            mFS = Value
        End Set
    End Property
    ''' <summary>
    ''' With Abendessen
    ''' </summary>
    Friend Property MitAbendessen() As Boolean
        Get
            MitAbendessen = mAE
        End Get
        Set(ByVal Value As Boolean)
            mAE = Value
        End Set
    End Property

    Friend Property ProPerson() As Boolean
        Get
            Return mProPerson
        End Get
        Set(ByVal Value As Boolean)
            mProPerson = Value
        End Set
    End Property

    ''' <summary>
    ''' Ist fixpreis
    ''' </summary>
    Friend Property Fixpreis() As Boolean
        Get
            Fixpreis = mFixpreis
        End Get
        Set(ByVal Value As Boolean)
            mFixpreis = Value
        End Set
    End Property

	Friend Property Pauschale() As Boolean
		Get
			Pauschale = mPauschale
		End Get
		Set(ByVal Value As Boolean)
			mPauschale = Value
		End Set
	End Property

    ''' <summary>
    ''' Backed by the Rabatt column as a Boolean, unlike the Single Rabatt of ClsGruppenFixleistung.
    ''' </summary>
    Friend Property RabattElaubt() As Boolean
        Get
            Return mRabatt
        End Get
        Set(ByVal Value As Boolean)
            mRabatt = Value
        End Set
    End Property
    ''' <summary>
    ''' Enthält alle entahltenen Nicht Hauptgruppen Logis Arrangments. Wenn Hauptgruppe Logis dann wird je nach Buchungsdauer der teilnehmenden Tage die errechneten Logis-Pauschalen in den ArrangmentsPositionen.Errechnung= Errechnung.Logis gesetzt.
    ''' </summary>
    Friend ReadOnly Property Arrangements() As clsArrangements
        Get
            Return mArrangements
        End Get
    End Property
    

End Class

''' <summary>
''' Typed list of ClsGruppenFixleistung built on CollectionBase; from outside, items are added
''' through AddNew and read by index.
''' </summary>
Friend Class ClsGruppenFixleistungen
    Inherits CollectionBase

    Dim CLgr As ClsGruppenFixleistung

    Friend Sub New()
        MyBase.New()
        List.Clear()
    End Sub

    ''' <summary>
    ''' Appends an empty item and returns it, so the caller fills in the fields of the object that
    ''' is already in the list.
    ''' </summary>
    Friend Function AddNew() As ClsGruppenFixleistung
        Dim Gr As New ClsGruppenFixleistung
        List.Add(Gr)
        Return Gr
    End Function


    ''' <summary>
    ''' Index is zero-based; an index out of range throws ArgumentOutOfRangeException from the
    ''' underlying list.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal Index As Integer) As ClsGruppenFixleistung
        Get
            Return CType(List.Item(Index), ClsGruppenFixleistung)
        End Get
    End Property
End Class

''' <summary>
''' One fixed-service line with unit price, quantity and total, where the setters keep the total in
''' step with price and quantity.
''' </summary>
Friend Class ClsGruppenFixleistung
    Private mArtikel As String = ""
    Private mBezeichnung As String = ""
    Private mAnzahl As Single = 0
    Private mEpreis As Decimal = 0
    Private mGpreis As Decimal = 0
    Private mHauptgruppe As String = ""
    Private mZusatztext As String = ""
    ''' <summary>
    ''' Held per line but not used when the total is calculated.
    ''' </summary>
    Private mRabatt As Single = 0

    Friend Property Rabatt() As Single
        Get
            Return mRabatt
        End Get
        Set(ByVal value As Single)
            mRabatt = value
        End Set
    End Property


    Friend Property Artikel() As String
        Get
            Artikel = mArtikel
        End Get
        Set(ByVal Value As String)
            mArtikel = Value
        End Set
    End Property

    Friend Property Bezeichnung() As String
        Get
            Bezeichnung = mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Value
        End Set
    End Property

    Friend Property Hauptgruppe() As String
        Get
            Hauptgruppe = mHauptgruppe
        End Get
        Set(ByVal Value As String)
            mHauptgruppe = Value
        End Set
    End Property

    Friend Property Anzahl() As Single
        Get
            Anzahl = mAnzahl
        End Get
        Set(ByVal Value As Single)
            mAnzahl = Value
            ' The total is recomputed on every change of quantity or unit price, so the order of
            ' setting them does not matter: EPreis 12.50 and Anzahl 3 give 37.50 either way.
            ' Anzahl is converted from Single to Decimal first, for example 0.5 for half a unit.
            mGpreis = Fl.CommercialRound(mEpreis * CDec(mAnzahl), 2)
        End Set
    End Property

    Friend Property EPreis() As Decimal
        Get
            EPreis = mEpreis
        End Get
        Set(ByVal Value As Decimal)
            mEpreis = Value
            mGpreis = Fl.CommercialRound(mEpreis * CDec(mAnzahl), 2)
        End Set
    End Property

    Friend Property GPreis() As Decimal
        Get
            GPreis = mGpreis
        End Get
        Set(ByVal Value As Decimal)
            ' A total set here lasts only until Anzahl or EPreis is set again, which recalculates
            ' it.
            mGpreis = Value
        End Set
    End Property

    Friend Property Zusatztext() As String
        Get
            Zusatztext = mZusatztext
        End Get
        Set(ByVal Value As String)
            mZusatztext = Value
        End Set
    End Property

    Public Sub New()
    End Sub
End Class



''' <summary>
''' One row of the Historie table; CID defaults to pp.CID when the object is created.
''' </summary>
Friend Class ClsHistorie
    Private mHistorieID As Integer
    Private mKurzname As String
    Private mGastID As Integer
    Private mAnreise As Date
    Private mAbreise As Date
    Private mAnzPersonen As Integer
    Private mReservierungsNr As String
    Private mAbreiseZimmer As String
    Private mSchnittPreis As Decimal
    Private mCID As String
    Private mStorniertAm As Date
    Private mStornoGrund As String

    ''' <summary>
    ''' Anreise, Abreise and AnzPersonen are not set here and keep their type defaults
    ''' (Date.MinValue and 0) until assigned; StorniertAm starts at MinDatum, which Storniert treats
    ''' as not cancelled.
    ''' </summary>
    Friend Sub New()
        mHistorieID = 0
        mKurzname = ""
        mGastID = 0
        mReservierungsNr = ""
        mAbreiseZimmer = ""
        mSchnittPreis = 0
        mCID = pp.CID
        mStorniertAm = MinDatum
        mStornoGrund = ""

        mHistorieID = 0
    End Sub

    ''' <summary>
    ''' Returns True once the statement has been executed.
    ''' </summary>
    Friend Function SaveHistorie() As Boolean

        Dim strSQL As String

        ' A nonzero ID is first checked against the table and replaced by what that lookup
        ' returns; only a nonzero result leads to UPDATE, so an ID whose row is gone gets a new
        ' row by INSERT.
        If mHistorieID <> 0 Then
            strSQL = pp.ConDB.ImplantSQL("Select HistorieID FROM Historie WHERE HistorieID={#};", mHistorieID)
            mHistorieID = pp.ConDB.ExecuteSCInt(strSQL)
        End If

        If mHistorieID <> 0 Then
            ' Arguments follow placeholder order, each of the matching kind: strings for {$},
            ' integers for {#}, dates for {@} and the price for {€}; the ID for the WHERE clause
            ' comes last.
            strSQL = "UPDATE Historie SET Kurzname={$}, GastID={#}, Anreise={@}, Abreise={@}, Schnittpreis={€}, ReservierungsNr={$}, AbreiseZimmer={$}, CID={$}, StorniertAm={@}, StornoGrund={$}, AnzPersonen={#} WHERE HistorieID={#};"
            strSQL = pp.ConDB.ImplantSQL(strSQL, mKurzname, mGastID, mAnreise, mAbreise, mSchnittPreis, mReservierungsNr, mAbreiseZimmer, mCID, mStorniertAm, mStornoGrund, mAnzPersonen, mHistorieID)
        Else
            ' Same values in the same order, without the ID, which the database assigns.
            strSQL = "INSERT INTO Historie (Kurzname, GastID, Anreise, Abreise, Schnittpreis, ReservierungsNr, AbreiseZimmer, CID,StorniertAm, StornoGrund,AnzPersonen ) VALUES ({$},{#},{@},{@},{€},{$},{$},{$},{@},{$},{#});"
            strSQL = pp.ConDB.ImplantSQL(strSQL, mKurzname, mGastID, mAnreise, mAbreise, mSchnittPreis, mReservierungsNr, mAbreiseZimmer, mCID, mStorniertAm, mStornoGrund, mAnzPersonen)
        End If

        ' After an insert the new ID is read back, so saving the same object again updates the
        ' row.
        pp.ConDB.ExecuteNQ(strSQL)
        ' @@IDENTITY returns the last identity value created on the connection, so it has to run
        ' right after the INSERT on that same connection.
        If mHistorieID = 0 Then mHistorieID = pp.ConDB.ExecuteSCInt("SELECT @@IDENTITY;")

        ' Every path that completes returns True; errors from the database calls are not caught
        ' here and reach the caller.
        Return True
    End Function

    ''' <summary>
    ''' Any date after MinDatum counts as cancelled; MinDatum itself means not cancelled.
    ''' </summary>
    Friend ReadOnly Property Storniert() As Boolean
        Get
            If mStorniertAm > MinDatum Then
                Storniert = True
            Else
                Storniert = False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Short date in the current culture's format, or an empty string when the record is not
    ''' cancelled.
    ''' </summary>
    Friend ReadOnly Property StorniertAmString() As String
        Get
            If mStorniertAm > MinDatum Then
                StorniertAmString = mStorniertAm.ToShortDateString
            Else
                StorniertAmString = ""
            End If
        End Get
    End Property

    Public Property Schnittpreis() As Decimal
        Get
            Return mSchnittPreis
        End Get
        Set(ByVal Value As Decimal)
            mSchnittPreis = Value
        End Set
    End Property

    Public Property AnzahlPersonen() As Integer
        Get
            Return mAnzPersonen
        End Get
        Set(ByVal Value As Integer)
            mAnzPersonen = Value
        End Set
    End Property

    Public Property StornoGrund() As String
        Get
            Return mStornoGrund
        End Get
        Set(ByVal Value As String)
            ' The value is upper-cased before it is passed on with 50; a Nothing value throws
            ' NullReferenceException at ToUpper, and the same holds for the other upper-casing
            ' setters.
            mStornoGrund = Fl.TeststringLen(Value.ToUpper(), 50)
        End Set
    End Property

    Public Property StrorniertAm() As Date
        Get
            Return mStorniertAm
        End Get
        Set(ByVal Value As Date)
            mStorniertAm = Value
        End Set
    End Property
    
    ''' <summary>
    ''' Zero marks an unsaved record, which makes SaveHistorie choose INSERT.
    ''' </summary>
    Public Property HistorieID() As Integer
        Get
            Return mHistorieID
        End Get
        Set(ByVal Value As Integer)
            mHistorieID = Value
        End Set
    End Property

    Public Property Kurzname() As String
        Get
            Kurzname = mKurzname
        End Get
        Set(ByVal Value As String)
            mKurzname = Fl.TeststringLen(Value.ToUpper, 16)
        End Set
    End Property

    Public Property GastID() As Integer
        Get
            GastID = mGastID
        End Get
        Set(ByVal Value As Integer)
            mGastID = Value
        End Set
    End Property

    Public Property Anreise() As Date
        Get
            Anreise = mAnreise
        End Get
        Set(ByVal Value As Date)
            mAnreise = Value
        End Set
    End Property

    Public Property Abreise() As Date
        Get
            Abreise = mAbreise
        End Get
        Set(ByVal Value As Date)
            mAbreise = Value
        End Set
    End Property

    Public Property ReservierungsNr() As String
        Get
            ReservierungsNr = mReservierungsNr
        End Get
        Set(ByVal Value As String)
            mReservierungsNr = Fl.TeststringLen(Value.ToUpper, 10)
        End Set
    End Property

    Public Property AbreiseZimmer() As String
        Get
            AbreiseZimmer = mAbreiseZimmer
        End Get
        Set(ByVal Value As String)
            mAbreiseZimmer = Fl.TeststringLen(Value.ToUpper(), 10)
        End Set
    End Property

    Public Property CID() As String
        Get
            CID = mCID
        End Get
        Set(ByVal Value As String)
            mCID = Value
        End Set
    End Property

End Class

''' <summary>
''' Typed list of ClsHistorie, filled from the database by short name when the constructor is given
''' one.
''' </summary>
Friend Class ClsHistories
    Inherits CollectionBase
    Dim Rdr As OleDb.OleDbDataReader

    Friend Sub New()
        MyBase.New()
        List.Clear()
    End Sub


    ''' <summary>
    ''' The Kurzname argument goes into the query as given, while each loaded Kurzname passes
    ''' through the upper-casing setter.
    ''' </summary>
    Friend Sub New(ByVal Kurzname As String)
        MyBase.New()
        List.Clear()

        If Not (Fl.IsLeerStr(Kurzname)) Then
            ' Field positions here match the GetXxx indexes below; reordering the list breaks that
            ' mapping.
            Dim FieldsHistorie As String = "Abreise,Anreise,AbreiseZimmer,CID,GastID,HistorieID,Kurzname,ReservierungsNr,StorniertAm,StornoGrund,AnzPersonen,Schnittpreis"
            ' The filter is on Kurzname alone, with no CID condition, so rows of every CID with
            ' that short name are returned; there is no ORDER BY, so the list keeps whatever order
            ' the database returns.
            Dim strsql As String = "SELECT " & FieldsHistorie & " FROM Historie WHERE Kurzname = {$};"
            strsql = pp.ConDB.ImplantSQL(strsql, Kurzname)
            Rdr = pp.ConDB.ReaderRead(strsql)
            While Rdr.Read
                Dim SglHis As New ClsHistorie
                With pp.ConDB
                    ' Values go through the ClsHistorie property setters, so strings are
                    ' upper-cased again as they are loaded.
                    SglHis.Abreise = .GetDate(0, Rdr)
                    SglHis.Anreise = .GetDate(1, Rdr)
                    SglHis.AbreiseZimmer = .GetString(2, Rdr)
                    SglHis.CID = .GetString(3, Rdr)
                    SglHis.GastID = .GetInt(4, Rdr)
                    SglHis.HistorieID = .GetInt(5, Rdr)
                    SglHis.Kurzname = .GetString(6, Rdr)
                    SglHis.ReservierungsNr = .GetString(7, Rdr)
                    SglHis.StrorniertAm = .GetDate(8, Rdr)
                    SglHis.StornoGrund = .GetString(9, Rdr)
                    SglHis.AnzahlPersonen = .GetInt(10, Rdr)
                    SglHis.Schnittpreis = .GetDec(11, Rdr)
                End With
                List.Add(SglHis)
            End While
            pp.ConDB.ReaderClos(Rdr)
        End If

    End Sub


    ''' <summary>
    ''' Index is zero-based; an index out of range throws ArgumentOutOfRangeException from the
    ''' underlying list.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal Index As Integer) As ClsHistorie
        Get
            Return CType(List.Item(Index), ClsHistorie)
        End Get
    End Property

End Class
