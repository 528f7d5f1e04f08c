' Holds one booking line as an abstract base: article, text, quantity, unit and total price,
' booking date, VAT keys, booking kind, main group, user and discount fields. Only derived classes
' can be created, and they inherit the defaults the constructor sets. EPreis and Anzahl are
' linked, because setting either one recalculates the total from both. The total therefore follows
' the last price or quantity change unless GPreis is written after it. Most string setters pass
' their value with a fixed length limit to Fl.TeststringLen before storing it.
Option Strict Off
Option Explicit On

Friend MustInherit Class ClsBuchItem

    ' Objekte dürfen nur von abgeleiteten Objekten erzeugt werden.
    ' Line Item, Zimmer oder Konsum

    Dim mGastID As Integer 'fortlaufende ID für Objekt 

    Private mArtikel As String 'Artikelnummer lt Preisliste
    Private mBezeichnung As String  'Name lt Preisliste
    Private mZusatztext As String ' interne Anmerkung zur Konsumation
    Private mAnzahl As Single       'Anzahl
    Private mEPreis As Decimal 'Einzelpreis aus Preisliste oder Manuell
    Private mGpreis As Decimal 'Gesamtpreis lt Anzahl*Epreis
    Private mBuchdatum As Date 'Konsumationsdatum
    Private mMwStKey As Integer 'MwstKey aus Preisliste für MwSt-Berechnung
    Private mMwStKeyZusatz As Integer 'MwStKey für Kurtaxe und Bettensteuer
    Private mBuchart As eBuchArten
    Private mHauptgruppe As String 'Hauptgruppe als Key lt Preisliste
    Private mHauptgruppenArt As HauptgruppenArten 'Logis oder Split
    Private mUser As String 'User der Buchung
    Private mZahlartAconto As String

    ' --- Referenzfelder für TravellinkBuchungen
    Private mBelegNr As String  'Zur eindeutigen Referenzierung einer Belastung
    ' Identisch mit mID aus tblFibuDoku
    Private mBelegDatum As Date

    '----------Rabatt------------
    Private mRabattProzent As Single
    Private mRabattBetrag As Decimal
    Private mBasisPreis As Decimal ' EPreis für mehrstufige Rabattberechnung
    Private mBettensteuer As Boolean
    Private mKurtaxe As Boolean
    ''' <summary>
    ''' A Friend constructor on a MustInherit class can run only from a derived class's constructor
    ''' inside the assembly. It gives every string field "" rather than Nothing and sets both dates
    ''' to MinDatum instead of the Date default.
    ''' </summary>
    Friend Sub New()
        MyBase.New()
        mGastID = 0

        mArtikel = ""
        mBezeichnung = ""
        mZusatztext = ""
        mAnzahl = 0
        mEPreis = 0
        mGpreis = 0
        mBuchdatum = MinDatum

        mMwStKey = 0
        mMwStKeyZusatz = 0

        mBuchart = eBuchArten.Artikel

        mHauptgruppe = ""
        mHauptgruppenArt = HauptgruppenArten.Logis
        mUser = ""
        mZahlartAconto = ""
        mBelegNr = ""
        mBelegDatum = MinDatum

        '-----------------------------
        mRabattProzent = 0.0
        mRabattBetrag = 0.0
        mBasisPreis = 0.0
        mBettensteuer = False
        mKurtaxe = False

    End Sub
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
            ' Out-of-range percentages are replaced by 0 instead of being rejected. For example,
            ' 120 and -5 are both stored as 0, while 0 and 100 are kept.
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
            mBelegNr = Fl.TeststringLen(Value, 20)
        End Set
    End Property
    Friend Property UserID() As String
        Get
            Return mUser
        End Get
        Set(ByVal Value As String)
            ' The user is upper-cased before the length limit of 20 applies, so "abc" is stored as
            ' "ABC".
            mUser = Fl.TeststringLen(Value.ToUpper, 20)
        End Set
    End Property

    Friend Property GastID() As Integer
        Get
            GastID = mGastID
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
            ' Article numbers are upper-cased and limited to 10 characters. Hauptgruppe and
            ' Bezeichnung keep their case.
            mArtikel = Fl.TeststringLen(Value.ToUpper, 10)
        End Set
    End Property
    Friend Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Friend Property Zusatztext() As String
        Get
            Return mZusatztext
        End Get
        Set(ByVal Value As String)
            mZusatztext = Fl.TeststringLen(Value, 255)
        End Set
    End Property

    Friend Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal Value As Single)

            ' Each setter recomputes the total from whatever the other field holds at that moment.
            ' If Anzahl is set while EPreis is still 0, the total stays 0 until EPreis is set.
            mAnzahl = Value
            ' GPreis is recomputed as EPreis times Anzahl rounded to 2 decimals, e.g. 2.5 × 10.00
            ' = 25.00. Anzahl is converted to Decimal first, so the product keeps Decimal
            ' precision before rounding.
            mGpreis = Fl.CommercialRound(mEPreis * CDec(mAnzahl), 2)
        End Set
    End Property
    Friend Property EPreis() As Decimal
        Get
            Return mEPreis
        End Get
        Set(ByVal Value As Decimal)
            ' This repeats the recomputation done in Anzahl. For example, Anzahl 3 followed by
            ' EPreis 12.50 gives GPreis 37.50, and a negative Anzahl gives a negative total.
            mEPreis = Value
            mGpreis = Fl.CommercialRound(mEPreis * CDec(mAnzahl), 2)
        End Set
    End Property
    Friend Property GPreis() As Decimal
        Get
            Return mGpreis
        End Get
        Set(ByVal Value As Decimal)
            ' This writes the total directly, without recomputation. A manually set total lasts
            ' only until EPreis or Anzahl is set again and overwrites it, so GPreis has to be set
            ' last.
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
            ' The main group is limited to 20 characters but, unlike Artikel, is not upper-cased.
            mHauptgruppe = Fl.TeststringLen(Value, 20)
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
            ' The payment-type code is limited to 5 characters.
            mZahlartAconto = Fl.TeststringLen(Value, 5)
        End Set
    End Property

    Friend Property Bettensteuer() As Boolean
        Get
            Return mBettensteuer
        End Get
        Set(ByVal Value As Boolean)
            mBettensteuer = Value
        End Set
    End Property
    Friend Property Kurtaxe() As Boolean
        Get
            Return mKurtaxe
        End Get
        Set(ByVal Value As Boolean)
            mKurtaxe = Value
        End Set
    End Property
End Class
