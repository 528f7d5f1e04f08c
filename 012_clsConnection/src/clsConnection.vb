' Wraps SQL Server and OleDb (Jet .mdb) connections behind matching helper methods, and reads and
' writes the encrypted connection list those connections are built from. clsConCFG loads every
' Conn.cfg record into clsconCFGItem objects, copies the first matching one into its own fields,
' and hands itself to a connection constructor, which builds the connection string and opens it.
' Each connection class keeps one shared command; the Execute, Reader and transaction methods all
' run through it, so a transaction started on it covers every later call made with that command.
' TableRead and DatasetFromXML instead create a fresh adapter command per call.
Imports System.Data.OleDb
Imports System.Data.SqlClient


''' <summary>
''' SQL Server connection opened at construction; every query helper overwrites the CommandText of
''' the one shared Cmd, so calls must not overlap (for example, an open reader from ReaderRead while
''' another Execute call runs).
''' </summary>
Friend Class ClsConnectionSQL
    Private mConStr As SqlConnection
    Private daAdapter As New SqlDataAdapter
    Private Cmd As New SqlCommand
    Private myTrans As SqlTransaction
    ''' <summary>
    ''' True between TransactionStart and TransactionEnde or TransactionRollBack; it guards the
    ''' methods against starting a second transaction or committing one that does not exist.
    ''' </summary>
    Private mIsTransaction As Boolean
    ''' <summary>
    ''' Row count from the last TableRead only; no other method changes it.
    ''' </summary>
    Private mLastFillCount As Integer
    ''' <summary>
    ''' Stays Nothing unless TestDateformat ran against one of its four listed databases.
    ''' </summary>
    Private mSQLDateFormat As String
    Private mConString As String
    Private mIsOpen As Boolean = False
    Private iTestFileName As String

    ''' <summary>
    ''' Each query helper stores its SQL text here before running it.
    ''' </summary>
    Private iSQLStringSave As String = ""
    ''' <summary>
    ''' Fallback value ExecuteSCDate returns for NULL or non-date results.
    ''' </summary>
    Private MinDatum As Date = DateSerial(1900, 1, 1)

    ''' <summary>
    ''' Uses the SqlClient "Tables" schema collection of the open connection, one row per table.
    ''' </summary>
    Friend Function SchemaTable() As DataTable
        Return mConStr.GetSchema("Tables")
    End Function


    ''' <summary>
    ''' Builds a key=value string from the config entry, e.g. user "u", database "db", server "srv"
    ''' gives "Password=...;Persist Security Info=True;User ID=u;Initial Catalog=db;Data
    ''' Source=srv"; values are appended as they are, without quoting.
    ''' </summary>
    Friend Sub New(ByVal ConCfg As clsConCFG)
        Dim sb As New System.Text.StringBuilder
        With sb
            .Append("Password=")
            .Append(ConCfg.DBPW)
            .Append(";")
            .Append("Persist Security Info=True")
            .Append(";")
            .Append("User ID=")
            .Append(ConCfg.DBUser)
            .Append(";")
            .Append("Initial Catalog=")
            .Append(ConCfg.DBDatenbank)
            .Append(";")
            .Append("Data Source=")
            .Append(ConCfg.DBServer)
        End With

        mConString = sb.ToString

        mConStr = New SqlConnection(mConString)
        ' The connection is opened right here, so a failed login throws from the constructor and
        ' no object is returned.
        mConStr.Open()
        Cmd.Connection = mConStr
        mIsOpen = True
        ' Must run after Open, since it executes a query and reads mConStr.Database.
        TestDateformat()
    End Sub

    ''' <summary>
    ''' For four named databases only, the current language's date format is fetched from master and
    ''' kept in mSQLDateFormat; any other database leaves it Nothing.
    ''' </summary>
    Private Sub TestDateformat()
        Dim StartDB As String
        Dim strSQL As String
        StartDB = mConStr.Database
        If mConStr.Database.ToUpper = "RESIGO" Or mConStr.Database.ToUpper = "ZENLAZO16" Or mConStr.Database.ToUpper = "LIZENZ" Or mConStr.Database.ToUpper = "LIZENZNEU" Then
            'Datenbank umschalten
            mConStr.ChangeDatabase("master")
            ' @@LANGUAGE is the session language, so the result matches the format this connection
            ' uses to parse date strings.
            strSQL = "SELECT dateformat FROM sys.syslanguages WHERE name = @@LANGUAGE"
            Cmd.CommandText = strSQL
            mSQLDateFormat = CStr(Cmd.ExecuteScalar())
            ' Switches back so later calls run against the database the connection was built for.
            mConStr.ChangeDatabase(StartDB)
        End If
    End Sub
    ''' <summary>
    ''' Replaces the current database from a backup file at Path; the connection moves to master
    ''' first because a database cannot be dropped or restored while this connection uses it.
    ''' </summary>
    Friend Sub RestoreDatabase(ByVal Path As String)
        Dim StartDB As String
        Dim strSQL As String
        StartDB = mConStr.Database
        ' For this one name the backup is restored over the existing database without a DROP;
        ' every other name takes the drop-then-restore branch.
        If mConStr.Database.ToUpper = "RESIGO" Then
            'Datenbank umschalten
            mConStr.ChangeDatabase("master")
            strSQL = "RESTORE DATABASE [ResiGo] FROM DISK = @BackupPfad"
            Cmd.CommandText = strSQL
            Cmd.Parameters.Clear()
            Cmd.Parameters.AddWithValue("@BackupPfad", Path)
            Cmd.ExecuteNonQuery()
            Cmd.Parameters.Clear()
            mConStr.ChangeDatabase(StartDB)
        Else
            mConStr.ChangeDatabase("master")
            ' Closing brackets are doubled so a database name like a]b becomes [a]]b] and stays
            ' one identifier.
            strSQL = "DROP DATABASE [" & StartDB.Replace("]", "]]") & "];"
            Cmd.CommandText = strSQL
            Cmd.ExecuteNonQuery()
            strSQL = "RESTORE DATABASE [" & StartDB.Replace("]", "]]") & "] FROM DISK = @BackupPfad"
            Cmd.CommandText = strSQL
            Cmd.Parameters.Clear()
            Cmd.Parameters.AddWithValue("@BackupPfad", Path)
            Cmd.ExecuteNonQuery()
            Cmd.Parameters.Clear()
            mConStr.ChangeDatabase(StartDB)
        End If
    End Sub
    ''' <summary>
    ''' Releases the connection only; Cmd, the adapter and any transaction are not touched here.
    ''' </summary>
    Friend Sub Dispose()
        mConStr.Dispose()
    End Sub

    Public ReadOnly Property SQLDateFormat As String
        Get
            Return mSQLDateFormat
        End Get
    End Property
    ''' <summary>
    ''' Reopens the same connection object; does nothing when no connection was ever created.
    ''' </summary>
    Friend Sub OpenConection()
        If IsNothing(mConStr) Then Exit Sub
        mConStr.Open()
        Cmd.Connection = mConStr
        mIsOpen = True
    End Sub
    ''' <summary>
    ''' Closes the connection and disposes the shared Cmd as well.
    ''' </summary>
    Friend Sub CloseConection()
        If Not IsNothing(mConStr) Then mConStr.Close()
        If Not IsNothing(Cmd) Then Cmd.Dispose()
        mIsOpen = False
    End Sub

    Friend ReadOnly Property IsOpen As Boolean
        Get
            Return mIsOpen
        End Get
    End Property

    ''' <summary>
    ''' The reader runs on the shared Cmd, so the caller must close it (ReaderClos) before the next
    ''' command on this connection.
    ''' </summary>
    Friend Function ReaderRead(ByVal SQL As String) As SqlDataReader
        iSQLStringSave = SQL
        Cmd.CommandText = SQL

        Return Cmd.ExecuteReader
    End Function
    Friend Sub ReaderClos(ByVal Reader As SqlDataReader)
        If Not Reader Is Nothing Then Reader.Close()
    End Sub


    ''' <summary>
    ''' Fills an existing table of dts chosen by TabellenName; the table must already exist in the
    ''' DataSet, and rows are added to any it already holds.
    ''' </summary>
    Friend Function DatasetFromXML(ByVal dts As DataSet, TabellenName As String, ByVal SQL As String) As DataSet
        iSQLStringSave = SQL
        daAdapter.SelectCommand = New SqlCommand(SQL, mConStr)
        daAdapter.Fill(dts.Tables(TabellenName))
        Return dts
    End Function

    ''' <summary>
    ''' Returns a new table named TableName; with Schema True, FillSchema afterwards adds column
    ''' types, keys and constraints from the source.
    ''' </summary>
    Friend Function TableRead(ByVal TableName As String, ByVal SQL As String, Optional ByVal Schema As Boolean = False) As DataTable
        Dim tabelle As DataTable
        iSQLStringSave = SQL
        tabelle = New DataTable(TableName)
        daAdapter.SelectCommand = New SqlCommand(SQL, mConStr)
        mLastFillCount = daAdapter.Fill(tabelle)
        ' Runs after Fill, so the rows are already loaded when the schema information is applied.
        If Schema = True Then daAdapter.FillSchema(tabelle, SchemaType.Source)
        Return tabelle
    End Function

    ''' <summary>
    ''' Returns the number of rows affected, as reported by ExecuteNonQuery.
    ''' </summary>
    Friend Function ExecuteNQ(ByVal SQL As String) As Integer
        iSQLStringSave = SQL
        Cmd.CommandText = SQL
        Return Cmd.ExecuteNonQuery()
    End Function
    Friend Function ExecuteQKey(ByVal SQL As String) As Integer
        iSQLStringSave = SQL
        Cmd.CommandText = SQL
        Cmd.ExecuteNonQuery()
        Cmd.CommandText = "SELECT @@IDENTITY;"

        Return CInt(Cmd.ExecuteScalar())
    End Function
    ''' <summary>
    ''' No row (Nothing) and a NULL column (DBNull) both give "".
    ''' </summary>
    Friend Function ExecuteSCString(ByVal SQL As String) As String
        iSQLStringSave = SQL
        Cmd.CommandText = SQL
        Dim obj As Object = Cmd.ExecuteScalar
        If obj Is DBNull.Value Then Return ""
        If IsNothing(obj) Then Return ""
        Return CStr(obj)
    End Function
    ''' <summary>
    ''' DBNull and non-numeric values give 0; e.g. "12" gives 12, "abc" gives 0.
    ''' </summary>
    Friend Function ExecuteSCInt(ByVal SQL As String) As Integer
        iSQLStringSave = SQL
        Cmd.CommandText = SQL
        Dim obj As Object = Cmd.ExecuteScalar
        If obj Is DBNull.Value Then Return 0
        If IsNumeric(obj) Then
            Return CInt(obj)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' NULL gives False; any other value goes through CBool, so 0 is False and any other number is
    ''' True.
    ''' </summary>
    Friend Function ExecuteSCBool(ByVal SQL As String) As Boolean
        iSQLStringSave = SQL
        Cmd.CommandText = SQL
        Dim obj As Object = Cmd.ExecuteScalar
        If obj Is DBNull.Value Then Return False
        Return CBool(obj)
    End Function
    ''' <summary>
    ''' NULL or any value IsDate rejects gives MinDatum rather than an exception.
    ''' </summary>
    Friend Function ExecuteSCDate(ByVal SQL As String) As Date
        iSQLStringSave = SQL
        Cmd.CommandText = SQL
        Dim obj As Object = Cmd.ExecuteScalar
        If obj Is DBNull.Value Then
            Return MinDatum
        Else
            If IsDate(obj) Then
                Return CDate(obj)
            Else
                Return MinDatum
            End If
        End If
    End Function
    ''' <summary>
    ''' Same rules as ExecuteSCInt: NULL and non-numeric give 0.
    ''' </summary>
    Friend Function ExecuteSCDbl(ByVal SQL As String) As Double
        iSQLStringSave = SQL
        Cmd.CommandText = SQL
        Dim obj As Object = Cmd.ExecuteScalar
        If obj Is DBNull.Value Then Return 0
        If IsNumeric(obj) Then
            Return CDbl(obj)
        Else
            Return 0
        End If
    End Function
    Friend Function ExecuteSCDec(ByVal SQL As String) As Decimal
        iSQLStringSave = SQL
        Cmd.CommandText = SQL
        Dim obj As Object = Cmd.ExecuteScalar
        If obj Is DBNull.Value Then Return 0
        If IsNumeric(obj) Then
            Return CDec(obj)
        Else
            Return 0
        End If
    End Function
    Friend ReadOnly Property LastFillCount As Integer
        Get
            Return mLastFillCount
        End Get
    End Property
    ''' <summary>
    ''' Whether a transaction started by TransactionStart is still open.
    ''' </summary>
    Friend ReadOnly Property IsTransaction As Boolean
        Get
            Return mIsTransaction
        End Get
    End Property
    ''' <summary>
    ''' Binds a ReadCommitted transaction to the shared Cmd; a second call while one is open does
    ''' nothing. The Boolean result is never assigned, so it is the default False.
    ''' </summary>
    Friend Function TransactionStart() As Boolean
        If mIsTransaction = False Then
            myTrans = mConStr.BeginTransaction(IsolationLevel.ReadCommitted)
            Cmd.Transaction = myTrans
            mIsTransaction = True
        End If
    End Function
    ''' <summary>
    ''' Commits the open transaction; mIsTransaction is cleared in Finally, so it is False after
    ''' both success and failure. Returns False when no transaction was open.
    ''' </summary>
    Friend Function TransactionEnde() As Boolean
        If mIsTransaction = True Then
            Try
                ' A failed commit is rolled back and the exception is passed on to the
                ' caller.
                myTrans.Commit()
            Catch ex As Exception
                myTrans.Rollback()
                Throw
            Finally
                mIsTransaction = False
            End Try
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Rolls back and clears the flag; without an open transaction it does nothing.
    ''' </summary>
    Friend Function TransactionRollBack() As Boolean
        If mIsTransaction = True Then
            myTrans.Rollback()
            mIsTransaction = False
        End If
    End Function

    ''' <summary>
    ''' Runs DBCC CHECKDB on the current database and returns the informational messages it sends,
    ''' one per line, or "" if there are none.
    ''' </summary>
    Friend Function DBCheck() As String
        Dim Result As String = ""
        Dim strSQL As String
        DBCheck = ""
        strSQL = "DBCC CHECKDB ([" & mConStr.Database.Replace("]", "]]") & "])"
        Cmd.CommandText = strSQL
        Dim sbMeldungen As New System.Text.StringBuilder
        ' CHECKDB reports through InfoMessage events, not result rows, so the text is gathered by
        ' this handler while the command runs.
        Dim Meldung As SqlInfoMessageEventHandler = Sub(sender As Object, e As SqlInfoMessageEventArgs) sbMeldungen.AppendLine(e.Message)
        AddHandler mConStr.InfoMessage, Meldung
        Try
            Cmd.ExecuteNonQuery()
        Finally
            ' Removed in Finally so repeated checks do not stack handlers that append to earlier
            ' builders.
            RemoveHandler mConStr.InfoMessage, Meldung
        End Try
        Result = sbMeldungen.ToString
        If Result <> "" Then
            DBCheck = Result
        End If
    End Function
End Class

''' <summary>
''' Same contract as the SQL Server class, using one OleDbConnection and one shared
''' OleDbCommand. Built from a Conn.cfg entry (through clsConnection) or from a whole OleDb
''' connection string (the channel programs).
''' </summary>
Partial Public Class clsConnectionOleDB
    ''' <summary>
    ''' Mirrors the SQL Server fields; the shared Cmd is reused across open and close, and only the
    ''' Cmd carries the transaction.
    ''' </summary>
    Private mConStr As OleDbConnection
    Private daAdapter As New OleDbDataAdapter
    Private Cmd As New OleDbCommand
    Private myTrans As OleDbTransaction
    Private mIsTransaction As Boolean
    Private mLastFillCount As Integer
    Private mSQLDateFormat As String
    Private mConString As String
    Private mIsOpen As Boolean = False

    Private iSQLStringSave As String = ""
    ''' <summary>
    ''' Shared because the value is the same for every instance.
    ''' </summary>
    Private Shared ReadOnly MinDatum As Date = DateSerial(1900, 1, 1)

    ''' <summary>
    ''' The restriction array filters only the fourth column, the table type, so only objects of
    ''' type TABLE are returned; views and system tables are left out.
    ''' </summary>
    Friend Function SchemaTable() As DataTable
        Return mConStr.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
    End Function

    ''' <summary>
    ''' Builds a Jet 4.0 string from the application path plus database name plus ".mdb", e.g.
    ''' "D:\Prog\" and "Daten" give "D:\Prog\Daten.mdb"; no separator is added, so gbl_AppPfad must
    ''' end with one.
    ''' </summary>
    Friend Sub New(ByVal ConCfg As clsConCFG, ByVal gbl_AppPfad As String)
        Me.New("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" &
                      gbl_AppPfad & ConCfg.DBDatenbank & ".mdb;Jet OLEDB:Database Password=" & ConCfg.DBPW)
        OpenConnection()
    End Sub

    ''' <summary>
    ''' Releases the connection only; the shared Cmd and adapter stay as they are.
    ''' </summary>
    Friend Sub Dispose()
        mConStr.Dispose()
    End Sub

    Public ReadOnly Property SQLDateFormat As String
        Get
            Return mSQLDateFormat
        End Get
    End Property
    ''' <summary>
    ''' Opens a closed connection and then returns True, so a caller that opened it can close it
    ''' again. An open connection stays as it is and gives False.
    ''' </summary>
    Public Function OpenConnection() As Boolean
        If IsNothing(mConStr) Or mIsOpen Then Return False
        mConStr.Open()
        Cmd.Connection = mConStr
        mIsOpen = True
        If mSQLServer And IsNothing(mSQLDateFormat) Then TestDateformat()
        Return True
    End Function
    ''' <summary>
    ''' Unlike the SQL Server version, Cmd is not disposed, so OpenConnection can reuse it after a
    ''' close.
    ''' </summary>
    Public Sub CloseConnection()
        If Not IsNothing(mConStr) Then mConStr.Close()
        mIsOpen = False
    End Sub

    Friend ReadOnly Property IsOpen As Boolean
        Get
            Return mIsOpen
        End Get
    End Property

    ''' <summary>
    ''' The caller closes the reader through ReaderClos before running more commands on Cmd.
    ''' </summary>
    Public Function ReaderRead(ByVal SQL As String) As OleDbDataReader
        iSQLStringSave = SQL
        Cmd.CommandText = SQL

        Return Cmd.ExecuteReader
    End Function
    Public Sub ReaderClos(ByVal Reader As OleDbDataReader)
        If Not Reader Is Nothing Then Reader.Close()
    End Sub


    ''' <summary>
    ''' Same contract as the SQL Server version: the named table must already exist in dts.
    ''' </summary>
    Friend Function DatasetFromXML(ByVal dts As DataSet, TabellenName As String, ByVal SQL As String) As DataSet
        iSQLStringSave = SQL
        daAdapter.SelectCommand = New OleDbCommand(SQL, mConStr)
        daAdapter.Fill(dts.Tables(TabellenName))
        Return dts
    End Function

    ''' <summary>
    ''' Sets LastFillCount; Schema True adds column and key information after the rows are loaded.
    ''' </summary>
    Public Function TableRead(ByVal TableName As String, ByVal SQL As String, Optional ByVal Schema As Boolean = False) As DataTable
        Dim tabelle As DataTable
        iSQLStringSave = SQL
        tabelle = New DataTable(TableName)
        daAdapter.SelectCommand = New OleDbCommand(SQL, mConStr)
        mLastFillCount = daAdapter.Fill(tabelle)
        If Schema = True Then daAdapter.FillSchema(tabelle, SchemaType.Source)
        Return tabelle
    End Function

    Public Function ExecuteNQ(ByVal SQL As String) As Integer
        iSQLStringSave = SQL
        Cmd.CommandText = SQL
        Return Cmd.ExecuteNonQuery()
    End Function
    Public Function ExecuteQKey(ByVal SQL As String) As Integer
        iSQLStringSave = SQL
        Cmd.CommandText = SQL
        Cmd.ExecuteNonQuery()
        Cmd.CommandText = "SELECT @@IDENTITY;"

        Return CInt(Cmd.ExecuteScalar())
    End Function
    Public Function ExecuteSCString(ByVal SQL As String) As String
        iSQLStringSave = SQL
        Cmd.CommandText = SQL
        Dim obj As Object = Cmd.ExecuteScalar
        If obj Is DBNull.Value Then Return ""
        If IsNothing(obj) Then Return ""
        Return CStr(obj)
    End Function
    Public Function ExecuteSCInt(ByVal SQL As String) As Integer
        iSQLStringSave = SQL
        Cmd.CommandText = SQL
        Dim obj As Object = Cmd.ExecuteScalar
        If obj Is DBNull.Value Then Return 0
        If IsNumeric(obj) Then
            Return CInt(obj)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' The scalar goes straight into CBool, with no separate NULL branch.
    ''' </summary>
    Public Function ExecuteSCBool(ByVal SQL As String) As Boolean
        iSQLStringSave = SQL
        Cmd.CommandText = SQL
        Return CBool(Cmd.ExecuteScalar)
    End Function
    ''' <summary>
    ''' NULL gives MinDatum; otherwise the scalar is converted with CDate.
    ''' </summary>
    Public Function ExecuteSCDate(ByVal SQL As String) As Date
        iSQLStringSave = SQL
        Cmd.CommandText = SQL

        If Cmd.ExecuteScalar Is DBNull.Value Then Return MinDatum
        Return CDate(Cmd.ExecuteScalar)

    End Function
    Public Function ExecuteSCDbl(ByVal SQL As String) As Double
        iSQLStringSave = SQL
        Cmd.CommandText = SQL
        Dim obj As Object = Cmd.ExecuteScalar
        If obj Is DBNull.Value Then Return 0
        If IsNumeric(obj) Then
            Return CDbl(obj)
        Else
            Return 0
        End If
    End Function
    Public Function ExecuteSCDec(ByVal SQL As String) As Decimal
        iSQLStringSave = SQL
        Cmd.CommandText = SQL
        Dim obj As Object = Cmd.ExecuteScalar
        If obj Is DBNull.Value Then Return 0
        If IsNumeric(obj) Then
            Return CDec(obj)
        Else
            Return 0
        End If
    End Function
    Friend ReadOnly Property LastFillCount As Integer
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
    ''' Binds a ReadCommitted transaction to the shared Cmd; the result is the default False.
    ''' </summary>
    Public Function TransactionStart() As Boolean
        If mIsTransaction = False Then
            myTrans = mConStr.BeginTransaction(IsolationLevel.ReadCommitted)
            Cmd.Transaction = myTrans
            mIsTransaction = True
        End If
    End Function
    ''' <summary>
    ''' A failed commit is rolled back and rethrown; the flag is cleared in Finally either way.
    ''' </summary>
    Public Function TransactionEnde() As Boolean
        If mIsTransaction = True Then
            Try
                myTrans.Commit()
            Catch ex As Exception
                myTrans.Rollback()
                Throw
            Finally
                mIsTransaction = False
            End Try
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Rolls back and clears the flag only while a transaction is open.
    ''' </summary>
    Friend Function TransactionRollBack() As Boolean
        If mIsTransaction = True Then
            myTrans.Rollback()
            mIsTransaction = False
        End If
    End Function
End Class

''' <summary>
''' Holds one connection entry selected from Conn.cfg plus the whole list, so an edited entry can be
''' written back with SaveEinstellungen.
''' </summary>
Public Class clsConCFG
    Private iPfad As String = ""
    Private mDBListe As List(Of clsconCFGItem)
    Private mID As String = ""
    Private mDBVerbindungsart As String = ""
    Private mDBServer As String = ""
    Private mDBDatenbank As String = ""
    Private mDBDatenbankAlias As String = ""
    Private mDBUser As String = ""
    Private mDBPW As String = ""
    Private mDBPort As Integer = 0
    Public Property ID As String
        Get
            Return mID
        End Get
        Set(ByVal value As String)
            mID = value
        End Set
    End Property
    Public Property DBVerbindungsart As String
        Get
            Return mDBVerbindungsart
        End Get
        Set(ByVal value As String)
            mDBVerbindungsart = value
        End Set
    End Property
    Public Property DBServer As String
        Get
            Return mDBServer
        End Get
        Set(ByVal value As String)
            mDBServer = value
        End Set
    End Property
    Public Property DBDatenbank As String
        Get
            Return mDBDatenbank
        End Get
        Set(ByVal value As String)
            mDBDatenbank = value
        End Set
    End Property
    Public Property DBDatenbankAlias As String
        Get
            Return mDBDatenbankAlias
        End Get
        Set(value As String)
            mDBDatenbankAlias = value
        End Set
    End Property
    Public Property DBUser As String
        Get
            Return mDBUser
        End Get
        Set(ByVal value As String)
            mDBUser = value
        End Set
    End Property
    Public Property DBPW As String
        Get
            Return mDBPW
        End Get
        Set(ByVal value As String)
            mDBPW = value
        End Set
    End Property
    Public Property DBListe As List(Of clsconCFGItem)
        Get
            Return mDBListe
        End Get
        Set(value As List(Of clsconCFGItem))
            mDBListe = value
        End Set
    End Property

    Public Property DBPort As Integer
        Get
            Return mDBPort
        End Get
        Set(value As Integer)
            mDBPort = value
        End Set
    End Property


    ''' <summary>
    ''' Picks the first entry whose database name ends with Datenbank, e.g. "Test" matches "MyTest";
    ''' with no match every field stays "" and port 0.
    ''' </summary>
    Public Sub New(ByVal Pfad As String, ByVal Datenbank As String)
        Init()
        iPfad = Pfad
        LeseAlleEinstellungen()
        For Each Item As clsconCFGItem In mDBListe
            ' Suffix match, so when several entries share the ending, the first in file order
            ' wins.
            If Item.DBDatenbank.EndsWith(Datenbank) Then
                mID = Item.ID
                mDBVerbindungsart = Item.DBVerbindungsart
                mDBServer = Item.DBServer
                mDBDatenbank = Item.DBDatenbank
                mDBUser = Item.DBUser
                mDBPW = Item.DBPW
                mDBPort = Item.DBPort
                mDBDatenbankAlias = Item.DBDatenbankAlias
                Exit For
            End If
        Next

    End Sub
    ''' <summary>
    ''' Picks the entry whose string ID equals ID.ToString, e.g. 3 matches "3" but not "03".
    ''' </summary>
    Public Sub New(ByVal Pfad As String, ByVal ID As Integer)
        Init()
        iPfad = Pfad
        LeseAlleEinstellungen()
        For Each Item As clsconCFGItem In mDBListe
            ' Compared as text, so stored IDs with spaces or leading zeros never match.
            If Item.ID = ID.ToString Then
                mID = Item.ID
                mDBVerbindungsart = Item.DBVerbindungsart
                mDBServer = Item.DBServer
                mDBDatenbank = Item.DBDatenbank
                mDBUser = Item.DBUser
                mDBPW = Item.DBPW
                mDBPort = Item.DBPort
                mDBDatenbankAlias = Item.DBDatenbankAlias
                Exit For
            End If
        Next

    End Sub
    ''' <summary>
    ''' Must run before LeseAlleEinstellungen, which adds to the list created here.
    ''' </summary>
    Private Sub Init()
        mDBListe = New List(Of clsconCFGItem)
        mID = ""
        mDBVerbindungsart = ""
        mDBServer = ""
        mDBDatenbank = ""
        mDBUser = ""
        mDBPW = ""
        mDBPort = 0
        mDBDatenbankAlias = ""
    End Sub

    ''' <summary>
    ''' A missing file leaves the list as it is; entries are appended without clearing, so calling
    ''' this again adds each entry a second time.
    ''' </summary>
    Public Sub LeseAlleEinstellungen()
        Dim dateiname As String = iPfad & "Conn.cfg"
        If IO.File.Exists(dateiname) Then
            Dim strKlartext As String = ""
            Dim aDBlist As String()
            Dim ms As String
            Dim Ms2() As String

            Dim Item As clsconCFGItem

            ' The whole file text comes from this call; the records are parsed from it below.
            strKlartext = PBUtilitys.cEncryptDecrypt.DateiLadenUndEntschluesseln(dateiname)

            ' ChrW(6) separates records and ChrW(7) separates fields, the same layout
            ' SaveEinstellungen writes.
            aDBlist = strKlartext.Split(ChrW(6))
            For Each ms In aDBlist

                Ms2 = ms.Split(ChrW(7))
                Item = New clsconCFGItem

                Item.ID = Ms2(0)
                Item.DBVerbindungsart = Ms2(1)
                Item.DBServer = Ms2(2)
                Item.DBDatenbank = Ms2(3)
                Item.DBUser = Ms2(4)
                Item.DBPW = Ms2(5)
                ' Fields 0 to 6 must be present and the port numeric; otherwise indexing or CInt
                ' throws and reading stops.
                Item.DBPort = CInt(Ms2(6))
                ' The alias is the optional eighth field; when it is missing the exception is
                ' swallowed and the alias stays "".
                Try
                    Item.DBDatenbankAlias = Ms2(7)
                Catch ex As Exception

                End Try

                mDBListe.Add(Item)

            Next
        End If
    End Sub
    ''' <summary>
    ''' Writes the current fields back: with Loeschen the entry with the same ID is removed,
    ''' otherwise it is updated or, if absent, appended; then the whole list is rewritten to
    ''' Conn.cfg.
    ''' </summary>
    Public Sub SaveEinstellungen(Optional Loeschen As Boolean = False)
        Dim FoundIt As Boolean = False
        Dim filename As String
        If Loeschen Then
            For Each Item As clsconCFGItem In mDBListe
                If Item.ID = mID Then
                    ' Exit For follows at once, so the enumerator is not advanced over the changed
                    ' list.
                    mDBListe.Remove(Item)
                    FoundIt = True
                    Exit For
                End If
            Next
        Else
            For Each Item As clsconCFGItem In mDBListe
                If Item.ID = mID Then
                    Item.ID = mID
                    Item.DBVerbindungsart = mDBVerbindungsart
                    Item.DBServer = mDBServer
                    Item.DBDatenbank = mDBDatenbank
                    Item.DBUser = mDBUser
                    Item.DBPW = mDBPW
                    Item.DBPort = mDBPort
                    Item.DBDatenbankAlias = mDBDatenbankAlias

                    FoundIt = True
                    Exit For
                End If
            Next
        End If

        ' A new entry takes the last entry's ID plus one, e.g. last "4" gives "5"; an empty list
        ' or non-numeric last ID gives "1".
        If Not FoundIt AndAlso Not Loeschen Then
            Dim getID As String = ""
            For Each Item As clsconCFGItem In mDBListe
                getID = Item.ID
            Next
            If IsNumeric(getID) Then
                getID = CStr(CInt(getID) + 1)
            Else
                getID = "1"
            End If
            Dim neueDaten As New clsconCFGItem
            neueDaten.ID = getID
            neueDaten.DBVerbindungsart = mDBVerbindungsart
            neueDaten.DBServer = mDBServer
            neueDaten.DBDatenbank = mDBDatenbank
            neueDaten.DBUser = mDBUser
            neueDaten.DBPW = mDBPW
            neueDaten.DBPort = mDBPort
            neueDaten.DBDatenbankAlias = mDBDatenbankAlias
            mDBListe.Add(neueDaten)
        End If
        filename = iPfad & "Conn.cfg"
        ' The old file is deleted before writing, so an empty list leaves no Conn.cfg at all.
        If IO.File.Exists(filename) Then

            IO.File.Delete(filename)
        End If

        Dim sb As New System.Text.StringBuilder
        ' Each entry is written as eight ChrW(7)-separated fields ending in ChrW(6), in the order
        ' LeseAlleEinstellungen reads them.
        For Each Item As clsconCFGItem In mDBListe

            sb.Append(Item.ID)
            sb.Append(ChrW(7))
            sb.Append(Item.DBVerbindungsart)
            sb.Append(ChrW(7))
            sb.Append(Item.DBServer)
            sb.Append(ChrW(7))
            sb.Append(Item.DBDatenbank)
            sb.Append(ChrW(7))
            sb.Append(Item.DBUser)
            sb.Append(ChrW(7))
            sb.Append(Item.DBPW)
            sb.Append(ChrW(7))
            sb.Append(Item.DBPort)
            sb.Append(ChrW(7))
            sb.Append(Item.DBDatenbankAlias)
            sb.Append(ChrW(6))
        Next
        Dim tmpString As String

        tmpString = sb.ToString

        ' Drops the trailing ChrW(6) so splitting on read does not yield an empty last record.
        If tmpString.Length > 0 Then
            tmpString = tmpString.Substring(0, tmpString.Length - 1)

            PBUtilitys.cEncryptDecrypt.DateiVerschluesseltSpeichern(tmpString, filename)
        End If


    End Sub
End Class
''' <summary>
''' One Conn.cfg record; its eight properties correspond to the eight fields of a line in the file,
''' in declaration order.
''' </summary>
Public Class clsconCFGItem
    Private mID As String = ""
    Private mDBVerbindungsart As String = ""
    Private mDBServer As String = ""
    Private mDBDatenbank As String = ""
    Private mDBDatenbankAlias As String = ""
    Private mDBUser As String = ""
    Private mDBPW As String = ""
    Private mDBPort As Integer = 0

    Public Property ID As String
        Get
            Return mID
        End Get
        Set(ByVal value As String)
            mID = value
        End Set
    End Property
    Public Property DBVerbindungsart As String
        Get
            Return mDBVerbindungsart
        End Get
        Set(ByVal value As String)
            mDBVerbindungsart = value
        End Set
    End Property
    Public Property DBServer As String
        Get
            Return mDBServer
        End Get
        Set(ByVal value As String)
            mDBServer = value
        End Set
    End Property
    Public Property DBDatenbank As String
        Get
            Return mDBDatenbank
        End Get
        Set(ByVal value As String)
            mDBDatenbank = value
        End Set
    End Property
    Public Property DBDatenbankAlias As String
        Get
            Return mDBDatenbankAlias
        End Get
        Set(value As String)
            mDBDatenbankAlias = value
        End Set
    End Property
    Public Property DBUser As String
        Get
            Return mDBUser
        End Get
        Set(ByVal value As String)
            mDBUser = value
        End Set
    End Property
    Public Property DBPW As String
        Get
            Return mDBPW
        End Get
        Set(ByVal value As String)
            mDBPW = value
        End Set
    End Property
    Public Property DBPort As Integer
        Get
            Return mDBPort
        End Get
        Set(value As Integer)
            mDBPort = value
        End Set
    End Property

End Class
