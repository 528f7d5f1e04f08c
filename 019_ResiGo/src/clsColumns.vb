''' <summary>
''' Klasse, erzeugt ein Listenobjekt von DataColumns
''' </summary>
Public Class clsColumns
    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' This field only refers to the entry AddNew created last. The list itself keeps all entries.
    ''' </summary>
    Private cCol As clsColumn

    Public Sub New()
        MyBase.New()
        List.Clear()
    End Sub

    ''' <summary>
    ''' The reference is stored, not copied. Nothing is rejected by CollectionBase with
    ''' ArgumentNullException.
    ''' </summary>
    Public Sub Add(ByVal col As clsColumn)
        List.Add(col)
    End Sub

    ''' <summary>
    ''' neue Daten an Listenobjekt hinzufügen
    ''' </summary>
    Public Function AddNew() As clsColumn
        ' Each call creates a new object, so no two list positions share one column.
        cCol = New clsColumn
        List.Add(cCol)
        Return cCol
    End Function

    ''' <summary>
    ''' Doppelhochpunkt fürdas Listenobjekt zum Lesen bereitstellen
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As clsColumn
        Get
            Return CType(Me.List(Index), clsColumn)
        End Get
    End Property
End Class
