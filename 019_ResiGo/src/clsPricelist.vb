''' <summary>
''' Holds a price list as a tree of plain data objects. A clsPricelistCountrys collection holds
''' countries, each country holds a clsPricelistVersionen collection of versions, and each version
''' holds a clsPricelistStaffeln collection of tiers giving room count, rent price and purchase
''' price. Each collection grows only through its AddNew method, which creates an empty item,
''' appends it and returns that same instance so the caller fills its properties afterwards. Parents
''' create their child collection when constructed, so a new country or version can take children at
''' once. No member computes or validates anything: prices and discounts are stored exactly as set.
''' </summary>
Public Class clsPricelistStaffel
    Private mRooms As Integer
    Private mRentPrice As Decimal
    Private mPurchase As Decimal
    Private mVersionID As Integer
    ''' <summary>
    ''' Rooms and both prices start at zero; VersionID is not set here and so keeps the Integer
    ''' default of zero.
    ''' </summary>
    Public Sub New()
        Me.mRooms = 0
        Me.mRentPrice = 0
        Me.mPurchase = 0
    End Sub
    Friend Property VersionID() As Integer
        Get
            Return mVersionID
        End Get
        Set(ByVal value As Integer)
            mVersionID = value
        End Set
    End Property
    Friend Property Rooms() As Integer
        Get
            Return mRooms
        End Get
        Set(ByVal Value As Integer)
            Me.mRooms = Value
        End Set
    End Property
    Friend Property RentPrice() As Decimal
        Get
            Return mRentPrice
        End Get
        Set(ByVal Value As Decimal)
            Me.mRentPrice = Value
        End Set
    End Property
    Friend Property Purchase() As Decimal
        Get
            Return mPurchase
        End Get
        Set(ByVal Value As Decimal)
            Me.mPurchase = Value
        End Set
    End Property
End Class
''' <summary>
''' An untyped CollectionBase list of clsPricelistStaffel items: the only typed way in is AddNew,
''' and items read back through List come out as Object.
''' </summary>
Public Class clsPricelistStaffeln
    Inherits CollectionBase
    Private Psr As clsPricelistStaffel
    Public Sub New()
        List.Clear()
    End Sub
    ''' <summary>
    ''' Because the item is a reference type, values the caller sets on the returned object show up
    ''' in the stored list entry; two calls give two separate entries even if their values end up
    ''' equal.
    ''' </summary>
    Public Function AddNew() As clsPricelistStaffel
        Me.Psr = New clsPricelistStaffel()
        List.Add(Psr)
        Return Me.Psr
    End Function
End Class
''' <summary>
''' One version of a country's price list: LeastPricePurchase and LeastPriceMonth start at zero,
''' ActionDate at the Date default and Name at Nothing until set.
''' </summary>
Public Class clsPricelistVersion
    Private mNummer As Integer
    Private mName As String
    Private mActionDiscount As Single
    Private mActionDate As Date
    Private mRent As Boolean
    Private mVersionID As Integer
    Private mCountryID As Integer
    Private mLeastPricePurchase As Decimal = 0
    Private mLeastPriceMonth As Decimal = 0

    ''' <summary>
    ''' Created together with the version, so Staffeln is usable at once; assigning Staffeln
    ''' replaces this reference, and the previous collection is then no longer reachable through
    ''' this version.
    ''' </summary>
    Private Psst As New clsPricelistStaffeln
    Friend Property LeastPriceMonth() As Decimal
        Get
            Return mLeastPriceMonth
        End Get
        Set(ByVal Value As Decimal)
            mLeastPriceMonth = Value
        End Set
    End Property
    Friend Property LeastPricePurchase() As Decimal
        Get
            Return mLeastPricePurchase
        End Get
        Set(ByVal Value As Decimal)
            mLeastPricePurchase = Value
        End Set
    End Property
    Friend Property CountryID() As Integer
        Get
            Return mCountryID
        End Get
        Set(ByVal value As Integer)
            mCountryID = value
        End Set
    End Property
    Friend Property VersionID() As Integer
        Get
            Return mVersionID
        End Get
        Set(ByVal value As Integer)
            mVersionID = value
        End Set
    End Property
    Friend Property Staffeln() As clsPricelistStaffeln
        Get
            Return Psst
        End Get
        Set(ByVal Value As clsPricelistStaffeln)
            Psst = Value
        End Set
    End Property
    Friend Property ActionDate() As Date
        Get
            Return mActionDate
        End Get
        Set(ByVal Value As Date)
            mActionDate = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored as Single while the prices are Decimal; no range is checked, so any value given is
    ''' kept.
    ''' </summary>
    Friend Property ActionDiscount() As Single
        Get
            Return mActionDiscount
        End Get
        Set(ByVal Value As Single)
            mActionDiscount = Value
        End Set
    End Property
    Friend Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property
    Friend Property Nummer() As Integer
        Get
            Return mNummer
        End Get
        Set(ByVal Value As Integer)
            mNummer = Value
        End Set
    End Property
End Class
Public Class clsPricelistVersionen
    Inherits CollectionBase
    Private Psv As clsPricelistVersion
    Public Sub New()
        List.Clear()
    End Sub
    Public Function AddNew() As clsPricelistVersion
        Me.Psv = New clsPricelistVersion()
        List.Add(Psv)
        Return Me.Psv
    End Function
End Class
''' <summary>
''' Name starts as an empty string rather than Nothing and GeneralDiscount at zero, so reading them
''' before assignment yields those values.
''' </summary>
Public Class clsPricelistCountry
    Private mPricelistVersionen As clsPricelistVersionen
    Private mplsID As Integer
    Private mCountryID As Integer
    Private mName As String = ""
    Private mGeneralDiscount As Single = 0.0
    ''' <summary>
    ''' Creates the version collection up front; assigning PricelistVersionen swaps the whole list
    ''' object, not its contents.
    ''' </summary>
    Public Sub New()
        mPricelistVersionen = New clsPricelistVersionen
    End Sub
    Friend Property CountryID() As Integer
        Get
            Return mCountryID
        End Get
        Set(ByVal Value As Integer)
            mCountryID = Value
        End Set
    End Property
    Friend Property plsID() As Integer
        Get
            Return mplsID
        End Get
        Set(ByVal Value As Integer)
            mplsID = Value
        End Set
    End Property
    Friend Property PricelistVersionen() As clsPricelistVersionen
        Get
            Return mPricelistVersionen
        End Get
        Set(ByVal Value As clsPricelistVersionen)
            mPricelistVersionen = Value
        End Set
    End Property
    Friend Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property
    Friend Property GeneralDiscount() As Single
        Get
            Return mGeneralDiscount
        End Get
        Set(ByVal Value As Single)
            mGeneralDiscount = Value
        End Set
    End Property
End Class
Public Class clsPricelistCountrys
    Inherits CollectionBase
    Private Psc As clsPricelistCountry
    Public Sub New()
        List.Clear()
    End Sub
    ''' <summary>
    ''' The new country already carries its own empty version collection from its constructor, so
    ''' versions can be added to the returned object straight away.
    ''' </summary>
    Public Function AddNew() As clsPricelistCountry
        Me.Psc = New clsPricelistCountry()
        List.Add(Psc)
        Return Me.Psc
    End Function
End Class
