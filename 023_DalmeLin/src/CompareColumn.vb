''' <summary>
''' Sorts ListViewItems by the text of column SortC. Descending order swaps the arguments.
''' </summary>
Friend Class CompareColumn

    Implements IComparer
    Private SortO As SortOrder, SortC As Integer

    Public Sub New(ByVal s_order As SortOrder, ByVal s_column As Integer)
        SortO = s_order 'Sortierrichtung
        SortC = s_column  'Sortierspalte
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim xValue As String
        Dim yValue As String
        Try
            ' A row without column SortC sorts as empty text.
            xValue = If(SortC < CType(x, ListViewItem).SubItems.Count, CType(x, ListViewItem).SubItems(SortC).Text, String.Empty)
            yValue = If(SortC < CType(y, ListViewItem).SubItems.Count, CType(y, ListViewItem).SubItems(SortC).Text, String.Empty)
            If SortO = SortOrder.Ascending Then
                Return String.Compare(xValue, yValue)
            Else
                Return String.Compare(yValue, xValue)
            End If

        Catch
            ' On any exception the items count as equal (0) and the
            ' flag is set.
            gbl_ErrorBehandelt = True
        End Try
    End Function
End Class
