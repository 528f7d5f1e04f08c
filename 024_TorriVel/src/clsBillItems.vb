''' <summary>
''' Article line items and their list. ClsBillItem extends ClsBasBillItem with an article code, a
''' main group and its kind, a main and an additional VAT set (key, description and percent), a
''' discount percent and amount, and a base price. Its booking type starts as Artikel and the group
''' kind as Logis, but both can be changed. Only EPreis and Anzahl feed GPreis, so the discount and
''' base-price fields are carried as data only. ClsBillItems totals the items through GPreis.
''' </summary>
Class ClsBillItem
    Inherits ClsBasBillItem
    ''' <summary>
    ''' Taken from pp.CID when each item is created, so items created before and after a change of
    ''' pp.CID can hold different values.
    ''' </summary>
    Private mCID As String = pp.CID
    Private mBillNr As String = ""
    Private mArtikel As String = ""
    Private mBuchart As eBuchArten = eBuchArten.Artikel
    Private mHauptgruppe As String = ""
    Private mHauptgruppenArt As HauptgruppenArten = HauptgruppenArten.Logis
    Private mMwstKey As Integer = 0
    Private mMwstBezeichnung As String = ""
    Private mMwstProzent As Single = 0
    ''' <summary>
    ''' The Zusatz fields form a second VAT set kept alongside the main one; nothing here combines
    ''' or checks the two.
    ''' </summary>
    Private mMwstKeyZusatz As Integer = 0
    Private mMwstBezeichnungZusatz As String = ""
    Private mMwstProzentZusatz As Single = 0
    Private mRabattProzent As Single = 0
    Private mRabattBetrag As Decimal = 0
    Private mBasisPreis As Decimal = 0

    Friend Sub New()
        MyBase.new()
    End Sub
    ''' <summary>
    ''' Sets only the article code; price, quantity and VAT stay at their defaults until they are
    ''' assigned.
    ''' </summary>
    Friend Sub New(ByVal Artikel As String)
        MyBase.new()
        mArtikel = Artikel
    End Sub
    ''' <summary>
    ''' BasisPreis and RabattBetrag are stored as given and never touch EPreis, so changing them
    ''' leaves GPreis unchanged.
    ''' </summary>
    Public Property BasisPreis() As Decimal
        Get
            Return mBasisPreis
        End Get
        Set(ByVal Value As Decimal)
            mBasisPreis = Value
        End Set
    End Property
    Public Property RabattBetrag() As Decimal
        Get
            Return mRabattBetrag
        End Get
        Set(ByVal Value As Decimal)
            mRabattBetrag = Value
        End Set
    End Property
    Public Property RabattProzent() As Single
        Get
            Return mRabattProzent
        End Get
        Set(ByVal Value As Single)
            ' Values outside 0 to 100 are replaced by 0 rather than clamped: 120 and -5 both
            ' become 0, while 100 is kept.
            If Value < 0 Or Value > 100 Then
                Value = 0
            End If
            mRabattProzent = Value
        End Set
    End Property

    Public Property MwstKeyZusatz() As Integer
        Get
            Return mMwstKeyZusatz
        End Get
        Set(ByVal Value As Integer)
            mMwstKeyZusatz = Value
        End Set
    End Property
    Public Property MwstBezeichnungZusatz() As String
        Get
            Return mMwstBezeichnungZusatz
        End Get
        Set(ByVal Value As String)
            mMwstBezeichnungZusatz = Value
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
    Public Property MwstKey() As Integer
        Get
            Return mMwstKey
        End Get
        Set(ByVal Value As Integer)
            mMwstKey = Value
        End Set
    End Property
    Public Property MwstBezeichnung() As String
        Get
            Return mMwstBezeichnung
        End Get
        Set(ByVal Value As String)
            mMwstBezeichnung = Value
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
    ''' <summary>
    ''' Unlike the base class text fields, BillNr, Artikel and Hauptgruppe are stored without a
    ''' length check.
    ''' </summary>
    Public Property BillNr() As String
        Get
            Return mBillNr
        End Get
        Set(ByVal Value As String)
            mBillNr = Value
        End Set
    End Property
    Public Property Artikel() As String
        Get
            Return mArtikel
        End Get
        Set(ByVal Value As String)
            mArtikel = Value
        End Set
    End Property
    Public Property Buchart() As eBuchArten
        Get
            Return mBuchart
        End Get
        Set(ByVal Value As eBuchArten)
            mBuchart = Value
        End Set
    End Property
    Public Property Hauptgruppe() As String
        Get
            Return mHauptgruppe
        End Get
        Set(ByVal Value As String)
            mHauptgruppe = Value
        End Set
    End Property
    Public Property HauptgruppenArt() As HauptgruppenArten
        Get
            Return mHauptgruppenArt
        End Get
        Set(ByVal Value As HauptgruppenArten)
            mHauptgruppenArt = Value
        End Set
    End Property

End Class
Class ClsBillItems
    Inherits CollectionBase
    Private CItem As ClsBillItem

    Friend Sub New()
        MyBase.new()
        List.Clear()
    End Sub
    ''' <summary>
    ''' Both AddNew overloads append the new item before returning it; CItem holds the last one
    ''' created.
    ''' </summary>
    Friend Function AddNew() As ClsBillItem
        CItem = New ClsBillItem
        List.Add(CItem)
        Return CItem
    End Function
    Friend Function AddNew(ByVal Artikel As String) As ClsBillItem
        CItem = New ClsBillItem(Artikel)
        List.Add(CItem)
        Return CItem
    End Function
    Friend Sub Add(ByVal cItem As ClsBillItem)
        List.Add(cItem)
    End Sub
    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsBillItem
        Get
            Item = CType(List.Item(index), ClsBillItem)
        End Get
    End Property
    ''' <summary>
    ''' Adds each item's GPreis, which is EPreis times Anzahl rounded to two places; the discount
    ''' fields are not applied here. For example, items of 37.50 and 4.20 give 41.70, and an empty
    ''' list gives 0.
    ''' </summary>
    Friend ReadOnly Property Summe() As Decimal
        Get
            Dim BillItem As ClsBillItem
            Dim mSumme As Decimal = 0
            For Each BillItem In List
                mSumme += BillItem.GPreis
            Next
            Summe = mSumme
        End Get
    End Property
End Class
