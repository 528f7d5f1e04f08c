''' <summary>
''' Keeps ClsBillDatumSumme entries in a list and finds one by date, so a caller can look up the
''' entry for a day and fall back to Add or AddNew when none exists yet.
''' </summary>
Friend Class ClsBillDatumSummen
    Inherits CollectionBase
    Private cItem As ClsBillDatumSumme

    Friend Sub New()
        List.Clear()
    End Sub

    Friend Default ReadOnly Property Item(ByVal index As Integer) As ClsBillDatumSumme
        Get
            Return CType(List(index), ClsBillDatumSumme)
        End Get
    End Property

    ''' <summary>
    ''' A linear scan returns the first entry whose Datum equals the argument exactly, time of day
    ''' included. It returns Nothing when no entry matches.
    ''' </summary>
    Friend Function GetItem(ByVal Datum As Date) As ClsBillDatumSumme
        GetItem = Nothing
        For Each cItem As ClsBillDatumSumme In List
            If cItem.Datum = Datum Then
                GetItem = cItem
                Exit For
            End If
        Next
    End Function

    Friend Sub Add(ByVal cItem As ClsBillDatumSumme)
        List.Add(cItem)
    End Sub

    Friend Function AddNew() As ClsBillDatumSumme
        cItem = New ClsBillDatumSumme
        List.Add(cItem)
        Return cItem
    End Function
End Class
