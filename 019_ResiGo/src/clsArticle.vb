''' <summary>
''' Loads one article row by ID, joined with its main group, and keeps it as editable properties,
''' then derives the current price and two VAT splits from it. The ID constructor runs LoadArtikel,
''' which reads the row, sorts the extra text into confirmation and invoice text, calls
''' SetzZusatzPropertys and finally builds the arrangement list. SetzZusatzPropertys reads the
''' working date, VAT table and net/gross mode from Cnf, so the derived amounts reflect those
''' settings at the moment it runs. Property setters only store values and never recompute the
''' derived amounts.
''' </summary>
Friend Class clsArticle
	Private mArtikel As String = ""
	Private mBezeichnung As String = ""
    Private mHauptgruppe As String = ""
    Private mRechnungZusatztext As String = ""
    Private mBestaetigungZusatztext As String = ""
    Private mHauptgrRechnungsTex As String = ""
	Private mHauptgrBereich As HauptgruppenArten = HauptgruppenArten.Logis
	Private mMwstKey As Integer = 0
	Private mMwstKeyZusatz As Integer = 0
	Private mBasispreis As Decimal = 0
	Private mBasispreisAB As Decimal = 0
	''' <summary>
	''' Date from which mBasispreisAB replaces mBasispreis; it is MinDatum until a row is loaded.
	''' </summary>
	Private mBasisPreisAbDatum As System.DateTime = MinDatum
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
	''' Derived by SetzZusatzPropertys: either mBasispreis or mBasispreisAB, depending on the
	''' working date.
	''' </summary>
	Private mBasisPreisAktuell As Decimal = 0
	Private mMwstProzent As Single = 0
	Private mMwstBetrag As Decimal = 0
	Private mNettoBetrag As Decimal = 0
	Private mMwstProzentZusatz As Single = 0
	Private mMwstBetragZusatz As Decimal = 0
	Private mNettoBetragZusatz As Decimal = 0
	''' <summary>
	''' Set only when LoadArtikel reads a row; the ID constructor clears mArtikel while it stays
	''' False.
	''' </summary>
	Private mArtikelGeladen As Boolean = False
	Private mIsArrangemntsEnthalten As Boolean = False
	Private mArrangements As clsArrangements = Nothing

	Friend Sub New()
		mArtikelGeladen = False
		mArrangements = Nothing
		mIsArrangemntsEnthalten = False

	End Sub

	''' <summary>
	''' Looks the article up at once; if no row matches, ArtikelGeladen is False and Artikel becomes
	''' an empty string, but Arrangements has already been built for the requested ID.
	''' </summary>
	Friend Sub New(ByVal Artikel As String)
		Me.mArtikel = Artikel
		Me.mArtikelGeladen = False
		LoadArtikel()
		If Not Me.mArtikelGeladen Then
			Me.mArtikel = ""
		End If
	End Sub
	Private Sub LoadArtikel()
		Dim table As String = "Artikel.Artikel_ID, Artikel.HauptGruppen_ID, Artikel.Bezeichnung, Artikel.MwStKey, Artikel.MwStKeyZusatz, Artikel.BasisPreis, Artikel.AbDatum, Artikel.BasisPreisAb, Artikel.Rabatt, Artikel.FixPreis, Artikel.FS,  Artikel.MEan, Artikel.MEab, Artikel.AE, Artikel.SO, Artikel.ProPerson, Artikel.Zusatztext, Artikel.ztBestaetigung, Artikel.ztRechnung, Artikel.Pauschale, Hauptgruppen.Bereich, Hauptgruppen.Bezeichnung AS HGRechtext"
		Dim SQL As String = "SELECT " & table & " FROM Hauptgruppen INNER JOIN Artikel ON Hauptgruppen.Hauptgruppen_ID = Artikel.HauptGruppen_ID WHERE Artikel.CID={$} AND Artikel.Artikel_ID={$} ORDER BY Artikel_ID;"
		' The stored ID is matched as Cnf.CID followed by the given ID, so callers pass the ID
		' without that prefix; the array supplies one value per placeholder, in order.
		SQL = Fl.ImplantSQL(SQL, New Object() {Cnf.CID, Cnf.CID & mArtikel})
		Dim Rd As OleDb.OleDbDataReader = Con.ReaderRead(SQL)

		' The query filters on one ID, so normally at most one row arrives; if more did, the last
		' row's values would stand.
		While Rd.Read()
			With Fl
				' Column 18 is the ztRechnung flag and column 17 the ztBestaetigung flag; the
				' blocks below test them in this order, so when both are set the second block wins
				' and the text goes to the confirmation only.
				Dim myBest As Boolean = .GetBool(18, Rd)
				Dim myRech As Boolean = .GetBool(17, Rd)
				Dim myText As String = .GetString(16, Rd)
				If myBest Then
					mRechnungZusatztext = myText
					mBestaetigungZusatztext = ""
				End If
				If myRech Then
					mRechnungZusatztext = ""
					mBestaetigungZusatztext = myText
				End If
				' With neither flag set, a non-empty text is used for both documents; an empty
				' text with no flags leaves both fields as they were.
				If myText <> "" And myBest = False And myRech = False Then
					mBestaetigungZusatztext = myText
					mRechnungZusatztext = myText
				End If

				' Substring(2) drops the first two characters of the stored article and main-group
				' IDs; a value shorter than two characters would throw here.
				mArtikel = .GetString(0, Rd).Substring(2)
				mHauptgruppe = .GetString(1, Rd).Substring(2)
				mBezeichnung = .GetString(2, Rd)
				mMwstKey = .GetInt(3, Rd)
				mMwstKeyZusatz = .GetInt(4, Rd)
				mBasispreis = .GetDec(5, Rd)
				mBasispreisAB = .GetDec(7, Rd)
				mBasisPreisAbDatum = .GetDate(6, Rd)

				mRabatt = .GetBool(8, Rd)
				mFixpreis = .GetBool(9, Rd)
				mProPerson = .GetBool(15, Rd)
				mFS = .GetBool(10, Rd)
				mMEan = .GetBool(11, Rd)
				mMEab = .GetBool(12, Rd)
				mSO = .GetBool(14, Rd)
				mAE = .GetBool(13, Rd)
                mPauschale = .GetBool(19, Rd)

                mHauptgrRechnungsTex = .GetString(21, Rd)
                mHauptgrBereich = CType(.GetInt(20, Rd), HauptgruppenArten)
				mArtikelGeladen = True
			End With
			' Runs once per row, after all of that row's fields are set, because the derived price
			' depends on mBasispreis, mBasispreisAB and its start date.
			SetzZusatzPropertys()
		End While


		Con.ReaderClos(Rd)

		' Built even when no row was found, using the requested ID; IsArrangemntsEnthalten records
		' whether it has any entries.
		mArrangements = New clsArrangements(mArtikel)
		If mArrangements.Count = 0 Then
			mIsArrangemntsEnthalten = False
		Else
			mIsArrangemntsEnthalten = True
		End If
		
	End Sub
	''' <summary>
	''' Recomputes BasisPreisAktuell, both VAT rates, both VAT amounts and both net amounts; call it
	''' again after changing prices, keys or Cnf settings.
	''' </summary>
	Friend Sub SetzZusatzPropertys()
		' The later price applies only if it is non-zero and the working date is on or after its
		' start date; e.g. base 80 and later price 90 starting after the working date gives 80.
		If mBasispreisAB <> 0 And Cnf.Arbeitsdatum >= mBasisPreisAbDatum Then
			mBasisPreisAktuell = mBasispreisAB
		Else
			mBasisPreisAktuell = mBasispreis
		End If
		mMwstProzent = Cnf.Mwst(mMwstKey).Prozent
		mMwstProzentZusatz = Cnf.Mwst(mMwstKeyZusatz).Prozent
		Dim Mwst As Decimal = 0
		' In net mode the price excludes VAT: 100 at 19 % gives 19 VAT and net 100.
		If Cnf.Netto = True Then
			Mwst = CDec(System.Convert.ToSingle(mBasisPreisAktuell) * mMwstProzent / 100)
		Else
			' In gross mode VAT is extracted from the price: 119 / 119 × 19 = 19, net 119 − 19 =
			' 100.
			Mwst = CDec(System.Convert.ToSingle(mBasisPreisAktuell) / (100 + mMwstProzent) * mMwstProzent)
		End If
		' Math.Round on a Decimal without a mode rounds midpoints to even, so 0.125 becomes 0.12.
		mMwstBetrag = Math.Round(Mwst, 2)

		Dim MwstZ As Decimal = 0
		' Same calculation with the additional VAT key, applied to the same current price.
		If Cnf.Netto = True Then
			MwstZ = CDec(System.Convert.ToSingle(mBasisPreisAktuell) * mMwstProzentZusatz / 100)
		Else
			MwstZ = CDec(System.Convert.ToSingle(mBasisPreisAktuell) / (100 + mMwstProzentZusatz) * mMwstProzentZusatz)
		End If
		mMwstBetragZusatz = Math.Round(MwstZ, 2)

		If Cnf.Netto = True Then
			mNettoBetrag = mBasisPreisAktuell
			mNettoBetragZusatz = mBasisPreisAktuell
		Else
			mNettoBetrag = mBasisPreisAktuell - mMwstBetrag
			mNettoBetragZusatz = mBasisPreisAktuell - mMwstBetragZusatz
		End If
	End Sub

	
	Friend ReadOnly Property IsArrangemntsEnthalten() As Boolean
		Get
			Return mIsArrangemntsEnthalten
		End Get
	End Property
    Friend Property BestaetigungsZusatztext() As String
        Get
            Return (mBestaetigungZusatztext)
        End Get
        Set(ByVal value As String)
            mBestaetigungZusatztext = value
        End Set
    End Property
    Friend Property RechnungZusatztext() As String
        Get
            Return (mRechnungZusatztext)
        End Get
        Set(ByVal value As String)
            mRechnungZusatztext = value
        End Set
    End Property
    Friend ReadOnly Property ArtikelGeladen() As Boolean
		Get
			Return mArtikelGeladen
		End Get
	End Property

	Friend Property Artikel() As String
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
    Friend Property BasisPreisAktuell() As Decimal
        Get
            Return mBasisPreisAktuell
        End Get
        Set(ByVal value As Decimal)
            mBasisPreisAktuell = value
        End Set
    End Property
    ''' <summary>
    ''' Gets and sets the later price mBasispreisAB, a Decimal; its start date is NeuerPreisAbDatum.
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
	Friend Property NettoBetrag() As Decimal
		Get
			Return mNettoBetrag
		End Get
		Set(ByVal value As Decimal)
			mNettoBetrag = value
		End Set
	End Property
	Friend Property MwstBetrag() As Decimal
		Get
			Return mMwstBetrag
		End Get
		Set(ByVal value As Decimal)
			mMwstBetrag = value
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
	Friend Property MwStProzent() As Single
		Get
			Return mMwstProzent
		End Get
		Set(ByVal value As Single)
			mMwstProzent = value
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
	Friend Property MwStProzentZusatz() As Single
		Get
			Return mMwstProzentZusatz
		End Get
		Set(ByVal value As Single)
			mMwstProzentZusatz = value
		End Set
	End Property
	Friend Property MwstBetragZusatz() As Decimal
		Get
			Return mMwstBetragZusatz
		End Get
		Set(ByVal value As Decimal)
			mMwstBetragZusatz = value
		End Set
	End Property
	Friend Property NettoBetragZusatz() As Decimal
		Get
			Return mNettoBetragZusatz
		End Get
		Set(ByVal value As Decimal)
			mNettoBetragZusatz = value
		End Set
	End Property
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
	''' <summary>
	''' Nothing for an instance made with the parameterless constructor.
	''' </summary>
	Friend ReadOnly Property Arrangements() As clsArrangements
		Get
			Return mArrangements
		End Get
	End Property


End Class
