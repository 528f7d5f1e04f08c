''' <summary>
''' Loads every KurtaxeSaison row into the list when constructed, ordered by Von, and exposes
''' in-memory Add and Remove. SaveAll then issues one INSERT per list entry, using the shared Item
''' field as its loop variable.
''' </summary>
Class ClsKurtaxeSaisonZeiten
    Inherits CollectionBase
    Dim Item As ClsKurtaxeSaison
    Dim rdr As OleDb.OleDbDataReader

    Friend Sub New()
        Me.List.Clear()
        LoadAll()
    End Sub
    Friend Sub SaveAll()
        Dim strSQL As String
        ' Fl.ImplantSQL fills the six placeholders in order from its six value arguments.
        Dim sqlINSERT As String = "INSERT INTO KurtaxeSaison (Von, Bis,Satz1Betrag,Satz2Betrag,Satz3Betrag,Satz4Betrag) VALUES({@},{@},{€},{€},{€},{€});"
        For Each Item In Me.List
            strSQL = Fl.ImplantSQL(sqlINSERT, Item.Von, Item.Bis, Item.Satz1Betrag, Item.Satz2Betrag, Item.Satz3Betrag,
                                   Item.Satz4Betrag)
            Con.ExecuteNQ(strSQL)
        Next
    End Sub
    Private Sub LoadAll()
        Dim strSQL As String = "SELECT Von,Bis,Satz1Betrag,Satz2Betrag,Satz3Betrag,Satz4Betrag FROM KurtaxeSaison ORDER BY Von;"
        rdr = Con.ReaderRead(strSQL)
        While rdr.Read
            Dim ks As New ClsKurtaxeSaison
            With Fl
                ' The indexes 0 to 5 follow the SELECT column order, so changing that column list
                ' means changing these indexes too.
                ks.Von = .GetDate(0, rdr)
                ks.Bis = .GetDate(1, rdr)
                ks.Satz1Betrag = .GetDec(2, rdr)
                ks.Satz2Betrag = .GetDec(3, rdr)
                ks.Satz3Betrag = .GetDec(4, rdr)
                ks.Satz4Betrag = .GetDec(5, rdr)
            End With
            Me.List.Add(ks)
        End While
        ' The reader is held in the rdr field and closed only after all rows are read.
        Con.ReaderClos(rdr)
    End Sub

    Friend Sub Add(ByVal ks As ClsKurtaxeSaison)
        Me.List.Add(ks)
    End Sub

    Friend Sub Remove(ByVal ks As ClsKurtaxeSaison)
        Me.List.Remove(ks)
    End Sub
End Class
