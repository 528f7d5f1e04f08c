''' <summary>
''' Voucher (Gutschein) line items and their list. Each item adds a receipt number and receipt date
''' to the ClsBasBillItem fields and reports the fixed booking type Gutschein. The receipt number
''' passes through Fl.TeststringLen with limit 20. ClsGutscheinItems keeps the items in insertion
''' order and totals them through GPreis.
''' </summary>
Class ClsGutscheinItem
    Inherits ClsBasBillItem
    Private mBillNr As String = ""
    Private mBelegNr As String
    Private mBelegDatum As Date
    Private mBuchart As eBuchArten = eBuchArten.Gutschein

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
    Friend Property BelegNr() As String
        Get
            Return mBelegNr
        End Get
        Set(ByVal Value As String)
            mBelegNr = Fl.TeststringLen(Value, 20)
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

End Class
Class ClsGutscheinItems
    Inherits CollectionBase
    Private CItem As ClsGutscheinItem

    Friend Sub New()
        MyBase.new()
        List.Clear()
    End Sub
    ''' <summary>
    ''' Appends the new item and returns that same reference for the caller to fill.
    ''' </summary>
    Friend Function AddNew() As ClsGutscheinItem
        CItem = New ClsGutscheinItem
        List.Add(CItem)
        AddNew = CItem
    End Function
    Friend Sub Add(ByVal cItem As ClsGutscheinItem)
        List.Add(cItem)
    End Sub

    ''' <summary>
    ''' An index outside 0 to Count-1 throws ArgumentOutOfRangeException from the underlying list.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsGutscheinItem
        Get
            Item = CType(List.Item(index), ClsGutscheinItem)
        End Get
    End Property
    ''' <summary>
    ''' Adds each item's GPreis as currently computed; an empty list yields 0.
    ''' </summary>
    Friend ReadOnly Property Summe() As Decimal
        Get
            Dim mItem As ClsGutscheinItem
            Dim mSumme As Decimal = 0
            For Each mItem In List
                mSumme += mItem.GPreis
            Next
            Summe = mSumme
        End Get
    End Property

End Class
