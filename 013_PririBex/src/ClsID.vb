''' <summary>
''' Holds pairs of an article key and its positive internet ID. cIDLeistungen loads them once from
''' the Artikel table in its constructor, and IsIDVorhanden then checks by a linear scan whether a
''' given internet ID is among them.
''' </summary>
Public Class cIDLeistung
    Friend Artikel As String
    Friend InternetID As Int32

End Class
'=========================================================================================
' Collection: cLeistungen
'=========================================================================================
Public Class cIDLeistungen
    Inherits CollectionBase
    ''' <summary>
    ''' A shared scratch reference reused by AddNew and LoadIDLeistungen; after either call it
    ''' points at the last item added.
    ''' </summary>
    Private cItem As cIDLeistung

    Friend Sub New()
        MyBase.New()
        Me.List.Clear()
        Me.LoadIDLeistungen()
    End Sub
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Friend Sub Add(ByVal Item As cIDLeistung)
        List.Add(Item)
    End Sub
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Friend Function AddNew() As cIDLeistung
        cItem = New cIDLeistung
        List.Add(cItem)
        AddNew = cItem
    End Function
    ''' <summary>
    ''' Stops at the first match. Returns False when the list is empty or no item carries the ID.
    ''' </summary>
    Friend Function IsIDVorhanden(ByVal ID As Integer) As Boolean
        Dim c As cIDLeistung
        Dim bVorhanden As Boolean = False
        For Each c In List
            If c.InternetID = ID Then
                bVorhanden = True
                Exit For
            End If
        Next
        Return bVorhanden
    End Function
    Private Sub LoadIDLeistungen()
        Dim SQL As String
        Dim rdr As OleDb.OleDbDataReader

        SQL = "SELECT Artikel_ID, InternetID FROM Artikel WHERE InternetID>0;"
        rdr = pp.ConDB.ReaderRead(SQL)
        Try
        While rdr.Read()
            cItem = New cIDLeistung
            With cItem
                ' Drops the first two characters of the stored article key. A key shorter than two
                ' characters makes Substring throw, and the Finally still closes the reader.
                .Artikel = pp.ConDB.GetString(0, rdr).Substring(2)
                .InternetID = pp.ConDB.GetInt(1, rdr)
            End With
            List.Add(cItem)
        End While
        Finally
            pp.ConDB.ReaderClos(rdr)
        End Try
    End Sub
End Class
