''' <summary>
''' Credit-note (Gutschrift) line items and their list. Each item adds a main and an additional VAT
''' key with their percentages to the ClsBasBillItem fields. Unlike ClsBillItem, it has no VAT
''' descriptions or discount fields. It reports the fixed booking type Gutschrift. The VAT values
''' are stored as given and do not enter GPreis. ClsGutschriftItems keeps the items in insertion
''' order and totals them through GPreis.
''' </summary>
Class ClsGutschriftItem
    Inherits ClsBasBillItem
    ''' <summary>
    ''' Taken from pp.CID when the item is created; no member reads it back.
    ''' </summary>
    Private mCID As String = pp.CID
    Private mBillNr As String = ""
    Private mMwstProzent As Single = 0
    Private mMwstProzentZusatz As Single = 0
    Private mBuchart As eBuchArten = eBuchArten.Gutschrift
    Private mMwstKey As Integer = 0
    Private mMwstKeyZusatz As Integer = 0
    Friend Sub New()
        MyBase.new()
    End Sub
    ''' <summary>
    ''' Keys and percentages are separate properties, so nothing keeps a key and its percent in
    ''' step; callers must set both.
    ''' </summary>
    Public Property MwstKeyZusatz() As Integer
        Get
            Return mMwstKeyZusatz
        End Get
        Set(ByVal Value As Integer)
            mMwstKeyZusatz = Value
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

    Friend Property BillNr() As String
        Get
            Return mBillNr
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Friend Property MwStProzent() As Single
        Get
            Return mMwstProzent
        End Get
        Set(ByVal Value As Single)
            mMwstProzent = Value
        End Set
    End Property
    Friend Property MwStProzentZusatz() As Single
        Get
            Return mMwstProzentZusatz
        End Get
        Set(ByVal Value As Single)
            mMwstProzentZusatz = Value
        End Set
    End Property
    Friend ReadOnly Property Buchart() As eBuchArten
        Get
            Return mBuchart
        End Get
    End Property
End Class
Class ClsGutschriftItems
    Inherits CollectionBase
    Private CItem As ClsGutschriftItem

    Friend Sub New()
        MyBase.new()
        List.Clear()
    End Sub
    ''' <summary>
    ''' Appends before returning, so the caller edits the listed item itself.
    ''' </summary>
    Friend Function AddNew() As ClsGutschriftItem
        CItem = New ClsGutschriftItem
        List.Add(CItem)
        Return CItem
    End Function
    Friend Sub Add(ByVal cItem As ClsGutschriftItem)
        List.Add(cItem)
    End Sub
    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsGutschriftItem
        Get
            Item = CType(List.Item(index), ClsGutschriftItem)
        End Get
    End Property
    ''' <summary>
    ''' Sums each item's GPreis with its sign as stored, since nothing here negates credit amounts;
    ''' an empty list gives 0.
    ''' </summary>
    Friend ReadOnly Property Summe() As Decimal
        Get
            Dim mItem As ClsGutschriftItem
            Dim mSumme As Decimal = 0
            For Each mItem In List
                mSumme += mItem.GPreis
            Next
            Return mSumme
        End Get
    End Property
End Class
