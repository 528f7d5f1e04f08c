Partial Module modResiStart

    ''' <summary>
    ''' Last step of DatenKonsistenzTesten: deletes the accounts left behind by guests that are gone
    ''' or inactive, as long as the account was never billed and holds no booking.
    ''' </summary>
    Private Sub BereinigeKonten()
        Dim strSQL As String = "DELETE FROM Konten WHERE Berechnet=? AND KontoID NOT IN (SELECT KontenID FROM Buchungen) " &
                               "AND GastID NOT IN (SELECT GastID FROM Guests WHERE GInaktiv=?);"
        Dim lngResult As Integer = Con.ExecuteNQ(strSQL, False, False)
        If lngResult > 0 Then
            Fl.SchreibProblemLog(lngResult.ToString & " Konten ohne Gäste gelöscht")
        End If
    End Sub

End Module

Partial Module modResiStart

    ''' <summary>A table could not be read: says so with the database access problem window before the program ends.</summary>
    Friend Sub MeldeDatenbankError()
        Dim f As New FrmZugriffsProbleme
        f.StarteProbleme()
    End Sub

End Module
