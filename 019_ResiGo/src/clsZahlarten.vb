''' <summary>
''' Loads the payment types ordered by ListPos into a typed list and exposes them by position
''' through Item. Each row whose fifth column reads True through Fl.GetBool is left out.
''' </summary>
Friend Class clsZahlarten
    Inherits System.Collections.CollectionBase

    Private CItem As clsZahlart
#Region "New"
    Friend Sub New()
        List.Clear()
        LeseZahlarten()
    End Sub
#End Region
#Region "Lesen"
    Private Sub LeseZahlarten()
        Dim ZahlartenReader As OleDb.OleDbDataReader = Con.ReaderRead("SELECT * FROM Zahlarten ORDER BY ListPos;")
        While ZahlartenReader.Read
            ' Columns are taken by position from SELECT *, so the indexes 0, 1, 2 and 4 depend on
            ' the table's column order.
            If Fl.GetBool(4, ZahlartenReader) = False Then
                CItem = New clsZahlart
                With CItem
                    .Zahlart = Fl.GetString(0, ZahlartenReader)
                    .Bezeichnung = Fl.GetString(1, ZahlartenReader)
                    .Zahlartgruppe = Fl.GetInt(2, ZahlartenReader)
                End With
                List.Add(CItem)
            End If
        End While
        Con.ReaderClos(ZahlartenReader)
    End Sub
#End Region
#Region "Standard-Routinen"
    Default Friend ReadOnly Property Item(ByVal index As Integer) As clsZahlart
        Get
            Return CType(List(index), clsZahlart)
        End Get
    End Property
#End Region
End Class
