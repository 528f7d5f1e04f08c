' Holds one booked add-on row of the AddOns table and writes it as a new record. A caller fills
' the properties and calls SaveAddOn. SaveAddOn builds an INSERT from FeldString and the fields
' through the shared connection pp.ConD21DB, then keeps the returned key in AddOnID.
' clsD21AddOnCol.LoadAll fills the same object from stored rows, so the string setters run
' Fl.TeststringLen on loaded values as well as assigned ones.
Imports System.Data.OleDb

Public Class clsD21AddOn

    ''' <summary>
    ''' Stays 0 until Insert stores the key returned by ExecuteQKey, or until a loader copies it
    ''' from a row.
    ''' </summary>
    Private mAddOnID As Integer = 0
    Private mResID As Integer = 0
    Private mUID As Integer = 0
    Private mCategory As Integer = 0
    Private mCategoryString As String = ""
    Private mName As String = ""
    Private mPrimarySelected As Integer = 0
    Private mSecondarySelected As Integer = 0
    Private mPricePerPice As Decimal = 0
    Private mPrice As Decimal = 0

    ''' <summary>
    ''' Category (AddOnCategories) of an add-on counted per day and piece, whose pieces are shared
    ''' among the rooms of a booking.
    ''' </summary>
    Public Const cpromMixedAddOns As Integer = de.lanlavik.pmsif.AddOnCategories.PerDayAndPiece

    Private MyCon As clsConnectionOleDB = pp.ConD21DB
    Private rdr As OleDbDataReader
    Private FeldString As String

    Public Sub New()
        ' Column order here is the order Insert's placeholders and ImplantSQL arguments follow.
        ' AddOnID is left out and comes back from ExecuteQKey instead.
        FeldString = "ResID,UID,Category,CategoryString,Name,PrimarySelected,SecondarySelected," & _
                     "PricePerPice,Price"
    End Sub


    ''' <summary>
    ''' Only inserts. Saving the same object twice writes a second row and overwrites AddOnID with
    ''' the newer key.
    ''' </summary>
    Public Sub SaveAddOn()

        Insert()

    End Sub

    Property AddOnID() As Integer
        Get
            Return mAddOnID
        End Get
        Set(ByVal Value As Integer)
            mAddOnID = Value
        End Set
    End Property

    Property ResID() As Integer
        Get
            Return mResID
        End Get
        Set(ByVal Value As Integer)
            mResID = Value
        End Set
    End Property

    Property UID() As Integer
        Get
            Return mUID
        End Get
        Set(ByVal Value As Integer)
            mUID = Value
        End Set
    End Property

    Property Category() As Integer
        Get
            Return mCategory
        End Get
        Set(ByVal Value As Integer)
            mCategory = Value
        End Set
    End Property

    Property CategoryString() As String
        Get
            Return mCategoryString
        End Get
        Set(ByVal Value As String)
            mCategoryString = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Property PrimarySelected() As Integer
        Get
            Return mPrimarySelected
        End Get
        Set(ByVal Value As Integer)
            mPrimarySelected = Value
        End Set
    End Property

    Property SecondarySelected() As Integer
        Get
            Return mSecondarySelected
        End Get
        Set(ByVal Value As Integer)
            mSecondarySelected = Value
        End Set
    End Property

    Property PricePerPice() As Decimal
        Get
            Return mPricePerPice
        End Get
        Set(ByVal Value As Decimal)
            mPricePerPice = Value
        End Set
    End Property

    Property Price() As Decimal
        Get
            Return mPrice
        End Get
        Set(ByVal Value As Decimal)
            mPrice = Value
        End Set
    End Property
    
    Private Sub Insert()

        ' The nine placeholders pair by position with the nine FeldString names and the nine
        ' arguments below: {#} takes the Integer fields, {$} the two Strings and {€} the two
        ' Decimals. A new column must go into all three lists at the same position.
        Dim qrystr As String = "INSERT INTO AddOns (" & FeldString & _
                               ") VALUES({#},{#},{#},{$},{$},{#},{#},{€},{€});"
        qrystr = MyCon.ImplantSQL(qrystr, _
                                    mResID,
mUID,
mCategory,
mCategoryString,
mName,
mPrimarySelected,
mSecondarySelected,
mPricePerPice,
mPrice)
        ' The Integer from ExecuteQKey becomes AddOnID, so after SaveAddOn the object carries the
        ' key of its new row.
        mAddOnID = MyCon.ExecuteQKey(qrystr)

    End Sub

End Class
