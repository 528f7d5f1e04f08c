''' <summary>
''' Advance-payment (a conto) line items and their list. Each item is a ClsBasBillItem whose booking
''' type is fixed to aConto and cannot be changed. It adds a payment-method code that passes through
''' Fl.TeststringLen with limit 5. ClsAKontoItems keeps the items in the CollectionBase list and
''' totals their GPreis values.
''' </summary>
Class ClsAKontoItem
    Inherits ClsBasBillItem
    Private mBillNr As String = ""
    Private mZahlartAconto As String = ""
    Private mBuchart As eBuchArten = eBuchArten.aConto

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
    Friend Property ZahlartAconto() As String
        Get
            Return mZahlartAconto
        End Get
        Set(ByVal Value As String)
            mZahlartAconto = Fl.TeststringLen(Value, 5)
        End Set
    End Property
End Class
Class ClsAKontoItems
    Inherits CollectionBase
    Private CItem As ClsAKontoItem

    Friend Sub New()
        MyBase.new()
        List.Clear()
    End Sub
    ''' <summary>
    ''' Creates the item, appends it and returns that same reference, so the caller fills it in
    ''' place; CItem keeps the last one created.
    ''' </summary>
    Friend Function AddNew() As ClsAKontoItem
        CItem = New ClsAKontoItem
        List.Add(CItem)
        AddNew = CItem
    End Function
    Friend Sub Add(ByVal cItem As ClsAKontoItem)
        List.Add(cItem)
    End Sub
    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsAKontoItem
        Get
            Item = CType(List.Item(index), ClsAKontoItem)
        End Get
    End Property
    ''' <summary>
    ''' Adds each item's current GPreis on every read; an empty list gives 0.
    ''' </summary>
    Friend ReadOnly Property Summe() As Decimal
        Get
            Dim mItem As ClsAKontoItem
            Dim mSumme As Decimal = 0
            For Each mItem In List
                mSumme += mItem.GPreis
            Next
            Summe = mSumme
        End Get
    End Property

End Class
