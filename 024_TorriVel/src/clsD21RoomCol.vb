''' <summary>
''' A typed list of rooms that can fill itself with every room of one reservation and then, room by
''' room, load each room's nights by its key.
''' </summary>
Public Class clsD21RoomCol : Inherits CollectionBase

#Region "Instanzen"
    Private MyCon As clsConnectionOleDB = pp.ConD21DB
    Private rdr As OleDb.OleDbDataReader
    Private FeldString As String
    Private cItem As clsD21Room
#End Region

#Region "Prop New, Add, Index()"
    Public Sub New()
        List.Clear()
        FeldString = "RoomsID,ResID,UID,Name,Category,CategoryString"
    End Sub
    Public Sub Add(ByVal Item As clsD21Room)
        List.Add(Item)
    End Sub
    Public Function AddNew() As clsD21Room
        cItem = New clsD21Room
        List.Add(cItem)
        Return cItem
    End Function
    Default Public ReadOnly Property Item(ByVal Index As Integer) As clsD21Room
        Get
            Return CType(List.Item(Index), clsD21Room)
        End Get
    End Property
#End Region

#Region "Load"
    Public Sub LoadAll(ByVal myResid As Integer)

        Dim MySQL As String
        ' The column order in FeldString fixes the reader indexes below: RoomsID is 0 and
        ' CategoryString is 5.
        MySQL = MyCon.ImplantSQL("SELECT " & FeldString & " FROM Rooms WHERE ResID={#};", myResid)
        rdr = MyCon.ReaderRead(MySQL)
        Do While rdr.Read()
            cItem = New clsD21Room
            With MyCon
                cItem.RoomsID = .GetInt(0, rdr)
                cItem.ResID = .GetInt(1, rdr)
                cItem.UID = .GetInt(2, rdr)
                cItem.Name = .GetString(3, rdr)
                cItem.Category = .GetInt(4, rdr)
                cItem.CategoryString = .GetString(5, rdr)
            End With
            List.Add(cItem)
        Loop
        MyCon.ReaderClos(rdr)
        ' Nights are fetched only after the reader is closed, so each nested load opens its reader
        ' afterwards; rooms already in List before this call are appended to, not cleared, and get
        ' their nights loaded as well.
        For Each myRoom As clsD21Room In List
            myRoom.Nights.LoadAll(myRoom.RoomsID)
        Next
    End Sub
#End Region

End Class
