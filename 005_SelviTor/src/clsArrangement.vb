''' <summary>
''' Holds one line of an article arrangement: a main and an extra article ID, an alternate
''' description, a quantity, a unit price, a type and a total price. Setting Anzahl or EPreis
''' recomputes GPreis as StartWEB.Fl.CommercialRound(Anzahl * EPreis, 2), so with Anzahl 3 and
''' EPreis 2.50 GPreis becomes 7.50. A GPreis set directly is kept only until Anzahl or EPreis is
''' set again. The string setters pass their values through StartWEB.Fl.TeststringLen, with 10 for
''' both IDs and 50 for the description.
''' </summary>
Friend Class clsArrangement
    Private mArtikel As String = ""
    Private mZusatzArtikel As String = ""
    Private mAbwBezeichnung As String = ""
    Private mEPreis As Decimal = 0
    Private mGPreis As Decimal = 0
    Private mAnzahl As Single = 0
    Private mTyp As Integer = 0

    Public Property Typ() As Integer
        Get
            Return (mTyp)
        End Get
        Set(ByVal Value As Integer)
            mTyp = Value
        End Set
    End Property

    Public Property Anzahl() As Single
        Get
            Return (mAnzahl)
        End Get
        Set(ByVal Value As Single)
            mAnzahl = Value
            mGPreis = StartWEB.Fl.CommercialRound(mAnzahl * mEPreis, 2)
        End Set
    End Property

    Public Property EPreis() As Decimal
        Get
            Return (mEPreis)
        End Get
        Set(ByVal Value As Decimal)
            mEPreis = Value
            mGPreis = StartWEB.Fl.CommercialRound(mAnzahl * mEPreis, 2)
        End Set
    End Property

    Public Property GPreis() As Decimal
        Get
            Return (mGPreis)
        End Get
        Set(ByVal Value As Decimal)
            mGPreis = Value
        End Set
    End Property

    Public Property Artikel() As String
        Get
            Return (mArtikel)
        End Get
        Set(ByVal Value As String)
            mArtikel = StartWEB.Fl.TeststringLen(Value, 10)
        End Set
    End Property

    Public Property AbwBezeichnung() As String
        Get
            Return (mAbwBezeichnung)
        End Get
        Set(ByVal Value As String)
            mAbwBezeichnung = StartWEB.Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property ZusatzArtikel() As String
        Get
            Return (mZusatzArtikel)
        End Get
        Set(ByVal Value As String)
            mZusatzArtikel = StartWEB.Fl.TeststringLen(Value, 10)
        End Set
    End Property
End Class
