Imports System.Data.OleDb

''' <summary>
''' The query methods for SQL with "?" placeholders: Werte are bound to them in order for this one
''' call (Nothing and MinDatum as NULL, as ImplantSQL writes them), and Cmd keeps no parameters.
''' </summary>
Partial Class ClsConection
  ''' <summary>
  ''' OleDb ignores parameter names and binds by position, so the values must come in the same order
  ''' as the "?" marks in the SQL. Clearing first keeps parameters left from an earlier call from
  ''' shifting them.
  ''' </summary>
  Private Sub Binde(ByVal Werte() As Object)
    Cmd.Parameters.Clear()
    For Each Wert As Object In Werte
      ' For example, a Date equal to MinDatum is sent as NULL, not as that date.
      If Wert Is Nothing OrElse (TypeOf Wert Is Date AndAlso CDate(Wert) = MinDatum) Then Wert = DBNull.Value
      Cmd.Parameters.AddWithValue("?", Wert)
    Next
  End Sub

  Friend Function ReaderRead(ByVal SQL As String, ByVal ParamArray Werte() As Object) As OleDbDataReader
    Binde(Werte)
    Try
      ' The overload without values runs the SQL on Cmd with the parameters just bound. Finally
      ' clears them even when the query throws.
      Return ReaderRead(SQL)
    Finally
      Cmd.Parameters.Clear()
    End Try
  End Function

  Friend Function ExecuteNQ(ByVal SQL As String, ByVal ParamArray Werte() As Object) As Integer
    Binde(Werte)
    Try
      Return ExecuteNQ(SQL)
    Finally
      Cmd.Parameters.Clear()
    End Try
  End Function

  Friend Function ExecuteQKey(ByVal SQL As String, ByVal ParamArray Werte() As Object) As Integer
    Binde(Werte)
    Try
      TestNetzWerk()
      SQLStringSave = SQL
      Cmd.CommandText = SQL
      Cmd.ExecuteNonQuery()
    Finally
      Cmd.Parameters.Clear()
    End Try
    ' The insert's parameters are already cleared, so this query runs with none. It uses the same
    ' Cmd, and so the same connection, which @@IDENTITY needs to return the key of the row just
    ' inserted.
    Cmd.CommandText = "SELECT @@IDENTITY;"
    Return CInt(Cmd.ExecuteScalar())
  End Function

  Friend Function ExecuteSCString(ByVal SQL As String, ByVal ParamArray Werte() As Object) As String
    Binde(Werte)
    Try
      Return ExecuteSCString(SQL)
    Finally
      Cmd.Parameters.Clear()
    End Try
  End Function

  Friend Function ExecuteSCInt(ByVal SQL As String, ByVal ParamArray Werte() As Object) As Integer
    Binde(Werte)
    Try
      Return ExecuteSCInt(SQL)
    Finally
      Cmd.Parameters.Clear()
    End Try
  End Function

  Friend Function ExecuteSCBool(ByVal SQL As String, ByVal ParamArray Werte() As Object) As Boolean
    Binde(Werte)
    Try
      Return ExecuteSCBool(SQL)
    Finally
      Cmd.Parameters.Clear()
    End Try
  End Function

  Friend Function ExecuteSCDec(ByVal SQL As String, ByVal ParamArray Werte() As Object) As Decimal
    Binde(Werte)
    Try
      Return ExecuteSCDec(SQL)
    Finally
      Cmd.Parameters.Clear()
    End Try
  End Function
End Class
