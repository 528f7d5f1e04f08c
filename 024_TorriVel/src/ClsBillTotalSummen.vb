''' <summary>
''' A list of ClsBillTotalSumme entries with lookup by date. Callers use GetItem to find an existing
''' day and AddNew or Add to create one.
''' </summary>
Friend Class ClsBillTotalSummen
    Inherits CollectionBase
    Private cItem As ClsBillTotalSumme

    Friend Sub New()
        List.Clear()
    End Sub

    Friend Default ReadOnly Property Item(ByVal index As Integer) As ClsBillTotalSumme
        Get
            Return CType(List(index), ClsBillTotalSumme)
        End Get
    End Property

    ''' <summary>
    ''' Returns the first entry whose Datum is exactly equal, including the time part. It returns
    ''' Nothing when no entry matches, so callers must check for Nothing before using the result.
    ''' </summary>
    Friend Function GetItem(ByVal Datum As Date) As ClsBillTotalSumme
        GetItem = Nothing
        For Each cItem As ClsBillTotalSumme In List
            If cItem.Datum = Datum Then
                GetItem = cItem
                Exit For
            End If
        Next
    End Function

    Friend Sub Add(ByVal cItem As ClsBillTotalSumme)
        List.Add(cItem)
    End Sub

    Friend Function AddNew() As ClsBillTotalSumme
        cItem = New ClsBillTotalSumme
        List.Add(cItem)
        Return cItem
    End Function

End Class
