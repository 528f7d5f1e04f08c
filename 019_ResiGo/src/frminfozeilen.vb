''' <summary>
''' cInfozeile bundles a Kurzname, name parts and an InfoZeile text, all starting as empty strings.
''' cInfozeilen lists these entries by zero-based index, and AddNew appends a blank entry and
''' returns it for the caller to fill.
''' </summary>
Friend Class cInfozeile
    Friend Kurzname As String = ""
    Friend Anrede As String = ""
    Friend Titel As String = ""
    Friend Vorname As String = ""
    Friend Name1 As String = ""
    Friend InfoZeile As String = ""
End Class
Friend Class cInfozeilen
    Inherits System.Collections.CollectionBase

    Friend Sub New()
        MyBase.New()
        List.Clear()
    End Sub

    Default Friend ReadOnly Property Item(ByVal Index As Integer) As cInfozeile
        Get
            Return CType(Me.List(Index), cInfozeile)
        End Get
    End Property

    Friend Function AddNew() As cInfozeile
        Dim emp As New cInfozeile
        List.Add(emp)
        Return emp
    End Function

End Class
