''' <summary>
''' Holds one row of the Base table, linking a guest and a date to a room, check-in and check-out
''' flags, a person count, a CID and a waiting-room flag. Callers fill the properties and then call
''' SaveBasis, which builds an INSERT through MyCon.ImplantSQL and keeps the value returned by
''' ExecuteQKey in BaseID.
''' </summary>
Public Class clsBase
#Region "Felder"
    Private mBaseID As Integer = 0
    Private mGastID As Integer = 0
    Private mDatum As Date
    Private mRooms_ID As String = ""
    Private mCheckINStatus As Boolean = False
    Private mCheckOutStatus As Boolean = False
    Private mAnzPers As Integer = 0
    Private mCID As String = ""
    Private mWarteZimmer As Boolean = False
#End Region

#Region "Verbindungsdefinitionen"
    ''' <summary>
    ''' The connection helper is read from pp.ConDB once, when the instance is created, and
    ''' SaveBasis uses it.
    ''' </summary>
    Private MyCon As clsConnectionOleDB = pp.ConDB
    Private rdr As OleDb.OleDbDataReader
    Private FeldString As String
#End Region

#Region "Ausfüllen"
    Public Property BaseID() As Integer
        Get
            Return mBaseID
        End Get
        Set(ByVal Value As Integer)
            mBaseID = Value
        End Set
    End Property

    Public Property GastID() As Integer
        Get
            Return mGastID
        End Get
        Set(ByVal Value As Integer)
            mGastID = Value
        End Set
    End Property

    Public Property Datum() As Date
        Get
            Return mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
    End Property

    Public Property Rooms_ID() As String
        Get
            Return mRooms_ID
        End Get
        Set(ByVal Value As String)
            ' The value passes through Fl.TeststringLen with 7, the same number clsGuest uses for
            ' Rooms_ID, so the stored value is the helper's result and not necessarily the raw
            ' input.
            mRooms_ID = Fl.TeststringLen(Value, 7)
        End Set
    End Property

    Public Property CheckINStatus() As Boolean
        Get
            Return mCheckINStatus
        End Get
        Set(ByVal Value As Boolean)
            mCheckINStatus = Value
        End Set
    End Property

    Public Property CheckOutStatus() As Boolean
        Get
            Return mCheckOutStatus
        End Get
        Set(ByVal Value As Boolean)
            mCheckOutStatus = Value
        End Set
    End Property

    Public Property AnzPers() As Integer
        Get
            Return mAnzPers
        End Get
        Set(ByVal Value As Integer)
            mAnzPers = Value
        End Set
    End Property

    Public Property CID() As String
        Get
            Return mCID
        End Get
        Set(ByVal Value As String)
            mCID = Fl.TeststringLen(Value, 2)
        End Set
    End Property

    Public Property WarteZimmer() As Boolean
        Get
            Return mWarteZimmer
        End Get
        Set(ByVal Value As Boolean)
            mWarteZimmer = Value
        End Set
    End Property
#End Region

#Region "Aktualisierungen in der Datenbank"
    Public Sub SaveBasis()
        ' BaseID is not in the column list. Each placeholder pairs with the argument in the same
        ' position of the next call, and its marker matches that argument's type: # Integer, @
        ' Date, $ String, ! Boolean.
        Dim SQL As String = "INSERT INTO Base (GastID,Datum,Rooms_ID,CheckINStatus,CheckOutStatus,AnzPers,CID,WarteZimmer) VALUES({#},{@},{$},{!},{!},{#},{$},{!});"
        SQL = MyCon.ImplantSQL(SQL, mGastID, mDatum, mRooms_ID, mCheckINStatus, mCheckOutStatus, mAnzPers, mCID, mWarteZimmer)
        ' Each call inserts a new row and overwrites BaseID with the newest return value.
        mBaseID = MyCon.ExecuteQKey(SQL)
    End Sub
#End Region
End Class
