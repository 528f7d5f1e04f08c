' Loads the add-ons of one reservation into a typed list built on CollectionBase. LoadAll selects
' the AddOns rows whose ResID matches, copies each column by index into a new clsD21AddOn and
' appends it. Add and AddNew put items in without touching the database.
Imports System.Data.OleDb

Public Class clsD21AddOnCol
    Inherits CollectionBase

    Private MyCon As clsConnectionOleDB = pp.ConD21DB
    Private rdr As OleDbDataReader
    Private FeldString As String
    Private cItem As clsD21AddOn

    Public Sub New()
        MyBase.new()
        List.Clear()
        ' Unlike the item's list, this one starts with AddOnID. LoadAll reads by position, so
        ' index 0 is AddOnID and each other column sits one place later than in clsD21AddOn.
        FeldString = "AddOnID,ResID,UID,Category,CategoryString,Name,PrimarySelected,SecondarySelected," & _
                     "PricePerPice,Price"
    End Sub

    Public Sub Add(ByVal Item As clsD21AddOn)
        List.Add(Item)
    End Sub

    Public Function AddNew() As clsD21AddOn
        Dim itm As New clsD21AddOn
        cItem = itm
        List.Add(itm)
        Return itm
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As clsD21AddOn
        Get
            Return CType(List(Index), clsD21AddOn)
        End Get
    End Property

    ''' <summary>
    ''' Appends without clearing List, so a second call adds the same rows again. No matching rows
    ''' leaves the list as it was.
    ''' </summary>
    Public Sub LoadAll(myResID As Integer)
        Dim qrystr As String = MyCon.ImplantSQL("SELECT " & FeldString & " FROM AddOns WHERE ResID={#};", _
                                                myResID)

        rdr = MyCon.ReaderRead(qrystr)
        While rdr.Read
            cItem = New clsD21AddOn
            With MyCon
                cItem.AddOnID = .GetInt(0, rdr)
                cItem.ResID = .GetInt(1, rdr)
                cItem.UID = .GetInt(2, rdr)
                cItem.Category = .GetInt(3, rdr)
                cItem.CategoryString = .GetString(4, rdr)
                cItem.Name = .GetString(5, rdr)
                cItem.PrimarySelected = .GetInt(6, rdr)
                cItem.SecondarySelected = .GetInt(7, rdr)
                cItem.PricePerPice = .GetDec(8, rdr)
                cItem.Price = .GetDec(9, rdr)
            End With
            List.Add(cItem)
        End While
        MyCon.ReaderClos(rdr)
    End Sub

End Class
