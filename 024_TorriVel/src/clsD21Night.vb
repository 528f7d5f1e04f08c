''' <summary>
''' Represents one dated night of a room together with its rates, and persists both: the night row
''' is inserted first, and the key that insert yields is then handed to each rate before that rate
''' saves itself.
''' </summary>
Public Class clsD21Night

#Region "Properties"
    Private mNightsID As Integer = 0
    Private mRoomsID As Integer = 0
    Private mDatum As DateTime
#End Region

#Region "Instanzen"
    Private MyCon As clsConnectionOleDB = pp.ConD21DB
    Private rdr As OleDb.OleDbDataReader
    Private FeldString As String
#End Region

#Region "Kollektionen"
    Private mcRate As New clsD21RateCol
#End Region

    Sub New()
        FeldString = "RoomsID,Datum"
    End Sub

#Region "Save"
    'Save
    Public Sub SaveD21Night()
        ' Insert has to come first; until it runs, mNightsID is still 0, so rates saved earlier
        ' would carry 0 instead of the new night's key.
        Insert()
        For Each Rate As clsD21Rate In mcRate
            Rate.NightsID = mNightsID
            Rate.SaveD21Rate()
        Next
    End Sub
#Region "Rückgabe Props"
    Function Rates() As clsD21RateCol
        Return mcRate
    End Function
#End Region


#End Region

#Region "Props"
    Public Property NightsID() As Integer
        Get
            Return mNightsID
        End Get
        Set(ByVal value As Integer)
            mNightsID = value
        End Set
    End Property

    Public Property RoomsID() As Integer
        Get
            Return mRoomsID
        End Get
        Set(ByVal value As Integer)
            mRoomsID = value
        End Set
    End Property

    Public Property Datum() As DateTime
        Get
            Return mDatum
        End Get
        Set(ByVal value As DateTime)
            mDatum = value
        End Set
    End Property
#End Region

#Region "Insert"

    'Insert
    Private Sub Insert()
        Dim MySQL As String
        MySQL = "INSERT INTO Nights (RoomsID,Datum) VALUES({#},{@});"
        ' The {#} and {@} markers take mRoomsID and mDatum in argument order; a caller that never
        ' sets RoomsID inserts the default 0.
        MySQL = MyCon.ImplantSQL(MySQL, mRoomsID, mDatum)
        mNightsID = MyCon.ExecuteQKey(MySQL)
    End Sub
#End Region

End Class
