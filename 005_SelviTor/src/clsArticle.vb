' Loads one article with its main group data and its arrangement lines, and derives the price and
' VAT figures from them. The constructor that takes an ID runs LoadArtikel. LoadArtikel reads the
' joined Artikel and Hauptgruppen row, fills the fields, calls SetzZusatzPropertys and then builds
' a clsArrangements for the article. SetzZusatzPropertys depends on StartWEB.pp.Arbeitsdatum,
' StartWEB.pp.Netto and StartWEB.pp.Mwst, and the price and key setters do not call it. After
' changing those values or the working date, a caller must call it again to refresh the current
' price, VAT and net amounts.
Imports System.Data

Friend Class clsArticle
    Private mArtikel As String = ""
    Private mBezeichnung As String = ""
    Private mHauptgruppe As String = ""
    Private mRechnungZusatztext As String = ""
    Private mBestaetigungZusatztext As String = ""
    Private mHauptgrRechnungsTex As String = ""
    Private mHauptgrBereich As StartWEB.HauptgruppenArten = StartWEB.HauptgruppenArten.Logis
    Private mMwstKey As Integer = 0
    Private mMwstKeyZusatz As Integer = 0
    Private mBasispreis As Decimal = 0
    Private mBasispreisAB As Decimal = 0
    Private mBasisPreisAbDatum As Date = StartWEB.MinDatum
    Private mRabatt As Boolean = False
    Private mFixpreis As Boolean = False
    Private mProPerson As Boolean = False
    Private mFS As Boolean = False
    Private mMEan As Boolean = False
    Private mMEab As Boolean = False
    Private mSO As Boolean = False
    Private mAE As Boolean = False
    Private mPauschale As Boolean = False
    Private mBasisPreisAktuell As Decimal = 0
    Private mMwstProzent As Single = 0
    Private mMwstBetrag As Decimal = 0
    Private mNettoBetrag As Decimal = 0
    Private mMwstProzentZusatz As Single = 0
    Private mMwstBetragZusatz As Decimal = 0
    Private mNettoBetragZusatz As Decimal = 0
    ''' <summary>
    ''' Set only by LoadArtikel when a matching row is read; the ID constructor clears mArtikel when
    ''' it stays False.
    ''' </summary>
    Private mArtikelGeladen As Boolean = False
    Private mIsArrangemntsEnthalten As Boolean = False
    ''' <summary>
    ''' Stays Nothing for an instance made with the parameterless constructor.
    ''' </summary>
    Private mArrangements As clsArrangements = Nothing

    ''' <summary>
    ''' Creates an unloaded article: Arrangements returns Nothing and IsArrangemntsEnthalten is
    ''' False.
    ''' </summary>
    Friend Sub New()
        mArtikelGeladen = False
        mArrangements = Nothing
        mIsArrangemntsEnthalten = False
    End Sub

    ''' <summary>
    ''' If no row matches, Artikel is reset to an empty string, but Arrangements still holds
    ''' whatever clsArrangements found for the ID as it was passed in.
    ''' </summary>
    Friend Sub New(ByVal Artikel As String) 'mit Daten aus der Tabelle gefüllt
        mArtikel = Artikel
        mArtikelGeladen = False
        LoadArtikel()
        If mArtikelGeladen = False Then
            mArtikel = ""
        End If
    End Sub

    Private Sub LoadArtikel()
        Dim SStmt As String
        Dim Reader As OleDb.OleDbDataReader
        Dim Felder As String
        Dim RechnungZusatztext As Boolean
        Dim BestaetigungZusatztext As Boolean
        Dim Zusatztext As String

        Felder = "Artikel.Artikel_ID, Artikel.HauptGruppen_ID, Artikel.Bezeichnung, Artikel.MwStKey, Artikel.MwStKeyZusatz, Artikel.BasisPreis, Artikel.AbDatum, Artikel.BasisPreisAb, Artikel.Rabatt, Artikel.FixPreis, Artikel.FS,  Artikel.MEan, Artikel.MEab, Artikel.AE, Artikel.SO, Artikel.ProPerson, Artikel.Zusatztext, Artikel.ztBestaetigung, Artikel.ztRechnung, Artikel.Pauschale, Hauptgruppen.Bereich, Hauptgruppen.Bezeichnung AS HGRechtext"
        ' Both the CID column and the CID-prefixed Artikel_ID must match. If several rows come
        ' back, each overwrites the fields, so the last one read in this order wins.
        SStmt = "SELECT " & Felder & " FROM Hauptgruppen INNER JOIN Artikel ON Hauptgruppen.Hauptgruppen_ID = Artikel.HauptGruppen_ID WHERE Artikel.CID={$} AND Artikel.Artikel_ID={$} ORDER BY Artikel_ID;"
        SStmt = StartWEB.pp.ConDB.ImplantSQL(SStmt, StartWEB.pp.CID, StartWEB.pp.CID & mArtikel)
        Reader = StartWEB.pp.ConDB.ReaderRead(SStmt)
        While Reader.Read
            With StartWEB.pp.ConDB
                ' Column indices follow the order of Felder: 16 is Zusatztext, 17 ztBestaetigung
                ' and 18 ztRechnung, while 6 and 7 are AbDatum and BasisPreisAb.
                RechnungZusatztext = .GetBool(18, Reader)
                BestaetigungZusatztext = .GetBool(17, Reader)
                Zusatztext = .GetString(16, Reader)
                ' The text goes to the invoice, the confirmation or both. With only ztRechnung set
                ' it becomes the invoice text; with ztBestaetigung set it becomes the confirmation
                ' text, and because that check runs second it wins when both flags are set. With
                ' neither flag, a non-empty text is used for both, and an empty text leaves both
                ' fields as they were.
                If RechnungZusatztext Then
                    mRechnungZusatztext = Zusatztext
                    mBestaetigungZusatztext = ""
                End If
                If BestaetigungZusatztext Then
                    mRechnungZusatztext = ""
                    mBestaetigungZusatztext = Zusatztext
                End If
                If Zusatztext <> "" And (RechnungZusatztext = False) And (BestaetigungZusatztext = False) Then
                    mBestaetigungZusatztext = Zusatztext
                    mRechnungZusatztext = Zusatztext
                End If

                mArtikel = .GetString(0, Reader).Substring(2)
                mHauptgruppe = .GetString(1, Reader).Substring(2)
                mBezeichnung = .GetString(2, Reader)
                mMwstKey = .GetInt(3, Reader)
                mMwstKeyZusatz = .GetInt(4, Reader)
                mBasispreis = .GetDec(5, Reader)
                mBasispreisAB = .GetDec(7, Reader)
                mBasisPreisAbDatum = .GetDate(6, Reader)
                mRabatt = .GetBool(8, Reader)
                mFixpreis = .GetBool(9, Reader)
                mProPerson = .GetBool(15, Reader)
                mFS = .GetBool(10, Reader)
                mMEan = .GetBool(11, Reader)
                mMEab = .GetBool(12, Reader)
                mSO = .GetBool(14, Reader)
                mAE = .GetBool(13, Reader)
                mPauschale = .GetBool(19, Reader)
                mHauptgrRechnungsTex = .GetString(21, Reader)
                mHauptgrBereich = CType(.GetInt(20, Reader), StartWEB.HauptgruppenArten)
                mArtikelGeladen = True
            End With
            ' Runs for each row so the derived amounts match the fields just read.
            SetzZusatzPropertys()
        End While
        ' The arrangements are loaded next even when no row was read, using mArtikel as it was
        ' passed in.
        StartWEB.pp.ConDB.ReaderClos(Reader)
        'Arrangements holen
        mArrangements = New clsArrangements(mArtikel)
        If mArrangements.Count = 0 Then
            mIsArrangemntsEnthalten = False
        Else
            mIsArrangemntsEnthalten = True
        End If
    End Sub

    ''' <summary>
    ''' Chooses the current base price: BasisPreisAb when it is non-zero and
    ''' StartWEB.pp.Arbeitsdatum is on or after AbDatum, otherwise BasisPreis. Then computes the VAT
    ''' and net amounts for both VAT keys from that price.
    ''' </summary>
    Friend Sub SetzZusatzPropertys()
        'Den aktuellen Basispreis und den aktuellen Netto und MWStbetrag  setzen
        If mBasispreisAB <> 0 And StartWEB.pp.Arbeitsdatum >= mBasisPreisAbDatum Then
            mBasisPreisAktuell = mBasispreisAB
        Else
            mBasisPreisAktuell = mBasispreis
        End If

        ' Each percentage comes from the StartWEB.pp.Mwst entry for its key.
        mMwstProzent = StartWEB.pp.Mwst(mMwstKey).Prozent
        mMwstProzentZusatz = StartWEB.pp.Mwst(mMwstKeyZusatz).Prozent

        Dim MwstBetrag As Decimal = 0
        ' In Netto mode the price is net and VAT is added on top: 100 at 19 percent gives 19.
        ' Otherwise the price is gross and the VAT share is taken out of it: 119 at 19 percent
        ' gives 119 / 119 * 19 = 19.
        If StartWEB.pp.Netto Then
            MwstBetrag = mBasisPreisAktuell * mMwstProzent / 100
        Else
            MwstBetrag = mBasisPreisAktuell / (100 + mMwstProzent) * mMwstProzent
        End If
        ' Decimal.Round to two digits rounds halves to even, so 0.125 becomes 0.12.
        mMwstBetrag = Decimal.Round(MwstBetrag, 2)

        ' Same computation with the percentage of the second VAT key, applied to the same current
        ' base price.
        Dim MwstBetragZusatz As Decimal = 0
        If StartWEB.pp.Netto Then
            MwstBetragZusatz = mBasisPreisAktuell * mMwstProzentZusatz / 100
        Else
            MwstBetragZusatz = mBasisPreisAktuell / (100 + mMwstProzentZusatz) * mMwstProzentZusatz
        End If
        mMwstBetragZusatz = Decimal.Round(MwstBetragZusatz, 2)

        ' The net amount is the price itself in Netto mode, otherwise the price minus the rounded
        ' VAT, for example 119 - 19 = 100. The two net amounts can differ only in gross mode.
        If StartWEB.pp.Netto Then
            mNettoBetrag = mBasisPreisAktuell
            mNettoBetragZusatz = mBasisPreisAktuell
        Else
            mNettoBetrag = mBasisPreisAktuell - mMwstBetrag
            mNettoBetragZusatz = mBasisPreisAktuell - mMwstBetragZusatz
        End If

    End Sub

    ''' <summary>
    ''' True when LoadArtikel found at least one arrangement line; it is not updated when lines are
    ''' later added to or removed from Arrangements.
    ''' </summary>
    Friend ReadOnly Property IsArrangemntsEnthalten() As Boolean
        Get
            Return (mIsArrangemntsEnthalten)
        End Get
    End Property

    Friend Property BestaetigungsZusatztext() As String
        Get
            Return (mBestaetigungZusatztext)
        End Get
        Set(ByVal Value As String)
            mBestaetigungZusatztext = Value
        End Set
    End Property

    Friend Property RechnungZusatztext() As String
        Get
            Return (mRechnungZusatztext)
        End Get
        Set(ByVal Value As String)
            mRechnungZusatztext = Value
        End Set
    End Property

    ''' <summary>
    ''' True only after LoadArtikel read a matching row.
    ''' </summary>
    Friend ReadOnly Property ArtikelGeladen() As Boolean
        Get
            ArtikelGeladen = mArtikelGeladen
        End Get
    End Property

    ''' <summary>
    ''' Passes the value through TeststringLen with 10; the ID is held without the CID prefix.
    ''' </summary>
    Friend Property Artikel() As String
        Get
            Return (mArtikel)
        End Get
        Set(ByVal Value As String)
            mArtikel = StartWEB.Fl.TeststringLen(Value, 10)
        End Set
    End Property

    Friend Property Bezeichnung() As String
        Get
            Return (mBezeichnung)
        End Get
        Set(ByVal Value As String)
            mBezeichnung = StartWEB.Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Friend Property Hauptgruppe() As String
        Get
            Return (mHauptgruppe)
        End Get
        Set(ByVal Value As String)
            mHauptgruppe = StartWEB.Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Friend Property HauptgruppenRechnungsText() As String
        Get
            Return (mHauptgrRechnungsTex)
        End Get
        Set(ByVal Value As String)
            mHauptgrRechnungsTex = StartWEB.Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Friend Property HauptgruppenBereich() As StartWEB.HauptgruppenArten
        Get
            Return (mHauptgrBereich)
        End Get
        Set(ByVal Value As StartWEB.HauptgruppenArten)
            mHauptgrBereich = Value
        End Set
    End Property

    Friend Property BasisPreis() As Decimal
        Get
            Return (mBasispreis)
        End Get
        Set(ByVal Value As Decimal)
            mBasispreis = Value
        End Set
    End Property
    'der im SetterProperty errechnete aktuelle Basispreis
    Friend Property BasisPreisAktuell() As Decimal
        Get
            Return (mBasisPreisAktuell)
        End Get
        Set(ByVal Value As Decimal)
            ' A value set here is replaced by the next SetzZusatzPropertys call.
            mBasisPreisAktuell = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the Decimal price read from BasisPreisAb, not a date; the date it applies from is
    ''' NeuerPreisAbDatum.
    ''' </summary>
    Friend Property BasisPreisAbDatum() As Decimal
        Get
            Return (mBasispreisAB)
        End Get
        Set(ByVal Value As Decimal)
            mBasispreisAB = Value
        End Set
    End Property

    ''' <summary>
    ''' The date on or after which BasisPreisAbDatum replaces BasisPreis in SetzZusatzPropertys.
    ''' </summary>
    Friend Property NeuerPreisAbDatum() As Date
        Get
            Return (mBasisPreisAbDatum)
        End Get
        Set(ByVal Value As Date)
            mBasisPreisAbDatum = Value
        End Set
    End Property

    ''' <summary>
    ''' The net, VAT and percentage values are outputs of SetzZusatzPropertys: writing one does not
    ''' update the others, and the next recalculation replaces them.
    ''' </summary>
    Friend Property NettoBetrag() As Decimal
        Get
            Return (mNettoBetrag)
        End Get
        Set(ByVal Value As Decimal)
            mNettoBetrag = Value
        End Set
    End Property

    Friend Property MwstBetrag() As Decimal
        Get
            Return (mMwstBetrag)
        End Get
        Set(ByVal Value As Decimal)
            mMwstBetrag = Value
        End Set
    End Property

    Friend Property MwStSchluessel() As Integer
        Get
            Return (mMwstKey)
        End Get
        Set(ByVal Value As Integer)
            mMwstKey = Value
        End Set
    End Property

    Friend Property MwStProzent() As Single
        Get
            Return (mMwstProzent)
        End Get
        Set(ByVal Value As Single)
            mMwstProzent = Value
        End Set
    End Property

    Friend Property MwStSchluesselZusatz() As Integer
        Get
            Return (mMwstKeyZusatz)
        End Get
        Set(ByVal Value As Integer)
            mMwstKeyZusatz = Value
        End Set
    End Property

    Friend Property MwStProzentZusatz() As Single
        Get
            Return (mMwstProzentZusatz)
        End Get
        Set(ByVal Value As Single)
            mMwstProzentZusatz = Value
        End Set
    End Property

    Friend Property MwstBetragZusatz() As Decimal
        Get
            Return (mMwstBetragZusatz)
        End Get
        Set(ByVal Value As Decimal)
            mMwstBetragZusatz = Value
        End Set
    End Property

    Friend Property NettoBetragZusatz() As Decimal
        Get
            Return (mNettoBetragZusatz)
        End Get
        Set(ByVal Value As Decimal)
            mNettoBetragZusatz = Value
        End Set
    End Property


    ''' <summary>
    ''' Backed by the SO column, index 14.
    ''' </summary>
    Friend Property MitSonderleistung() As Boolean
        Get
            Return (mSO)
        End Get
        Set(ByVal Value As Boolean)
            mSO = Value
        End Set
    End Property


    ''' <summary>
    ''' This and MittagAmAbreiseTag are backed by the MEan and MEab columns; MitFruestueck is backed
    ''' by FS and MitAbendessen by AE.
    ''' </summary>
    Friend Property MittagAmAnreiseTag() As Boolean
        Get
            Return (mMEan)
        End Get
        Set(ByVal Value As Boolean)
            mMEan = Value
        End Set
    End Property

    Friend Property MittagAmAbreiseTag() As Boolean
        Get
            Return (mMEab)
        End Get
        Set(ByVal Value As Boolean)
            mMEab = Value
        End Set
    End Property

    Friend Property MitFruestueck() As Boolean
        Get
            Return (mFS)
        End Get
        Set(ByVal Value As Boolean)
            mFS = Value
        End Set
    End Property

    Friend Property MitAbendessen() As Boolean
        Get
            Return (mAE)
        End Get
        Set(ByVal Value As Boolean)
            mAE = Value
        End Set
    End Property

    Friend Property ProPerson() As Boolean
        Get
            Return (mProPerson)
        End Get
        Set(ByVal Value As Boolean)
            mProPerson = Value
        End Set
    End Property

    Friend Property Fixpreis() As Boolean
        Get
            Return (mFixpreis)
        End Get
        Set(ByVal Value As Boolean)
            mFixpreis = Value
        End Set
    End Property


    Friend Property Pauschale() As Boolean
        Get
            Return (mPauschale)
        End Get
        Set(ByVal Value As Boolean)
            mPauschale = Value
        End Set
    End Property


    ''' <summary>
    ''' Backed by the Rabatt column.
    ''' </summary>
    Friend Property RabattElaubt() As Boolean
        Get
            Return (mRabatt)
        End Get
        Set(ByVal Value As Boolean)
            mRabatt = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing for an instance made with the parameterless constructor. Otherwise it returns the
    ''' lines loaded for the article, which can be edited and are saved through their own SaveAll.
    ''' </summary>
    Friend ReadOnly Property Arrangements() As clsArrangements
        Get
            Return (mArrangements)
        End Get
    End Property

End Class
