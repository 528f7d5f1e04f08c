' Reads the rates of one night from the Rates table into a typed CollectionBase list.
' clsD21NightCol.LoadAll calls LoadAll here once for each night it has loaded.
Imports System.Data.OleDb

Public Class clsD21RateCol
    Inherits CollectionBase

    Private MyCon As clsConnectionOleDB = pp.ConD21DB
    Private rdr As OleDbDataReader
    Private FeldString As String
    Private cItem As clsD21Rate

    Public Sub New()
        MyBase.new()
        List.Clear()
        ' These positions are the indices LoadAll reads, RatesID at 0 through Price at 7. Keep
        ' them in step with the GetInt, GetString and GetDec calls below.
        FeldString = "RatesID,NightsID,UID,Name,Quantity,NumberOfPersons,PricePerPiece,Price"
    End Sub

    Public Sub Add(ByVal Item As clsD21Rate)
        List.Add(Item)
    End Sub

    Public Function AddNew() As clsD21Rate
        Dim itm As New clsD21Rate
        cItem = itm
        List.Add(itm)
        Return itm
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As clsD21Rate
        Get
            Return CType(List(Index), clsD21Rate)
        End Get
    End Property

    ''' <summary>
    ''' Appends without clearing, so it is meant for a fresh collection. A repeated call lists that
    ''' night's rates twice.
    ''' </summary>
    Public Sub LoadAll(MyNightsID As Integer)
        Dim qrystr As String = MyCon.ImplantSQL("SELECT " & FeldString & " FROM Rates WHERE NightsID={#};", _
                                                MyNightsID)

        rdr = MyCon.ReaderRead(qrystr)
        While rdr.Read
            cItem = New clsD21Rate
            With MyCon
                cItem.RatesID = .GetInt(0, rdr)
                cItem.NightsID = .GetInt(1, rdr)
                cItem.UID = .GetInt(2, rdr)
                cItem.Name = .GetString(3, rdr)
                cItem.Quantity = .GetInt(4, rdr)
                cItem.NumberOfPersons = .GetInt(5, rdr)
                cItem.PricePerPiece = .GetDec(6, rdr)
                cItem.Price = .GetDec(7, rdr)
            End With
            List.Add(cItem)
        End While
        MyCon.ReaderClos(rdr)
    End Sub

End Class
