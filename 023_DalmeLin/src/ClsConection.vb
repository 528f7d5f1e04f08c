' Wraps one OLE DB connection with a shared command and data adapter for reading, writing and
' transactions, and builds SQL text by splicing values into placeholder markers. The constructor
' picks SQL Server or Jet handling from the provider name. For SQL Server it also opens the
' connection once to read the session date order, which SQLDateTimeTest uses later. Callers must
' call OpenConection before ReaderRead or the Execute methods, because only it binds mCommand to
' the connection. TransactionStart attaches the transaction to mCommand and sets mIsTransaction,
' which the table-filling methods read to attach it to their own commands.
Imports System.Text

Friend Class ClsConection
    ''' <summary>
    ''' Created only in the constructors from the connection string current at that moment; it is
    ''' opened and closed many times but not replaced.
    ''' </summary>
    Private mConection As OleDb.OleDbConnection
    ''' <summary>
    ''' Reused by TableRead and DatasetFromXML; each call gives it a fresh SelectCommand.
    ''' </summary>
    Private mDataAdapter As New OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Shared by ReaderRead and all Execute methods; each call swaps only CommandText, so the
    ''' connection and transaction set by OpenConection and TransactionStart carry over.
    ''' </summary>
    Private mCommand As New OleDb.OleDbCommand

    Private myTrans As OleDb.OleDbTransaction
    ''' <summary>
    ''' Snapshot of the connection state taken in OpenConection and CloseConection; nothing else
    ''' refreshes it.
    ''' </summary>
    Private mStatus As ConnectionState
    Private mConString As String = ""
    Private mIsTransaction As Boolean = False
    ''' <summary>
    ''' Row count returned by the last TableRead fill; DatasetFromXML leaves it unchanged.
    ''' </summary>
    Private mLastFillCount As Integer = 0
    ''' <summary>
    ''' Chooses SQL Server literals (1 for true, quoted dates) over Jet literals (-1 for true,
    ''' #month/day/year#); False unless the provider or connection string points to SQL Server.
    ''' </summary>
    Private mSQLServer As Boolean = False

    ''' <summary>
    ''' Date order text such as dmy, mdy or ymd; any other value, including Nothing, makes
    ''' SQLDateTimeTest write no date part for SQL Server.
    ''' </summary>
    Private mSQLDateFormat As String


    ''' <summary>
    ''' Reads the date order of the session language from master, then switches back to the original
    ''' database. It runs whenever the connection reports a database name; otherwise mSQLDateFormat
    ''' keeps no value. This method opens and closes the connection itself.
    ''' </summary>
    Private Sub TestDateformat()
        'Den Server im Master auswerten
        OpenConection()
        Dim dBase As String = mConection.Database

        If Not String.IsNullOrEmpty(dBase) Then
            mConection.ChangeDatabase("master")
            Dim SQL As String = "SELECT dateformat FROM sys.syslanguages WHERE name = @@LANGUAGE"
            mCommand.CommandText = SQL
            ' ExecuteScalar returns Nothing when no language row matches, and CStr of Nothing
            ' stays Nothing, so no date order is set.
            mSQLDateFormat = CStr(mCommand.ExecuteScalar)
            mConection.ChangeDatabase(dBase)
        End If
        CloseConection()
    End Sub

    ''' <summary>
    ''' The provider test runs before TestDateformat, so only SQL Server connections query master;
    ''' the connection is closed again when the constructor returns.
    ''' </summary>
    Public Sub New(ByVal ConectionString As String)
        MyBase.New()
        mConString = ConectionString
        mConection = New OleDb.OleDbConnection(mConString)

        ' Example: provider SQLOLEDB gives True, Microsoft.Jet.OLEDB contains .Jet. and gives
        ' False, and any other provider keeps the False default.
        If InStr(mConection.Provider, "SQLOLEDB") > 0 Then mSQLServer = True Else If InStr(mConection.Provider, ".Jet.") > 0 Then mSQLServer = False

        If mSQLServer Then TestDateformat()

    End Sub

    ''' <summary>
    ''' Builds a connection from the empty string; setting ConectionString later updates only the
    ''' stored text and flag, not this connection object.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mConection = New OleDb.OleDbConnection(mConString)
    End Sub

#Region "OleDB RW"

    ''' <summary>
    ''' The reader runs on mCommand, so the connection must already be open, and it joins a running
    ''' transaction because TransactionStart sets mCommand.Transaction.
    ''' </summary>
    Friend Function ReaderRead(ByVal SQL As String) As OleDb.OleDbDataReader
        mCommand.CommandText = SQL
        ReaderRead = mCommand.ExecuteReader()
    End Function

    ''' <summary>
    ''' Closing the reader frees the connection for the next command run through mCommand.
    ''' </summary>
    Friend Sub ReaderClos(ByVal Reader As OleDb.OleDbDataReader)
        Reader.Close()
    End Sub

#End Region

#Region "OleDB R"

    ''' <summary>
    ''' Appends the query rows to the existing table named TabellenName in dts and returns the same
    ''' DataSet; that table must already exist. The adapter opens and closes the connection itself
    ''' if it is closed.
    ''' </summary>
    Friend Function DatasetFromXML(ByVal dts As DataSet, ByVal TabellenName As String, ByVal SQL As String) As DataSet
        mDataAdapter.SelectCommand = New OleDb.OleDbCommand(SQL, mConection)
        ' OleDb refuses to run a command on a connection with a pending transaction unless the
        ' command carries it, so the new command gets myTrans.
        If mIsTransaction Then mDataAdapter.SelectCommand.Transaction = myTrans
        mDataAdapter.Fill(dts.Tables(TabellenName))
        Return dts
    End Function

    ''' <summary>
    ''' Returns a new table named TableName holding the result; mLastFillCount gets the number of
    ''' rows added, 0 for an empty result.
    ''' </summary>
    Friend Function TableRead(ByVal TableName As String, ByVal SQL As String, Optional ByVal Schema As Boolean = False) As DataTable
        TableRead = New DataTable(TableName)
        mDataAdapter.SelectCommand = New OleDb.OleDbCommand(SQL, mConection)
        If mIsTransaction Then mDataAdapter.SelectCommand.Transaction = myTrans
        mLastFillCount = mDataAdapter.Fill(TableRead)
        ' FillSchema runs after Fill and adds key and column constraint information from the
        ' source to the already filled table.
        If Schema Then mDataAdapter.FillSchema(TableRead, SchemaType.Source)
    End Function

#End Region

#Region "OleDB Schreib W"
    ''' <summary>
    ''' Needs the connection opened by OpenConection; the statement joins any running transaction
    ''' through mCommand.
    ''' </summary>
    Friend Sub ExecuteNQ(ByVal SQL As String)
        mCommand.CommandText = SQL
        mCommand.ExecuteNonQuery()
    End Sub

    Friend Function ExecuteQKey(ByVal SQL As String) As Integer
        mCommand.CommandText = SQL
        mCommand.ExecuteNonQuery()
        mCommand.CommandText = "SELECT @@IDENTITY;"
        ExecuteQKey = CInt(mCommand.ExecuteScalar)
    End Function

    ''' <summary>
    ''' Gives an empty string for DBNull and for Nothing (no row), so the caller receives text in
    ''' both cases.
    ''' </summary>
    Friend Function ExecuteSCString(ByVal SQL As String) As String
        ExecuteSCString = ""
        mCommand.CommandText = SQL
        Dim Wert As Object = mCommand.ExecuteScalar
        If Not IsDBNull(Wert) Then ExecuteSCString = CStr(Wert)
        If ExecuteSCString Is Nothing Then ExecuteSCString = ""
    End Function

    ''' <summary>
    ''' DBNull leaves the default 0; a query with no row returns Nothing, which CInt turns into 0,
    ''' so both cases give 0.
    ''' </summary>
    Friend Function ExecuteSCInt(ByVal SQL As String) As Integer
        mCommand.CommandText = SQL
        Dim Wert As Object = mCommand.ExecuteScalar
        If Not IsDBNull(Wert) Then ExecuteSCInt = CInt(Wert)
    End Function

    ''' <summary>
    ''' Same rules as ExecuteSCInt: DBNull and no row both give 0.
    ''' </summary>
    Friend Function ExecuteSCDbl(ByVal SQL As String) As Double
        mCommand.CommandText = SQL
        Dim Wert As Object = mCommand.ExecuteScalar
        If Not IsDBNull(Wert) Then ExecuteSCDbl = CDbl(Wert)
    End Function

#End Region

#Region "Transaction Functions"

    ''' <summary>
    ''' Starts a read-committed transaction on the open connection and ties it to mCommand. The
    ''' Boolean result is never assigned and so is False; IsTransaction reports whether a
    ''' transaction began.
    ''' </summary>
    Friend Function TransactionStart() As Boolean
        Try
            myTrans = mConection.BeginTransaction(IsolationLevel.ReadCommitted)
            mCommand.Transaction = myTrans
            mIsTransaction = True
        Catch
            mIsTransaction = False
        End Try
    End Function
    ''' <summary>
    ''' Commits, and rolls back if the commit throws; mIsTransaction is cleared either way. Without
    ''' a running transaction it does nothing.
    ''' </summary>
    Friend Function TransactionEnde() As Boolean
        If mIsTransaction Then
            Try
                myTrans.Commit()
            Catch
                myTrans.Rollback()
            Finally
                mIsTransaction = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Rolls back and clears the flag only when a transaction is running; otherwise it does
    ''' nothing.
    ''' </summary>
    Friend Function TransactionRollBack() As Boolean
        If mIsTransaction Then
            myTrans.Rollback()
            mIsTransaction = False
        End If
    End Function

#End Region

#Region "Close und Open Connecions"
    ''' <summary>
    ''' Closes the connection and disposes mCommand, then records the resulting state in mStatus.
    ''' </summary>
    Friend Sub CloseConection()
        If Not IsNothing(mConection) Then mConection.Close()
        If Not IsNothing(mCommand) Then mCommand.Dispose()
        mStatus = mConection.State
    End Sub

    ''' <summary>
    ''' Must run before ReaderRead and the Execute methods because it binds mCommand to the
    ''' connection.
    ''' </summary>
    Friend Sub OpenConection()
        mConection.Open()
        mCommand.Connection = mConection
        mStatus = mConection.State
    End Sub

#End Region

#Region "Properties"

    Public Property ConectionString() As String
        Get
            Return mConString
        End Get
        Set(ByVal vNewValue As String)
            mConString = vNewValue
            ' The Jet test ignores case but the SQL test does not; a string matching neither
            ' leaves mSQLServer as it was, and mConection is not rebuilt here.
            If ConectionString.ToUpper.IndexOf("JET.") > -1 Then mSQLServer = False Else If ConectionString.IndexOf("SQL") > -1 Then mSQLServer = True

        End Set
    End Property

    Public ReadOnly Property LastFillCount() As Integer
        Get
            Return mLastFillCount
        End Get
    End Property

    Public ReadOnly Property IsTransaction() As Boolean
        Get
            Return mIsTransaction
        End Get
    End Property

    Public Property IsSQLServer() As Boolean
        Get
            Return mSQLServer
        End Get
        Set(ByVal vNewValue As Boolean)
            ' Overrides the detected provider and so changes the boolean and date literals written
            ' by ImplantSQL and SQLDateTimeTest.
            mSQLServer = vNewValue
        End Set
    End Property

    Public ReadOnly Property Status() As ConnectionState
        Get
            Status = mStatus
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Replaces each marker of exactly one character between braces with the next entry of values,
    ''' in order: {$} quoted text with doubled single quotes, {#} integer, {%} single, {€} decimal,
    ''' {§} date with time, {@} date only, {!} boolean. Example: ImplantSQL("a={$} AND b={#}",
    ''' "O'Hara", 5) gives a='O''Hara' AND b=5. values needs one entry per recognised marker, or the
    ''' indexing throws.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThrough()>
    Public Function ImplantSQL(ByVal Text As String, ParamArray values As Object()) As String
        If ClsFuncLib.IsLeerStr(Text) Then Return ""
        Dim str As New System.Text.StringBuilder(Text, Text.Length * 2)
        Dim ind As Integer = 0
        Dim ind2 As Integer = 0
        Dim zu_ersetzen As String = ""
        Dim l As Integer = 0
        Dim nummer As Integer = -1
        Dim s As String
        Dim ersetzt As Boolean = False
        ' InStr positions are 1-based, while the StringBuilder calls below use ind - 1.
        ind = 1

        Do
            ' The text is read again on each pass because earlier replacements shifted positions.
            s = str.ToString
            ind2 = 0
            ind = InStr(ind, s, "{", CompareMethod.Binary)
            Dim sb As New StringBuilder
            With sb
                If ind > 0 Then
                    ind2 = InStr(ind + 1, s, "}", CompareMethod.Binary)

                    ' Only a single character between braces counts as a marker, so {} and {10}
                    ' are left as they are.
                    If ind2 > 0 And ind2 = ind + 2 Then
                        nummer += 1
                        ersetzt = False
                        zu_ersetzen = Mid(s, ind + 1, ind2 - ind - 1)
                        ' l is 3: the marker character plus both braces.
                        l = Len(zu_ersetzen) + 2
                        Select Case zu_ersetzen
                            Case "$" ' String
                                .Append(values(nummer))
                                .Replace("'", "''")
                                .Insert(0, "'")
                                .Append("'")
                                ersetzt = True
                            Case "#", "%", "€" ' Zahlen
                                ' Comparing the value by reference with CStr of itself picks out
                                ' values that are already strings; other types take the Else
                                ' branch.
                                If values(nummer) Is CStr(values(nummer)) Then
                                    Dim tstr As String = CType(values(nummer), String)
                                    tstr = ClsFuncLib.ClearNumericStringToFload(tstr)
                                    If IsNumeric(tstr) Then
                                        If zu_ersetzen = "€" Then
                                            .Append(CDec(tstr))
                                        ElseIf zu_ersetzen = "%" Then
                                            .Append(CSng(tstr))
                                        ElseIf zu_ersetzen = "#" Then
                                            tstr = ClsFuncLib.ClearNumericStringToInt(tstr)
                                            .Append(CInt(tstr))
                                        End If
                                        ' Decimal commas from the current culture become dots so
                                        ' the number reads as a SQL literal, e.g. 3,5 becomes 3.5.
                                        .Replace(",", ".")
                                    Else
                                        ' An empty string after cleaning writes 0; other
                                        ' non-numeric text writes the word ERROR into the SQL.
                                        If tstr.Length = 0 Then
                                            .Append("0")
                                        Else
                                            .Append("ERROR")
                                        End If
                                    End If

                                Else
                                    If IsNumeric(values(nummer)) Then
                                        If zu_ersetzen = "€" Then
                                            .Append(CDec(values(nummer)))
                                        ElseIf zu_ersetzen = "%" Then
                                            .Append(CSng(values(nummer)))
                                        ElseIf zu_ersetzen = "#" Then
                                            .Append(CInt(values(nummer)))
                                        End If
                                        .Replace(",", ".")
                                    Else
                                        .Append("ERROR")
                                    End If
                                End If
                                ersetzt = True
                            Case "§" ' Datum
                                If IsDate(values(nummer)) Then
                                    ' MinDatum and non-date values both become NULL.
                                    If CDate(values(nummer)) = MinDatum Then
                                        .Append("NULL")
                                    Else
                                        .Append(SQLDateTimeTest(CDate(values(nummer)), False))
                                    End If
                                Else
                                    .Append("NULL")
                                End If

                                ersetzt = True
                            Case "@" ' Datum
                                If IsDate(values(nummer)) Then
                                    If CDate(values(nummer)) = MinDatum Then
                                        .Append("NULL")
                                    Else
                                        .Append(SQLDateTimeTest(CDate(values(nummer)), True))
                                    End If
                                Else
                                    .Append("NULL")
                                End If
                                ersetzt = True
                            Case "!" 'Boolean
                                ' True is 1 for SQL Server and -1 for Jet, and false is 0 for
                                ' both; CBool throws for values it cannot convert.
                                If CBool(values(nummer)) Then
                                    If mSQLServer Then
                                        .Append("1")
                                    Else
                                        .Append("-1")
                                    End If
                                Else
                                    .Append("0")
                                End If

                                ersetzt = True
                        End Select
                        If ersetzt Then
                            str.Remove(ind - 1, l)
                            str.Insert(ind - 1, sb)
                        Else
                            ' An unknown marker character consumes no value, so the counter steps
                            ' back.
                            nummer -= 1
                        End If
                        ' Scanning resumes after the inserted text, so braces inside a value are
                        ' not read as markers; with nothing inserted it moves one place on.
                        ind = ind + Math.Max(1, sb.Length)

                    Else
                        ind = ind + 1
                    End If
                End If
            End With
        Loop While ind > 0

        ImplantSQL = str.ToString
    End Function

    ''' <summary>
    ''' For SQL Server writes a quoted date in the order read by TestDateformat, using
    ''' Cnf.DateSeparator and Cnf.TimeSeparator; for Jet writes #month/day/year#. Parts are not
    ''' zero-padded, so minute 7 appears as 7, and onlyDate leaves out the time.
    ''' </summary>
    Public Function SQLDateTimeTest(ByVal Datum As Date, ByVal onlyDate As Boolean) As String
        Dim sb As New StringBuilder
        If IsDate(Datum) Then
            With sb

                If mSQLServer Then
                    .Append("'")
                    ' A date order other than dmy, mdy or ymd writes no date part, leaving only
                    ' the quotes and any time.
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
        Return sb.ToString
    End Function

End Class
