''' <summary>
''' A typed list of ClsBillSumme lines. AddNew creates an empty line, appends it and returns it, so
''' the caller fills in its fields afterwards.
''' </summary>
Friend Class ClsBillSummen
    Inherits CollectionBase

    Private cItem As ClsBillSumme

    Friend Sub New()
        List.Clear()
    End Sub

    Friend Function AddNew() As ClsBillSumme
        cItem = New ClsBillSumme
        List.Add(cItem)
        Return cItem
    End Function

    Friend Default ReadOnly Property Item(ByVal index As Integer) As ClsBillSumme
        Get
            Return CType(List.Item(index), ClsBillSumme)
        End Get
    End Property

End Class
