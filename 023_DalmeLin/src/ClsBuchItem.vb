''' <summary>
''' Fields shared by postings. Several setters normalize text on assignment, and GPreis follows
''' EPreis and Anzahl.
''' </summary>
Friend MustInherit Class ClsBuchItem

    ''' <summary>
    ''' Separate from the mGastID declared in ClsBuchung.
    ''' </summary>
    Private mGastID As Integer = 0
    ''' <summary>
    ''' Only the Artikel and UserID setters call ToUpper, so Artikel codes and user IDs are stored
    ''' in upper case, while Bezeichnung, Zusatztext, BelegNr, Hauptgruppe and ZahlartAconto keep
    ''' the case they were given.
    ''' </summary>
    Private mArtikel As String = ""
    Private mBezeichnung As String = ""
    Private mZusatztext As String = ""
    Private mAnzahl As Single = 0.0
    Private mEPreis As Decimal = 0
    ''' <summary>
    ''' GPreis starts at 0 because EPreis and Anzahl both start at 0, and it stays 0 until one of
    ''' the three setters runs.
    ''' </summary>
    Private mGpreis As Decimal = 0
    ''' <summary>
    ''' Buchdatum and BelegDatum both start at MinDatum, and no setter here links one to the other.
    ''' </summary>
    Private mBuchdatum As Date = MinDatum
    Private mMwStKey As Integer = 0
    Private mMwStKeyZusatz As Integer = 0
    Private mBuchart As eBuchArten = eBuchArten.Artikel
    Private mHauptgruppe As String = ""
    Private mHauptgruppenArt As HauptgruppenArten = HauptgruppenArten.Logis
    Private mUser As String = ""
    Private mZahlartAconto As String = ""
    Private mBelegNr As String = ""
    Private mBelegDatum As Date = MinDatum
    ''' <summary>
    ''' The three discount and base-price fields are not involved in the GPreis calculation, and no
    ''' setter in this class recomputes one of them from another.
    ''' </summary>
    Private mRabattProzent As Single = 0.0
    Private mRabattBetrag As Decimal = 0.0
    Private mBasisPreis As Decimal = 0.0
    Private mBettensteuer As Boolean = False
    Private mKurtaxe As Boolean = False

    Friend Property BasisPreis As Decimal
        Get
            Return mBasisPreis
        End Get
        Set(value As Decimal)
            mBasisPreis = value
        End Set
    End Property

    ''' <summary>
    ''' Setting RabattBetrag leaves RabattProzent as it is, and setting RabattProzent leaves
    ''' RabattBetrag as it is, so callers must keep the two consistent themselves.
    ''' </summary>
    Friend Property RabattBetrag As Decimal
        Get
            Return mRabattBetrag
        End Get
        Set(value As Decimal)
            mRabattBetrag = value
        End Set
    End Property

    Friend Property RabattProzent As Single
        Get
            Return mRabattProzent
        End Get
        Set(value As Single)
            ' Out-of-range input becomes 0 rather than the nearest bound: 120 and -5 both give 0.
            ' NaN fails both comparisons and is kept.
            If value < 0 Or value > 100 Then value = 0
            mRabattProzent = value
        End Set
    End Property

    Friend Property BelegDatum As DateTime
        Get
            Return mBelegDatum
        End Get
        Set(value As DateTime)
            mBelegDatum = value
        End Set
    End Property

    Friend Property BelegNr As String
        Get
            Return mBelegNr
        End Get
        Set(value As String)
            ' Each text setter passes its value through Fl.TeststringLen with a limit that differs
            ' by property: 20 here and for UserID and Hauptgruppe, 10 for Artikel, 50 for
            ' Bezeichnung, 255 for Zusatztext and 5 for ZahlartAconto.
            mBelegNr = Fl.TeststringLen(value, 20)
        End Set
    End Property

    Friend Property UserID As String
        Get
            Return mUser
        End Get
        Set(ByVal value As String)
            ' Assigning Nothing throws here, since ToUpper runs before Fl.TeststringLen.
            mUser = Fl.TeststringLen(value.ToUpper(), 20)
        End Set
    End Property

    Friend Property GastID As Integer
        Get
            Return mGastID
        End Get
        Set(ByVal Value As Integer)
            mGastID = Value
        End Set
    End Property

    Friend Property Artikel As String
        Get
            Return mArtikel
        End Get
        Set(ByVal Value As String)
            ' Assigning Nothing throws here, since ToUpper runs before Fl.TeststringLen.
            mArtikel = Fl.TeststringLen(Value.ToUpper(), 10)
        End Set
    End Property

    Friend Property Bezeichnung As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Friend Property Zusatztext As String
        Get
            Return mZusatztext
        End Get
        Set(ByVal Value As String)
            mZusatztext = Fl.TeststringLen(Value, 255)
        End Set
    End Property

    Friend Property Anzahl As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal Value As Single)
            ' The field is assigned before GPreis is recomputed, so the calculation uses the new
            ' quantity rather than the previous one.
            mAnzahl = Value
            ' Anzahl is converted to Decimal before multiplying, then rounded to 2 places. For
            ' example, EPreis 12.50 and Anzahl 3 give GPreis 37.50.
            mGpreis = Fl.CommercialRound(mEPreis * CDec(mAnzahl), 2)
        End Set
    End Property

    Friend Property EPreis As Decimal
        Get
            Return mEPreis
        End Get
        Set(ByVal Value As Decimal)
            ' The final GPreis does not depend on the order in which EPreis and Anzahl are set.
            ' For example, setting EPreis 12.50 while Anzahl is still 0 gives GPreis 0, and then
            ' setting Anzahl 3 gives 37.50.
            mEPreis = Value
            ' Setting EPreis or Anzahl overwrites any GPreis assigned earlier.
            mGpreis = Fl.CommercialRound(mEPreis * CDec(mAnzahl), 2)
        End Set
    End Property

    Friend Property GPreis As Decimal
        Get
            Return mGpreis
        End Get
        Set(ByVal Value As Decimal)
            ' A value set here holds only until EPreis or Anzahl changes.
            mGpreis = Value
        End Set
    End Property

    Friend Property Buchdatum As Date
        Get
            Return mBuchdatum
        End Get
        Set(ByVal Value As Date)
            mBuchdatum = Value
        End Set
    End Property

    Friend Property MwStKey As Integer
        Get
            Return mMwStKey
        End Get
        Set(ByVal Value As Integer)
            ' The value is stored without validation, and nothing in this class reads it or
            ' MwStKeyZusatz to affect any price.
            mMwStKey = Value
        End Set
    End Property

    Friend Property MwStKeyZusatz As Integer
        Get
            Return mMwStKeyZusatz
        End Get
        Set(ByVal Value As Integer)
            mMwStKeyZusatz = Value
        End Set
    End Property

    Friend Property BuchArt As eBuchArten
        Get
            Return mBuchart
        End Get
        Set(ByVal Value As eBuchArten)
            ' BuchArt starts as eBuchArten.Artikel and HauptgruppenArt starts as
            ' HauptgruppenArten.Logis, so an item whose setters are never called reports those
            ' values.
            mBuchart = Value
        End Set
    End Property

    Friend Property Hauptgruppe As String
        Get
            Return mHauptgruppe
        End Get
        Set(ByVal Value As String)
            mHauptgruppe = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Friend Property HauptgruppenArt As HauptgruppenArten
        Get
            Return mHauptgruppenArt
        End Get
        Set(ByVal Value As HauptgruppenArten)
            mHauptgruppenArt = Value
        End Set
    End Property

    Friend Property ZahlartAconto As String
        Get
            Return mZahlartAconto
        End Get
        Set(ByVal Value As String)
            mZahlartAconto = Fl.TeststringLen(Value, 5)
        End Set
    End Property

    Friend Property Bettensteuer As Boolean
        Get
            Return mBettensteuer
        End Get
        Set(value As Boolean)
            ' Bettensteuer and Kurtaxe are plain flags that are stored as given, and neither one
            ' affects EPreis, GPreis or the discount fields in this class.
            mBettensteuer = value
        End Set
    End Property

    Friend Property Kurtaxe As Boolean
        Get
            Return mKurtaxe
        End Get
        Set(value As Boolean)
            mKurtaxe = value
        End Set
    End Property

End Class
