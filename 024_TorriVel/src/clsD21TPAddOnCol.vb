' Loads a reservation's third-party add-ons into a typed CollectionBase list. It selects
' ThirdPartyAddOn rows with the given ResID and copies each column by position into a new
' clsD21TPAddOn.
Imports System.Data.OleDb

Public Class clsD21TPAddOnCol
    Inherits CollectionBase

    Private MyCon As clsConnectionOleDB = pp.ConD21DB
    Private rdr As OleDbDataReader
    Private FeldString As String
    Private cItem As clsD21TPAddOn

    Public Sub New()
        MyBase.new()
        List.Clear()
        ' LoadAll reads these by index: tpAddOnID at 0, ResID at 1, Category at 2, CategoryString
        ' at 3, Description at 4, Price at 5.
        FeldString = "tpAddOnID,ResID,Category,CategoryString,Description,Price"
    End Sub

    Public Sub Add(ByVal Item As clsD21TPAddOn)
        List.Add(Item)
    End Sub

    Public Function AddNew() As clsD21TPAddOn
        Dim itm As New clsD21TPAddOn
        cItem = itm
        List.Add(itm)
        Return itm
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As clsD21TPAddOn
        Get
            Return CType(List(Index), clsD21TPAddOn)
        End Get
    End Property

    ''' <summary>
    ''' Appends to the existing list, so repeating the call duplicates the items. No matching rows
    ''' leaves it unchanged.
    ''' </summary>
    Public Sub LoadAll(myResID As Integer)
        Dim qrystr As String = MyCon.ImplantSQL("SELECT " & FeldString & " FROM ThirdPartyAddOn WHERE ResID={#};", _
                                                myResID)

        rdr = MyCon.ReaderRead(qrystr)
        While rdr.Read
            cItem = New clsD21TPAddOn
            With MyCon
                cItem.tpAddOnID = .GetInt(0, rdr)
                cItem.ResID = .GetInt(1, rdr)
                cItem.Category = .GetInt(2, rdr)
                cItem.CategoryString = .GetString(3, rdr)
                cItem.Description = .GetString(4, rdr)
                cItem.Price = .GetDec(5, rdr)
            End With
            List.Add(cItem)
        End While
        MyCon.ReaderClos(rdr)
    End Sub

End Class
