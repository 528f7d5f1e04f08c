''' <summary>
''' One line of a package article: an extra article with quantity, unit price and line total.
''' </summary>
Friend Class clsArrangement
    Private mArtikel As String
    Private mZusatzArtikel As String
    Private mAbwBezeichnung As String
    Private mEPreis As Decimal
    Private mGPreis As Decimal
    Private mAnzahl As Single
    Private mTyp As Integer

    Friend Sub New()
        mArtikel = ""
        mZusatzArtikel = ""
        mAbwBezeichnung = ""
        mEPreis = 0
        mGPreis = 0
        mAnzahl = 0
        mTyp = 0
    End Sub

    Public Property Typ() As Integer
        Get
            Return mTyp

        End Get
        Set(ByVal value As Integer)
            mTyp = value
        End Set
    End Property

    Public Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal value As Single)
            mAnzahl = value
            ' GPreis is recalculated whenever Anzahl or EPreis is set, rounded to 2 decimals, e.g.
            ' 2.5 × 10.00 = 25.00.
            mGPreis = Fl.CommercialRound(mAnzahl * mEPreis, 2)
        End Set
    End Property

    Public Property EPreis() As Decimal
        Get
            Return mEPreis
        End Get
        Set(ByVal value As Decimal)
            mEPreis = value
            mGPreis = Fl.CommercialRound(mAnzahl * mEPreis, 2)
        End Set
    End Property

    Public Property GPreis() As Decimal
        Get
            Return mGPreis
        End Get
        Set(ByVal value As Decimal)
            ' A directly set GPreis stays only until Anzahl or EPreis is set again.
            mGPreis = value
        End Set
    End Property


    Public Property Artikel() As String
        Get
            Return mArtikel
        End Get
        Set(ByVal value As String)
            ' Article IDs are held here without the company prefix. The database key is Cnf.CID &
            ' Artikel.
            mArtikel = Fl.TeststringLen(value, 10)
        End Set
    End Property

    Public Property AbwBezeichnung() As String
        Get
            Return mAbwBezeichnung
        End Get
        Set(ByVal value As String)
            mAbwBezeichnung = Fl.TeststringLen(value, 50)
        End Set
    End Property

    Public Property ZusatzArtikel() As String
        Get
            Return mZusatzArtikel
        End Get
        Set(ByVal value As String)
            mZusatzArtikel = Fl.TeststringLen(value, 10)
        End Set
    End Property

End Class
