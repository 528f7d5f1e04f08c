''' <summary>
''' Keeps an ordered, index-addressable list of posting records on top of CollectionBase. AddNew
''' creates, appends and returns a fresh record so the caller fills it in place, while Add appends
''' one that already exists.
''' </summary>
Friend Class clsLexwareBuchungen
    Inherits CollectionBase
    Private CItem As clsLexware
    Friend Sub New()
        Me.List.Clear()
    End Sub
    Friend Function AddNew() As clsLexware
        CItem = New clsLexware
        List.Add(CItem)
        AddNew = CItem
    End Function
    Friend Sub Add(ByVal cItem As clsLexware)
        List.Add(cItem)
    End Sub
    Default Friend ReadOnly Property Item(ByVal index As Integer) As clsLexware
        Get
            Item = CType(List.Item(index), clsLexware)
        End Get
    End Property
End Class
