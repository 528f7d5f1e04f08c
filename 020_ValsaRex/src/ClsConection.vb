' Wraps one OleDb connection to Jet/Access or SQL Server and runs SQL text through a shared
' command and a shared data adapter. OpenConection binds the shared command to the connection, so
' ReaderRead, the Execute methods and the transaction methods need it to have run first (or
' TestDateformat, which the string constructor calls). TableRead and DatasetFromXML build their
' own commands on the same connection. ImplantSQL builds statements by splicing typed values into
' one-character placeholders. It and SQLDateTimeTest write booleans and dates by mSQLServer, and
' the SQL Server date order comes from mSQLDateFormat, which only the string constructor fills.
Imports System.Data.OleDb

Friend Class ClsConection

    Dim mConection As OleDbConnection
    ''' <summary>
    ''' Shared by TableRead and DatasetFromXML; each call replaces its SelectCommand.
    ''' </summary>
    Dim mDataAdapter As New OleDbDataAdapter
    ''' <summary>
    ''' Shared by ReaderRead, the Execute methods and TestDateformat; each call overwrites
    ''' CommandText, and TransactionStart attaches its transaction here.
    ''' </summary>
    Dim mCommand As New OleDbCommand
    Dim myTrans As OleDbTransaction
    ''' <summary>
    ''' Cached state, refreshed only by OpenConection and CloseConection, so it can lag behind the
    ''' real connection state.
    ''' </summary>
    Dim mStatus As ConnectionState
    Dim mConString As String = ""
    Dim mIsTransaction As Boolean = False
    ''' <summary>
    ''' Row count of the latest TableRead; DatasetFromXML does not update it.
    ''' </summary>
    Dim mLastFillCount As Integer = 0
    ''' <summary>
    ''' Picks SQL Server literals (boolean 1, quoted dates) over Jet ones (boolean -1, dates in
    ''' #...#) in ImplantSQL and SQLDateTimeTest.
    ''' </summary>
    Dim mSQLServer As Boolean = False
    ''' <summary>
    ''' Holds the dateformat value read from sys.syslanguages by TestDateformat; stays Nothing when
    ''' that lookup never ran.
    ''' </summary>
    Dim mSQLDateFormat As String

    ' liesst das Datumsformat der SQL Optionen als Globale Variable
    Private Sub TestDateformat()

        ' Remembered so the switch to master can be undone afterwards.
        Dim AktuelleDatenbank As String = mConection.Database

        ' Any named database triggers the lookup; otherwise mSQLDateFormat stays Nothing.
        If Not String.IsNullOrEmpty(AktuelleDatenbank) Then
            ' The connection is opened only for this lookup and closed again, so a caller who
            ' passed a closed connection gets it back closed.
            Dim WarGeschlossen As Boolean = mConection.State = ConnectionState.Closed
            If WarGeschlossen Then mConection.Open()
            mCommand.Connection = mConection
            mConection.ChangeDatabase("master")

            ' @@LANGUAGE is the session language, and its dateformat decides how SQL Server reads
            ' the date strings SQLDateTimeTest writes.
            Dim SQL As String = "SELECT dateformat FROM sys.syslanguages WHERE name = @@LANGUAGE"

            mCommand.CommandText = SQL

            mSQLDateFormat = mCommand.ExecuteScalar

            mConection.ChangeDatabase(AktuelleDatenbank)
            If WarGeschlossen Then mConection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Creates the connection without opening it; for a SQL provider TestDateformat opens it
    ''' briefly and also binds mCommand to it.
    ''' </summary>
    Sub New(ConectionString As String)

        mConString = ConectionString

        mConection = New OleDbConnection(mConString)

        ' The provider is detected by a case-sensitive substring test. "JET." is checked first, so
        ' a Jet string that also contains "SQL" still counts as Access. SQL Server is told by the
        ' provider, also the one a UDL file names. A string with neither leaves mSQLServer False.
        If ConectionString.IndexOf("JET.") > -1 Then
            mSQLServer = False
        ElseIf mConection.Provider.IndexOf("SQL") > -1 Then
            TestDateformat()
            mSQLServer = True
        End If

    End Sub

    Sub New()
        ' Built from an empty string. Setting ConectionString later also updates this connection
        ' object while it is closed.
        mConection = New OleDbConnection(mConString)
    End Sub

    ''' <summary>
    ''' Needs an open connection bound to mCommand; the returned reader occupies the connection
    ''' until ReaderClos closes it.
    ''' </summary>
    Friend Function ReaderRead(SQL As String) As OleDbDataReader

        mCommand.CommandText = SQL
        Return mCommand.ExecuteReader

    End Function

    Friend Sub ReaderClos(Reader As OleDbDataReader)
        Reader.Close()
    End Sub

    ''' <summary>
    ''' The table named TabellenName must already exist in dts; Fill appends rows to it and the same
    ''' DataSet object is returned.
    ''' </summary>
    Friend Function DatasetFromXML(dts As DataSet, TabellenName As String, SQL As String) As DataSet

        mDataAdapter.SelectCommand = New OleDbCommand(SQL, mConection)
        mDataAdapter.Fill(dts.Tables(TabellenName))

        Return dts

    End Function

    ''' <summary>
    ''' FillSchema runs after Fill, so rows are loaded first and the source keys and constraints are
    ''' then added; LastFillCount holds only the Fill count.
    ''' </summary>
    Friend Function TableRead(TableName As String, SQL As String, Optional Schema As Boolean = False) As DataTable

        Dim mTable As New DataTable(TableName)
        mDataAdapter.SelectCommand = New OleDbCommand(SQL, mConection)
        mLastFillCount = mDataAdapter.Fill(mTable)
        If Schema Then mDataAdapter.FillSchema(mTable, SchemaType.Source)
        Return mTable

    End Function

    Friend Sub ExecuteNQ(SQL As String)
        mCommand.CommandText = SQL
        mCommand.ExecuteNonQuery()
    End Sub

    Friend Function ExecuteQKey(SQL As String) As Integer

        mCommand.CommandText = SQL
        mCommand.ExecuteNonQuery()

        mCommand.CommandText = "SELECT @@IDENTITY;"
        Return mCommand.ExecuteScalar

    End Function

    ''' <summary>
    ''' Both a NULL result and an empty result set give "".
    ''' </summary>
    Friend Function ExecuteSCString(SQL As String) As String
        ' doch eher dynamische sache string, int, double, etc...
        Dim value = ""

        mCommand.CommandText = SQL
        Dim result As Object = mCommand.ExecuteScalar
        If Not IsDBNull(result) Then value = result

        ' ExecuteScalar returns Nothing when no row comes back; IsDBNull(Nothing) is False, so
        ' that case is caught here instead.
        If value Is Nothing Then value = ""

        Return value

    End Function

    ''' <summary>
    ''' NULL and no row both give 0: a Nothing result passes the DBNull test and converts to 0.
    ''' Other values are converted implicitly, so non-numeric text throws.
    ''' </summary>
    Friend Function ExecuteSCInt(SQL As String) As Integer
        ' doch eher dynamische sache string, int, double, etc...
        Dim value As Integer = 0

        mCommand.CommandText = SQL
        Dim result As Object = mCommand.ExecuteScalar
        If Not IsDBNull(result) Then value = result

        Return value

    End Function

    ''' <summary>
    ''' Same handling as ExecuteSCInt: NULL or no row gives 0.
    ''' </summary>
    Friend Function ExecuteSCDbl(SQL As String) As Double
        ' doch eher dynamische sache string, int, double, etc...
        Dim value As Double = 0

        mCommand.CommandText = SQL
        Dim result As Object = mCommand.ExecuteScalar
        If Not IsDBNull(result) Then value = result

        Return value

    End Function

    ''' <summary>
    ''' Needs an open connection; any exception from BeginTransaction is swallowed and reported as
    ''' False. Only statements run through mCommand take part in the transaction.
    ''' </summary>
    Friend Function TransactionStart() As Boolean
        Try
            myTrans = mConection.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)
            mCommand.Transaction = myTrans
            mIsTransaction = True
        Catch
            mIsTransaction = False
        End Try
        Return mIsTransaction
    End Function

    ''' <summary>
    ''' Returns True only after a successful commit; a failed commit is rolled back and gives False,
    ''' as does a call with no active transaction. Finally clears the flag on both paths.
    ''' </summary>
    Friend Function TransactionEnde() As Boolean
        If mIsTransaction Then
            Try
                myTrans.Commit()
                Return True
            Catch
                myTrans.Rollback()
            Finally
                mIsTransaction = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Does nothing when no transaction is active, so a call after commit or rollback has no
    ''' effect.
    ''' </summary>
    Friend Function TransactionRollBack() As Boolean
        If mIsTransaction Then
            myTrans.Rollback()
            mIsTransaction = False
        End If
    End Function

    ''' <summary>
    ''' Disposes the shared command too, then caches the connection state in mStatus.
    ''' </summary>
    Friend Sub CloseConection()
        If Not IsNothing(mConection) Then
            mConection.Close()
        End If
        If Not IsNothing(mCommand) Then
            mCommand.Dispose()
        End If
        mStatus = mConection.State
    End Sub

    ''' <summary>
    ''' An OleDbException is shown in a message box and not rethrown, and mStatus stays as it was;
    ''' callers can tell failure only through Status.
    ''' </summary>
    Friend Sub OpenConection()
        Try
            mConection.Open()
            mCommand.Connection = mConection
            mStatus = mConection.State
        Catch ex As OleDbException
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Public Property ConectionString As String
        Get
            Return mConString
        End Get
        Set(value As String)
            mConString = value
            ' An open connection keeps its old string; only mConString changes.
            If mConection.State = ConnectionState.Closed Then mConection.ConnectionString = value
            ' Unlike the constructor, this tests the string itself for "SQL", not the provider,
            ' and does not re-read mSQLDateFormat; a string matching neither keeps the previous
            ' mSQLServer.
            If ConectionString.IndexOf("JET.") > -1 Then
                mSQLServer = False
            ElseIf ConectionString.IndexOf("SQL") > -1 Then
                mSQLServer = True
            End If
        End Set
    End Property

    Public ReadOnly Property LastFillCount As Integer
        Get
            Return mLastFillCount
        End Get
    End Property

    Public ReadOnly Property IsTransaction As Boolean
        Get
            Return mIsTransaction
        End Get
    End Property

    ''' <summary>
    ''' Setting this overrides detection and changes how ImplantSQL writes booleans and how
    ''' SQLDateTimeTest writes dates.
    ''' </summary>
    Public Property IsSQLServer As Boolean
        Get
            Return mSQLServer
        End Get
        Set(value As Boolean)
            mSQLServer = value
        End Set
    End Property


    Public ReadOnly Property Status As ConnectionState
        Get
            Return mStatus
        End Get
    End Property


    ''' <summary>Setzt einen "quasi" Paramter-SQL-String mit variablen Argumenten zusammen</summary>
    ''' <param name="Text">SQL-String mit Platzhaltern für die Argument z.B.: "Update tabelle SET zeile={$}, Zahl={#}, Bool={!} where ..."</param>
    ''' <param name="values">Liste der Parameter/Argumente, welche an den SQL-String geheftet werden</param>
    ''' <returns>Gibt einen korrekten SQL-String zurück. </returns>
    ''' <remarks>
    ''' Platzhalter und deren Argument-Typen:
    ''' {$}: String; 
    ''' {!}: _-1/0 => Boolean; 
    ''' {#}: Int32, Long; 
    ''' {%}: Single; 
    ''' {€}: Double; 
    ''' {§}: Date; 
    ''' {@}: Date
    ''' Format der Dates:
    ''' SQLServer: Format hh24:mm:ss; 
    ''' Jet: "MM.d.Y" ohne Sekunden</remarks>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Function ImplantSQL(ByVal Text As String, ByVal ParamArray values() As Object) As String
        If ClsFuncLib.IsLeerStr(Text) Then Return ""

        ' Starts at twice the text length because inserted values usually make the text longer.
        Dim sql As New System.Text.StringBuilder(Text, Text.Length * 2)

        Dim pos1 As Integer = 0
        Dim pos2 As Integer = 0
        Dim marker As String = ""
        Dim markerLength As Integer = 0
        Dim index As Integer = -1
        Dim worked As Boolean = False

        ' pos1 is a 1-based InStr position; the StringBuilder calls below subtract 1 to get the
        ' 0-based index.
        pos1 = 1
        ' Example: "x={#} AND y={$}" with 5 and "O'Hara": "{" at 3 and "}" at 5 give "#", the text
        ' becomes "x=5 AND y={$}" and pos1 moves to 4. The next "{" is at 11 and gives "x=5 AND
        ' y='O''Hara'", then no "{" is left and the loop ends.
        Do
            Dim sqlstr = sql.ToString
            pos2 = 0
            pos1 = InStr(pos1, sqlstr, "{")

            Dim value As New System.Text.StringBuilder

            If pos1 <= 0 Then Exit Do
            pos2 = InStr(pos1 + 1, sqlstr, "}")
            ' Only one character between braces counts as a placeholder; "{}" or "{ab}" fail this
            ' test and the scan moves on by one character.
            If pos2 > 0 And pos2 = pos1 + 2 Then
                ' values must hold one entry per recognised placeholder, in order; too few throws
                ' IndexOutOfRangeException.
                index += 1
                worked = False
                marker = Mid(sqlstr, pos1 + 1, pos2 - pos1 - 1)
                markerLength = Len(marker) + 2
                Select Case marker
                    Case "$"
                        ' Quotes inside the value are doubled before it is enclosed, so O'Hara
                        ' becomes 'O''Hara'.
                        value.Append(values(index))
                        value.Replace("'", "''")
                        value.Insert(0, "'")
                        value.Append("'")
                        worked = True
                    Case "#", "%", "€"
                        ' Is compares references: CStr returns a String argument itself, while a
                        ' number yields a new string, so this branch is taken for String
                        ' arguments.
                        If values(index) Is CStr(values(index)) Then
                            Dim str As String = CStr(values(index))

                            str = ClsFuncLib.ClearNumericStringToFload(str)

                            If IsNumeric(str) Then
                                If marker = "€" Then
                                    value.Append(CDec(str))
                                ElseIf marker = "%" Then
                                    value.Append(CSng(str))
                                ElseIf marker = "#" Then
                                    ' For "#" the text is cleaned a second time before CInt.
                                    str = ClsFuncLib.ClearNumericStringToInt(str)
                                    value.Append(CInt(str))
                                End If
                                ' Decimal and Single text uses the culture's decimal comma;
                                ' turning it into "." gives SQL notation, so 1,5 under a German
                                ' culture is written as 1.5.
                                value.Replace(",", ".")
                            Else
                                ' Empty text is written as 0; other non-numeric text puts the word
                                ' ERROR into the SQL.
                                If str.Length = 0 Then
                                    value.Append("0")
                                Else
                                    value.Append("ERROR")
                                End If
                            End If
                        Else
                            If IsNumeric(values(index)) Then
                                If marker = "€" Then
                                    value.Append(CDec(values(index)))
                                ElseIf marker = "%" Then
                                    value.Append(CSng(values(index)))
                                ElseIf marker = "#" Then
                                    ' CInt rounds halves to even, so 2.5 is written as 2.
                                    value.Append(CInt(values(index)))
                                End If
                                value.Replace(",", ".")
                            Else
                                value.Append("ERROR")
                            End If
                        End If

                        worked = True
                    ' "§" writes date and time; a value equal to MinDatum, or one that is not a
                    ' date, becomes NULL.
                    Case "§"
                        If IsDate(values(index)) Then
                            If CDate(values(index)) = MinDatum Then
                                value.Append("NULL")
                            Else
                                value.Append(SQLDateTimeTest(CDate(values(index)), False))
                            End If
                        Else
                            value.Append("NULL")
                        End If
                        worked = True
                    ' "@" writes the date only, with the same NULL rules as "§".
                    Case "@"
                        If IsDate(values(index)) Then
                            If CDate(values(index)) = MinDatum Then
                                value.Append("NULL")
                            Else
                                value.Append(SQLDateTimeTest(CDate(values(index)), True))
                            End If
                        Else
                            value.Append("NULL")
                        End If
                        worked = True
                    Case "!"
                        ' A value that CBool cannot convert throws here.
                        If CBool(values(index)) Then
                            If mSQLServer Then
                                value.Append("1")
                            Else
                                value.Append("-1")
                            End If
                        Else
                            value.Append("0")
                        End If
                        worked = True
                End Select

                If worked Then
                    ' Replaces the three-character placeholder with the value at the 0-based index
                    ' pos1 - 1.
                    sql.Remove(pos1 - 1, markerLength)
                    sql.Insert(pos1 - 1, value)
                Else
                    ' An unknown marker such as "{x}" is left in the text, and index is stepped
                    ' back so its value goes to the next placeholder.
                    index -= 1
                End If
                ' Jumps past the inserted value, so braces inside it (a string "{$}", say) are not
                ' treated as placeholders; an unknown marker has an empty value and moves the scan
                ' one character.
                pos1 += Math.Max(1, value.Length)
            Else
                pos1 += 1
            End If
            value = Nothing
        Loop
        Return sql.ToString
    End Function

    ''' <summary>
    ''' onlyDate True leaves out the time. Parts are not zero-padded, and for SQL Server they use
    ''' the Cnf separators in the order of mSQLDateFormat.
    ''' </summary>
    Public Function SQLDateTimeTest(ByVal Datum As Date, ByVal onlyDate As Boolean) As String

        Dim ErgebnisString As New System.Text.StringBuilder

        If IsDate(Datum) Then

            With ErgebnisString
                ' Example for dmy with "." and ":": Day 5, Month 3, Hour 9, Minute 7, Second 0
                ' give '5.3.<year> 9:7:0'. Any other format value, Nothing included, writes no
                ' date parts, only the quotes and any time.
                If mSQLServer Then
                    .Append("'")
                    Select Case mSQLDateFormat
                        Case "dmy"
                            .Append(Datum.Day)
                            .Append(Cnf.DateSeparator)
                            .Append(Datum.Month)
                            .Append(Cnf.DateSeparator)
                            .Append(Datum.Year)
                        Case "mdy"
                            .Append(Datum.Month)
                            .Append(Cnf.DateSeparator)
                            .Append(Datum.Day)
                            .Append(Cnf.DateSeparator)
                            .Append(Datum.Year)
                        Case "ymd"
                            .Append(Datum.Year)
                            .Append(Cnf.DateSeparator)
                            .Append(Datum.Month)
                            .Append(Cnf.DateSeparator)
                            .Append(Datum.Day)
                    End Select

                    If Not onlyDate Then
                        .Append(" ")
                        .Append(Datum.Hour)
                        .Append(Cnf.TimeSeparator)
                        .Append(Datum.Minute)
                        .Append(Cnf.TimeSeparator)
                        .Append(Datum.Second)
                    End If

                    .Append("'")

                Else
                    ' The Jet literal always uses month/day/year with "/" and ":" whatever the
                    ' culture, so Month 3, Day 5 gives #3/5/<year>#.
                    .Append("#")
                    .Append(Datum.Month)
                    .Append("/")
                    .Append(Datum.Day)
                    .Append("/")
                    .Append(Datum.Year)

                    If Not onlyDate Then
                        .Append(" ")
                        .Append(Datum.Hour)
                        .Append(":")
                        .Append(Datum.Minute)
                        .Append(":")
                        .Append(Datum.Second)

                    End If

                    .Append("#")

                End If

            End With
        End If


        Return ErgebnisString.ToString

    End Function

End Class
