''' <summary>
''' Abstract base for a booking line, holding article, group, text, quantity, prices, VAT keys,
''' dates, user and discount data. Most string setters pass the value through Fl.TeststringLen with
''' a fixed number, and some upper-case it first. Setting Anzahl or EPreis recomputes GPreis from
''' the two, while setting GPreis stores it as given, so the order of assignments decides the final
''' total.
''' </summary>
Friend MustInherit Class ClsBuchItem

#Region "Privates"
    Private mGastID As Integer = 0
    Private mArtikel As String = ""
    Private mBezeichnung As String = "", mZusatztext As String = ""
    Private mAnzahl As Single = 0
    Private mEPreis As Decimal = 0, mGpreis As Decimal = 0
    ''' <summary>
    ''' Dates start at Dris21StartModul.MinDatum rather than the Date default, so an unset booking
    ''' or receipt date carries that value into a save.
    ''' </summary>
    Private mBuchdatum As Date = Dris21StartModul.MinDatum
    Private mMwStKey As Integer = 0, mMwStKeyZusatz As Integer = 0
    Private mBuchart As eBuchArten = eBuchArten.Artikel
    Private mHauptgruppe As String = ""
    Private mHauptgruppenArt As HauptgruppenArten = HauptgruppenArten.Logis

    Private mUser As String = ""
    Private mZahlartAconto As String = ""
    Private mBelegNr As String = ""
    Private mBelegDatum As Date = Dris21StartModul.MinDatum
    Private mRabattProzent As Single = 0
    Private mRabattBetrag As Decimal = 0
    ''' <summary>
    ''' BasisPreis and the two discount fields are stored independently; nothing here derives EPreis
    ''' or GPreis from them.
    ''' </summary>
    Private mBasisPreis As Decimal = 0
#End Region

    Friend Property BasisPreis() As Decimal
        Get
            Return mBasisPreis
        End Get
        Set(ByVal Value As Decimal)
            mBasisPreis = Value
        End Set
    End Property

    Friend Property RabattBetrag() As Decimal
        Get
            Return mRabattBetrag
        End Get
        Set(ByVal Value As Decimal)
            mRabattBetrag = Value
        End Set
    End Property

    Friend Property RabattProzent() As Single
        Get
            Return mRabattProzent
        End Get
        Set(ByVal Value As Single)
            ' Values outside 0 to 100 are replaced by 0 instead of raising an error. For example,
            ' 150 or -5 store 0, while 100 is kept.
            If Value < 0 Or Value > 100 Then Value = 0
            mRabattProzent = Value
        End Set
    End Property

    Friend Property BelegDatum() As Date
        Get
            Return mBelegDatum
        End Get
        Set(ByVal Value As Date)
            mBelegDatum = Value
        End Set
    End Property

    Friend Property BelegNr() As String
        Get
            Return mBelegNr
        End Get
        Set(ByVal Value As String)
            mBelegNr = Dris21StartModul.Fl.TeststringLen(Value, 20)
        End Set
    End Property


    Friend Property UserID() As String
        Get
            Return mUser
        End Get
        Set(ByVal Value As String)
            ' Value must not be Nothing, because ToUpper is called on it before TeststringLen is
            ' applied with 20.
            mUser = Dris21StartModul.Fl.TeststringLen(Value.ToUpper, 20)
        End Set
    End Property


    Friend Property GastID() As Integer
        Get
            Return mGastID
        End Get
        Set(ByVal Value As Integer)
            mGastID = Value
        End Set
    End Property

    Friend Property Artikel() As String
        Get
            Return mArtikel
        End Get
        Set(ByVal Value As String)
            ' Article codes are upper-cased before TeststringLen with 10, so "bier" is stored as
            ' "BIER".
            mArtikel = Dris21StartModul.Fl.TeststringLen(Value.ToUpper, 10)
        End Set
    End Property

    Friend Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Dris21StartModul.Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Friend Property Zusatztext() As String
        Get
            Return mZusatztext
        End Get
        Set(ByVal Value As String)
            mZusatztext = Dris21StartModul.Fl.TeststringLen(Value, 255)
        End Set
    End Property

    Friend Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal Value As Single)
            mAnzahl = Value
            ' GPreis follows the new quantity: with EPreis 12.50 and Anzahl 3, this stores
            ' CommercialRound(37.50, 2). Because it uses the current EPreis, a later EPreis
            ' assignment recomputes it again.
            mGpreis = Dris21StartModul.Fl.CommercialRound(mEPreis * CDec(mAnzahl), 2)
        End Set
    End Property

    Friend Property EPreis() As Decimal
        Get
            Return mEPreis
        End Get
        Set(ByVal Value As Decimal)
            mEPreis = Value
            ' This is the same recomputation as in Anzahl and is based on whatever Anzahl
            ' currently holds. A loader that wants the stored total must therefore set GPreis
            ' after both.
            mGpreis = Dris21StartModul.Fl.CommercialRound(mEPreis * CDec(mAnzahl), 2)
        End Set
    End Property

    Friend Property GPreis() As Decimal
        Get
            Return mGpreis
        End Get
        Set(ByVal Value As Decimal)
            ' Stores the total unchanged, with no link to EPreis or Anzahl. A later Anzahl or
            ' EPreis assignment overwrites it.
            mGpreis = Value
        End Set
    End Property

    Friend Property Buchdatum() As Date
        Get
            Return mBuchdatum
        End Get
        Set(ByVal Value As Date)
            mBuchdatum = Value
        End Set
    End Property

    Friend Property MwStKey() As Integer
        Get
            Return mMwStKey
        End Get
        Set(ByVal Value As Integer)
            mMwStKey = Value
        End Set
    End Property

    Friend Property MwStKeyZusatz() As Integer
        Get
            Return mMwStKeyZusatz
        End Get
        Set(ByVal Value As Integer)
            mMwStKeyZusatz = Value
        End Set
    End Property

    Friend Property BuchArt() As eBuchArten
        Get
            Return mBuchart
        End Get
        Set(ByVal Value As eBuchArten)
            mBuchart = Value
        End Set
    End Property

    Friend Property Hauptgruppe() As String
        Get
            Return mHauptgruppe
        End Get
        Set(ByVal Value As String)
            mHauptgruppe = Dris21StartModul.Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Friend Property HauptgruppenArt() As HauptgruppenArten
        Get
            Return mHauptgruppenArt
        End Get
        Set(ByVal Value As HauptgruppenArten)
            mHauptgruppenArt = Value
        End Set
    End Property


    Friend Property ZahlartAconto() As String
        Get
            Return mZahlartAconto
        End Get
        Set(ByVal Value As String)
            mZahlartAconto = Dris21StartModul.Fl.TeststringLen(Value, 5)
        End Set
    End Property

End Class
