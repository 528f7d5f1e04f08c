''' <summary>
''' Loads all payment terms, ordered by code, into a typed list and gives access by position through
''' Item. Each entry is built with the parameterless clsZahlungsbedingung constructor and filled
''' through its setters, using the same columns the single-term loader reads. No invoice date is
''' given and the text step is not run, so Rechnungstext of these entries stays empty.
''' </summary>
Friend Class clsZahlungsbedingungen
    Inherits System.Collections.CollectionBase

    Private CItem As clsZahlungsbedingung

#Region "New"
    Friend Sub New()
        List.Clear()
        LeseZahlungsbedingungen()
    End Sub
#End Region
#Region "Lesen"
    Private Sub LeseZahlungsbedingungen()
        Dim ZahlungsbedingungenReader As OleDb.OleDbDataReader = Con.ReaderRead("SELECT * FROM Zahlungsbedingungen ORDER BY Zahlungsbedingung;")
        While ZahlungsbedingungenReader.Read
            CItem = New clsZahlungsbedingung
            With CItem
                .Zahlungsbedingung = Fl.GetString("Zahlungsbedingung", ZahlungsbedingungenReader)
                .Bezeichnung = Fl.GetString("Bezeichnung", ZahlungsbedingungenReader)
                .BruttoTage = Fl.GetInt("BruttoTage", ZahlungsbedingungenReader)
                .SkontoTage = Fl.GetInt("SkontoTage", ZahlungsbedingungenReader)
                .Skonto = Fl.GetSng("Skonto", ZahlungsbedingungenReader)
                .Freitext = Fl.GetString("Freitext", ZahlungsbedingungenReader)
                .AutoText = Fl.GetBool("NurText", ZahlungsbedingungenReader)
            End With
            ' Each row gets its own object; CItem only holds the most recent one.
            List.Add(CItem)
        End While
        Con.ReaderClos(ZahlungsbedingungenReader)
    End Sub
#End Region
#Region "Standard-Routinen"
    Default Friend ReadOnly Property Item(ByVal index As Integer) As clsZahlungsbedingung
        Get
            Return CType(List(index), clsZahlungsbedingung)
        End Get
    End Property
#End Region
End Class
