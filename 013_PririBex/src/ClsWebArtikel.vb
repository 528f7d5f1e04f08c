Option Strict On
Option Explicit On 
''' <summary>
''' Holds one article row for web use, loaded by InternetID and exposed through properties. The
''' setters change only the copy in memory; nothing in this class writes back to the database.
''' </summary>
Public Class ClsWebArtikel
	
	''' <summary>
	''' Holds the article key after the first two characters of the stored Artikel_ID are removed.
	''' It is emptied again when a nonzero InternetID finds no row.
	''' </summary>
	Private mArtikel As String = ""
	Private mBezeichnung As String = ""
	Private mHauptgruppe As String = ""
	Private mRechnungZusatztext As String = ""
	Private mBestaetigungZusatztext As String = ""
	''' <summary>
	''' Holds the Bezeichnung of the joined Hauptgruppen row, read through the HGRechtext alias.
	''' </summary>
	Private mHauptgrRechnungsTex As String = ""
	''' <summary>
	''' Stays Logis (0) until a row is loaded.
	''' </summary>
	Private mHauptgrBereich As StartModulNordanex.HauptgruppenArten = StartModulNordanex.HauptgruppenArten.Logis
	Private mMwstKey As Integer = 0
    Private mMwstKeyZusatz As Integer = 0
    ''' <summary>
    ''' mBasispreis comes from column BasisPreis. mBasispreisAB comes from column BasisPreisAb and
    ''' belongs with the date in mBasisPreisAbDatum.
    ''' </summary>
    Private mBasispreis, mBasispreisAB As Decimal
	Private mBasisPreisAbDatum As Date = StartModulNordanex.MinDatum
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
	''' Becomes True only when LoadArtikel reads at least one row. Callers check it through Geladen.
	''' </summary>
	Private mGeladen As Boolean = False
	
	''' <summary>
	''' An InternetID of 0 skips the database, so every field keeps its default and Geladen stays
	''' False. For a nonzero ID, a query with no matching row leaves Geladen False and Artikel
	''' empty.
	''' </summary>
	Friend Sub New(ByVal InternetID As Integer)
		MyBase.New()
        mInternetID = InternetID
        mGeladen = False
		If mInternetID <> 0 Then
			Call LoadArtikel()
            If mGeladen = False Then
                mArtikel = ""
            End If
		End If
		
	End Sub
	
	''' <summary>
	''' Fetches the article for the current pp.CID and mInternetID, joined to its Hauptgruppe, and
	''' copies the columns into the fields. Columns are read by position, so the order in
	''' Spaltenliste must not change: adding or moving a column shifts every index after it. If
	''' several rows match, each overwrites the last and the final row wins. The reader is closed
	''' after the loop.
	''' </summary>
	Private Sub LoadArtikel()
		
		Dim OWReader As OleDb.OleDbDataReader
		Dim ObRechnung As Boolean
		Dim ObBestaetigung As Boolean
        Dim ZusatzText As String
        Dim Spaltenliste = "Artikel.Artikel_ID, Artikel.HauptGruppen_ID, Artikel.Bezeichnung, Artikel.MwStKey, Artikel.MwStKeyZusatz, Artikel.BasisPreis, Artikel.AbDatum, Artikel.BasisPreisAb, Artikel.Rabatt, Artikel.FixPreis, Artikel.FS,  Artikel.MEan, Artikel.MEab, Artikel.AE, Artikel.SO, Artikel.ProPerson, Artikel.Zusatztext, Artikel.ztBestaetigung, Artikel.ztRechnung, Artikel.Pauschale,Artikel.InternetID, Hauptgruppen.Bereich, Hauptgruppen.Bezeichnung AS HGRechtext"
        Dim strSQL As String = "SELECT " & Spaltenliste & " FROM Hauptgruppen INNER JOIN Artikel ON Hauptgruppen.Hauptgruppen_ID = Artikel.HauptGruppen_ID WHERE Artikel.CID={$} AND Artikel.InternetID={#};"
		' ImplantSQL receives the text with the {$} and {#} placeholders together with pp.CID and
		' mInternetID.
		strSQL = StartModulNordanex.pp.ConDB.ImplantSQL(strSQL, StartModulNordanex.pp.CID, mInternetID)
		OWReader = StartModulNordanex.pp.ConDB.ReaderRead(strSQL)
		Do While OWReader.Read
            With StartModulNordanex.pp.ConDB
                ObRechnung = .GetBool(18, OWReader) ' ztRechnung
                ObBestaetigung = .GetBool(17, OWReader) ' ztBestaetigung
                ZusatzText = .GetString(16, OWReader) ' Zusatztext

                ' One Zusatztext column is routed by two flags. With only ztRechnung set, the
                ' invoice text is filled and the confirmation text cleared. With both flags set,
                ' the second If runs last, so only the confirmation text gets it. With neither
                ' flag and a non-empty text, both get it. With neither flag and an empty text,
                ' both fields keep their earlier values.
                If ObRechnung Then
                    mRechnungZusatztext = ZusatzText
                    mBestaetigungZusatztext = ""
                End If

                If ObBestaetigung Then
                    mRechnungZusatztext = ""
                    mBestaetigungZusatztext = ZusatzText
                End If

                If ZusatzText <> "" And ObRechnung = False And ObBestaetigung = False Then
                    mBestaetigungZusatztext = ZusatzText
                    mRechnungZusatztext = ZusatzText
                End If

                ' Substring(2) drops the first two characters of the stored IDs, so "XY1234"
                ' becomes "1234". An ID shorter than two characters makes Substring throw.
                mArtikel = .GetString(0, OWReader).Substring(2)
                mHauptgruppe = .GetString(1, OWReader).Substring(2)
                mBezeichnung = .GetString(2, OWReader)
                mMwstKey = .GetInt(3, OWReader)
                mMwstKeyZusatz = .GetInt(4, OWReader)
                mBasispreis = .GetDec(5, OWReader)
                ' Index 7 is BasisPreisAb and index 6 is AbDatum, so these two are read out of
                ' column order.
                mBasispreisAB = .GetDec(7, OWReader)
                mBasisPreisAbDatum = .GetDate(6, OWReader)
                mRabatt = .GetBool(8, OWReader)
                mFixpreis = .GetBool(9, OWReader)
                mProPerson = .GetBool(15, OWReader)
                mFS = .GetBool(10, OWReader)
                mMEan = .GetBool(11, OWReader)
                mMEab = .GetBool(12, OWReader)
                mSO = .GetBool(14, OWReader)
                mAE = .GetBool(13, OWReader)
                mPauschale = .GetBool(19, OWReader)
                mHauptgrRechnungsTex = .GetString(22, OWReader) ' Hauptgruppentext für Rechnung
                ' CType does not check the number, so a Bereich outside 0 to 3 becomes an enum
                ' value with no named member.
                mHauptgrBereich = CType(.GetInt(21, OWReader), StartModulNordanex.HauptgruppenArten) ' Bereichszugehörigkeit der Hauptgruppe
                ' Replaces the requested ID with the value stored in column 20.
                mInternetID = .GetInt(20, OWReader)
                mGeladen = True
            End With
		Loop 
		StartModulNordanex.pp.ConDB.ReaderClos(OWReader)
		
	End Sub
	
	Friend Property InternetID() As Integer
		Get
			InternetID = mInternetID
		End Get
		Set(ByVal Value As Integer)
			mInternetID = Value
		End Set
	End Property
	
	Friend Property BestaetigungsZusatztext() As String
		Get
			BestaetigungsZusatztext = mBestaetigungZusatztext
		End Get
		Set(ByVal Value As String)
			mBestaetigungZusatztext = Value
		End Set
	End Property
	
	Friend Property RechnungZusatztext() As String
		Get
			RechnungZusatztext = mRechnungZusatztext
		End Get
		Set(ByVal Value As String)
			mRechnungZusatztext = Value
		End Set
	End Property
	
	Friend ReadOnly Property Geladen() As Boolean
		Get
			Geladen = mGeladen
		End Get
	End Property
	
	Friend Property Artikel() As String
		Get
			Artikel = mArtikel
		End Get
		Set(ByVal Value As String)
			' The value passes through Fl.TeststringLen with limit 10 before it is stored.
			' Bezeichnung, Hauptgruppe and HauptgruppenRechnungsText do the same with 50, 20 and
			' 50. LoadArtikel writes the fields directly and skips these limits.
			mArtikel = StartModulNordanex.Fl.TeststringLen(Value, 10)
		End Set
	End Property
	
	Friend Property Bezeichnung() As String
		Get
			Bezeichnung = mBezeichnung
		End Get
		Set(ByVal Value As String)
			mBezeichnung = StartModulNordanex.Fl.TeststringLen(Value, 50)
		End Set
	End Property
	
	Friend Property Hauptgruppe() As String
		Get
			Hauptgruppe = mHauptgruppe
		End Get
		Set(ByVal Value As String)
			mHauptgruppe = StartModulNordanex.Fl.TeststringLen(Value, 20)
		End Set
	End Property
	
	Friend Property HauptgruppenRechnungsText() As String
		Get
			HauptgruppenRechnungsText = mHauptgrRechnungsTex
		End Get
		Set(ByVal Value As String)
			mHauptgrRechnungsTex = StartModulNordanex.Fl.TeststringLen(Value, 50)
		End Set
    End Property
    
	Friend Property HauptgruppenBereich() As StartModulNordanex.HauptgruppenArten
		Get
			HauptgruppenBereich = mHauptgrBereich
		End Get
		Set(ByVal Value As StartModulNordanex.HauptgruppenArten)
			mHauptgrBereich = Value
		End Set
	End Property
	

	Friend Property BasisPreis() As Decimal
		Get
			BasisPreis = mBasispreis
		End Get
		Set(ByVal Value As Decimal)
			mBasispreis = Value
		End Set
	End Property
	
	''' <summary>
	''' Returns the Decimal price mBasispreisAB. The matching date is available through
	''' NeuerPreisAbDatum.
	''' </summary>
	Friend Property BasisPreisAbDatum() As Decimal
		Get
			BasisPreisAbDatum = mBasispreisAB
		End Get
		Set(ByVal Value As Decimal)
			mBasispreisAB = Value
		End Set
	End Property
	
	Friend Property NeuerPreisAbDatum() As Date
		Get
			NeuerPreisAbDatum = mBasisPreisAbDatum
		End Get
		Set(ByVal Value As Date)
			mBasisPreisAbDatum = Value
		End Set
    End Property

    Friend Property MwStSchluessel() As Integer
        Get
            MwStSchluessel = mMwstKey
        End Get
        Set(ByVal Value As Integer)
            mMwstKey = Value
        End Set
    End Property
    
    Friend Property MwStSchluesselZusatz() As Integer
        Get
            MwStSchluesselZusatz = mMwstKeyZusatz
        End Get
        Set(ByVal Value As Integer)
            mMwstKeyZusatz = Value
        End Set
    End Property
    
	Friend Property MitSonderleistung() As Boolean
		Get
			MitSonderleistung = mSO
		End Get
		Set(ByVal Value As Boolean)
			mSO = Value
		End Set
	End Property
	
	Friend Property MittagAmAnreiseTag() As Boolean
		Get
			MittagAmAnreiseTag = mMEan
		End Get
		Set(ByVal Value As Boolean)
			mMEan = Value
		End Set
	End Property
	
	Friend Property MittagAmAbreiseTag() As Boolean
		Get
			MittagAmAbreiseTag = mMEab
		End Get
		Set(ByVal Value As Boolean)
			mMEab = Value
		End Set
	End Property
	
	Friend Property MitFruestueck() As Boolean
		Get
			MitFruestueck = mFS
		End Get
		Set(ByVal Value As Boolean)
			mFS = Value
		End Set
	End Property
	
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
			ProPerson = mProPerson
		End Get
		Set(ByVal Value As Boolean)
			mProPerson = Value
		End Set
	End Property
	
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
	
	Friend Property RabattElaubt() As Boolean
		Get
			RabattElaubt = mRabatt
		End Get
		Set(ByVal Value As Boolean)
			mRabatt = Value
		End Set
	End Property
End Class
