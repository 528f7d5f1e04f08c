' Holds one row for the Base table and inserts it. Callers set the properties, with the two text
' setters passing their value through Fl.TeststringLen, and then call SaveBasis. SaveBasis builds
' an INSERT with typed placeholders, has the connection taken from pp.ConDB fill them through
' ImplantSQL, and runs it with ExecuteQKey, whose result replaces BaseID. Nothing is read back, so
' the object reflects only what was set plus that returned value.
Imports System.Data.OleDb

Public Class clsBase

    Private mBaseID As Integer = 0
    Private mGastID As Integer = 0
    Private mDatum As Date
    Private mRooms_ID As String = ""
    Private mCheckINStatus As Boolean = False
    Private mCheckOutStatus As Boolean = False
    Private mAnzPers As Integer = 0
    Private mCID As String = ""
    Private mWarteZimmer As Boolean = False

    ''' <summary>
    ''' Taken once when the object is created, so every later call of SaveBasis goes through
    ''' whatever pp.ConDB held at that moment.
    ''' </summary>
    Private MyCon As clsConnectionOleDB = pp.ConDB
    Private rdr As OleDbDataReader
    Private FeldString As String

    ''' <summary>
    ''' Not among the INSERT columns; SaveBasis overwrites it, so a value set before saving is lost.
    ''' </summary>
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


    ''' <summary>
    ''' The placeholders follow ImplantSQL's argument order one for one, and each symbol lines up
    ''' with a field type: # Integer, @ Date, $ String, ! Boolean. BInaktiv gets the literal False,
    ''' so every inserted row starts with it cleared. Adding a column means adding its name, a
    ''' placeholder and an argument at the same position.
    ''' </summary>
    Public Sub SaveBasis()
        Dim sql As String
        sql = "INSERT INTO Base (" & _
            "GastID,Datum,Rooms_ID,CheckINStatus,CheckOutStatus,AnzPers,CID,WarteZimmer,BInaktiv" & _
            ") VALUES({#},{@},{$},{!},{!},{#},{$},{!},{!});"
        sql = MyCon.ImplantSQL(sql, mGastID, mDatum, mRooms_ID, mCheckINStatus, mCheckOutStatus, mAnzPers, mCID, mWarteZimmer, False)

        mBaseID = MyCon.ExecuteQKey(sql)

    End Sub

End Class
