''' <summary>
''' Per-guest bill data and the list of guests on a bill. ClsBillGast extends ClsGast, which is
''' constructed with the guest ID and True. Each guest owns its own item list, per-date sums and
''' total sums. All three are created empty in the constructor, so they are never Nothing until a
''' setter replaces them. Summe and Anzahl are stored values, not derived from GastBillItems, so
''' whoever fills the items must also set them.
''' </summary>
Class ClsBillGast
    Inherits ClsGast
    Private mSumme As Decimal
    Private mAnzahl As Single
    Private mGastBillItems As ClsBillItems
    Private mDatumSummen As ClsBillDatumSummen
    Private mTotalSummen As ClsBillTotalSummen

    ''' <summary>
    ''' The base constructor runs first, so whatever ClsGast does with the ID happens before the
    ''' three collections exist.
    ''' </summary>
    Friend Sub New(ByVal GastID As Integer)
        MyBase.new(GastID, True)
        mGastBillItems = New ClsBillItems
        mDatumSummen = New ClsBillDatumSummen
        mTotalSummen = New ClsBillTotalSummen
    End Sub
    Public Property TotalSummen() As ClsBillTotalSummen
        Get
            Return mTotalSummen
        End Get
        Set(ByVal Value As ClsBillTotalSummen)
            mTotalSummen = Value
        End Set
    End Property

    Friend Property DatumSummen() As ClsBillDatumSummen
        Get
            Return mDatumSummen
        End Get
        Set(ByVal Value As ClsBillDatumSummen)
            mDatumSummen = Value
        End Set
    End Property
    Friend Property GastBillItems() As ClsBillItems
        Get
            Return mGastBillItems
        End Get
        Set(ByVal Value As ClsBillItems)
            mGastBillItems = Value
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
Class ClsBillGuests
    Inherits CollectionBase
    Private CItem As ClsBillGast

    Friend Sub New()
        MyBase.new()
        List.Clear()
    End Sub
    ''' <summary>
    ''' Creates the guest from the ID, appends it and returns it; nothing prevents the same GastID
    ''' from being added twice.
    ''' </summary>
    Friend Function AddNew(ByVal GastID As Integer) As ClsBillGast
        CItem = New ClsBillGast(GastID)
        List.Add(CItem)
        Return CItem
    End Function
    ''' <summary>
    ''' An index outside 0 to Count-1 throws ArgumentOutOfRangeException from the underlying list.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal Index As Integer) As ClsBillGast
        Get
            Item = CType(List.Item(Index), ClsBillGast)
        End Get
    End Property
End Class
