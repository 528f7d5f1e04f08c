''' <summary>
''' The till interface that ClsBusinesReservierung calls after every check-in, check-out and change
''' of a stay. The suite's till (DalmeLin) reads the guests in house straight from the database, so
''' there is no file to write for it; the call stays the place where a till needing one would get it.
''' </summary>
Friend Module PosInterface

    Friend Sub SchreibKassenDaten()
    End Sub

End Module
