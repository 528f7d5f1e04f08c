' A typed CollectionBase list of cUserMessageQuittung objects, filled either by hand through Add
' and AddNew or from all receipts of one message through LoadAll. Items are built from columns
' read in FeldString order and are only held in memory here.
Imports System.Data.OleDb


Public Class cUserMessageQuittungCol
    Inherits CollectionBase

    Private rdr As OleDbDataReader
    Private FeldString As String = "ID,MessageID,UsersIDZiel,DatumAngezeigt,DatumQuittung,Angezeigt,Erledigt"

    Private cItem As cUserMessageQuittung

    Public Sub New()
        List.Clear()
    End Sub

    Public Sub Add(Item As cUserMessageQuittung)
        List.Add(Item)
    End Sub
    ''' <summary>
    ''' Returns an item that is already in the list but not yet stored in the database.
    ''' </summary>
    Public Function AddNew() As cUserMessageQuittung
        cItem = New cUserMessageQuittung
        List.Add(cItem)
        Return cItem
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As cUserMessageQuittung
        Get
            Return CType(List.Item(Index), cUserMessageQuittung)
        End Get
    End Property

    ''' <summary>
    ''' Appends and does not clear, so calling it twice for the same message lists its receipts
    ''' twice. Values go through the setters, so UsersIDZiel is checked by Fl.TeststringLen.
    ''' </summary>
    Sub LoadAll(MessID As Integer)
        Dim strSelect As String

        strSelect = Fl.ImplantSQL("SELECT " & FeldString & " FROM UserMessageQuittung WHERE MessageID = {#};", MessID)
        rdr = Con.ReaderRead(strSelect)
        While rdr.Read
            cItem = New cUserMessageQuittung
            With Fl
                cItem.ID = .GetInt(0, rdr)
                cItem.MessageID = .GetInt(1, rdr)
                cItem.UsersIDZiel = .GetString(2, rdr)
                cItem.DatumAngezeigt = .GetDate(3, rdr)
                cItem.DatumQuittung = .GetDate(4, rdr)
                cItem.Angezeigt = .GetBool(5, rdr)
                cItem.Erledigt = .GetBool(6, rdr)
            End With
            Me.List.Add(cItem)
        End While
        Con.ReaderClos(rdr)
    End Sub

End Class
