''' <summary>
''' Carries one line of a bill total: text, unit and total price, quantity, two VAT keys, booking
''' date and discount. It only stores values. Unlike ClsBuchItem, setting Anzahl or EPreis does not
''' recompute GPreis, so the caller must set each total itself.
''' </summary>
Friend Class ClsBillSumme
    Private mBezeichnung As String = "", mZusatztext As String = ""
    Private mGpreis As Decimal = 0, mEpreis As Decimal = 0
    ''' <summary>
    ''' Anzahl is a Single while the prices are Decimal, so fractional quantities are allowed.
    ''' </summary>
    Private mAnzahl As Single = 0
    Private mMwstKey As Integer = 0
    Private mMwstKeyZusatz As Integer = 0

    ''' <summary>
    ''' The booking date is kept as text here, not as a Date as in ClsBuchItem, so its format is
    ''' left to whoever fills it.
    ''' </summary>
    Private mBuchDatum As String = ""
    ''' <summary>
    ''' Unlike ClsBuchItem.RabattProzent, the setter applies no range check, so any Single is stored
    ''' as given.
    ''' </summary>
    Private mRabattProzent As Single
    Private mRabattBetrag As Decimal

    Public Property RabattBetrag() As Decimal
        Get
            Return mRabattBetrag
        End Get
        Set(ByVal value As Decimal)
            mRabattBetrag = value
        End Set
    End Property

    Public Property RabattProzent() As Single
        Get
            Return mRabattProzent
        End Get
        Set(ByVal value As Single)
            mRabattProzent = value
        End Set
    End Property

    Public Property Buchdatum() As String
        Get
            Return mBuchDatum
        End Get
        Set(ByVal value As String)
            mBuchDatum = value
        End Set
    End Property

    Friend Property MwstKyZusatz() As Integer
        Get
            Return mMwstKeyZusatz
        End Get
        Set(ByVal Value As Integer)
            mMwstKeyZusatz = Value
        End Set
    End Property

    Friend Property MwstKy() As Integer
        Get
            Return mMwstKey
        End Get
        Set(ByVal Value As Integer)
            mMwstKey = Value
        End Set
    End Property

    Friend Property Zusatztext() As String
        Get
            Return mZusatztext
        End Get
        Set(ByVal Value As String)
            mZusatztext = Value
        End Set
    End Property

    Friend Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Value
        End Set
    End Property

    Friend Property GPreis() As Decimal
        Get
            Return mGpreis
        End Get
        Set(ByVal Value As Decimal)
            mGpreis = Value
        End Set
    End Property

    Friend Property EPreis() As Decimal
        Get
            Return mEpreis
        End Get
        Set(ByVal Value As Decimal)
            mEpreis = Value
        End Set
    End Property

    Friend Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal Value As Single)
            mAnzahl = Value
        End Set
    End Property


End Class
