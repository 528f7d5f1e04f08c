''' <summary>
''' Represents one booked room of a reservation that owns its nights, and writes itself plus that
''' subtree to the database. SaveD21Room inserts the Rooms row and takes the returned key into
''' mRoomsID. It then passes that key to every night, whose own save repeats the pattern for its
''' rates, so a single call stores room, nights and rates from the top down.
''' </summary>
Public Class clsD21Room

#Region "Properties"
    Private mRoomsID As Integer = 0
    Private mResID As Integer = 0
    Private mUID As Integer = 0
    Private mName As String = ""
    Private mCategory As Integer = 0
    Private mCategoryString As String = ""

#End Region

#Region "Instanzen"
    Private MyCon As clsConnectionOleDB = pp.ConD21DB
    Private rdr As OleDb.OleDbDataReader
    Private FeldString As String
#End Region

#Region "Kollektionen"
    Private mcNights As New clsD21NightCol
#End Region

#Region "Rückgabe Props"
    Function Nights() As clsD21NightCol
        Return mcNights
    End Function
#End Region

    Sub New()
        FeldString = "ResID,UID,Name,Category,CategoryString"
    End Sub

#Region "Props"
    Public Property RoomsID() As Integer
        Get
            Return mRoomsID
        End Get
        Set(ByVal value As Integer)
            mRoomsID = value
        End Set
    End Property

    Public Property ResID() As Integer
        Get
            Return mResID
        End Get
        Set(ByVal value As Integer)
            mResID = value
        End Set
    End Property

    Public Property UID() As Integer
        Get
            Return mUID
        End Get
        Set(ByVal value As Integer)
            mUID = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            ' What is stored is TeststringLen's result for the limit 50, not the raw value, so the
            ' getter returns that result; CategoryString does the same with 100.
            mName = Fl.TeststringLen(value, 50)
        End Set
    End Property

    Public Property Category() As Integer
        Get
            Return mCategory
        End Get
        Set(ByVal value As Integer)
            mCategory = value
        End Set
    End Property

    Public Property CategoryString() As String
        Get
            Return mCategoryString
        End Get
        Set(ByVal value As String)
            mCategoryString = Fl.TeststringLen(value, 100)
        End Set
    End Property
#End Region

#Region "Save"
    'Save
    Public Sub SaveD21Room()
        ' Runs before the loop so that mRoomsID holds the new key; each night then takes it as its
        ' RoomsID, overwriting whatever the night held.
        Insert()
        For Each Night As clsD21Night In mcNights
            Night.RoomsID = mRoomsID
            Night.SaveD21Night()
        Next
    End Sub
#End Region

#Region "Insert"

    'Insert
    Private Sub Insert()
        Dim MySQL As String
        MySQL = "INSERT INTO Rooms (ResID,UID,Name,Category,CategoryString) VALUES({#},{#},{$},{#},{$});"
        MySQL = MyCon.ImplantSQL(MySQL, mResID, mUID, mName, mCategory, mCategoryString)
        ' The key returned here replaces any RoomsID assigned beforehand, for example one copied
        ' in by a load.
        mRoomsID = MyCon.ExecuteQKey(MySQL)
    End Sub
#End Region


End Class
