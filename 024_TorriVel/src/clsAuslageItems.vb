''' <summary>
''' Outlay (Auslage) line items and their list. Each item adds a receipt number and receipt date to
''' the ClsBasBillItem fields, and its booking type is fixed to Auslage. The receipt number passes
''' through Fl.TeststringLen with limit 20. ClsAuslageItems keeps the items in the order they were
''' added and totals their GPreis.
''' </summary>
Class ClsAuslageItem
    Inherits ClsBasBillItem
    Private mBillNr As String = ""
    Private mBelegNr As String
    Private mBelegDatum As Date
    Private mBuchart As eBuchArten = eBuchArten.Auslage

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
    ''' <summary>
    ''' Stored as given; nothing compares the receipt date with Buchdatum.
    ''' </summary>
    Friend Property BelegDatum() As Date
        Get
            Return mBelegDatum
        End Get
        Set(ByVal Value As Date)
            mBelegDatum = Value
        End Set
    End Property

End Class
Class ClsAuslageItems
    Inherits CollectionBase
    Private CItem As ClsAuslageItem

    Friend Sub New()
        MyBase.new()
        List.Clear()
    End Sub
    ''' <summary>
    ''' Returns the item that is already in the list, so fields set on it afterwards show up there.
    ''' </summary>
    Friend Function AddNew() As ClsAuslageItem
        CItem = New ClsAuslageItem
        List.Add(CItem)
        AddNew = CItem
    End Function
    Friend Sub Add(ByVal cItem As ClsAuslageItem)
        List.Add(cItem)
    End Sub

    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsAuslageItem
        Get
            Item = CType(List.Item(index), ClsAuslageItem)
        End Get
    End Property
    ''' <summary>
    ''' Recomputes the total on each read by adding every item's GPreis; an empty list gives 0.
    ''' </summary>
    Friend ReadOnly Property Summe() As Decimal
        Get
            Dim mItem As ClsAuslageItem
            Dim mSumme As Decimal = 0
            For Each mItem In List
                mSumme += mItem.GPreis
            Next
            Summe = mSumme
        End Get
    End Property
End Class
