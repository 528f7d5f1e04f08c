' Loads the nights of one room from the Nights table, then the rates of each night. LoadAll first
' reads every night row into clsD21Night objects and closes the reader. Only then does it walk the
' list and call LoadAll on each night's Rates collection with that night's NightsID.
Imports System.Data.OleDb

Public Class clsD21NightCol
    Inherits CollectionBase

    Private MyCon As clsConnectionOleDB = pp.ConD21DB
    Private rdr As OleDbDataReader
    Private FeldString As String
    Private cItem As clsD21Night

    Public Sub New()
        MyBase.new()
        List.Clear()
        FeldString = "NightsID,RoomsID,Datum"
    End Sub

    Public Sub Add(ByVal Item As clsD21Night)
        List.Add(Item)
    End Sub

    Public Function AddNew() As clsD21Night
        Dim itm As New clsD21Night
        cItem = itm
        List.Add(itm)
        Return itm
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As clsD21Night
        Get
            Return CType(List(Index), clsD21Night)
        End Get
    End Property

    Public Sub LoadAll(MyRoomId As Integer)
        Dim qrystr As String = MyCon.ImplantSQL("SELECT " & FeldString & " FROM Nights WHERE RoomsID={#};", _
                                                MyRoomId)

        rdr = MyCon.ReaderRead(qrystr)
        While rdr.Read
            cItem = New clsD21Night
            With MyCon
                cItem.NightsID = .GetInt(0, rdr)
                cItem.RoomsID = .GetInt(1, rdr)
                cItem.Datum = .GetDate(2, rdr)
            End With
            List.Add(cItem)
        End While
        MyCon.ReaderClos(rdr)
        ' Runs after ReaderClos, so the nights reader is closed before each rate query opens its
        ' own reader on the same shared pp.ConD21DB. A room with three nights makes one nights
        ' query plus three rates queries.
        For Each itm As clsD21Night In List
            itm.Rates.LoadAll(itm.NightsID)
        Next
    End Sub
End Class
