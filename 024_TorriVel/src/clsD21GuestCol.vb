' Reads all guests of one reservation from the Guests table into a typed CollectionBase list.
' LoadAll selects by ResID and copies the 24 columns by position into new clsD21Guest objects
' through their property setters. Add and AddNew add items without touching the database.
Imports System.Data.OleDb

Public Class clsD21GuestCol
    Inherits CollectionBase

    Private MyCon As clsConnectionOleDB = pp.ConD21DB
    Private rdr As OleDbDataReader
    Private FeldString As String
    Private cItem As clsD21Guest

    Public Sub New()
        MyBase.new()
        List.Clear()
        ' These positions are the indices LoadAll reads: GuestID at 0, ResID at 1, then the string
        ' columns from 2 to 23 in the same order as clsD21Guest's insert list. A change to either
        ' order must be mirrored in the other and in the GetString indices below.
        FeldString = "GuestID,ResID,Salutation,Title,ForeName,MiddleName,FamilyName," & _
                     "Company,Street,ZipCode,City,State,Country,CountryAsIso6392," & _
                     "Phone,Phone2,Mobile,Mobile2,Fax,Fax2,Email,Email2,Url,Url2"
    End Sub

    Public Sub Add(ByVal Item As clsD21Guest)
        List.Add(Item)
    End Sub

    Public Function AddNew() As clsD21Guest
        Dim itm As New clsD21Guest
        cItem = itm
        List.Add(itm)
        Return itm
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As clsD21Guest
        Get
            Return CType(List(Index), clsD21Guest)
        End Get
    End Property

    ''' <summary>
    ''' Rows are appended to what List already holds, so a second call adds the same guests again.
    ''' With no matching rows the list is left as it was.
    ''' </summary>
    Public Sub LoadAll(myResID As Integer)
        Dim qrystr As String = MyCon.ImplantSQL("SELECT " & FeldString & " FROM Guests WHERE ResID={#};", _
                                                myResID)

        rdr = MyCon.ReaderRead(qrystr)
        While rdr.Read
            cItem = New clsD21Guest
            With MyCon
                cItem.GuestID = .GetInt(0, rdr)
                cItem.ResID = .GetInt(1, rdr)
                ' Each GetString result goes through that setter's Fl.TeststringLen call, so
                ' loaded text gets the same length handling as text set by callers.
                cItem.Salutation = .GetString(2, rdr)
                cItem.Title = .GetString(3, rdr)
                cItem.ForeName = .GetString(4, rdr)
                cItem.MiddleName = .GetString(5, rdr)
                cItem.FamilyName = .GetString(6, rdr)
                cItem.Company = .GetString(7, rdr)
                cItem.Street = .GetString(8, rdr)
                cItem.ZipCode = .GetString(9, rdr)
                cItem.City = .GetString(10, rdr)
                cItem.State = .GetString(11, rdr)
                cItem.Country = .GetString(12, rdr)
                cItem.CountryAsIso6392 = .GetString(13, rdr)
                cItem.Phone = .GetString(14, rdr)
                cItem.Phone2 = .GetString(15, rdr)
                cItem.Mobile = .GetString(16, rdr)
                cItem.Mobile2 = .GetString(17, rdr)
                cItem.Fax = .GetString(18, rdr)
                cItem.Fax2 = .GetString(19, rdr)
                cItem.Email = .GetString(20, rdr)
                cItem.Email2 = .GetString(21, rdr)
                cItem.Url = .GetString(22, rdr)
                cItem.Url2 = .GetString(23, rdr)
            End With
            List.Add(cItem)
        End While
        MyCon.ReaderClos(rdr)
    End Sub

End Class
