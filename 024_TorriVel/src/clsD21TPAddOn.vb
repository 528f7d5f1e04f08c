' Holds one third-party add-on of a reservation from the ThirdPartyAddOn table and inserts it as a
' new row. Callers fill the properties and call SaveTPAddOn, and the returned key is kept in
' tpAddOnID. Unlike clsD21AddOn, it carries a single Price and a Description, with no per-piece
' price or selection counts.
Imports System.Data.OleDb

Public Class clsD21TPAddOn

    ''' <summary>
    ''' Zero until the insert returns a key or clsD21TPAddOnCol.LoadAll copies one from a row.
    ''' </summary>
    Private mtpAddOnID As Integer = 0
    Private mResID As Integer = 0
    Private mCategory As Integer = 0
    Private mCategoryString As String = ""
    Private mDescription As String = ""
    Private mPrice As Decimal = 0

    Private MyCon As clsConnectionOleDB = pp.ConD21DB
    Private rdr As OleDbDataReader
    Private FeldString As String

    Public Sub New()
        FeldString = "ResID,Category,CategoryString,Description,Price"
    End Sub

    Property tpAddOnID() As Integer
        Get
            Return mtpAddOnID
        End Get
        Set(ByVal Value As Integer)
            mtpAddOnID = Value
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

    Property Description() As String
        Get
            Return mDescription
        End Get
        Set(ByVal Value As String)
            ' Description gets the largest length of any string here, 250. Like CategoryString, it
            ' is checked on loads as well as on assignments.
            mDescription = Fl.TeststringLen(Value, 250)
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

    ''' <summary>
    ''' Each call inserts a new row and replaces tpAddOnID with that row's key.
    ''' </summary>
    Public Sub SaveTPAddOn()

        Insert()

    End Sub

    Private Sub Insert()

        ' Five placeholders matched by position to the column list and the arguments: {#} for
        ' ResID and Category, {$} for the two strings, {€} for Price.
        Dim qrystr As String = "INSERT INTO ThirdPartyAddOn (ResID,Category,CategoryString,Description,Price) " & _
                    "VALUES({#},{#},{$},{$},{€});"
        qrystr = MyCon.ImplantSQL(qrystr, _
                                  mResID,
mCategory,
mCategoryString,
mDescription,
mPrice)
        mtpAddOnID = MyCon.ExecuteQKey(qrystr)

    End Sub


End Class
