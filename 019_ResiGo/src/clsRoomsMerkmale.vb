' Holds the feature assignments of rooms. A ClsRoomMerkmale pairs one room ID with its features
' and rewrites them in Rooms_Merkmale on save. clsRoomsMerkmale loads one such entry for each room
' of the current Cnf.CID that has any feature. Its features are taken from a full feature
' collection, either passed in or loaded.
Imports System.Data.OleDb

Friend Class ClsRoomMerkmale
    Private mZimmerNr As String = ""
    Private mRooms_ID As String = ""
    Private mMerkmale As clsMerkmale

    Friend Sub New(ByVal Rooms_ID As String)
        mRooms_ID = Rooms_ID
        ' Drops the first two characters: "XY12" gives room "12". An ID shorter than two
        ' characters throws ArgumentOutOfRangeException.
        mZimmerNr = Rooms_ID.Substring(2)
        mMerkmale = New clsMerkmale(False)
    End Sub
    Friend Sub save()
        ' Replaces everything: all stored rows for the room are deleted, then one row per feature
        ' is inserted. An empty collection leaves the room with no rows.
        Dim SQL As String = Fl.ImplantSQL("DELETE FROM Rooms_Merkmale WHERE Rooms_ID={$};", {mRooms_ID})
        Con.ExecuteNQ(SQL)
        If mMerkmale IsNot Nothing Then
            If mMerkmale.Count > 0 Then
                For Each merk As clsMerkmal In mMerkmale
                    SQL = Fl.ImplantSQL("INSERT INTO Rooms_Merkmale (Rooms_ID, Merkmal) VALUES({$},{$});",
                                   {mRooms_ID, merk.Merkmal})
                    Con.ExecuteNQ(SQL)
                Next
            End If
        End If
    End Sub
    Friend ReadOnly Property Rooms_ID As String
        Get
            Return mRooms_ID
        End Get
    End Property
    Friend ReadOnly Property Zimmer As String
        Get
            Return mZimmerNr
        End Get
    End Property
    Friend ReadOnly Property Merkmale As clsMerkmale
        Get
            Return mMerkmale
        End Get
    End Property

End Class

Friend Class clsRoomsMerkmale
    Inherits CollectionBase

    Private mAlleMerkmale As clsMerkmale
    Private mRoomMerkmale As ClsRoomMerkmale
    Private mFoundMerkmal As ClsRoomMerkmale
    Friend Sub New(ByVal AlleMekmale As clsMerkmale)
        mAlleMerkmale = AlleMekmale
        FuelleListe()
    End Sub
    Friend Sub New()
        mAlleMerkmale = Nothing
        FuelleListe()
    End Sub
    ''' <summary>
    ''' Linear search that stores the match in FoundItem. On a miss it returns the default False and
    ''' FoundItem keeps the earlier match. The mRoomMerkmale field is reused as the loop variable.
    ''' </summary>
    Friend Function FindItem(ByVal Room_ID As String) As Boolean
        For Each mRoomMerkmale In List
            If mRoomMerkmale.Rooms_ID = Room_ID Then
                mFoundMerkmal = mRoomMerkmale
                Return True
            End If
        Next
    End Function
    Friend ReadOnly Property FoundItem As ClsRoomMerkmale
        Get
            Return mFoundMerkmal
        End Get
    End Property
    Private Sub FuelleListe()
        Static Aktualisieren As Boolean
        If Aktualisieren Then Exit Sub
        Aktualisieren = True
        If mAlleMerkmale Is Nothing Then
            mAlleMerkmale = New clsMerkmale(True)
        End If
        ' This local List shadows CollectionBase.List, so entries are added through Me.List below.
        Dim List As New ArrayList
        Dim SQL As String = Fl.ImplantSQL("SELECT DISTINCT Rooms_Merkmale.Rooms_ID FROM Rooms INNER JOIN Rooms_Merkmale ON Rooms.Rooms_ID = Rooms_Merkmale.Rooms_ID WHERE Rooms.CID ={$};", {Cnf.CID})
        Dim Reader As OleDbDataReader = Con.ReaderRead(SQL)
        ' All room IDs are read and the reader is closed before the per-room queries open their
        ' own readers.
        Do While Reader.Read
            List.Add(Fl.GetString(0, Reader))
        Loop
        Con.ReaderClos(Reader)
        Dim RoomID As String
        For Each RoomID In List
            SQL = Fl.ImplantSQL("SELECT Merkmale.Merkmal FROM Merkmale INNER JOIN Rooms_Merkmale ON Merkmale.Merkmal = Rooms_Merkmale.Merkmal WHERE Rooms_ID ={$};", {RoomID})
            Reader = Con.ReaderRead(SQL)
            mRoomMerkmale = New ClsRoomMerkmale(RoomID)
            Do While Reader.Read
                ' Features not found in the full collection are left out of the room's list.
                If mAlleMerkmale.FindItem(Fl.GetString("Merkmal", Reader)) Then
                    Dim merk As clsMerkmal = mAlleMerkmale.FoundMerkmal
                    mRoomMerkmale.Merkmale.add(merk)
                End If
            Loop
            Me.List.Add(mRoomMerkmale)
            Con.ReaderClos(Reader)
        Next
        Aktualisieren = False
    End Sub
End Class
