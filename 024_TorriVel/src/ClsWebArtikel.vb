' Represents one article row joined with its main group and read through the shared connection
' pp.ConDB, filtered by the current pp.CID. Each constructor stores a key, and LoadArtikel then
' copies the first-to-last matching row into the private fields. The same fields are reached
' through Friend properties. After construction, Geladen tells whether a row was found. If no row
' was found, Artikel is reset to an empty string.
Imports system.Data.OleDb

Public Class ClsWebArtikel

    'hier werden die eigenschaften der Artikel definiert
    'mitkopplung zur Datenbank
    'zusätzlich werden hier auch die Berechnungen durchgeführt, 
    'die sich direkt auf den Artikel beziehen


    ' die Eigenschaften des Artikels
    Private mArtikel As String = ""
    Private mBezeichnung As String = ""
    Private mHauptgruppe As String = ""
    Private mRechnungZusatztext As String = ""
    Private mBestaetigungZusatztext As String = ""
    Private mHauptgrRechnungsTex As String = ""
    ''' <summary>
    ''' Stays Logis until LoadArtikel overwrites it from Hauptgruppen.Bereich.
    ''' </summary>
    Private mHauptgrBereich As Dris21StartModul.HauptgruppenArten = Dris21StartModul.HauptgruppenArten.Logis

    'die mwst der Artikel
    Private mMwstKey As Integer = 0
    Private mMwstKeyZusatz As Integer = 0



    'die Preise des Artikels
    Private mBasispreis As Decimal = 0
    Private mBasispreisAB As Decimal = 0
    ''' <summary>
    ''' MinDatum is kept when no row is loaded. It is replaced by Artikel.AbDatum otherwise.
    ''' </summary>
    Private mBasisPreisAbDatum As Date = MinDatum

    'einige spezielle eigenschaften der Artikel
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
    ''' Becomes True only inside the read loop of LoadArtikel, so it marks that at least one row
    ''' matched.
    ''' </summary>
    Private mGeladen As Boolean = False

    ''' <summary>
    ''' An InternetID of 0 skips the database entirely, leaving all defaults and Geladen False. A
    ''' non-zero ID that matches no row clears Artikel so callers see an empty key.
    ''' </summary>
    Friend Sub New(ByVal InternetID As Integer)

        mInternetID = InternetID
        mGeladen = False
        If mInternetID <> 0 Then
            LoadArtikel()
            If mGeladen = False Then mArtikel = ""

        End If

    End Sub


    ''' <summary>
    ''' An empty string skips loading. Otherwise the string is compared against the full stored
    ''' Artikel_ID. After a successful load, Artikel holds the shortened value from LoadArtikel
    ''' instead.
    ''' </summary>
    Friend Sub New(ByVal Artikel As String)

        mArtikel = Artikel
        mGeladen = False
        If mArtikel <> "" Then
            LoadArtikel()
            If mGeladen = False Then mArtikel = ""

        End If

    End Sub


    Private Sub LoadArtikel()

        ' The column order here defines the ordinals read in the loop below, for example 16 is
        ' Zusatztext and 21 is Bereich. Inserting or moving a column shifts every index after it.
        Dim Felder As String = "Artikel.Artikel_ID, Artikel.HauptGruppen_ID, Artikel.Bezeichnung, Artikel.MwStKey, " _
        & "Artikel.MwStKeyZusatz, Artikel.BasisPreis, Artikel.AbDatum, Artikel.BasisPreisAb, Artikel.Rabatt, Artikel.FixPreis, Artikel.FS, " _
        & " Artikel.MEan, Artikel.MEab, Artikel.AE, Artikel.SO, Artikel.ProPerson, Artikel.Zusatztext, Artikel.ztBestaetigung, Artikel.ztRechnung, Artikel.Pauschale," _
        & "Artikel.InternetID, Hauptgruppen.Bereich, Hauptgruppen.Bezeichnung AS HGRechtext"



        Dim Sql As String
        Dim sqlExt As String = ""

        ' The article key takes precedence. InternetID is used only when mArtikel is empty, which
        ' is the case for the integer constructor.
        If mArtikel <> "" Then
            sqlExt = pp.ConDB.ImplantSQL("AND Artikel.Artikel_ID={$};", mArtikel)
        Else
            sqlExt = pp.ConDB.ImplantSQL("AND Artikel.InternetID={#};", mInternetID)
        End If

        ' The inner join drops articles whose main group row is missing. The query ends in the
        ' extension already filled by ImplantSQL, so only the CID placeholder remains open.
        Sql = "SELECT " & Felder & " FROM Hauptgruppen INNER JOIN Artikel " _
        & "ON Hauptgruppen.Hauptgruppen_ID = Artikel.HauptGruppen_ID" _
        & " WHERE Artikel.CID={$} " & sqlExt


        ' Fills the single remaining {$} placeholder with the current pp.CID.
        Sql = pp.ConDB.ImplantSQL(Sql, pp.CID)

        Dim lesen As OleDbDataReader = pp.ConDB.ReaderRead(Sql)


        ' Each row overwrites every field, so with several matches the last row read wins. With
        ' none, the fields keep their previous values.
        Do While lesen.Read()

            With pp.ConDB

                ' Columns 18 and 17 decide where the text at 16 goes. With ztRechnung True and
                ' ztBestaetigung False, only the invoice text is set and the confirmation text is
                ' emptied.
                Dim rechnung As Boolean = .GetBool(18, lesen)
                Dim bestaetigung As Boolean = .GetBool(17, lesen)
                Dim text As String = .GetString(16, lesen)


                If rechnung Then
                    mRechnungZusatztext = text
                    mBestaetigungZusatztext = ""
                End If


                ' Runs after the invoice branch. If both flags are True, this branch overrides it,
                ' leaving the invoice text empty and only the confirmation text set.
                If bestaetigung Then
                    mRechnungZusatztext = ""
                    mBestaetigungZusatztext = text
                End If

                ' With neither flag set, a non-empty text goes to both targets. An empty text with
                ' no flags leaves both fields unchanged.
                If text <> "" And rechnung = False And bestaetigung = False Then
                    mBestaetigungZusatztext = text
                    mRechnungZusatztext = text
                End If

                ' The first two characters of both IDs are dropped, so stored IDs must be at least
                ' two characters long. The shortened form differs from the one used in the WHERE
                ' clause.
                mArtikel = .GetString(0, lesen).Substring(2)
                mHauptgruppe = .GetString(1, lesen).Substring(2)
                mBezeichnung = .GetString(2, lesen)
                mMwstKey = .GetInt(3, lesen)
                mMwstKeyZusatz = .GetInt(4, lesen)
                mBasispreis = .GetDec(5, lesen)
                mBasispreisAB = .GetDec(7, lesen)
                ' Ordinal 6 is AbDatum, the date, while 7 is BasisPreisAb, the price. They are
                ' read here in the reverse of their column order.
                mBasisPreisAbDatum = .GetDate(6, lesen)
                mRabatt = .GetBool(8, lesen)
                mFixpreis = .GetBool(9, lesen)
                mProPerson = .GetBool(15, lesen)
                mFS = .GetBool(10, lesen)
                mMEan = .GetBool(11, lesen)
                mMEab = .GetBool(12, lesen)
                mSO = .GetBool(14, lesen)
                mAE = .GetBool(13, lesen)
                mPauschale = .GetBool(19, lesen)
                mHauptgrRechnungsTex = .GetString(22, lesen)
                ' The integer Bereich column is cast directly to the enum. Values without a named
                ' member pass through unchanged.
                mHauptgrBereich = CType(.GetInt(21, lesen), Dris21StartModul.HauptgruppenArten)
                mInternetID = .GetInt(20, lesen)
                mGeladen = True
            End With


        Loop

        ' Called after the loop, so it runs whether or not any row was read.
        pp.ConDB.ReaderClos(lesen)

    End Sub

    ''' <summary>
    ''' Setting this does not reload the article. It only changes the stored value.
    ''' </summary>
    Friend Property InternetID() As Integer
        Get

            Return mInternetID
        End Get
        Set(ByVal Value As Integer)
            mInternetID = Value
        End Set
    End Property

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

    Friend ReadOnly Property Geladen() As Boolean
        Get

            Return mGeladen

        End Get

    End Property

    Friend Property Artikel() As String
        Get

            Return mArtikel
        End Get
        Set(ByVal Value As String)
            ' The value passes through Fl.TeststringLen with 10 before it is stored. Bezeichnung
            ' and HauptgruppenRechnungsText use 50, and Hauptgruppe uses 20.
            Dim h As String = Fl.TeststringLen(Value, 10)
            mArtikel = h
        End Set
    End Property

    Friend Property Bezeichnung() As String
        Get

            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            Dim h As String = Fl.TeststringLen(Value, 50)
            mBezeichnung = h
        End Set
    End Property


    Friend Property Hauptgruppe() As String
        Get

            Return mHauptgruppe
        End Get
        Set(ByVal Value As String)
            Dim h As String = Fl.TeststringLen(Value, 20)
            mHauptgruppe = h
        End Set
    End Property

    Friend Property HauptgruppenRechnungsText() As String
        Get

            Return mHauptgrRechnungsTex
        End Get
        Set(ByVal Value As String)
            Dim h As String = Fl.TeststringLen(Value, 50)

            mHauptgrRechnungsTex = h

        End Set
    End Property

    Friend Property HauptgruppenBereich() As Dris21StartModul.HauptgruppenArten
        Get
            Return mHauptgrBereich

        End Get
        Set(ByVal Value As Dris21StartModul.HauptgruppenArten)
            mHauptgrBereich = Value

        End Set
    End Property

    Friend Property BasisPreis() As Decimal
        Get

            Return mBasispreis
        End Get
        Set(ByVal Value As Decimal)
            mBasispreis = Value
        End Set
    End Property

    ''' <summary>
    ''' Despite its name, this exposes the Decimal price BasisPreisAb from ordinal 7. The date from
    ''' which that price applies is exposed by NeuerPreisAbDatum.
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
    ''' Holds AbDatum, the date paired with the price in BasisPreisAbDatum. It is MinDatum when
    ''' nothing was loaded.
    ''' </summary>
    Friend Property NeuerPreisAbDatum() As Date
        Get

            Return mBasisPreisAbDatum
        End Get
        Set(ByVal Value As Date)
            mBasisPreisAbDatum = Value
        End Set
    End Property

    Friend Property MwStSchluessel() As Integer
        Get

            Return mMwstKey
        End Get
        Set(ByVal Value As Integer)
            mMwstKey = Value
        End Set
    End Property

    Friend Property MwStSchluesselZusatz() As Integer
        Get

            Return mMwstKeyZusatz
        End Get
        Set(ByVal Value As Integer)
            mMwstKeyZusatz = Value
        End Set
    End Property


    ''' <summary>
    ''' Maps to the SO column at ordinal 14. MittagAmAnreiseTag, MittagAmAbreiseTag, MitFruestueck
    ''' and MitAbendessen likewise map to MEan, MEab, FS and AE.
    ''' </summary>
    Friend Property MitSonderleistung() As Boolean
        Get

            Return mSO
        End Get
        Set(ByVal Value As Boolean)
            mSO = Value
        End Set
    End Property

    Friend Property MittagAmAnreiseTag() As Boolean
        Get

            Return mMEan
        End Get
        Set(ByVal Value As Boolean)
            mMEan = Value
        End Set
    End Property

    Friend Property MittagAmAbreiseTag() As Boolean
        Get

            Return mMEab
        End Get
        Set(ByVal Value As Boolean)
            mMEab = Value
        End Set
    End Property


    Friend Property MitFruestueck() As Boolean
        Get

            Return mFS
        End Get
        Set(ByVal Value As Boolean)
            mFS = Value
        End Set
    End Property

    Friend Property MitAbendessen() As Boolean
        Get

            Return mAE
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

    Friend Property Fixpreis() As Boolean
        Get

            Return mFixpreis
        End Get
        Set(ByVal Value As Boolean)
            mFixpreis = Value
        End Set
    End Property

    Friend Property Pauschale() As Boolean
        Get

            Return mPauschale

        End Get
        Set(ByVal Value As Boolean)
            mPauschale = Value

        End Set
    End Property

    ''' <summary>
    ''' Backed by the Rabatt column at ordinal 8. It is False by default and also after a failed
    ''' load.
    ''' </summary>
    Friend Property RabattElaubt() As Boolean
        Get

            Return mRabatt
        End Get
        Set(ByVal Value As Boolean)
            mRabatt = Value
        End Set
    End Property


End Class
