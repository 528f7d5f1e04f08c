''' <summary>
''' Klasse, erzeugt ein Listenobjekt von DataColumns
''' </summary>
Public Class clsColumn

    ''' <summary>
    ''' These fields start as Nothing, Nothing and 0 until the caller sets them.
    ''' </summary>
    Public ColumnName As String
    Public DataType As Type
    Public Ordinal As Integer

End Class
