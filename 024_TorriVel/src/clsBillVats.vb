''' <summary>
''' VAT breakdown lines for a bill and their list. Each clsBillVat holds one rate with its VAT,
''' gross and net amounts, a description, the bill number and a Zusatz flag. All of these are plain
''' stored values with no rounding or length checks. ClsBillVats keeps the lines in the order they
''' were added and has no total, so any summing is left to the caller.
''' </summary>
Class clsBillVat
    Private mID As Integer = 0
    Private mBillNr As String
    Private mMwstProzent As Single = 0
    Private mMwstBetrag As Decimal = 0
    Private mBrtuttoBetrag As Decimal = 0
    Private mNettoBetrag As Decimal = 0
    Private mBezeichnung As String
    Private mZusatz As Boolean
    Public Sub New()

    End Sub
    Friend ReadOnly Property ID() As Integer
        Get
            Return mID
        End Get
    End Property

    ''' <summary>
    ''' Nothing ties the three amounts together, so the caller must keep net plus VAT equal to
    ''' gross: net 100.00 at 19 percent means VAT 19.00 and gross 119.00.
    ''' </summary>
    Friend Property NettoBetrag() As Decimal
        Get
            Return mNettoBetrag
        End Get
        Set(ByVal Value As Decimal)
            mNettoBetrag = Value
        End Set
    End Property

    Friend Property Zusatz() As Boolean
        Get
            Return mZusatz
        End Get
        Set(ByVal Value As Boolean)
            mZusatz = Value
        End Set
    End Property

    Friend Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Value
        End Set
    End Property

    Friend Property BillNr() As String
        Get
            Return mBillNr
        End Get
        Set(ByVal Value As String)
            mBillNr = Value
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
    Friend Property MwstBetrag() As Decimal
        Get
            Return mMwstBetrag
        End Get
        Set(ByVal Value As Decimal)
            mMwstBetrag = Value
        End Set
    End Property
    Friend Property BrtuttoBetrag() As Decimal
        Get
            Return mBrtuttoBetrag
        End Get
        Set(ByVal Value As Decimal)
            mBrtuttoBetrag = Value
        End Set
    End Property

End Class
Class ClsBillVats
    Inherits CollectionBase
    Private CItem As clsBillVat

    Friend Sub New()
        MyBase.new()
        List.Clear()
    End Sub
    ''' <summary>
    ''' Appends before returning, so values set on the returned line are already in the list.
    ''' </summary>
    Friend Function AddNew() As clsBillVat
        CItem = New clsBillVat
        List.Add(CItem)
        Return CItem
    End Function
    Friend Sub Add(ByVal Item As clsBillVat)
        List.Add(Item)
    End Sub
    ''' <summary>
    ''' An index outside 0 to Count-1 throws ArgumentOutOfRangeException from the underlying list.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal index As Integer) As clsBillVat
        Get
            Item = CType(List.Item(index), clsBillVat)
        End Get
    End Property

End Class
