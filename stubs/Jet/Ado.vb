' Stand-in for ADO (ADODB) and Jet Replication Objects (JRO) as the suite calls them, on the same
' SQLite files as the OleDb stand-in: an ADO connection runs Jet SQL and gives its rows as a
' recordset; JetEngine compacts a database file into a new one.
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite

Namespace ADODB

    Public Class Connection
        Private mCon As OleDb.OleDbConnection
        Private mTrans As OleDb.OleDbTransaction

        Public Property ConnectionString As String = ""

        Public Sub Open()
            mCon = New OleDb.OleDbConnection(ConnectionString)
            mCon.Open()
        End Sub

        Public Sub Close()
            If mCon IsNot Nothing Then mCon.Close()
        End Sub

        ''' <summary>Runs one statement; a SELECT's rows come back in the recordset.</summary>
        Public Function Execute(ByVal CommandText As String, Optional ByRef RecordsAffected As Object = Nothing) As Recordset
            Dim cmd As New OleDb.OleDbCommand(CommandText, mCon)
            Using r As OleDb.OleDbDataReader = cmd.ExecuteReader()
                Execute = New Recordset(r)
                RecordsAffected = r.RecordsAffected
            End Using
        End Function

        Public Function BeginTrans() As Integer
            mTrans = mCon.BeginTransaction(IsolationLevel.ReadCommitted)
            Return 1
        End Function

        Public Sub CommitTrans()
            mTrans.Commit()
        End Sub

        Public Sub RollbackTrans()
            mTrans.Rollback()
        End Sub
    End Class

    Public Class Command
        Public Property CommandText As String = ""
    End Class

    ''' <summary>The rows of a statement, read at once; Fields are those of the current row.</summary>
    Public Class Recordset
        Private ReadOnly mRows As New List(Of Object())
        Private ReadOnly mNames As New List(Of String)
        Private mPos As Integer = 0

        Friend Sub New(ByVal r As OleDb.OleDbDataReader)
            For i As Integer = 0 To r.FieldCount - 1
                mNames.Add(r.GetName(i))
            Next
            While r.FieldCount > 0 AndAlso r.Read()
                Dim row(r.FieldCount - 1) As Object
                r.GetValues(row)
                mRows.Add(row)
            End While
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return mPos >= mRows.Count
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(mNames, If(EOF, Nothing, mRows(mPos)))
            End Get
        End Property

        Public Sub MoveNext()
            mPos += 1
        End Sub

        Public Sub Close()
            mRows.Clear()
        End Sub
    End Class

    Public Class Fields
        Private ReadOnly mNames As List(Of String)
        Private ReadOnly mRow As Object()

        Friend Sub New(ByVal names As List(Of String), ByVal row As Object())
            mNames = names
            mRow = row
        End Sub

        ''' <summary>A field by position or by name.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Dim i As Integer = If(TypeOf Index Is String, mNames.FindIndex(Function(n) String.Equals(n, CStr(Index), StringComparison.OrdinalIgnoreCase)), CInt(Index))
                If mRow Is Nothing Then Throw New COMException("Either BOF or EOF is True, or the current record has been deleted.")
                Return New Field(mNames(i), mRow(i))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return mNames.Count
            End Get
        End Property
    End Class

    Public Class Field
        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As Object

        Friend Sub New(ByVal name As String, ByVal value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
    End Class

End Namespace

Namespace JRO

    Public Interface IJetEngine
        Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
        Sub RefreshCache(ByVal Connection As Object)
    End Interface

    Public Class JetEngine
        Implements IJetEngine

        ''' <summary>Writes a compacted copy of the source file under the destination's name, which must not exist yet.</summary>
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String) Implements IJetEngine.CompactDatabase
            Dim provider As String = ""
            Dim source As String = JetSql.FixPath(JetSql.DataFile(SourceConnection, provider))
            Dim dest As String = JetSql.DataFile(Destconnection, provider)
            If Not IO.File.Exists(source) Then Throw New COMException("Could not find file '" & source & "'.", &H80004005)
            If IO.File.Exists(dest) Then Throw New COMException("Database already exists.", &H80004005)
            Try
                Using con As SqliteConnection = JetSql.OpenFile(source), c As New SqliteCommand("VACUUM INTO @f", con)
                    c.Parameters.AddWithValue("@f", dest)
                    c.ExecuteNonQuery()
                End Using
            Catch ex As SqliteException
                Throw New COMException(ex.Message, &H80004005)
            End Try
        End Sub

        ''' <summary>
        ''' Jet kept pages of other connections' writes in a cache; SQLite reads what is committed at
        ''' once, so there is nothing to refresh.
        ''' </summary>
        Public Sub RefreshCache(ByVal Connection As Object) Implements IJetEngine.RefreshCache
        End Sub
    End Class

End Namespace
