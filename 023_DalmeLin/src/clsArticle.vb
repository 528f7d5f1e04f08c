''' <summary>
''' Loads one article for the current client by joining it with its main group, works out the price
''' in force on the working date with VAT and net amounts for two VAT keys, and loads its
''' arrangements. The code constructor runs LoadArtikel, which reads the row through ConDB, calls
''' SetzZusatzPropertys for each row and then builds the arrangement list; if no row was read, the
''' article code is cleared. The parameterless constructor loads nothing. The properties are plain
''' field access, so setting a price or VAT key does not refresh the derived amounts until
''' SetzZusatzPropertys runs again.
''' </summary>
Public Class clsArticle

#Region "Private Deklarationen"
    Private mArtikel As String = ""
    Private mBezeichnung As String = ""
    Private mHauptgruppe As String = ""
    Private mRechnungZusatztext As String = ""
    ''' <summary>
    ''' Both texts come from the same ZusatzText column, each only when its own flag column
    ''' (ztRechnung or ztBestaetigung) is set; otherwise they are empty.
    ''' </summary>
    Private mBestaetigungZusatztext As String = ""

    Private mHauptgrRechnungsTex As String = ""
    Private mHauptgrBereich As HauptgruppenArten = HauptgruppenArten.Logis

    Private mMwstKey As Integer = 0
    Private mMwstKeyZusatz As Integer = 0

    Private mBasispreis As Decimal = 0
    ''' <summary>
    ''' Price that applies from mBasisPreisAbDatum onward; zero means no later price is set.
    ''' </summary>
    Private mBasispreisAB As Decimal = 0
    Private mBasisPreisAbDatum As Date = MinDatum
    Private mRabatt As Boolean = False
    Private mFixpreis As Boolean = False
    Private mProPerson As Boolean = False
    Private mFS As Boolean = False
    Private mMEan As Boolean = False
    Private mMEab As Boolean = False
    Private mSO As Boolean = False
    Private mPauschale As Boolean = False

    ''' <summary>
    ''' Price in force on Cnf.Arbeitsdatum, chosen in SetzZusatzPropertys between mBasispreis and
    ''' mBasispreisAB; the VAT and net amounts below derive from it.
    ''' </summary>
    Private mBasisPreisAktuell As Decimal = 0

    Private mMwstProzent As Single = 0
    Private mMwstBetrag As Decimal = 0
    Private mNettoBetrag As Decimal = 0

    ''' <summary>
    ''' Second set of VAT figures, computed from the same current price with mMwstKeyZusatz.
    ''' </summary>
    Private mMwstProzentZusatz As Single = 0
    Private mMwstBetragZusatz As Decimal = 0
    Private mNettoBetragZusatz As Decimal = 0

    ''' <summary>
    ''' Set only after a row was read; the code constructor clears mArtikel while it stays False.
    ''' </summary>
    Private mArtikelGeladen As Boolean = False

    Private mIsArrangemntsEnthalten As Boolean = False
    Private mArrangements As clsArrangements = Nothing

#End Region

    Public Sub New()
        MyBase.New()
        mArtikelGeladen = False
        mArrangements = Nothing
        mIsArrangemntsEnthalten = False
    End Sub

    ''' <summary>
    ''' On no match or a read error, ArtikelGeladen stays False and Artikel becomes empty, though
    ''' the arrangement lookup has already run with the given code.
    ''' </summary>
    Public Sub New(ByVal Artikel As String)
        MyBase.New()
        mArtikel = Artikel
        mArtikelGeladen = False
        LoadArtikel()
        If Not mArtikelGeladen Then mArtikel = ""
    End Sub

    Private Sub LoadArtikel()
        Dim SQL As String = ""
        Dim Reader As OleDb.OleDbDataReader = Nothing
        Try
            ' The key is matched as Cnf.CID directly followed by the article code, both inserted
            ' as quoted text by ImplantSQL.
            SQL = "SELECT Artikel.*, Hauptgruppen.Bereich, Hauptgruppen.Bezeichnung AS HGRechtext FROM Hauptgruppen INNER JOIN Artikel ON Hauptgruppen.Hauptgruppen_ID = Artikel.HauptGruppen_ID WHERE Artikel.CID={$} AND Artikel.Artikel_ID={$} ORDER BY Artikel_ID;"
            SQL = ConDB.ImplantSQL(SQL, Cnf.CID, Cnf.CID & mArtikel)
            Reader = ConDB.ReaderRead(SQL)
            ' Each row overwrites the fields, so with several matches the last one wins; with none
            ' every field keeps its default.
            Do While Reader.Read
                If ClsFuncLib.GetBool("ztRechnung", Reader) Then mRechnungZusatztext = ClsFuncLib.GetString("ZusatzText", Reader) Else mRechnungZusatztext = ""
                If ClsFuncLib.GetBool("ztBestaetigung", Reader) Then mBestaetigungZusatztext = ClsFuncLib.GetString("ZusatzText", Reader) Else mBestaetigungZusatztext = ""
                ' Substring(2) drops two leading characters of the stored keys before keeping
                ' them; a stored key shorter than two characters throws and lands in the Catch.
                mArtikel = ClsFuncLib.GetString("Artikel_ID", Reader).Substring(2)
                mHauptgruppe = ClsFuncLib.GetString("Hauptgruppen_ID", Reader).Substring(2)
                mBezeichnung = ClsFuncLib.GetString("Bezeichnung", Reader)
                mHauptgrRechnungsTex = ClsFuncLib.GetString("HGRechtext", Reader)
                mHauptgrBereich = ClsFuncLib.GetInt("Bereich", Reader)
                mMwstKey = ClsFuncLib.GetInt("MwstKey", Reader)
                mMwstKeyZusatz = ClsFuncLib.GetInt("MwstKeyZusatz", Reader)
                mBasispreis = ClsFuncLib.GetDec("Basispreis", Reader)
                mBasispreisAB = ClsFuncLib.GetDec("BasispreisAb", Reader)
                mBasisPreisAbDatum = ClsFuncLib.GetDate("AbDatum", Reader)
                mRabatt = ClsFuncLib.GetBool("Rabatt", Reader)
                mFixpreis = ClsFuncLib.GetBool("Fixpreis", Reader)
                mProPerson = ClsFuncLib.GetBool("ProPerson", Reader)
                mFS = ClsFuncLib.GetBool("FS", Reader)
                mMEan = ClsFuncLib.GetBool("MEan", Reader)
                mMEab = ClsFuncLib.GetBool("MEab", Reader)
                mSO = ClsFuncLib.GetBool("SO", Reader)
                mPauschale = ClsFuncLib.GetBool("Pauschale", Reader)
                ' Derived amounts are computed per row, right after the prices and VAT keys they
                ' use are set.
                SetzZusatzPropertys()
                mArtikelGeladen = True
            Loop
            ConDB.ReaderClos(Reader)
        Catch
            ' The reader is closed here only if the error left it open; the failure goes to
            ' gbl_ErrorBehandelt and SchreibProblemLog with the SQL text, and the method still
            ' goes on to the arrangements.
            If Reader IsNot Nothing AndAlso Not Reader.IsClosed Then ConDB.ReaderClos(Reader)
            gbl_ErrorBehandelt = True
            SchreibProblemLog("Problem LoadArtikel beim DB auslesen" & vbCrLf & SQL)
        End Try

        ' Runs even when the article read failed; an exception here leaves IsArrangemntsEnthalten
        ' False.
        Try
            mArrangements = New clsArrangements(mArtikel)
            If mArrangements.Count = 0 Then
                mIsArrangemntsEnthalten = False
            Else
                mIsArrangemntsEnthalten = True
            End If

        Catch
            gbl_ErrorBehandelt = True
            SchreibProblemLog("Problem LoadArtikel mArrangements" & vbCrLf & mArtikel)
        End Try

    End Sub

    ''' <summary>
    ''' Cnf.Netto means prices are net, so VAT = price × rate / 100; 100 at rate 19 gives 19.00 and
    ''' net 100. Otherwise prices are gross, so VAT = price / (100 + rate) × rate; 119 at rate 19
    ''' gives 19.00 and net 100.00. Decimal.Round rounds half to even at two places, so 0.125
    ''' becomes 0.12.
    ''' </summary>
    Friend Sub SetzZusatzPropertys()
        ' The later price applies only when it is non-zero and the working date has reached its
        ' start date; otherwise the base price is used.
        If mBasispreisAB <> 0 And Cnf.Arbeitsdatum >= mBasisPreisAbDatum Then mBasisPreisAktuell = mBasispreisAB Else mBasisPreisAktuell = mBasispreis

        mMwstProzent = Cnf.Mwst(mMwstKey).Prozent
        mMwstProzentZusatz = Cnf.Mwst(mMwstKeyZusatz).Prozent
        Dim d As Decimal = 0

        If Cnf.Netto Then
            d = mBasisPreisAktuell * CDec(mMwstProzent) / 100
        Else
            d = mBasisPreisAktuell / (100 + CDec(mMwstProzent)) * CDec(mMwstProzent)
        End If
        mMwstBetrag = Decimal.Round(d, 2)

        d = 0
        If Cnf.Netto Then
            d = mBasisPreisAktuell * CDec(mMwstProzentZusatz) / 100
        Else
            d = mBasisPreisAktuell / (100 + CDec(mMwstProzentZusatz)) * CDec(mMwstProzentZusatz)
        End If

        mMwstBetragZusatz = Decimal.Round(d, 2)

        ' In net mode both net amounts equal the current price; in gross mode each subtracts its
        ' own rounded VAT, so net plus VAT equals the price exactly.
        If Cnf.Netto Then
            mNettoBetrag = mBasisPreisAktuell
            mNettoBetragZusatz = mBasisPreisAktuell
        Else
            mNettoBetrag = mBasisPreisAktuell - mMwstBetrag
            mNettoBetragZusatz = mBasisPreisAktuell - mMwstBetragZusatz
        End If

    End Sub

#Region "Properties"

    ''' <summary>
    ''' True only when the arrangement list loaded and held at least one entry.
    ''' </summary>
    Public ReadOnly Property IsArrangemntsEnthalten() As Boolean
        Get
            Return mIsArrangemntsEnthalten
        End Get
    End Property

    Public Property BestaetigungsZusatztext() As String
        Get
            Return mBestaetigungZusatztext
        End Get
        Set(ByVal Value As String)
            mBestaetigungZusatztext = Value
        End Set
    End Property

    Public Property RechnungZusatztext() As String
        Get
            Return mRechnungZusatztext
        End Get
        Set(ByVal Value As String)
            mRechnungZusatztext = Value
        End Set
    End Property

    Public ReadOnly Property ArtikelGeladen() As Boolean
        Get
            Return mArtikelGeladen
        End Get
    End Property

    Public Property Artikel() As String
        Get
            Return mArtikel
        End Get
        Set(ByVal Value As String)
            mArtikel = Fl.TeststringLen(Value, 10)
        End Set
    End Property

    Public Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property Hauptgruppe() As String
        Get
            Return mHauptgruppe
        End Get
        Set(ByVal Value As String)
            mHauptgruppe = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Public Property HauptgruppenRechnungsText() As String
        Get
            Return mHauptgrRechnungsTex
        End Get
        Set(ByVal Value As String)
            mHauptgrRechnungsTex = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property HauptgruppenBereich() As HauptgruppenArten
        Get
            Return mHauptgrBereich
        End Get
        Set(ByVal Value As HauptgruppenArten)
            mHauptgrBereich = Value
        End Set
    End Property

    Public Property BasisPreis() As Decimal
        Get
            Return mBasispreis
        End Get
        Set(ByVal Value As Decimal)
            mBasispreis = Value
        End Set
    End Property

    ''' <summary>
    ''' Writing this does not recompute the VAT or net amounts.
    ''' </summary>
    Public Property BasisPreisAktuell() As Decimal
        Get
            Return mBasisPreisAktuell
        End Get
        Set(ByVal Value As Decimal)
            mBasisPreisAktuell = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the later price mBasispreisAB, not a date; its start date is
    ''' NeuerPreisAbDatum.
    ''' </summary>
    Public Property BasisPreisAbDatum() As Decimal
        Get
            Return mBasispreisAB
        End Get
        Set(ByVal Value As Decimal)
            mBasispreisAB = Value
        End Set
    End Property

    Public Property NeuerPreisAbDatum() As Date
        Get
            Return mBasisPreisAbDatum
        End Get
        Set(ByVal Value As Date)
            mBasisPreisAbDatum = Value
        End Set
    End Property

    ''' <summary>
    ''' This and the other amount setters store values that the next SetzZusatzPropertys call
    ''' replaces.
    ''' </summary>
    Public Property NettoBetrag() As Decimal
        Get
            Return mNettoBetrag
        End Get
        Set(ByVal Value As Decimal)
            mNettoBetrag = Value
        End Set
    End Property

    Public Property MwstBetrag() As Decimal
        Get
            Return mMwstBetrag
        End Get
        Set(ByVal Value As Decimal)
            mMwstBetrag = Value
        End Set
    End Property

    Public Property MwStSchluessel() As Integer
        Get
            Return mMwstKey
        End Get
        Set(ByVal Value As Integer)
            mMwstKey = Value
        End Set
    End Property

    Public Property MwStProzent() As Single
        Get
            Return mMwstProzent
        End Get
        Set(ByVal Value As Single)
            mMwstProzent = Value
        End Set
    End Property

    Public Property MwStSchluesselZusatz() As Integer
        Get
            Return mMwstKeyZusatz
        End Get
        Set(ByVal Value As Integer)
            mMwstKeyZusatz = Value
        End Set
    End Property

    Public Property MwStProzentZusatz() As Single
        Get
            Return mMwstProzentZusatz
        End Get
        Set(ByVal Value As Single)
            mMwstProzentZusatz = Value
        End Set
    End Property

    Public Property MwstBetragZusatz() As Decimal
        Get
            Return mMwstBetragZusatz
        End Get
        Set(ByVal Value As Decimal)
            mMwstBetragZusatz = Value
        End Set
    End Property

    Public Property NettoBetragZusatz() As Decimal
        Get
            Return mNettoBetragZusatz
        End Get
        Set(ByVal Value As Decimal)
            mNettoBetragZusatz = Value
        End Set
    End Property

    Public Property MitSonderleistung() As Boolean
        Get
            Return mSO
        End Get
        Set(ByVal Value As Boolean)
            mSO = Value
        End Set
    End Property

    Public Property MittagAmAnreiseTag() As Boolean
        Get
            Return mMEan
        End Get
        Set(ByVal Value As Boolean)
            mMEan = Value
        End Set
    End Property

    Public Property MittagAmAbreiseTag() As Boolean
        Get
            Return mMEab
        End Get
        Set(ByVal Value As Boolean)
            mMEab = Value
        End Set
    End Property

    Public Property MitFruestueck() As Boolean
        Get
            Return mFS
        End Get
        Set(ByVal Value As Boolean)
            mFS = Value
        End Set
    End Property

    Public Property ProPerson() As Boolean
        Get
            Return mProPerson
        End Get
        Set(ByVal Value As Boolean)
            mProPerson = Value
        End Set
    End Property

    Public Property Fixpreis() As Boolean
        Get
            Return mFixpreis
        End Get
        Set(ByVal Value As Boolean)
            mFixpreis = Value
        End Set
    End Property

    Public Property Pauschale() As Boolean
        Get
            Return mPauschale
        End Get
        Set(ByVal Value As Boolean)
            mPauschale = Value
        End Set
    End Property

    Public Property RabattElaubt() As Boolean
        Get
            Return mRabatt
        End Get
        Set(ByVal Value As Boolean)
            mRabatt = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing after the parameterless constructor, or when building the arrangement list threw.
    ''' </summary>
    Public ReadOnly Property Arrangements() As clsArrangements
        Get
            Return mArrangements
        End Get
    End Property

#End Region

End Class
