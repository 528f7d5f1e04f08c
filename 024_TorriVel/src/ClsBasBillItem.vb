''' <summary>
''' Abstract base shared by the A-Konto, Auslage, Bill, Gutschein, Gutschrift and Tip item classes.
''' It holds the booking date, description, extra text, quantity, unit price and the booking guest's
''' ID. Its constructor is protected, so only those subclasses create instances; each subclass adds
''' a fixed or default booking type and its own fields, and each item list totals its items through
''' GPreis. Bezeichnung goes through Fl.TeststringLen with limit 50 and Zusatztext with limit 255.
''' GPreis is recomputed on each read from the current EPreis and Anzahl, so the order in which they
''' are set does not matter: EPreis 12.50 with Anzahl 3 reads as 37.50.
''' </summary>
MustInherit Class ClsBasBillItem
    Private mItemID As Integer = 0
    Private mBuchdatum As Date
    Private mBezeichnung As String = ""
    Private mZusatztext As String = ""
    Private mAnzahl As Single = 0
    Private mEpreis As Decimal = 0
    Private mGpreis As Decimal = 0
    Private mBuchGastID As Integer

    Protected Sub New()
        MyBase.new()
    End Sub

    Friend ReadOnly Property ItemID() As Integer
        Get
            Return mItemID
        End Get
    End Property
    Friend Property Buchdatum() As Date
        Get
            Return mBuchdatum
        End Get
        Set(ByVal Value As Date)
            mBuchdatum = Value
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
            mAnzahl = Value
        End Set
    End Property
    Friend Property EPreis() As Decimal
        Get
            Return mEpreis
        End Get
        Set(ByVal Value As Decimal)
            mEpreis = Value
            mGpreis = Fl.CommercialRound(mEpreis * CDec(mAnzahl), 2)
        End Set
    End Property

    Friend ReadOnly Property GPreis() As Decimal
        Get
            ' Anzahl is converted to Decimal first, so the product keeps Decimal precision before it
            ' is rounded to 2 places.
            Return Fl.CommercialRound(mEpreis * CDec(mAnzahl), 2)
        End Get
    End Property

    Friend Property BuchGastID() As Integer
        Get
            Return mBuchGastID
        End Get
        Set(ByVal Value As Integer)
            mBuchGastID = Value
        End Set
    End Property

End Class
