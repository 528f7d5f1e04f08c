' Stand-in for the Jet engine's OLE DB provider (System.Data.OleDb with Microsoft.Jet.OLEDB.4.0) on
' SQLite through Mono.Data.Sqlite. The classes keep their OleDb names and sit in the module OleDb of
' the global namespace: a part that references this assembly binds OleDbConnection (before its
' Imports System.Data.OleDb) as well as OleDb.OleDbConnection to them.
Imports System.Data.Common
Imports System.Globalization
Imports Mono.Data.Sqlite

''' <summary>
''' Every command runs through the connection's Live(), which gives the SqliteConnection held in
''' Inner and throws while the connection is closed. The connection also holds the one open
''' transaction in Trans; OleDbTransaction starts and ends an undo log on that connection through
''' JetSql. Each execute builds a fresh SqliteCommand from translated text, with Date and Boolean
''' parameters converted. An OleDbDataReader owns that command, disposes it on Close, and closes the
''' connection when CloseConnection was asked for. Fail turns SQLite and date-format errors into
''' OleDbException at each entry point.
''' </summary>
Public Module OleDb

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    End Class

    ''' <summary>What the engine reports: a statement it can't run, a file it can't find.</summary>
    Public NotInheritable Class OleDbException
        Inherits DbException
        Friend Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
            ' Every error carries this one HResult and has no Errors collection, unlike the
            ' library's OleDbException, whose Errors list holds each provider error.
            HResult = &H80004005
        End Sub
    End Class

    ''' <summary>SQLite's errors (and a date literal that is no date) as the engine's.</summary>
    Friend Function Fail(ByVal ex As Exception) As Exception
        If TypeOf ex Is SqliteException OrElse TypeOf ex Is FormatException Then Return New OleDbException(ex.Message, ex)
        Return ex
    End Function

    Public NotInheritable Class OleDbConnection
        Inherits DbConnection
        Private mConString As String = ""
        Private mProvider As String = ""
        Private mFile As String = ""
        Friend Inner As SqliteConnection
        Friend Trans As OleDbTransaction

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return mConString
            End Get
            Set(ByVal value As String)
                mConString = If(value, "")
                mFile = JetSql.DataFile(mConString, mProvider)
            End Set
        End Property

        Public ReadOnly Property Provider As String
            Get
                Return mProvider
            End Get
        End Property

        ''' <summary>A Jet database is one file; it has no database name of its own.</summary>
        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return mFile
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return If(Inner Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        ''' <summary>Opens the file; one that doesn't exist yet is made from its schema script.</summary>
        Public Overrides Sub Open()
            If Inner IsNot Nothing Then Return
            If mFile = "" Then Throw New InvalidOperationException("The ConnectionString property has not been initialized.")
            Dim file As String = JetSql.FixPath(mFile)
            ' The library's provider fails with an OleDbException when the data file is missing.
            ' Here the file is made instead, so a wrong path gives a new database rather than an
            ' error.
            If Not IO.File.Exists(file) Then JetSql.CreateFromScript(file)
            Try
                Inner = JetSql.OpenFile(file)
            Catch ex As Exception
                Throw Fail(ex)
            End Try
        End Sub

        ''' <summary>A transaction still open is rolled back, as the engine does.</summary>
        Public Overrides Sub Close()
            If Inner Is Nothing Then Return
            If Trans IsNot Nothing Then Trans.Rollback()
            Inner.Dispose()
            Inner = Nothing
        End Sub

        ''' <summary>There is no other database in a Jet file to change to.</summary>
        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
        End Sub

        Friend Function Live() As SqliteConnection
            If Inner Is Nothing Then Throw New InvalidOperationException("The command requires an open and available Connection. The connection's current state is closed.")
            Return Inner
        End Function

        Public Shadows Function BeginTransaction(ByVal isolationLevel As IsolationLevel) As OleDbTransaction
            Return CType(BeginDbTransaction(isolationLevel), OleDbTransaction)
        End Function

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            If Trans IsNot Nothing Then Throw New InvalidOperationException("OleDbConnection does not support parallel transactions.")
            Try
                Trans = New OleDbTransaction(Me, isolationLevel)
            Catch ex As Exception
                Throw Fail(ex)
            End Try
            Return Trans
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function

        ''' <summary>OleDbSchemaGuid.Tables: the file's tables, restricted by name (3rd) and type (4th).</summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            ' The library answers many schema GUIDs, and its Tables rowset has further columns
            ' such as TABLE_GUID, DESCRIPTION, DATE_CREATED and DATE_MODIFIED. Here there are four
            ' columns, system tables are left out, and the catalog and schema restrictions (1st
            ' and 2nd) are ignored.
            If schema <> OleDbSchemaGuid.Tables Then Throw New ArgumentException("Only OleDbSchemaGuid.Tables is known.")
            Dim dt As New DataTable("Tables")
            For Each n As String In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE"}
                dt.Columns.Add(n, GetType(String))
            Next
            Using c As New SqliteCommand("SELECT name, type FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite%' ORDER BY name", Live())
                Using r As SqliteDataReader = c.ExecuteReader()
                    While r.Read()
                        Dim row As Object() = {DBNull.Value, DBNull.Value, r.GetString(0), If(r.GetString(1) = "view", "VIEW", "TABLE")}
                        Dim fits As Boolean = True
                        For i As Integer = 2 To Math.Min(3, If(restrictions, {}).Length - 1)
                            If restrictions(i) IsNot Nothing AndAlso Not String.Equals(CStr(restrictions(i)), CStr(row(i)), StringComparison.OrdinalIgnoreCase) Then fits = False
                        Next
                        If fits Then dt.Rows.Add(row)
                    End While
                End Using
            End Using
            Return dt
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>
    ''' Jet lets other connections and processes write while a transaction is open; SQLite lets one
    ''' writer hold the file at a time. So the statements of a transaction run each on its own, and
    ''' temporary triggers of the connection log the statement that undoes each row they change
    ''' (SQLite's undo/redo technique): Rollback runs the log backwards, Commit drops it. Other
    ''' connections see the rows before the commit; a process that ends inside one keeps them.
    ''' </summary>
    Public NotInheritable Class OleDbTransaction
        Inherits DbTransaction
        Private ReadOnly mCon As OleDbConnection
        Private ReadOnly mLevel As IsolationLevel

        Friend Sub New(ByVal con As OleDbConnection, ByVal level As IsolationLevel)
            mCon = con
            mLevel = level
            JetSql.UndoLogStart(con.Live())
        End Sub

        Public Shadows ReadOnly Property Connection As OleDbConnection
            Get
                Return mCon
            End Get
        End Property

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return mCon
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return mLevel
            End Get
        End Property

        Public Overrides Sub Commit()
            Finish(False)
        End Sub

        Public Overrides Sub Rollback()
            Finish(True)
        End Sub

        Private Sub Finish(ByVal undo As Boolean)
            If mCon.Trans IsNot Me Then Throw New InvalidOperationException("This OleDbTransaction has completed; it is no longer usable.")
            mCon.Trans = Nothing
            Try
                JetSql.UndoLogEnd(mCon.Live(), undo)
            Catch ex As Exception
                Throw Fail(ex)
            End Try
        End Sub
    End Class

    ' The "?" parameters of a command, taken by position.
    Public NotInheritable Class OleDbParameterCollection
        Private ReadOnly mInner As DbParameterCollection

        Friend Sub New(ByVal inner As DbParameterCollection)
            mInner = inner
        End Sub

        ''' <summary>
        ''' The library's collection is a full DbParameterCollection whose AddWithValue returns an
        ''' OleDbParameter. This one has three members and returns a SqliteParameter typed as
        ''' DbParameter.
        ''' </summary>
        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As DbParameter
            Dim p As New SqliteParameter With {.Value = value} ' by position: the name is not kept
            mInner.Add(p)
            Return p
        End Function

        Public Sub Clear()
            mInner.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mInner.Count
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each run translates the Jet text and runs it as a new SQLite command on the connection, so a
    ''' reader still open from an earlier run stays readable. The transaction is the connection's,
    ''' so Transaction needs no passing on.
    ''' </summary>
    Public NotInheritable Class OleDbCommand
        Inherits DbCommand
        Private mText As String = ""
        Private mCon As OleDbConnection
        Private mTrans As OleDbTransaction
        Private mTimeout As Integer = 30
        Private mParameters As SqliteParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection)
            mText = commandText
            mCon = connection
        End Sub

        Public Overrides Property CommandText As String
            Get
                Return mText
            End Get
            Set(ByVal value As String)
                mText = If(value, "")
            End Set
        End Property

        Public Overrides Property CommandTimeout As Integer
            Get
                Return mTimeout
            End Get
            Set(ByVal value As Integer)
                mTimeout = value
            End Set
        End Property

        ''' <summary>
        ''' This always reads Text and the setter drops the value, where the library also runs
        ''' StoredProcedure and TableDirect commands.
        ''' </summary>
        Public Overrides Property CommandType As CommandType
            Get
                Return CommandType.Text
            End Get
            Set(ByVal value As CommandType)
            End Set
        End Property

        Public Overrides Property DesignTimeVisible As Boolean

        Public Overrides Property UpdatedRowSource As UpdateRowSource

        Public Shadows Property Connection As OleDbConnection
            Get
                Return mCon
            End Get
            Set(ByVal value As OleDbConnection)
                mCon = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return mCon
            End Get
            Set(ByVal value As DbConnection)
                mCon = CType(value, OleDbConnection)
            End Set
        End Property

        ''' <summary>
        ''' The library throws when a command runs on a connection with a pending transaction and
        ''' this property is not set to that transaction. Here the value is kept but never checked.
        ''' </summary>
        Public Shadows Property Transaction As OleDbTransaction
            Get
                Return mTrans
            End Get
            Set(ByVal value As OleDbTransaction)
                mTrans = value
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return mTrans
            End Get
            Set(ByVal value As DbTransaction)
                mTrans = CType(value, OleDbTransaction)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return New OleDbParameterCollection(DbParameterCollection)
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                If mParameters Is Nothing Then mParameters = New SqliteCommand().Parameters
                Return mParameters
            End Get
        End Property

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New SqliteParameter()
        End Function

        Public Overrides Sub Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        Private Function NewCommand() As SqliteCommand
            If mCon Is Nothing Then Throw New InvalidOperationException("The Connection property has not been initialized.")
            Dim con As SqliteConnection = mCon.Live()
            Dim c As New SqliteCommand(JetSql.Translate(mText, con), con)
            c.CommandTimeout = mTimeout
            ' "?" parameters by position, with dates and booleans stored as the translated literals are.
            If mParameters IsNot Nothing Then
                For Each p As SqliteParameter In mParameters
                    Dim v As Object = p.Value
                    If TypeOf v Is Date Then v = CDate(v).ToString(JetSql.DateFormat, Globalization.CultureInfo.InvariantCulture)
                    If TypeOf v Is Boolean Then v = If(CBool(v), -1, 0)
                    c.Parameters.Add(New SqliteParameter With {.Value = v})
                Next
            End If
            Return c
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Try
                Using c As SqliteCommand = NewCommand()
                    Return c.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                Throw Fail(ex)
            End Try
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using r As OleDbDataReader = ExecuteReader()
                If r.FieldCount > 0 AndAlso r.Read() Then Return r.GetValue(0)
            End Using
            Return Nothing
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Shadows Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
            Return CType(ExecuteDbDataReader(behavior), OleDbDataReader)
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Dim c As SqliteCommand = Nothing
            Try
                c = NewCommand()
                ' No key information (FillSchema sets no key); closing the connection is done here.
                Dim r As SqliteDataReader = c.ExecuteReader(behavior And Not (CommandBehavior.KeyInfo Or CommandBehavior.CloseConnection))
                Return New OleDbDataReader(c, r, If((behavior And CommandBehavior.CloseConnection) <> 0, mCon, Nothing))
            Catch ex As Exception
                If c IsNot Nothing Then c.Dispose()
                Throw Fail(ex)
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Gives each column's value in the type Jet gives for its declared type (DateTime, Boolean,
    ''' Byte, Int16, Int32, Single, Double, Decimal, String); the typed getters convert.
    ''' </summary>
    Public NotInheritable Class OleDbDataReader
        Inherits DbDataReader
        Private ReadOnly mCommand As SqliteCommand
        Private ReadOnly mReader As SqliteDataReader
        Private ReadOnly mCloseConnection As OleDbConnection
        Private ReadOnly mTypes As New Dictionary(Of Integer, Type)

        Friend Sub New(ByVal command As SqliteCommand, ByVal reader As SqliteDataReader, ByVal closeConnection As OleDbConnection)
            mCommand = command
            mReader = reader
            mCloseConnection = closeConnection
        End Sub

        ''' <summary>The Jet type of the column's declared type; Nothing for an expression.</summary>
        Private Function JetType(ByVal ordinal As Integer) As Type
            If Not mTypes.ContainsKey(ordinal) Then mTypes(ordinal) = JetSql.DeclaredType(mReader.GetDataTypeName(ordinal))
            Return mTypes(ordinal)
        End Function

        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Dim v As Object
            Try
                v = mReader.GetValue(ordinal)
            Catch ex As FormatException
                ' a text that is no date, in a date column
                Return DBNull.Value
            End Try
            Return JetSql.ToJet(v, JetType(ordinal))
        End Function

        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Dim t As Type = JetType(ordinal)
            If t IsNot Nothing Then Return t
            t = mReader.GetFieldType(ordinal)
            Return If(t Is GetType(Long), GetType(Integer), t)
        End Function

        Public Overrides Function Read() As Boolean
            Try
                Return mReader.Read()
            Catch ex As Exception
                Throw Fail(ex)
            End Try
        End Function

        Public Overrides Function NextResult() As Boolean
            mTypes.Clear()
            Return mReader.NextResult()
        End Function

        Public Overrides Sub Close()
            If mReader.IsClosed Then Return
            mReader.Close()
            mCommand.Dispose()
            If mCloseConnection IsNot Nothing Then mCloseConnection.Close()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return mReader.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return mReader.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return mReader.RecordsAffected
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return mReader.FieldCount
            End Get
        End Property

        Default Public Overloads Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overloads Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return mReader.GetName(ordinal)
        End Function

        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return mReader.GetOrdinal(name)
        End Function

        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return mReader.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return GetValue(ordinal) Is DBNull.Value
        End Function

        Public Overrides Function GetValues(ByVal values As Object()) As Integer
            Dim n As Integer = Math.Min(values.Length, FieldCount)
            For i As Integer = 0 To n - 1
                values(i) = GetValue(i)
            Next
            Return n
        End Function

        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return Convert.ToByte(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return Convert.ToInt16(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return Convert.ToInt32(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return Convert.ToInt64(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return Convert.ToSingle(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return Convert.ToDouble(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
            Dim v As Object = GetValue(ordinal)
            If TypeOf v Is String Then Return Date.Parse(CStr(v), CultureInfo.InvariantCulture)
            Return Convert.ToDateTime(v, CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return CStr(GetValue(ordinal))
        End Function

        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return GetString(ordinal)(0)
        End Function

        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return mReader.GetGuid(ordinal)
        End Function

        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer As Byte(), ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return mReader.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer As Char(), ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return mReader.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function

        ''' <summary>Names and Jet types only, without keys: DataAdapter.FillSchema adds no key.</summary>
        Public Overrides Function GetSchemaTable() As DataTable
            Dim dt As New DataTable("SchemaTable")
            dt.Columns.Add("ColumnName", GetType(String))
            dt.Columns.Add("ColumnOrdinal", GetType(Integer))
            dt.Columns.Add("ColumnSize", GetType(Integer))
            dt.Columns.Add("DataType", GetType(Type))
            dt.Columns.Add("AllowDBNull", GetType(Boolean))
            ' ColumnSize is always -1 and AllowDBNull always True, where the library reports size,
            ' nullability and precision for each field.
            For i As Integer = 0 To FieldCount - 1
                dt.Rows.Add(GetName(i), i, -1, GetFieldType(i), True)
            Next
            Return dt
        End Function
    End Class

    ''' <summary>
    ''' Only the parameterless constructor exists and only SelectCommand is typed. The library's
    ''' adapter also takes a select text or command with a connection, and types its Insert, Update
    ''' and Delete commands.
    ''' </summary>
    Public NotInheritable Class OleDbDataAdapter
        Inherits DbDataAdapter

        Public Shadows Property SelectCommand As OleDbCommand
            Get
                Return CType(MyBase.SelectCommand, OleDbCommand)
            End Get
            Set(ByVal value As OleDbCommand)
                MyBase.SelectCommand = value
            End Set
        End Property
    End Class

End Module
