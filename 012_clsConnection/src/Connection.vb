''' <summary>
''' One database of the programs, picked by name from Conn.cfg in Pfad: an entry whose
''' Verbindungsart names SQL goes to SQL Server (ClsConnectionSQL), any other to the file
''' Pfad &amp; DBDatenbank &amp; ".mdb" (clsConnectionOleDB). Without an entry the database is the
''' file Pfad &amp; Datenbank &amp; ".mdb". The reader of ReaderRead is kept inside, so Read, the Get
''' functions and ReaderClos work on it. A failed connect leaves its message in iError.
''' </summary>
Public Class clsConnection
    ''' <summary>
    ''' Exactly one of mSQL and mAcc is set by a successful constructor; every member below checks
    ''' mSQL first and otherwise uses mAcc.
    ''' </summary>
    Private mSQL As ClsConnectionSQL
    Private mAcc As clsConnectionOleDB
    ''' <summary>
    ''' mReader holds the reader opened by ReaderRead until ReaderClos, so Read and the Get
    ''' functions work only after a ReaderRead.
    ''' </summary>
    Private mReader As IDataReader
    Private mError As String = ""

    Public Sub New(ByVal Pfad As String, ByVal Datenbank As String)
        Try
            Dim ConCfg As New clsConCFG(Pfad, Datenbank)
            If ConCfg.DBDatenbank = "" Then ConCfg.DBDatenbank = Datenbank
            ' The match ignores case and looks for a substring, so Verbindungsart "SQL", "MSSQL"
            ' or "sqlserver" all pick ClsConnectionSQL, while "Access" or an empty value picks the
            ' .mdb file.
            If ConCfg.DBVerbindungsart.ToUpper.Contains("SQL") Then
                mSQL = New ClsConnectionSQL(ConCfg)
            Else
                mAcc = New clsConnectionOleDB(ConCfg, Pfad)
            End If
        Catch ex As Exception
            ' Any exception from reading Conn.cfg or from building either connection lands here,
            ' and iError stays "" only when none occurred.
            mError = ex.Message
        End Try
    End Sub

    Public ReadOnly Property iError As String
        Get
            Return mError
        End Get
    End Property

    Public ReadOnly Property IsTransaction As Boolean
        Get
            If mSQL IsNot Nothing Then Return mSQL.IsTransaction
            Return mAcc.IsTransaction
        End Get
    End Property

    Public Sub CloseConection()
        If mSQL IsNot Nothing Then mSQL.CloseConection() Else mAcc.CloseConnection()
    End Sub

    Public Function ImplantSQL(ByVal Text As String, ByVal ParamArray values() As Object) As String
        ' For SQL Server the shared ImplantSQLText is called with SQLServer True and the server's
        ' date format, so {!} writes 1 and dates follow the server's order; Access goes through
        ' mAcc with its own flag and format.
        If mSQL IsNot Nothing Then Return clsConnectionOleDB.ImplantSQLText(True, mSQL.SQLDateFormat, Text, values)
        Return mAcc.ImplantSQL(Text, values)
    End Function

#Region "Reader"
    Public Sub ReaderRead(ByVal SQL As String)
        ' The previous reader is not closed here; ReaderClos closes it.
        If mSQL IsNot Nothing Then mReader = mSQL.ReaderRead(SQL) Else mReader = mAcc.ReaderRead(SQL)
    End Sub

    Public Function Read() As Boolean
        Return mReader.Read()
    End Function

    Public Sub ReaderClos()
        ' Checking for Nothing and then resetting mReader lets ReaderClos run twice, or before any
        ' ReaderRead, without effect.
        If mReader IsNot Nothing Then mReader.Close()
        mReader = Nothing
    End Sub

    Public Function GetString(ByVal Index As Integer) As String
        ' The Get functions hand the kept reader to the shared readers of clsConnectionOleDB,
        ' which take any IDataRecord, so the SQL Server reader is read the same way.
        Return clsConnectionOleDB.GetString(Index, mReader)
    End Function
    Public Function GetInt(ByVal Index As Integer) As Integer
        Return clsConnectionOleDB.GetInt(Index, mReader)
    End Function
    Public Function GetDec(ByVal Index As Integer) As Decimal
        Return clsConnectionOleDB.GetDec(Index, mReader)
    End Function
    Public Function GetSng(ByVal Index As Integer) As Single
        Return clsConnectionOleDB.GetSng(Index, mReader)
    End Function
    Public Function GetBool(ByVal Index As Integer) As Boolean
        Return clsConnectionOleDB.GetBool(Index, mReader)
    End Function
    Public Function GetDate(ByVal Index As Integer) As Date
        Return clsConnectionOleDB.GetDate(Index, mReader)
    End Function
#End Region

#Region "Execute"
    Public Function TableRead(ByVal TableName As String, ByVal SQL As String, Optional ByVal Schema As Boolean = False) As DataTable
        If mSQL IsNot Nothing Then Return mSQL.TableRead(TableName, SQL, Schema)
        Return mAcc.TableRead(TableName, SQL, Schema)
    End Function

    Public Function ExecuteNQ(ByVal SQL As String) As Integer
        If mSQL IsNot Nothing Then Return mSQL.ExecuteNQ(SQL)
        Return mAcc.ExecuteNQ(SQL)
    End Function

    ''' <summary>
    ''' Returns the identity value of the row just inserted; the tests use it as the ID of that row.
    ''' </summary>
    Public Function ExecuteQKey(ByVal SQL As String) As Integer
        If mSQL IsNot Nothing Then Return mSQL.ExecuteQKey(SQL)
        Return mAcc.ExecuteQKey(SQL)
    End Function

    Public Function ExecuteSCInt(ByVal SQL As String) As Integer
        If mSQL IsNot Nothing Then Return mSQL.ExecuteSCInt(SQL)
        Return mAcc.ExecuteSCInt(SQL)
    End Function

    Public Function ExecuteSCString(ByVal SQL As String) As String
        If mSQL IsNot Nothing Then Return mSQL.ExecuteSCString(SQL)
        Return mAcc.ExecuteSCString(SQL)
    End Function

    Public Function ExecuteSCDate(ByVal SQL As String) As Date
        If mSQL IsNot Nothing Then Return mSQL.ExecuteSCDate(SQL)
        Return mAcc.ExecuteSCDate(SQL)
    End Function
#End Region
End Class
