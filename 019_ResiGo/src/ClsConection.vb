' Wraps an OLE DB connection to the application's database, plus an ADODB connection for the
' signature file, and sends all SQL through one shared command and one shared data adapter. Each
' query method first calls TestNetzWerk, stores the SQL in the global SQLStringSave, and then runs
' it. Many of them catch errors, set gbl_ErrorBehandelt and return a default value. Transaction
' state lives in myTrans and mIsTransaction: TransactionStart attaches the transaction to Cmd, and
' the adapter methods attach it to each new select command. CompactDatabase closes the global Con,
' compacts the main file and puts a fresh instance into Con.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports JRO
Imports Spire.Barcode
Imports ADODB


Class ClsConection
  ''' <summary>
  ''' OLE DB connection used by every method without the ADO suffix; each constructor creates and
  ''' opens it.
  ''' </summary>
  Dim mConStr As OleDbConnection
  ''' <summary>
  ''' Only the Signatur constructor sets this; the ADO methods call Execute on it, so they need an
  ''' instance built that way.
  ''' </summary>
  Dim mConStrADO As ADODB.Connection
  Dim daAdapter As New OleDbDataAdapter
  ''' <summary>
  ''' One command reused by all OLE DB calls; each call overwrites CommandText, and TransactionStart
  ''' sets its Transaction.
  ''' </summary>
  Dim Cmd As New OleDbCommand
  Dim CmdADO As New ADODB.Command
  Dim myTrans As OleDbTransaction
  ''' <summary>
  ''' True from TransactionStart until TransactionEnde or TransactionRollBack; it prevents a second
  ''' BeginTransaction on the same connection.
  ''' </summary>
  Dim mIsTransaction As Boolean
  Dim mLastFillCount As Integer
  ''' <summary>
  ''' Set from the provider name in the default constructor and forced to False by the Signatur
  ''' constructor; when True it turns off the network file check.
  ''' </summary>
  Dim mSQLServer As Boolean
  Dim mSQLDateFormat As String
  Dim mConString As String
  Private mIsOpen As Boolean = False
  ''' <summary>
  ''' When True and the database is not SQL Server, every query first checks that the test file can
  ''' still be reached.
  ''' </summary>
  Dim mNetzWerk As Boolean = False
  ''' <summary>
  ''' Only the default constructor sets this.
  ''' </summary>
  Dim iTestFileName As String

  Friend Function SchemaTable() As DataTable
    Dim lDT As New DataTable
    ' The four restrictions are catalog, schema, table name and table type; the type "TABLE"
    ' leaves views and system tables out.
    lDT = mConStr.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
    Return lDT

  End Function

  ''' <summary>
  ''' SysCon selects the system database over the main one. A .UDL file in gbl_AppPfad takes
  ''' priority over the built-in Jet string, because "File Name =" makes OLE DB read the connection
  ''' from that file. For example, with gbl_AppPfad "C:\App\" and Resigo.UDL present, the string
  ''' becomes "File Name = C:\App\Resigo.UDL". The path is concatenated directly, so gbl_AppPfad
  ''' must end with a separator. The connection opens here, so a failure throws out of New.
  ''' </summary>
  Friend Sub New(Optional ByVal SysCon As Boolean = False)
    Dim ResiCon As String
    If SysCon Then
      ResiCon = "ResigoSystem.UDL"
      If System.IO.File.Exists(gbl_AppPfad & ResiCon) Then
        mConString = "File Name = " & gbl_AppPfad & ResiCon
      Else
        mConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gbl_AppPfad & "ResiGoSystem.mdb;Jet OLEDB:Database Password=" & verDaten.DBSystem.Password
      End If
      mConStr = New OleDbConnection(mConString)
      mConStr.Open()
      Cmd.Connection = mConStr
      mIsOpen = True

    Else
      ResiCon = "Resigo.UDL"
      If System.IO.File.Exists(gbl_AppPfad & ResiCon) Then
        mConString = "File Name = " & gbl_AppPfad & ResiCon
      Else
        mConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gbl_AppPfad & "ResiGo.mdb;Jet OLEDB:Database Password=" & verDaten.DBACFB.Password
      End If
      mConStr = New OleDbConnection(mConString)
      mConStr.Open()
      Cmd.Connection = mConStr
      mIsOpen = True

    End If
    ' Any provider that is neither SQLOLEDB nor Jet leaves mSQLServer at its default of False.
    If InStr(mConStr.Provider, "SQLOLEDB") > 0 Then
      mSQLServer = True
      TestDateformat()

    ElseIf InStr(mConStr.Provider, ".Jet.") > 0 Then
      mSQLServer = False
    End If
    Me.iTestFileName = gbl_AppPfad & "Resi.cfg"
  End Sub

  ''' <summary>
  ''' Opens the same password-protected signature file twice, once through ADO and once through OLE
  ''' DB, so both method families work on this instance.
  ''' </summary>
  Friend Sub New(ByVal Signatur As String)
    '' ohne UDL da hier immer das AccessFile ist.
    mConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gbl_AppPfad & "ResiGoSignatur.mdb;Jet OLEDB:Database Password=" & verDaten.DBSignatur.Password
    mConStrADO = New ADODB.Connection
    mConStrADO.ConnectionString = mConString
    mConStrADO.Open()
    mConStr = New OleDbConnection(mConString)
    mConStr.Open()
    Cmd.Connection = mConStr
    mIsOpen = True
    mSQLServer = False

  End Sub
  ''' <summary>
  ''' This runs whenever the connection reports a database name. Otherwise mSQLDateFormat
  ''' stays Nothing. The query runs in master, then the connection switches back.
  ''' </summary>
  Private Sub TestDateformat()
    Dim sLita As String
    Dim cmdString As String
    ' The current database name is saved so the connection can return to it; the steps have no
    ' Try, so a failing query leaves the connection in master.
    sLita = mConStr.Database
    If Not String.IsNullOrEmpty(sLita) Then
      mConStr.ChangeDatabase("master")
      cmdString = "SELECT dateformat FROM sys.syslanguages WHERE name = @@LANGUAGE"
      Cmd.CommandText = cmdString
      ' Reads the session language's date order as a short code such as "dmy" and exposes it
      ' through SQLDateFormat.
      mSQLDateFormat = CStr(Cmd.ExecuteScalar())
      mConStr.ChangeDatabase(sLita)
    End If
  End Sub
  Friend Sub RestoreDatabase(ByVal Path As String)
    Dim sLita As String
    Dim cmdString As String
    ' Nothing happens unless the current database name, compared case-insensitively, is ResiGo.
    sLita = mConStr.Database
    If mConStr.Database.ToUpper = "RESIGO" Then
      ' SQL Server cannot restore a database that this connection is using, so the connection
      ' moves to master first and returns afterwards.
      mConStr.ChangeDatabase("master")
      ' Single quotes in the path are doubled so the T-SQL literal stays closed: C:\Bak\It's.bak
      ' becomes 'C:\Bak\It''s.bak'.
      cmdString = "RESTORE DATABASE [ResiGo] FROM DISK = '" & Replace(Path, "'", "''") & "'"
      Cmd.CommandText = cmdString
      Cmd.ExecuteNonQuery()
      mConStr.ChangeDatabase(sLita)
    End If
  End Sub

  ''' <summary>
  ''' Disposes only the OLE DB connection; the ADO connection is handled by CloseConectionADO.
  ''' </summary>
  Friend Sub Dispose()
    mConStr.Dispose()
  End Sub
  Public Property NetzWerk() As Boolean
    Get
      Return mNetzWerk
    End Get
    Set(ByVal value As Boolean)
      mNetzWerk = value
    End Set
  End Property
  Public ReadOnly Property SQLDateFormat() As String
    Get
      Return mSQLDateFormat
    End Get
  End Property
  ''' <summary>
  ''' Reopens the connection with the string set in the constructor and reattaches the shared
  ''' command.
  ''' </summary>
  Friend Sub OpenConection()
    If IsNothing(mConStr) = False Then
      mConStr.Open()
      Cmd.Connection = mConStr
      mIsOpen = True
    End If
  End Sub
  ''' <summary>
  ''' Closes the connection without disposing it, which lets OpenConection open it again.
  ''' </summary>
  Friend Sub CloseConection()
    If IsNothing(mConStr) = False Then mConStr.Close()
    If IsNothing(Cmd) = False Then
      Cmd.Dispose()
    End If
    mIsOpen = False
  End Sub
  ''' <summary>
  ''' Closes only the ADO connection but still clears the shared IsOpen flag, even though the OLE DB
  ''' connection keeps its state.
  ''' </summary>
  Friend Sub CloseConectionADO()
    If IsNothing(mConStrADO) = False Then mConStrADO.Close()
    If IsNothing(Cmd) = False Then
      Cmd.Dispose()
    End If
    mIsOpen = False
  End Sub
  Friend ReadOnly Property IsOpen() As Boolean
    Get
      Return mIsOpen
    End Get
  End Property

  ''' <summary>
  ''' The caller owns the reader and should close it through ReaderClos; the reader runs on the
  ''' shared command, so any open transaction applies.
  ''' </summary>
  Friend Function ReaderRead(ByVal SQL As String) As OleDbDataReader
    TestNetzWerk()
    SQLStringSave = SQL
    Cmd.CommandText = SQL
    Return Cmd.ExecuteReader()
  End Function
  Friend Sub ReaderClos(ByVal Reader As OleDbDataReader)
    If Not Reader Is Nothing Then
      Reader.Close()
    End If
  End Sub

  ''' <summary>
  ''' Fills the existing table named TabellenName inside dts and returns the same DataSet. On an
  ''' OleDbException it shows the message and returns Nothing. If no table has that name, Fill
  ''' receives Nothing and throws a non-OLE DB exception that is not caught here.
  ''' </summary>
  Friend Function DatasetFromXML(ByVal dts As DataSet, ByVal TabellenName As String, ByVal SQL As String) As DataSet
    TestNetzWerk()
    SQLStringSave = SQL
    Try
      ' A fresh command is built on each call, so the pending transaction has to be set on it
      ' explicitly; OLE DB rejects commands without it while a local transaction is open.
      daAdapter.SelectCommand = New OleDbCommand(SQL, mConStr)
      If mIsTransaction Then daAdapter.SelectCommand.Transaction = myTrans
      daAdapter.Fill(dts.Tables.Item(TabellenName))
      DatasetFromXML = dts
    Catch lOleDb As OleDbException
      gbl_ErrorBehandelt = True
      MessageBox.Show(lOleDb.Message)
      DatasetFromXML = Nothing
    End Try
  End Function

  ''' <summary>
  ''' Has no error handling, so exceptions reach the caller. The row count goes into LastFillCount,
  ''' and Schema=True then adds key and column constraints from the source.
  ''' </summary>
  Friend Function TableRead(ByVal TableName As String, ByVal SQL As String, Optional ByVal Schema As Boolean = False) As DataTable
    TestNetzWerk()
    SQLStringSave = SQL
    TableRead = New DataTable(TableName)
    daAdapter.SelectCommand = New OleDbCommand(SQL, mConStr)
    If mIsTransaction Then daAdapter.SelectCommand.Transaction = myTrans
    mLastFillCount = daAdapter.Fill(TableRead)
    If Schema Then
      daAdapter.FillSchema(TableRead, SchemaType.Source)
    End If
  End Function
  Friend Function ExecuteNQ(ByVal SQL As String) As Integer
    TestNetzWerk()
    SQLStringSave = SQL
    Try
      Cmd.CommandText = SQL
      ' On failure the message is shown and the SQL is logged, and the function returns its
      ' default of 0.
      ExecuteNQ = Cmd.ExecuteNonQuery()
    Catch ex As Exception
      gbl_ErrorBehandelt = True
      MessageBox.Show(ex.Message)
      Fl.SchreibProblemLog("ExecuteNQ " & vbNewLine & ex.Message & vbNewLine & SQL)
    End Try
  End Function

  Friend Function ExecuteNQADO(ByVal SQL As String) As Integer
    TestNetzWerk()
    SQLStringSave = SQL
    Try
      Dim lAffected As Object = Nothing
      CmdADO.CommandText = SQL
      ' Runs on the ADO connection, outside any OLE DB transaction; the affected row count comes
      ' back through the ByRef Object argument.
      mConStrADO.Execute(SQL, lAffected)
      ExecuteNQADO = CInt(lAffected)
    Catch ex As Exception
      gbl_ErrorBehandelt = True
      MessageBox.Show(ex.Message)
      Fl.SchreibProblemLog("ExecuteNQ " & vbNewLine & ex.Message & vbNewLine & SQL)
    End Try
  End Function

  Friend Function ExecuteQKey(ByVal SQL As String) As Integer
    TestNetzWerk()
    SQLStringSave = SQL
    Cmd.CommandText = SQL
    Cmd.ExecuteNonQuery()
    ' @@IDENTITY gives the last key generated on this same connection, so it must follow the
    ' insert directly; an insert that creates key 57 returns 57.
    Cmd.CommandText = "SELECT @@IDENTITY;"
    ExecuteQKey = CInt(Cmd.ExecuteScalar())
  End Function


  Friend Function ExecuteQKeyADO(ByVal SQL As String) As Integer
    Dim LID As String
    TestNetzWerk()
    SQLStringSave = SQL
    CmdADO.CommandText = SQL
    ' The insert and the identity read share one ADO transaction; a failure in either rolls both
    ' back and rethrows.
    mConStrADO.BeginTrans()
    Try
      mConStrADO.Execute(SQL)
      LID = CType(mConStrADO.Execute("SELECT @@IDENTITY;").Fields.Item(0).Value, String)
    Catch
      mConStrADO.RollbackTrans()
      Throw
    End Try
    mConStrADO.CommitTrans()
    Dim lJro As New JRO.JetEngine
    ' Refreshes the Jet cache on the ADO connection after the commit, so that pending writes are
    ' flushed and other connections to the file see the new row.
    lJro.RefreshCache(mConStrADO)
    CmdADO.CommandText = "SELECT @@IDENTITY;"
    ExecuteQKeyADO = CType(LID, Integer)

  End Function

  Friend Function ExecuteSCStringADO(ByVal SQL As String) As String
    Dim ReS As ADODB.Recordset
    Dim lS As String = ""
    TestNetzWerk()
    SQLStringSave = SQL
    ' The cache is refreshed before reading so the query sees data written through other
    ' connections; no row or NULL returns an empty string.
    Dim lJro As New JRO.JetEngine
    lJro.RefreshCache(mConStrADO)
    CmdADO.CommandText = SQL
    ReS = mConStrADO.Execute(SQL)
    If ReS.EOF = False AndAlso Not IsDBNull(ReS.Fields.Item(0).Value) Then
      lS = CType(ReS.Fields.Item(0).Value, String)
    End If
    Return lS
  End Function
  Friend Function ExecuteSCString(ByVal SQL As String) As String
    TestNetzWerk()
    SQLStringSave = SQL
    ' If no row comes back, CType yields Nothing, and the check below turns that into "";
    ' conversion or query errors also end as "".
    ExecuteSCString = ""
    Try
      Cmd.CommandText = SQL
      ExecuteSCString = CType(Cmd.ExecuteScalar(), String)
    Catch e1 As Exception
      gbl_ErrorBehandelt = True
      ExecuteSCString = ""
    End Try
    If ExecuteSCString Is Nothing Then
      ExecuteSCString = ""
    End If
  End Function
  Friend Function ExecuteSCInt(ByVal SQL As String) As Integer
    TestNetzWerk()
    SQLStringSave = SQL
    Try
      Cmd.CommandText = SQL
      ' CInt of Nothing is 0, so a query with no row returns 0 without setting the error flag,
      ' while NULL or a failure is caught and also returns 0.
      Return CInt(Cmd.ExecuteScalar())
    Catch ex As Exception
      gbl_ErrorBehandelt = True
      Return 0
    End Try
  End Function

  Friend Function ExecuteSCIntADO(ByVal SQL As String) As Integer
    Dim ReS As ADODB.Recordset
    ExecuteSCIntADO = 0
    TestNetzWerk()
    SQLStringSave = SQL
    Dim lJro As New JRO.JetEngine
    ' Same cache refresh as in ExecuteSCStringADO; the function stays at 0 for no row or NULL, and
    ' query errors are not caught.
    lJro.RefreshCache(mConStrADO)
    CmdADO.CommandText = SQL
    ReS = mConStrADO.Execute(SQL)
    If ReS.EOF = False AndAlso Not IsDBNull(ReS.Fields.Item(0).Value) Then
      ExecuteSCIntADO = CType(ReS.Fields.Item(0).Value, Integer)
    End If
  End Function

  Friend Function ExecuteSCBool(ByVal SQL As String) As Boolean
    TestNetzWerk()
    SQLStringSave = SQL
    Try
      Cmd.CommandText = SQL
      ' CBool of Nothing is False, so no row returns False silently; failures are logged with the
      ' SQL and also return False.
      ExecuteSCBool = CBool(Cmd.ExecuteScalar())
    Catch ex As Exception
      Fl.SchreibProblemLog("ExecuteSCBool " & vbNewLine & ex.Message & vbNewLine & SQL)
      gbl_ErrorBehandelt = True
      ExecuteSCBool = False
    End Try
  End Function

  Friend Function ExecuteSCDate(ByVal SQL As String) As Date
    TestNetzWerk()
    SQLStringSave = SQL
    Try
      Cmd.CommandText = SQL
      ' A query with no row gives the default Date, while NULL or an unconvertible value is caught
      ' and returns MinDatum.
      Return CDate(Cmd.ExecuteScalar())
    Catch ex As Exception
      Fl.SchreibProblemLog("ExecuteSCDate " & vbNewLine & ex.Message & vbNewLine & SQL)
      gbl_ErrorBehandelt = True
      Return MinDatum
    End Try
  End Function

  Friend Function ExecuteSCDbl(ByVal SQL As String) As Double
    TestNetzWerk()
    SQLStringSave = SQL
    ' CommandText is set outside the Try; failures return 0.0 without logging, unlike the Bool and
    ' Date variants.
    Cmd.CommandText = SQL
    Try
      Return CDbl(Cmd.ExecuteScalar())
    Catch ex As Exception
      gbl_ErrorBehandelt = True
      Return 0.0
    End Try
  End Function
  Friend Function ExecuteSCDec(ByVal SQL As String) As Decimal
    TestNetzWerk()
    SQLStringSave = SQL
    Cmd.CommandText = SQL
    Try
      Return CDec(Cmd.ExecuteScalar())
    Catch ex As Exception
      gbl_ErrorBehandelt = True
      Return 0
    End Try
  End Function
  Friend ReadOnly Property SQLServer() As Boolean
    Get
      Return mSQLServer
    End Get
  End Property

  Friend ReadOnly Property LastFillCount() As Integer
    Get
      Return mLastFillCount
    End Get
  End Property
  Friend ReadOnly Property IsTransaction() As Boolean
    Get
      Return mIsTransaction
    End Get
  End Property

  Friend Function TransactionStart() As Boolean
    If Not mIsTransaction Then
      ' ReadCommitted transaction on the OLE DB connection; only Cmd receives it here, and the
      ' adapter methods pick it up per call.
      myTrans = mConStr.BeginTransaction(IsolationLevel.ReadCommitted)
      Cmd.Transaction = myTrans
      mIsTransaction = True
    End If
  End Function
  Friend Function TransactionEnde() As Boolean
    If mIsTransaction Then
      Try
        ' If the commit fails, the code tries a rollback and rethrows; Finally clears the flag in
        ' every case, so a new transaction can start afterwards.
        myTrans.Commit()
      Catch ex As Exception
        gbl_ErrorBehandelt = True
        myTrans.Rollback()
        Throw
      Finally
        mIsTransaction = False
      End Try
    End If
  End Function
  Friend Function TransactionRollBack() As Boolean
    If mIsTransaction Then
      myTrans.Rollback()
      mIsTransaction = False
    End If
  End Function

  ''' <summary>
  ''' Jet compaction cannot write in place, so ResiGo.mdb is renamed to tmp.mdb and compacted back
  ''' under its original name. The global Con is closed first so the file can be moved. An
  ''' IOException, for example when tmp.mdb already exists or the file is locked, means the move did
  ''' not happen. Other errors move tmp.mdb back if it is still there. Every path reopens Con, and
  ''' message display depends on MitMeldung.
  ''' </summary>
  Friend Sub CompactDatabase(ByVal MitMeldung As Boolean)
    TestNetzWerk()
    Dim TmpDataBase As String = gbl_AppPfad & "tmp.mdb"
    Dim SourceDatabase As String = gbl_AppPfad & "ResiGo.mdb"
    Try
      Cursor.Current = Cursors.WaitCursor
      Con.CloseConection()
      mIsOpen = False
      IO.File.Move(SourceDatabase, TmpDataBase)
      Dim srcConnection As String = _
        "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
        TmpDataBase & ";Jet OLEDB:Database Password=" & verDaten.DBACFB.Password & ";"
      Dim destConnection As String = _
        "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
        SourceDatabase & ";Jet OLEDB:Database Password=" & verDaten.DBACFB.Password & ";"
      Call New JetEngine().CompactDatabase(srcConnection, destConnection)
      System.IO.File.Delete(TmpDataBase)
      Cursor.Current = Cursors.Default
      ' Con becomes a new default instance, so NetzWerk is back to False, and references to the
      ' old object still point at a closed connection.
      Con = New ClsConection()
      If MitMeldung Then
        Mel.Message(79)
      End If
    Catch ex As IO.IOException
      gbl_ErrorBehandelt = True
      Cursor.Current = Cursors.Default
      Con = New ClsConection()
      If MitMeldung Then
        Mel.Message(91)
      End If
    Catch Excom As COMException
      gbl_ErrorBehandelt = True
      Cursor.Current = Cursors.Default
      If System.IO.File.Exists(TmpDataBase) Then
        System.IO.File.Move(TmpDataBase, SourceDatabase)
      End If
      Con = New ClsConection()
      If MitMeldung Then
        Mel.Message(92)
      End If
    Catch ex As Exception
      gbl_ErrorBehandelt = True
      Cursor.Current = Cursors.Default
      If System.IO.File.Exists(TmpDataBase) Then
        System.IO.File.Move(TmpDataBase, SourceDatabase)
      End If
      Con = New ClsConection()
      If MitMeldung Then
        Mel.Message(ex.Message)
      End If
    End Try
  End Sub
  ''' <summary>
  ''' The presence of Resi.cfg in the application folder serves as a check that the network share is
  ''' still reachable. If the file is missing or the check throws, an open transaction is rolled
  ''' back, a localized stop message is shown and Application.Exit is called.
  ''' </summary>
  Private Sub TestNetzWerk()
    Dim lExists As Boolean
    If mNetzWerk And mSQLServer = False Then
      lExists = False
      Try
        If IO.File.Exists(Me.iTestFileName) Then
          lExists = True
        Else
          lExists = False
          If mIsTransaction Then
            TransactionRollBack()
          End If
        End If
      Catch
        gbl_ErrorBehandelt = True
        lExists = False
      End Try
      If lExists = False Then
        Dim iMessage As String = ""
        Dim iError As String = ""
        Dim iTitle As String = ""
        ' Chooses the text by the first two letters of the culture name: "de" and "es" have their
        ' own texts, and everything else gets English.
        Select Case System.Windows.Forms.Application.CurrentCulture.Name.Substring(0, 2)
          Case "de" 'Deutsch
            iMessage = "Zugriffsprobleme auf Datenbank."
            iError = "Die Verbindung zum Computer XXX ist abgebrochen. Das Programm muss beenden werden. Bitte prüfen Sie die Netzwerkverbindungen oder die Freigaben."
            iTitle = "Fehlermeldung"
          Case "es" 'Spanisch
            iMessage = "Problemas de acceso a la unidad."
            iError = "La conexión con el ordenador XXX  ha sido interrumpida. El programa tiene que ser finalizado. Por favor, compruebe las conexiones de red o los permisos de compartir."
            iTitle = "Aviso de erro"
          Case Else
            iMessage = "Access problems on Database."
            iError = "The connection with computer XXX has broken off. The program has to be terminated. Please, check the network connections or the sharing permissions."
            iTitle = "Error message"
        End Select
        ' XXX is replaced with the part of gbl_AppPfad before its first backslash: "Z:\App\" gives
        ' "Z:", while a UNC path "\\Srv\App\" gives an empty string.
        Dim myC As Integer = gbl_AppPfad.IndexOf("\")
        Dim svarStr As String = gbl_AppPfad.Substring(0, myC)
        iError = iError.Replace("XXX", svarStr)
        MessageBox.Show(iMessage & ControlChars.NewLine & iError, iTitle, MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Application.Exit()
      End If
    End If
  End Sub


End Class
