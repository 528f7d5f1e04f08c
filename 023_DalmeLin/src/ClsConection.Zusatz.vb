''' <summary>
''' The calls for SQL with "?" placeholders: Werte are bound to them in order for this one call
''' (Nothing and MinDatum as NULL, as ImplantSQL writes them).
''' </summary>
Partial Class ClsConection
    Private Shared Sub Binde(ByVal Befehl As OleDb.OleDbCommand, ByVal Werte() As Object)
        Befehl.Parameters.Clear()
        For Each Wert As Object In Werte
            If Wert Is Nothing OrElse (TypeOf Wert Is Date AndAlso CDate(Wert) = MinDatum) Then Wert = DBNull.Value
            Befehl.Parameters.AddWithValue("?", Wert)
        Next
    End Sub

    Friend Function TableRead(ByVal TableName As String, ByVal SQL As String, ByVal ParamArray Werte() As Object) As DataTable
        TableRead = New DataTable(TableName)
        mDataAdapter.SelectCommand = New OleDb.OleDbCommand(SQL, mConection)
        If mIsTransaction Then mDataAdapter.SelectCommand.Transaction = myTrans
        Binde(mDataAdapter.SelectCommand, Werte)
        mLastFillCount = mDataAdapter.Fill(TableRead)
    End Function

    Friend Sub ExecuteNQ(ByVal SQL As String, ByVal ParamArray Werte() As Object)
        Binde(mCommand, Werte)
        Try
            ExecuteNQ(SQL)
        Finally
            mCommand.Parameters.Clear()
        End Try
    End Sub
End Class
