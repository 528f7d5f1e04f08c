' Loads, on construction, every work log entry whose Datum lies between the two given bounds,
' ordered by Datum, into a typed CollectionBase list of cProtokoll. The bounds are kept in fields
' and used by LoadAll, which maps each column in FeldString order onto a cProtokoll through its
' setters. Add and AddNew only change the list in memory.
Imports System.Data.OleDb

Public Class clsProtokollExport
    Inherits CollectionBase

    Private rdr As OleDbDataReader
    Private FeldString As String

    Private cItem As cProtokoll
    Private mVon As DateTime
    Private mBis As DateTime

    ''' <summary>
    ''' FeldString has to be set before LoadAll runs, since the query is built from it.
    ''' </summary>
    Public Sub New(Von As DateTime, Bis As DateTime)
        List.Clear()
        FeldString = "ID,Datum,User_ID,ReservNr,GastID,WorkText,Konto"
        mVon = Von
        mBis = Bis
        List.Clear()

        ' Laden aller relevanten Sätze
        LoadAll()
    End Sub

    Public Sub Add(Item As cProtokoll)
        List.Add(Item)
    End Sub
    Public Function AddNew() As cProtokoll
        cItem = New cProtokoll
        List.Add(cItem)
        Return cItem
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As cProtokoll
        Get
            Return CType(List.Item(Index), cProtokoll)
        End Get
    End Property

    Private Sub LoadAll()
        Dim strSelect As String

        ' Between includes both ends, so entries stamped exactly at Von or Bis are part of the
        ' result; if Bis holds midnight, later entries of that day fall outside. The bounds use
        ' the {@} placeholder.
        strSelect = "SELECT " & FeldString & " FROM ArbeitsProtokoll WHERE Datum Between {@} And {@} ORDER BY Datum;"
        strSelect = Fl.ImplantSQL(strSelect, mVon, mBis)
        rdr = Con.ReaderRead(strSelect)
        While rdr.Read
            cItem = New cProtokoll
            With Fl
                cItem.ID = .GetInt(0, rdr)
                cItem.Datum = .GetDate(1, rdr)
                cItem.User_ID = .GetString(2, rdr)
                cItem.ReservNr = .GetString(3, rdr)
                cItem.GastID = .GetInt(4, rdr)
                cItem.WorkText = .GetString(5, rdr)
                cItem.Konto = .GetInt(6, rdr)
            End With
            Me.List.Add(cItem)
        End While
        Con.ReaderClos(rdr)
    End Sub

End Class
