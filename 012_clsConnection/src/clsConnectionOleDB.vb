Imports System.Data.OleDb
Imports System.Text

''' <summary>
''' The rest of clsConnectionOleDB: the connection string the channel programs hand in, the SQL
''' text with placeholders, the calls with "?" parameters and the typed readers of a row. The readers and ImplantSQLText are
''' shared, so clsConnection uses them for its SQL Server reader as well.
''' </summary>
Partial Public Class clsConnectionOleDB
    Private mSQLServer As Boolean = False

    ''' <summary>
    ''' Takes a whole OleDb connection string and does not open it: OpenConnection does. A
    ''' provider whose name starts with SQL (SQLOLEDB, SQLNCLI) counts as SQL Server, any other
    ''' as Access.
    ''' </summary>
    Public Sub New(ByVal ConString As String)
        mConString = ConString
        mConStr = New OleDbConnection(mConString)
        mSQLServer = mConString.ToUpper.Replace(" ", "").Contains("PROVIDER=SQL")
        ' Access always gets "ymd". SQL Server reads its format from the server instead.
        If Not mSQLServer Then mSQLDateFormat = "ymd"
    End Sub

    Public ReadOnly Property IsSQLServer As Boolean
        Get
            Return mSQLServer
        End Get
    End Property

    ''' <summary>
    ''' Reads the dateformat of the session language, such as "dmy", as ClsConnectionSQL does.
    ''' </summary>
    Private Sub TestDateformat()
        Cmd.CommandText = "SELECT dateformat FROM master.sys.syslanguages WHERE name = @@LANGUAGE"
        mSQLDateFormat = CStr(Cmd.ExecuteScalar())
    End Sub

    Public Function IsLeerStr(ByVal TestString As String) As Boolean
        Return IsNothing(TestString) OrElse TestString.Trim.Length = 0
    End Function

    ''' <summary>
    ''' Puts the values into the placeholders of Text, left to right.
    ''' </summary>
    ''' <remarks>platzhalter: {$} = string, {§} = datetime, {@} = date, {€} = decimal, {%} = single, {#} = integer, {!} = boolean</remarks>
    Public Function ImplantSQL(ByVal Text As String, ByVal ParamArray values() As Object) As String
        Return ImplantSQLText(mSQLServer, mSQLDateFormat, Text, values)
    End Function

    ''' <summary>
    ''' A placeholder is exactly one character in braces; braces around anything else stay as
    ''' they are and take no value. The search goes on after the inserted text, so braces inside a
    ''' value are not read as placeholders. A number that is no number is written as ERROR, so the
    ''' statement fails at the database instead of running with a wrong value. MinDatum and
    ''' non-dates are written as NULL.
    ''' </summary>
    Friend Shared Function ImplantSQLText(ByVal SQLServer As Boolean, ByVal SQLDateFormat As String, ByVal Text As String, ByVal values() As Object) As String
        Dim sb As StringBuilder
        Dim complete As StringBuilder
        Dim vPos, vNext, skip As Integer
        Dim count As Integer = -1
        Dim nextChar As String
        Dim gefunden As Boolean

        If IsNothing(Text) OrElse Text.Trim.Length = 0 Then Return ""
        sb = New StringBuilder(Text, Text.Length * 2)
        vPos = 1
        Do
            vPos = InStr(vPos, sb.ToString, "{")
            complete = New StringBuilder()
            If vPos > 0 Then
                vNext = InStr(vPos + 1, sb.ToString, "}")
                If vNext > 0 And vNext = vPos + 2 Then
                    count += 1
                    nextChar = Mid$(sb.ToString, vPos + 1, 1)
                    skip = 3
                    gefunden = True
                    Select Case nextChar
                        Case "$" 'string
                            complete.Append(values(count))
                            complete.Replace("'", "''")
                            complete.Insert(0, "'")
                            complete.Append("'")
                        Case "€", "%", "#" 'zahlen
                            Dim wert As Object = values(count)
                            If TypeOf wert Is String Then
                                wert = ClearNumericStringToFload(CStr(wert))
                                If CStr(wert).Length = 0 Then wert = 0
                                If nextChar = "#" And IsNumeric(wert) Then wert = ClearNumericStringToInt(CStr(wert))
                            End If
                            If IsNumeric(wert) Then
                                If nextChar = "€" Then
                                    complete.Append(CDec(wert))
                                ElseIf nextChar = "%" Then
                                    complete.Append(CSng(wert))
                                Else
                                    complete.Append(CInt(wert))
                                End If
                                ' A comma from a comma-decimal culture becomes the dot SQL expects.
                                complete.Replace(",", ".")
                            Else
                                complete.Append("ERROR")
                            End If
                        Case "§", "@" 'datum, nur datum
                            If IsDate(values(count)) AndAlso CDate(values(count)) <> MinDatum Then
                                complete.Append(SQLDateTimeTest(SQLServer, SQLDateFormat, CDate(values(count)), nextChar = "@"))
                            Else
                                complete.Append("NULL")
                            End If
                        Case "!" ' boolean: Access stores True as -1, SQL Server bit columns 1
                            If CBool(values(count)) Then
                                complete.Append(If(SQLServer, "1", "-1"))
                            Else
                                complete.Append("0")
                            End If
                        Case Else
                            gefunden = False
                    End Select

                    If gefunden Then
                        sb.Remove(vPos - 1, skip)
                        sb.Insert(vPos - 1, complete)
                    Else
                        'wieder decrementieren da gar keine Ersetzung stattgefunden hat
                        count -= 1
                    End If
                    vPos += (1 + complete.Length)
                Else
                    vPos += 1
                End If
            End If
        Loop While vPos > 0

        Return sb.ToString
    End Function

#Region "Mit Parametern"
    ''' <summary>
    ''' Binds Werte in order to the "?" placeholders of the command; Nothing and MinDatum as NULL,
    ''' as ImplantSQL writes them.
    ''' </summary>
    Private Shared Sub Binde(ByVal Befehl As OleDbCommand, ByVal Werte() As Object)
        Befehl.Parameters.Clear()
        For Each Wert As Object In Werte
            If Wert Is Nothing OrElse (TypeOf Wert Is Date AndAlso CDate(Wert) = MinDatum) Then Wert = DBNull.Value
            Befehl.Parameters.AddWithValue("?", Wert)
        Next
    End Sub

    Public Function ReaderRead(ByVal SQL As String, ByVal ParamArray Werte() As Object) As OleDbDataReader
        Binde(Cmd, Werte)
        Try
            Return ReaderRead(SQL)
        Finally
            Cmd.Parameters.Clear()
        End Try
    End Function

    Public Function TableRead(ByVal TableName As String, ByVal SQL As String, ByVal ParamArray Werte() As Object) As DataTable
        Dim tabelle As New DataTable(TableName)
        iSQLStringSave = SQL
        daAdapter.SelectCommand = New OleDbCommand(SQL, mConStr)
        Binde(daAdapter.SelectCommand, Werte)
        mLastFillCount = daAdapter.Fill(tabelle)
        Return tabelle
    End Function

    Public Function ExecuteNQ(ByVal SQL As String, ByVal ParamArray Werte() As Object) As Integer
        Binde(Cmd, Werte)
        Try
            Return ExecuteNQ(SQL)
        Finally
            Cmd.Parameters.Clear()
        End Try
    End Function

    Public Function ExecuteQKey(ByVal SQL As String, ByVal ParamArray Werte() As Object) As Integer
        Binde(Cmd, Werte)
        Try
            iSQLStringSave = SQL
            Cmd.CommandText = SQL
            Cmd.ExecuteNonQuery()
        Finally
            Cmd.Parameters.Clear()
        End Try
        Cmd.CommandText = "SELECT @@IDENTITY;"
        Return CInt(Cmd.ExecuteScalar())
    End Function

    Public Function ExecuteSCString(ByVal SQL As String, ByVal ParamArray Werte() As Object) As String
        Binde(Cmd, Werte)
        Try
            Return ExecuteSCString(SQL)
        Finally
            Cmd.Parameters.Clear()
        End Try
    End Function

    Public Function ExecuteSCInt(ByVal SQL As String, ByVal ParamArray Werte() As Object) As Integer
        Binde(Cmd, Werte)
        Try
            Return ExecuteSCInt(SQL)
        Finally
            Cmd.Parameters.Clear()
        End Try
    End Function
#End Region

    ''' <summary>
    ''' SQL Server gets a quoted string in the server's date order; Access gets
    ''' #month/day/year#, which Jet reads month first whatever the locale.
    ''' </summary>
    Private Shared Function SQLDateTimeTest(ByVal SQLServer As Boolean, ByVal SQLDateFormat As String, ByVal Datum As Date, ByVal onlyDate As Boolean) As String
        Dim sep As String = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
        Dim sb As New StringBuilder
        With sb
            If SQLServer Then
                .Append("'")
                Select Case SQLDateFormat
                    Case "dmy"
                        .Append(Datum.Day & sep & Datum.Month & sep & Datum.Year)
                    Case "mdy"
                        .Append(Datum.Month & sep & Datum.Day & sep & Datum.Year)
                    Case Else
                        .Append(Datum.Year & sep & Datum.Month & sep & Datum.Day)
                End Select
            Else
                .Append("#" & Datum.Month & "/" & Datum.Day & "/" & Datum.Year)
            End If
            If Not onlyDate Then .Append(" " & Datum.Hour & ":" & Datum.Minute & ":" & Datum.Second)
            .Append(If(SQLServer, "'", "#"))
        End With
        Return sb.ToString
    End Function

    Private Shared Function ClearNumericStringToFload(ByVal InSt As String) As String
        Dim erg As String = Text.RegularExpressions.Regex.Replace(InSt, "[^0-9.,-]", "")
        Do While erg.Contains("--") Or erg.Contains(",,") Or erg.Contains("..")
            erg = erg.Replace("--", "-").Replace(",,", ",").Replace("..", ".")
        Loop
        Return erg
    End Function

    Private Shared Function ClearNumericStringToInt(ByVal InSt As String) As String
        Dim erg As String = Text.RegularExpressions.Regex.Replace(InSt, "[^0-9-]", "")
        Do While erg.Contains("--")
            erg = erg.Replace("--", "-")
        Loop
        Return erg
    End Function

#Region "Lesen aus Reader und DataRow"
    ' NULL gives "", 0, False or MinDatum. The reader overloads serve any reader (OleDb or
    ' SqlClient); called through an instance as the channel programs do.

    Public Shared Function GetString(ByVal Index As Integer, ByVal DataOj As IDataRecord) As String
        If IsDBNull(DataOj(Index)) Then Return ""
        Return CStr(DataOj(Index))
    End Function
    Public Shared Function GetString(ByVal FeldName As String, ByVal DataOj As IDataRecord) As String
        If IsDBNull(DataOj(FeldName)) Then Return ""
        Return CStr(DataOj(FeldName))
    End Function
    Public Shared Function GetString(ByVal Index As Integer, ByVal DataOj As DataRow) As String
        If IsDBNull(DataOj(Index)) Then Return ""
        Return CStr(DataOj(Index))
    End Function
    Public Shared Function GetString(ByVal FeldName As String, ByVal DataOj As DataRow) As String
        If IsDBNull(DataOj(FeldName)) Then Return ""
        Return CStr(DataOj(FeldName))
    End Function

    Public Shared Function GetInt(ByVal Index As Integer, ByVal DataOj As IDataRecord) As Integer
        If IsDBNull(DataOj(Index)) Then Return 0
        Return CInt(DataOj(Index))
    End Function
    Public Shared Function GetInt(ByVal FeldName As String, ByVal DataOj As IDataRecord) As Integer
        If IsDBNull(DataOj(FeldName)) Then Return 0
        Return CInt(DataOj(FeldName))
    End Function
    Public Shared Function GetInt(ByVal FeldName As String, ByVal DataOj As DataRow) As Integer
        If IsDBNull(DataOj(FeldName)) Then Return 0
        Return CInt(DataOj(FeldName))
    End Function

    Public Shared Function GetInt16(ByVal Index As Integer, ByVal DataOj As IDataRecord) As Integer
        If IsDBNull(DataOj(Index)) Then Return 0
        Return CShort(DataOj(Index))
    End Function

    Public Shared Function GetDbl(ByVal Index As Integer, ByVal DataOj As IDataRecord) As Double
        If IsDBNull(DataOj(Index)) Then Return 0
        Return CDbl(DataOj(Index))
    End Function

    Public Shared Function GetDec(ByVal Index As Integer, ByVal DataOj As IDataRecord) As Decimal
        If IsDBNull(DataOj(Index)) Then Return 0
        Return CDec(DataOj(Index))
    End Function
    Public Shared Function GetDec(ByVal FeldName As String, ByVal DataOj As IDataRecord) As Decimal
        If IsDBNull(DataOj(FeldName)) Then Return 0
        Return CDec(DataOj(FeldName))
    End Function
    Public Shared Function GetDec(ByVal FeldName As String, ByVal DataOj As DataRow) As Decimal
        If IsDBNull(DataOj(FeldName)) Then Return 0
        Return CDec(DataOj(FeldName))
    End Function

    Public Shared Function GetSng(ByVal Index As Integer, ByVal DataOj As IDataRecord) As Single
        If IsDBNull(DataOj(Index)) Then Return 0
        Return CSng(DataOj(Index))
    End Function

    Public Shared Function GetBool(ByVal Index As Integer, ByVal DataOj As IDataRecord) As Boolean
        If IsDBNull(DataOj(Index)) Then Return False
        Return CBool(DataOj(Index))
    End Function
    Public Shared Function GetBool(ByVal FeldName As String, ByVal DataOj As IDataRecord) As Boolean
        If IsDBNull(DataOj(FeldName)) Then Return False
        Return CBool(DataOj(FeldName))
    End Function

    Public Shared Function GetBool(ByVal Index As Integer, ByVal DataOj As DataRow) As Boolean
        If IsDBNull(DataOj(Index)) Then Return False
        Return CBool(DataOj(Index))
    End Function

    Public Shared Function GetDate(ByVal Index As Integer, ByVal DataOj As IDataRecord) As Date
        If IsDBNull(DataOj(Index)) Then Return MinDatum
        Return CDate(DataOj(Index))
    End Function
    Public Shared Function GetDate(ByVal FeldName As String, ByVal DataOj As IDataRecord) As Date
        If IsDBNull(DataOj(FeldName)) Then Return MinDatum
        Return CDate(DataOj(FeldName))
    End Function
#End Region
End Class
