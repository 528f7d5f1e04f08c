''' <summary>
''' Tip line items and their list. Each item is a ClsBasBillItem with the fixed booking type Tip and
''' a CID taken from pp.CID when it is created. ClsTipItems keeps the items in insertion order and
''' totals their GPreis values.
''' </summary>
Class ClsTipItem
    Inherits ClsBasBillItem
    Private mCID As String = pp.CID
    Private mBillNr As String = ""
    Private mBuchart As eBuchArten = eBuchArten.Tip

    Friend Sub New()
        MyBase.new()
    End Sub
    Friend Property BillNr() As String
        Get
            Return mBillNr
        End Get
        Set(ByVal Value As String)
        End Set
    End Property
    Friend ReadOnly Property Buchart() As eBuchArten
        Get
            Return mBuchart
        End Get
    End Property

End Class
Class ClsTipItems
    Inherits CollectionBase
    Private CItem As ClsTipItem

    Friend Sub New()
        MyBase.new()
        List.Clear()
    End Sub
    ''' <summary>
    ''' Returns the item already added to the list, so later changes to it count in Summe.
    ''' </summary>
    Friend Function AddNew() As ClsTipItem
        CItem = New ClsTipItem
        List.Add(CItem)
        AddNew = CItem
    End Function
    Friend Sub Add(ByVal cItem As ClsTipItem)
        List.Add(cItem)
    End Sub
    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsTipItem
        Get
            Item = CType(List.Item(index), ClsTipItem)
        End Get
    End Property
    ''' <summary>
    ''' Recomputed on every read: an empty list gives 0, and tips of 5.00 and 2.50 give 7.50.
    ''' </summary>
    Friend ReadOnly Property Summe() As Decimal
        Get
            Dim mItem As ClsTipItem
            Dim mSumme As Decimal = 0
            For Each mItem In List
                mSumme += mItem.GPreis
            Next
            Summe = mSumme
        End Get
    End Property

End Class
