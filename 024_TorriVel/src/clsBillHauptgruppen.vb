''' <summary>
''' A main group on a bill together with the items booked to it. ClsBillHauptgruppe loads the group
''' through the ClsHauptgruppe database constructor, then starts an empty item list. Summe and
''' Anzahl are stored values that callers set; they are not totals computed from that list.
''' </summary>
Class ClsBillHauptgruppe
    Inherits ClsHauptgruppe
    Private mSumme As Decimal
    Private mAnzahl As Single
    Private mHauptgruppenBillItems As ClsBillItems
    Friend Sub New(ByVal Hauptgruppe As String)
        MyBase.new(Hauptgruppe)
        mHauptgruppenBillItems = New ClsBillItems
    End Sub
    Friend Property HauptgruppenBillItems() As ClsBillItems
        Get
            Return mHauptgruppenBillItems
        End Get
        Set(ByVal Value As ClsBillItems)
            mHauptgruppenBillItems = Value
        End Set
    End Property
    Friend Property Summe() As Decimal
        Get
            Return mSumme
        End Get
        Set(ByVal Value As Decimal)
            mSumme = Value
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
Class ClsBillHauptgruppen
    Inherits CollectionBase
    Private CItem As ClsBillHauptgruppe

    Friend Sub New()
        MyBase.new()
        List.Clear()
    End Sub
    ''' <summary>
    ''' Each call runs the base class's database lookup. The collection has no indexer, so items are
    ''' reached by enumeration or through the returned reference.
    ''' </summary>
    Friend Function AddNew(ByVal Hauptgruppe As String) As ClsBillHauptgruppe
        CItem = New ClsBillHauptgruppe(Hauptgruppe)
        List.Add(CItem)
        Return CItem
    End Function
End Class
