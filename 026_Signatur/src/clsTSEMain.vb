' Wraps the TSE signature devices behind one class: InitialTSECOMPLETE loads the status and
' settings rows from TSEINFOS and then creates the device object chosen by TSEProvider. After
' that, OPEN, TRANSACTION, Export and Certificate all branch on the same TSEProvider value. The
' mTSE_CryptoVision branch carries most of the device calls, while several other provider cases
' are empty or only report success. Connection state lives in mTSEConnected and is shared by every
' operation; on IO errors an operation closes the device, reopens it and retries a limited number
' of times. Results of a transaction are kept in the mResponse_ fields and read back through the
' Response_ properties.
Imports System.Data
Imports System.Security.Cryptography
Imports System.IO
Imports System.Data.OleDb
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports Newtonsoft.Json
Imports System.Net.Mail


Imports Registrierkasse.clsZDaten
Imports Registrierkasse.clsZABSchluss
Imports Registrierkasse.clsPrintZDaten


Partial Public Class clsTSEMain
    Inherits clsTemplateSig

    ''' <summary>
    ''' Device settings and credentials copied from TSEINFOS by LoadTSE_Settings; its TSEProvider
    ''' value is the selector of every provider Select Case in this class.
    ''' </summary>
    Public mTSEDBInformations As New clsTSEUnit
    ''' <summary>
    ''' Cached status row holding error counter, state, failure date and serial number; TRANSACTION
    ''' falls back to its SerialNumber, and SaveNewSerialNumber keeps it in step with the database.
    ''' </summary>
    Private mTSEDBStatus As New clsTSEStatus

    ''' <summary>
    ''' Created by InitialProvider only when TSEProvider selects it; Get_WormException reads its
    ''' error fields to build message text.
    ''' </summary>
    Private mTSE_Swissbit As clsWormAccess
    ''' <summary>
    ''' Created by InitialProvider for its provider; OPEN, Close, CheckPinState, TRANSACTION, Export
    ''' and Certificate call into it directly and expect InitialProvider to have created it first.
    ''' </summary>
    Private mTSE_CryptoVision As clsCryptovisionVB

    ''' <summary>
    ''' Connection flag written by OPEN and SET_Connection; TRANSACTION, Export and Certificate test
    ''' it to choose between using the device and reopening it first.
    ''' </summary>
    Private mTSEConnected As Boolean
    ''' <summary>
    ''' Filled by Certificate on success and cleared at the start of each Certificate call, so it is
    ''' empty after any failed read.
    ''' </summary>
    Public CertificateString As String = ""

    ''' <summary>
    ''' Response values copied from the device after a successful transaction step and exposed
    ''' through the Response_ properties.
    ''' </summary>
    Private mResponse_TransactionNumber As String
    Private mResponse_SerialNumber As String
    Private mResponse_Date As String
    Private mResponse_Caption As String
    Private mResponse_Signatur As String

    Private mResponse_Status As Integer
    Private mResponse_ZweitBeleg As Integer
    ''' <summary>
    ''' Signature counter taken from the device response; the clsTSEUnitDE branch fills it from that
    ''' object's transaction counter instead.
    ''' </summary>
    Private mResponse_SignaturCounter As Integer

    ''' <summary>
    ''' Order matters: the status row and settings must be loaded before InitialProvider, which
    ''' picks and configures the device object from TSEProvider and TSEDrive.
    ''' </summary>
    Public Sub InitialTSECOMPLETE()
        LoadTSEStatusInfo()
        LoadTSE_Settings()
        InitialProvider()
    End Sub

    ''' <summary>
    ''' Queries the PIN states to test that the device answers. On an IO error it closes and reopens
    ''' once and, if reopening works, repeats the query from REP. Any other code, a second IO error
    ''' or a failed reopen returns False.
    ''' </summary>
    Public Function CheckPinState() As Boolean
        ' Declared above the REP label, so its value survives the jump back and the reconnect
        ' happens at most once; success below is reset on every pass.
        Dim retrys As Boolean = False
REP:
        Dim success As Boolean = False

        Dim r As clsCryptovisionVB.cvReturnPinState = mTSE_CryptoVision.GetPinStates
        If r.ReturnCode = SeReturnCode.ExecutionOk Then
            success = True
        ElseIf r.ReturnCode = SeReturnCode.ErrorIO Then
            If Not retrys Then
                retrys = True
                ' Marking the object disconnected before Close keeps the flag false if the
                ' following OPEN fails.
                SET_Connection(False)
                Close()
                If OPEN() Then
                    SET_Connection(True)
                    GoTo REP
                End If
            Else
                success = False
            End If
        End If
        Return success
    End Function

    ''' <summary>
    ''' Copies TSEINFOS columns into mTSEDBInformations by ordinal position. The ordinals refer to
    ''' the column list of the second query, for example index 14 is TSE_PATH, used as the drive,
    ''' and index 15 is TSE_PROVIDER.
    ''' </summary>
    Private Sub LoadTSE_Settings()

        Dim vsql As String = "SELECT TSE_IP, TSE_PORT, TSE_PUK, TSE_ADMINPIN, TSE_TIMEADMINPIN, TSE_ADMINISTRATOR, TSE_CLIENDID, TSE_SECRETKEY,TSE_SERIALNUMBER, TSE_SIGNATUREALGORITHM, TSE_PUBLICKEY,TSE_DateFormat FROM TSEINFOS"
        ' This assignment replaces the first query, so only this column list is executed;
        ' reordering it shifts every ordinal read below.
        vsql = "SELECT TSE_IP, TSE_PORT, TSE_PUK, TSE_ADMINPIN, TSE_TIMEADMINPIN, TSE_ADMINISTRATOR, TSE_CLIENDID, TSE_SECRETKEY, TSE_SERIALNUMBER, TSE_SIGNATUREALGORITHM, TSE_PUBLICKEY, TSE_STATE, TSE_STATEDATE, TSE_SIGNATURUNITOPERATOR, TSE_PATH, TSE_PROVIDER, TSE_CONNECTION, TSE_ADMINPUK, TSE_TIMEADMINPUK, FEHLERZAEHLER, TSE_DATEFORMAT,cdcHash,cdcId,TSEUniqueID From TSEINFOS"

        pp.ConDB.ReaderRead(vsql)
        ' Each row overwrites the same object, so if TSEINFOS returned several rows the values of
        ' the last row read would remain.
        While pp.ConDB.Read
            With pp.ConDB
                mTSEDBInformations.IPAddress = .GetString(0)
                mTSEDBInformations.Port = .GetString(1)
                mTSEDBInformations.adminPuk = .GetString(2)
                mTSEDBInformations.adminPin = .GetString(3)
                mTSEDBInformations.timeAdminPin = .GetString(4)
                mTSEDBInformations.administrator = .GetString(5)
                mTSEDBInformations.clientId = .GetString(6)
                mTSEDBInformations.secretKey = .GetString(7)
                mTSEDBInformations.serialNumber = .GetString(8)
                mTSEDBInformations.signatureAlgorithm = .GetString(9)
                mTSEDBInformations.tsePublicKey = .GetString(10)

                ' Columns 11 to 13 (state, state date, operator) are not read here; state and
                ' state date are loaded by LoadTSEStatusInfo.
                mTSEDBInformations.TSEDrive = .GetString(14)
                mTSEDBInformations.TSEProvider = .GetInt(15)
                mTSEDBInformations.TSEConnection = .GetInt(16)

                mTSEDBInformations.adminPuk = .GetString(17)
                mTSEDBInformations.timeAdminPuk = .GetString(18)
                mTSEDBInformations.FehlerCount = .GetInt(19)

                ' Index 20 is TSE_DATEFORMAT.
                mTSEDBInformations.TSELOGDATEFORMAT = .GetString(20)
            End With
        End While


        ' Closing the reader after the loop matters because InitialTSECOMPLETE runs
        ' LoadTSEStatusInfo and this method back to back on pp.ConDB.
        pp.ConDB.ReaderClos()
    End Sub

    ''' <summary>
    ''' Decodes with Encoding.Default, whose code page depends on runtime and system settings;
    ''' TRANSACTION encodes process data as UTF-8 instead.
    ''' </summary>
    Public Function ByteArrayToString(ByRef Barr As Byte()) As String
        Dim s As System.Text.Encoding = System.Text.Encoding.Default

        Return s.GetString(Barr)
    End Function


    ''' <summary>
    ''' Loads error counter, state, failure date and serial number into mTSEDBStatus; as with the
    ''' settings, the last row returned is the one kept.
    ''' </summary>
    Private Sub LoadTSEStatusInfo()
        Dim vSQL As String = "SELECT FEHLERZAEHLER, TSE_STATE,TSE_STATEDATE, TSE_SERIALNUMBER FROM TSEINFOS"

        pp.ConDB.ReaderRead(vSQL)
        While pp.ConDB.Read
            With pp.ConDB
                mTSEDBStatus.Fehlerzeahler = .GetInt(0)
                mTSEDBStatus.Status = .GetInt(1)
                mTSEDBStatus.AusfallDatum = .GetDate(2)
                mTSEDBStatus.SerialNumber = .GetString(3)
            End With
        End While
        pp.ConDB.ReaderClos()
    End Sub


    ''' <summary>
    ''' Creates the device object for the configured provider and returns True if it is usable. For
    ''' mTSE_Swissbit the configured drive must pass CheckDriveLetter; for mTSE_CryptoVision the new
    ''' object's SEError must be ExecutionOk. Any other provider value returns False without
    ''' creating an object.
    ''' </summary>
    Private Function InitialProvider() As Boolean
        InitialProvider = False

        ' Messages are reset first, so any message left afterwards comes from this initialisation.
        Me.Reset_Messages()
        If Not IsNothing(mTSEDBInformations) Then
            Select Case mTSEDBInformations.TSEProvider
                Case eTSEprovider.EPSON

                Case eTSEprovider.Swissbit
                    mTSE_Swissbit = New clsWormAccess
                    If mTSE_Swissbit.CheckDriveLetter(mTSEDBInformations.TSEDrive) = eWormError.Success Then
                        Return True
                    Else
                        ' On a failed drive check the collected error text is both passed to
                        ' Mel.Message and stored as the exception, and the function then falls
                        ' through to return False.
                        Dim fehlermeldung As String = Me.GET_Exception

                        Mel.Message(fehlermeldung)
                        Me.Set_Exception(fehlermeldung)

                    End If
                Case eTSEprovider.cryptovision

                    mTSE_CryptoVision = New clsCryptovisionVB
                    If mTSE_CryptoVision.SEError = SeReturnCode.ExecutionOk Then
                        InitialProvider = True
                    End If
            End Select
        End If
    End Function

    ''' <summary>
    ''' Returns provider-specific error text; only the mTSE_Swissbit case produces any, every other
    ''' provider returns an empty string.
    ''' </summary>
    Private Function GET_Exception() As String
        GET_Exception = ""
        Select Case Me.mTSEDBInformations.TSEProvider
            Case eTSEprovider.Swissbit
                GET_Exception = Get_WormException()

            Case eTSEprovider.cryptovision

            Case eTSEprovider.EPSON

        End Select
    End Function

    ''' <summary>
    ''' Builds the text from up to three parts, each added only if present: the optional caller
    ''' name, the device's exception text, then the WormError name in parentheses. For example
    ''' pFunction "Open", text "no drive" and a non-zero error give Open, a line break, no drive, a
    ''' line break, then the error name in brackets.
    ''' </summary>
    Private Function Get_WormException(Optional ByVal pFunction As String = "") As String

        Get_WormException = ""

        If pFunction <> "" Then
            Get_WormException = pFunction & vbCrLf
        End If

        If Not IsNothing(mTSE_Swissbit.Exception_) Then
            If mTSE_Swissbit.Exception_ <> "" Then
                Get_WormException = Get_WormException & mTSE_Swissbit.Exception_ & vbCrLf
            End If
        End If

        If Not IsNothing(mTSE_Swissbit.WormError) Then
            If mTSE_Swissbit.WormError <> eWormError.WORM_ERROR_NOERROR Then
                Get_WormException = Get_WormException & "(" & mTSE_Swissbit.WormError.ToString() & ")"
            End If
        End If
    End Function

    Public Function CheckConnection() As Boolean
        CheckConnection = False
        Select Case mTSEDBInformations.TSEProvider

            Case eTSEprovider.cryptovision

            Case eTSEprovider.Swissbit

            Case eTSEprovider.EPSON


        End Select
    End Function

    ''' <summary>
    ''' Returns the cached serial number without querying the device; TRANSACTION uses it when the
    ''' device response carries none.
    ''' </summary>
    Private Function GetTSESerialNumber() As String
        Return mTSEDBStatus.SerialNumber
    End Function

    ''' <summary>
    ''' Ignores Nothing, blank and unchanged values, so the database is written only when the
    ''' reported serial number differs from the cached one.
    ''' </summary>
    Private Sub SetSerialNumber(ByVal pNewSerialNumber As String)
        If IsNothing(pNewSerialNumber) OrElse pNewSerialNumber.Trim = "" _
        OrElse pNewSerialNumber = mTSEDBStatus.SerialNumber Then Exit Sub

        Call SaveNewSerialNumber(pNewSerialNumber)
    End Sub

    ''' <summary>
    ''' The database is written first and the cache updated afterwards; the UPDATE has no WHERE
    ''' clause, so it sets the serial number on every TSEINFOS row.
    ''' </summary>
    Private Sub SaveNewSerialNumber(ByVal pSerialNumber As String)
        ' The serial number is handed to ImplantSQL for the {$} placeholder rather than being
        ' concatenated into the SQL here.
        Dim sql As String = pp.ConDB.ImplantSQL("UPDATE TSEINFOS SET TSE_SERIALNUMBER={$}", {pSerialNumber})
        pp.ConDB.ExecuteNQ(sql)

        mTSEDBStatus.SerialNumber = pSerialNumber
    End Sub

    ''' <summary>
    ''' Read-only view of the connection flag; only OPEN and SET_Connection change it.
    ''' </summary>
    Public ReadOnly Property TSEConnected() As Boolean
        Get
            Return mTSEConnected
        End Get

    End Property

    Private Sub SET_Connection(ByVal pConnected As Boolean)
        mTSEConnected = pConnected
    End Sub
    ''' <summary>
    ''' Opens the device at TSEDrive with 20000 as the timeout argument and makes at most two
    ''' attempts. Any provider other than the mTSE_CryptoVision one returns False at once without
    ''' touching a device. Between the attempts the settings are reloaded from the database, so the
    ''' second try uses the current TSEDrive from TSEINFOS.
    ''' </summary>
    Public Function OPEN() As Boolean
        Dim Worm As Boolean = False
        ' The flag is cleared up front, so every failed OPEN leaves the object disconnected.
        mTSEConnected = False


        ' Two passes: i = 0 is the first attempt and i = 1 the retry after reloading the settings.
        For i = 0 To 1
            Select Case mTSEDBInformations.TSEProvider

                ' This empty Case lets the provider leave the Select and reach the open call
                ' below; every other value returns from the function.
                Case eTSEprovider.cryptovision

                Case eTSEprovider.Swissbit
                    Return Worm

                Case eTSEprovider.EPSON
                    Return Worm

                Case Else
                    Return Worm

            End Select

            Dim seio As String = "TSE-IO.bin"
            ' Success clears the stored exception text, marks the object connected and returns
            ' True from the current pass.
            If mTSE_CryptoVision.OpenDirect(mTSEDBInformations.TSEDrive, 20000) = SeErrorNo.seNoError Then
                Set_Exception("")
                Worm = True
                SET_Connection(True)
                Return Worm
            Else
                SET_Connection(False)
                Worm = False
                Set_Exception("Es konnte keine Verbindung zur TSE hergestellt werden")
                ' On the second failed attempt the function returns without reloading the settings
                ' again.
                If i >= 1 Then
                    Return Worm
                End If
                Dim p As String = Path.Combine(mTSEDBInformations.TSEDrive, seio)
                If File.Exists(seio) Then
                    Return Worm
                End If
                ' Reloading settings before the next pass lets the retry pick up a TSEDrive value
                ' changed in TSEINFOS.
                LoadTSE_Settings()
            End If
        Next
        Set_Exception("Es konnte keine Verbindung zur TSE hergestellt werden")
        Worm = False

        OPEN = Worm
    End Function

    ''' <summary>
    ''' Returns True only when the mTSE_CryptoVision close call reports ExecutionOk; other providers
    ''' return False. The connection flag is not touched, so callers pair this with
    ''' SET_Connection(False).
    ''' </summary>
    Public Function Close()

        Dim isClosed As Boolean = False
        Select Case mTSEDBInformations.TSEProvider

            Case eTSEprovider.cryptovision
                If mTSE_CryptoVision.Close = SeReturnCode.ExecutionOk Then
                    isClosed = True
                End If

            Case eTSEprovider.Swissbit

            Case eTSEprovider.EPSON

        End Select
        Return isClosed

    End Function

    ''' <summary>
    ''' Signs a Start, Update or Finish step on the configured device and returns True on success.
    ''' In the mTSE_CryptoVision branch each pass checks the PIN state, sets the device time as time
    ''' admin (retrying authentication or unblocking with the PUK when needed), then runs the
    ''' transaction and copies the response. An IO error reopens the device once and starts the
    ''' While loop again. Afterwards serial and transaction numbers are normalised for the step
    ''' type.
    ''' </summary>
    Public Function TRANSACTION(ByVal pClientID As String, _
                                ByVal pProcessInformationen As String, _
                                ByVal pProcessType As String, _
                                ByVal pTransactionNumber As String, _
                                ByVal pTransaction As eTseTransaction) As Boolean

        Dim success As Boolean = False

        ' Both message stores are cleared, so an empty mException at the end means no step of this
        ' call has set one.
        Reset_Exception()
        Reset_Messages()


        Try


            Select Case mTSEDBInformations.TSEProvider
                Case eTSEprovider.cryptovision
                    Try
                        ' errorCode carries the outcome out of the While loop and stays NoErrorSet
                        ' unless a branch assigns it.
                        Dim errorCode As SeReturnCode = SeReturnCode.NoErrorSet
                        Dim transactionCode As SeReturnCode = SeReturnCode.NoErrorSet
                        ' Limits the reconnect after an IO error on the PIN-state query to one per
                        ' call.
                        Dim reconnected As Boolean = False

                        ' The loop repeats only after a successful OPEN, either from the
                        ' disconnected state or after the one IO-error reconnect; every other path
                        ' leaves with Exit While.
                        While True

                            If mTSEConnected Then
                                ' Only when this query succeeds and reports stateInitialized does
                                ' the code go on to set the time and run the transaction; other
                                ' results go to the error handling in the Else part.
                                Dim x As clsCryptovisionVB.cvReturnPinState = mTSE_CryptoVision.GetPinStates()

                                If x.ReturnCode = SeReturnCode.ExecutionOk And x.PinState = SePinStateFlags.stateInitialized Then
                                    Dim ret As New clsCryptovisionVB.cvReturnAuthenticateUser
                                    ' ret is handed to UpdateTimeNow, and its authentication
                                    ' fields decide below whether the time update is repeated.
                                    ret.ReturnCode = SeReturnCode.NoErrorSet
                                    Dim retCode As SeReturnCode
                                    Dim unblocked As Boolean
                                    Dim timeRetried As Boolean = False
                                    'update time
                                    Do
                                        ' The time is set as time admin before every transaction
                                        ' step; both retCode and ret's return code must be
                                        ' ExecutionOk for the transaction to run.
                                        retCode = mTSE_CryptoVision.UpdateTimeNow(mTSEDBInformations.TSEDirectTimeAdmin, mTSEDBInformations.timeAdminPin, ret)

                                        'If TSE is able to connect, then
                                        If ret.ReturnCode = SeReturnCode.ExecutionOk And retCode = SeReturnCode.ExecutionOk Then


                                            'Start transaction
                                            Dim start As eTseTransaction = pTransaction

                                            ' Start sends transaction number 0, while Update and
                                            ' Finish require a numeric pTransactionNumber; a
                                            ' non-numeric one skips the device call and leaves
                                            ' transactionCode at NoErrorSet, which then counts as
                                            ' a failure.
                                            Select Case start
                                                Case eTseTransaction.Start

                                                    ' Process data is sent as UTF-8 bytes.
                                                    Dim processInfoBinary() As Byte = System.Text.Encoding.UTF8.GetBytes(pProcessInformationen)

                                                    pro.CommandList_AddDoku("Trans - Start S : " & pProcessType)


                                                    Try
                                                        ' An exception from the device call is passed to
                                                        ' Mel.Message with a 5 appended and swallowed,
                                                        ' leaving transactionCode at NoErrorSet.
                                                        transactionCode = mTSE_CryptoVision.Transaction(pTransaction, pClientID, 0, processInfoBinary, pProcessType, Nothing)
                                                    Catch ex As Exception
                                                        Mel.Message(ex.Message & "5")
                                                    End Try

                                                    pro.CommandList_AddDoku("Trans - Start E : " & pProcessType & transactionCode.ToString)

                                                Case eTseTransaction.Update
                                                    pro.CommandList_AddDoku("Trans - Update S : " & pProcessType)
                                                    If IsNumeric(pTransactionNumber) Then
                                                        Dim tNumber As ULong = CType(pTransactionNumber, ULong)

                                                        Dim processInfoBinary() As Byte = System.Text.Encoding.UTF8.GetBytes(pProcessInformationen)

                                                        transactionCode = mTSE_CryptoVision.Transaction(pTransaction, pClientID, pTransactionNumber, processInfoBinary, pProcessType, Nothing)
                                                    End If
                                                    pro.CommandList_AddDoku("Trans - Update E : " & pProcessType)

                                                Case eTseTransaction.Finish
                                                    pro.CommandList_AddDoku("Trans - Finish S : " & pProcessType)

                                                    If IsNumeric(pTransactionNumber) Then
                                                        Dim tNumber As ULong = CType(pTransactionNumber, ULong)

                                                        Dim processInfoBinary() As Byte = System.Text.Encoding.UTF8.GetBytes(pProcessInformationen)

                                                        transactionCode = mTSE_CryptoVision.Transaction(pTransaction, pClientID, pTransactionNumber, processInfoBinary, pProcessType, Nothing)
                                                    End If
                                                    pro.CommandList_AddDoku("Trans - Finish E : " & pProcessType & pTransactionNumber)
                                            End Select
                                            ' Only ExecutionOk copies the response values, so
                                            ' after a failure date, signature and counter keep the
                                            ' values of the previous successful call.
                                            If transactionCode = SeReturnCode.ExecutionOk Then

                                                With mTSE_CryptoVision
                                                    mResponse_TransactionNumber = .Response_TransactionNubmer
                                                    mResponse_SerialNumber = .Response_SerialNumber
                                                    mResponse_Date = .Response_Date
                                                    mResponse_Signatur = .Response_Signatur

                                                    mResponse_SignaturCounter = .Response_SignaturCounter

                                                    ' The trace line joins the response values with | in
                                                    ' a fixed order: number, serial, date, signature,
                                                    ' counter.
                                                    pro.CommandList_AddDoku("Trans - R : " & mResponse_TransactionNumber & "|" & mResponse_SerialNumber & "|" & mResponse_Date & "|" & mResponse_Signatur & "|" & mResponse_SignaturCounter & "|")

                                                End With

                                                errorCode = transactionCode
                                                Exit While
                                            ElseIf transactionCode = SeReturnCode.ErrorTimeNotSet Then

                                                ' If the device reports that its time is not set,
                                                ' the time is set again with the last argument True
                                                ' and the loop ends without repeating the
                                                ' transaction.
                                                mTSE_CryptoVision.UpdateTimeNow(mTSEDBInformations.TSEDirectTimeAdmin, mTSEDBInformations.timeAdminPin, Nothing, True) 'UpDatetime without Pin
                                                Exit While
                                            End If
                                            ' Any other transaction result becomes the error and
                                            ' ends the loop.
                                            errorCode = transactionCode
                                            Exit While
                                        End If


                                        ' The Do loop repeats only while unblocked is True,
                                        ' which happens once after a successful authentication or
                                        ' after the time-admin PIN was unblocked with the PUK.
                                        ' Any other authentication outcome leaves the loop.
                                        unblocked = False
                                        ' Trace: the first failed time update with
                                        ' authenticationOk and timeRetried False sets unblocked
                                        ' True and runs the update again; a second such pass sets
                                        ' unblocked False and leaves the Do loop.
                                        If ret.AuthenticationResult = SeAuthenticationResult.authenticationOk Then
                                            errorCode = ret.ReturnCode
                                            unblocked = Not timeRetried
                                            timeRetried = True

                                        Else
                                            unblocked = False

                                            If ret.RemainRetries <> 0 Or ret.AuthenticationResult <> SeAuthenticationResult.authenticationOk Then

                                                ' When authentication did not succeed, an unblock
                                                ' with the time-admin PUK and PIN is tried; if it
                                                ' succeeds, the time is set with the last argument
                                                ' True and the Do loop repeats.
                                                Dim retunblock As clsCryptovisionVB.cvReturnUnblockUser = mTSE_CryptoVision.UnblockUser(mTSEDBInformations.TSEDirectTimeAdmin, mTSEDBInformations.timeAdminPuk, mTSEDBInformations.timeAdminPin)

                                                If retunblock.ReturnCode = SeReturnCode.ExecutionOk And retunblock.Unblock = SeUnblockResult.unblockOk Then
                                                    unblocked = True
                                                    mTSE_CryptoVision.UpdateTimeNow(mTSEDBInformations.TSEDirectTimeAdmin, mTSEDBInformations.timeAdminPin, ret, True)

                                                Else
                                                    If ret.RemainRetries <> 0 Then
                                                        Dim mErrString As String = "Mit dem angegebenen Admin sind nur noch X Anmeldungen möglich".Replace("X", ret.RemainRetries.ToString)

                                                    End If
                                                End If
                                            End If
                                        End If


                                    Loop While unblocked

                                    pro.CommandList_AddDoku("Trans - Auth R : " & pProcessType & ret.ReturnCode.ToString)

                                    ' After the Do loop a failed return code takes priority;
                                    ' otherwise the authentication result becomes errorCode.
                                    If ret.ReturnCode <> SeReturnCode.ExecutionOk Then
                                        errorCode = ret.ReturnCode
                                    Else
                                        Select Case ret.AuthenticationResult
                                            Case SeAuthenticationResult.authenticationError
                                                Set_Exception("")

                                            Case SeAuthenticationResult.authenticationFailed

                                                Set_Exception("")

                                            Case SeAuthenticationResult.authenticationPinIsBlocked

                                                Set_Exception("")

                                            Case SeAuthenticationResult.authenticationUnknownUserId

                                                Set_Exception("")

                                            Case SeAuthenticationResult.authenticationOk

                                            Case Else

                                        End Select

                                        errorCode = ret.AuthenticationResult
                                    End If
                                    ' If errorCode equals ExecutionOk at this point, the
                                    ' time-update result retCode decides the outcome instead.
                                    If errorCode = SeReturnCode.ExecutionOk Then errorCode = retCode
                                    Exit While
                                Else

                                    pro.CommandList_AddDoku("Trans - Pin R : " & pProcessType & x.ReturnCode.ToString)

                                    errorCode = x.ReturnCode

                                    ' An IO error on the PIN query is the one case that reopens
                                    ' the device; after the reopen the time is set with the last
                                    ' argument True and the whole loop starts again.
                                    If x.ReturnCode = SeReturnCode.ErrorIO Then
                                        ' PERFORM RECONNECT

                                        If Not reconnected AndAlso OPEN() Then
                                            reconnected = True
                                            SET_Connection(True)

                                            Dim retry_Auth As New clsCryptovisionVB.cvReturnAuthenticateUser
                                            retry_Auth.ReturnCode = SeReturnCode.NoErrorSet

                                            mTSE_CryptoVision.UpdateTimeNow(mTSEDBInformations.TSEDirectTimeAdmin, mTSEDBInformations.timeAdminPin, retry_Auth, True)
                                            Continue While
                                        Else
                                            ' A second IO error or a failed reopen marks the
                                            ' object disconnected and ends with the IO error code.
                                            SET_Connection(False)
                                            errorCode = x.ReturnCode
                                            Exit While
                                        End If



                                    ElseIf x.ReturnCode = SeReturnCode.ErrorNoStartup Then

                                        ' A missing startup and any other PIN-query failure both
                                        ' end with the same power-or-connection hint as the
                                        ' exception text.
                                        errorCode = x.ReturnCode
                                        Set_Exception("Es gibt ein Problem mit der TSE. Überprüfe deine Energieoptionen oder den Anschluss der TSE.")
                                        Exit While
                                    Else

                                        errorCode = x.ReturnCode
                                        Set_Exception("Es gibt ein Problem mit der TSE. Überprüfe deine Energieoptionen oder den Anschluss der TSE.")
                                        Exit While


                                    End If

                                End If
                            ElseIf Not mTSEConnected Then

                                ' From the disconnected state a successful OPEN lets the loop run
                                ' again with the flag set; a failure ends the call with ErrorIO.
                                If OPEN() Then

                                Else
                                    Call SET_Connection(False)
                                    errorCode = SeReturnCode.ErrorIO
                                    Exit While

                                End If
                            Else

                                Dim lifeCycleState As clsCryptovisionVB.cvReturnGetLifeCycleState

                                If lifeCycleState.LifeCycleState <> SeLCS.lcsActive Then
                                    Select Case lifeCycleState.LifeCycleState
                                        Case SeLCS.lcsDeactivated
                                            errorCode = SeReturnCode.ErrorSeApiDeactivated
                                        Case SeLCS.lcsDisabled
                                            errorCode = SeReturnCode.ErrorSecureElementDisabled
                                            Set_Exception("TSE wurde deaktiviert, TSE muss aktiviert werden")
                                        Case SeLCS.lcsNotInitialized
                                            errorCode = SeReturnCode.ErrorSeApiNotInitialized
                                            Set_Exception("TSE wurde nicht eingerichtet, richten Sie die TSE im Backoffice ein")
                                        Case SeLCS.lcsUnknown
                                            errorCode = SeReturnCode.ErrorTSEUnknownError
                                            Set_Exception("Es ist unbekannter Fehler mit der TSE aufgetreten")
                                        Case Else

                                    End Select
                                End If

                                Exit While
                            End If
                        End While


                        ' The message is decided here: ErrorNoERS gets a
                        ' workstation-not-registered text, and any other failure code is stored by
                        ' its name unless a more specific message was already set.
                        If Not errorCode = SeErrorNo.seNoError Then

                            If errorCode = SeReturnCode.ErrorNoERS Then
                                Call Set_Exception("Arbeitsplatz wurde nicht registriert")
                            Else
                                If Me.mException = "" Then
                                    Call Set_Exception(errorCode.ToString)
                                End If
                            End If

                        Else
                            success = True
                        End If

                    Catch ex As Exception

                        ' Exceptions from the device object become the exception text and set
                        ' pp.ErrorBehandelt; success stays False.
                        Set_Exception(ex.Message)
                        pp.ErrorBehandelt = True

                    End Try

                Case eTSEprovider.EPSON
                    ' This provider uses a new clsTSEUnitDE object per call: connect as time
                    ' admin, update the time, run the transaction, then disconnect in the Finally
                    ' block.
                    Dim sigma As clsTSEUnitDE
                    Try
                        Try
                            sigma = New clsTSEUnitDE()
                            sigma.Connect(eTSeUser.TimeAdmin)

                            ' Without a connection only a message box is shown; the code still
                            ' goes on to the transaction call, whose exceptions are caught below.
                            If sigma.VerbindungTSE = True Then
                                sigma.UpdateTime(eTSeUser.TimeAdmin)
                            Else
                                If Not IsNothing(sigma.TSE_UnitZeichen) Then
                                    MessageBox.Show("Keine Verbindung:  " & sigma.TSE_UnitZeichen.IPAddress.ToString)
                                Else
                                    MessageBox.Show("Keine Verbindung: Unbekannt")
                                End If
                            End If

                            sigma.Transaction(pProcessInformationen, pTransactionNumber, pTransaction)
                            With sigma
                                mResponse_TransactionNumber = sigma.Response_TransactionNubmer
                                mResponse_SignaturCounter = sigma.Response_TransactionCounter
                                mResponse_SerialNumber = sigma.Response_SerialNumber
                                mResponse_Date = sigma.Response_Date
                                mResponse_Signatur = sigma.Response_Signatur
                            End With
                            ' In this branch success only means that no exception was thrown; no
                            ' return code is checked.
                            success = True

                        Catch ex As Exception
                            ' The caption takes the inner exception's message when there is one,
                            ' while the exception text keeps the outer message.
                            mResponse_Caption = ex.Message.ToString()

                            If Not IsNothing(ex.InnerException) Then
                                mResponse_Caption = ex.InnerException.Message.ToString()
                            End If

                            Set_Exception(ex.Message)
                            success = False
                        End Try
                    Finally
                        ' sigma is still Nothing if the constructor threw, so Disconnect runs only
                        ' when the object was created.
                        If Not IsNothing(sigma) Then
                            sigma.Disconnect(eTSeUser.TimeAdmin)
                        End If
                    End Try

            End Select

            ' This post-processing runs for both provider branches and also after a failed
            ' transaction step.
            If pTransaction = eTseTransaction.Start Then
                ' Start persists a changed serial number; a blank response serial falls back to
                ' the cache, e.g. an empty response with cached value ABC returns ABC.
                Call SetSerialNumber(Me.mResponse_SerialNumber)

                If Me.mResponse_SerialNumber = "" Then
                    Me.mResponse_SerialNumber = GetTSESerialNumber()
                End If
            ElseIf pTransaction = eTseTransaction.Update Or pTransaction = eTseTransaction.Finish Then
                ' For Update and Finish the response number is always the caller's
                ' pTransactionNumber and the serial comes from the cache, whatever the device
                ' returned.
                Me.mResponse_TransactionNumber = pTransactionNumber
                Me.mResponse_SerialNumber = GetTSESerialNumber()
            End If
        Catch ex As Exception
            ' Exceptions outside the provider branches, including those from this post-processing,
            ' are traced and make the call fail.
            Set_Exception(ex.Message)
            success = False
            pro.CommandList_AddDoku("Trans - Fail : " & ex.Message)
        End Try


        Return success
    End Function

    Public Function SETUP(ByVal pPuk As String, ByVal pAdminPin As String, ByVal pTimeAdminPin As String, ByVal pTaxId As String, ByVal pSecretKey As String,
                             ByVal pAdminList As List(Of String), ByVal pClientList As List(Of String)) As Boolean

        Dim success As Boolean = False

        Try


            Select Case mTSEDBInformations.TSEProvider
                Case eTSEprovider.cryptovision
                Case eTSEprovider.Swissbit

                Case eTSEprovider.EPSON

            End Select

            success = True
        Catch ex As Exception


        End Try

        Return success
    End Function
    ''' <summary>
    ''' Exports stored data to pExportPath, or with pCheckExportSize only measures it into
    ''' pExportLenght, and can delete the stored data afterwards. Failures retry by jumping back to
    ''' SE_RETRY: once after an IO error with a reopen, once after a timeout, and once for
    ''' buffer-too-small and time-not-set together through resetPerform.
    ''' </summary>
    Public Function Export(ByVal pExportPath As String, _
                           ByVal pExportType As eTSEExportType, _
                           ByVal pCliendId As String, _
                           ByVal pSingleTransactionNumber As Integer, _
                           ByVal pDateFrom As Date, _
                           ByVal pDateTo As Date, _
                           ByVal pTransactionNumberFrom As Integer, _
                           ByVal pTransactionNumberTo As Integer, _
                           ByVal pAfterDelete As Boolean, _
                           ByVal pCheckExportSize As Boolean, Optional ByRef pExportLenght As Long = 0) As Boolean

        Export = False

        ' Shared by both retry cases: after either a buffer-too-small or a time-not-set retry,
        ' neither condition retries again.
        Dim resetPerform As Integer = 0
        Reset_Messages()

        Try

            Dim retries As Boolean = False
            Dim ioRetried As Boolean = False
            ' Value passed to Fl.waitSeconds before each reopen attempt.
            Dim wait As Single = 2
' The retry flags are declared above this label, so jumps back keep their values and bound the
' retries.
SE_RETRY:
            Select Case mTSEDBInformations.TSEProvider

                Case eTSEprovider.cryptovision

                    If mTSEConnected Then

                        Dim retCode As SeReturnCode = SeReturnCode.NoErrorSet

                        Dim tFrom As Long = 0
                        Dim tTo As Long = 0

                        ' Both dates must be set for a time range; e.g. setting only pDateFrom
                        ' leaves tFrom and tTo at 0.
                        If pDateFrom <> DateTime.MinValue And pDateTo <> DateTime.MinValue Then
                            tFrom = mTSE_CryptoVision.GetUnixTime(pDateFrom)
                            tTo = mTSE_CryptoVision.GetUnixTime(pDateTo)
                        End If

                        ' With pAfterDelete the admin is authenticated with the admin PIN before
                        ' the export runs.
                        If pAfterDelete = True Then
                            mTSE_CryptoVision.AuthenticateUser(mTSEDBInformations.TSEDirectAdmin, mTSEDBInformations.adminPin)
                        End If

                        ' The size check and the real export take the same selection arguments;
                        ' only the size check writes pExportLenght.
                        If pCheckExportSize = True Then
                            retCode = mTSE_CryptoVision.SA_ExportSize(mTSEDBInformations.TSEDrive, pCliendId, pExportPath, pSingleTransactionNumber, pTransactionNumberFrom, pTransactionNumberTo, tFrom, tTo, pExportLenght)
                        Else
                            retCode = mTSE_CryptoVision.SA_ExportData(mTSEDBInformations.TSEDrive, pCliendId, pExportPath, pSingleTransactionNumber, pTransactionNumberFrom, pTransactionNumberTo, tFrom, tTo)
                        End If

                        If retCode = SeReturnCode.ExecutionOk Then
                            Export = True

                            If pAfterDelete Then
                                Dim rcdelete As SeReturnCode = SeReturnCode.NoErrorSet
                                ' A size check never deletes: rcdelete is forced to ExecutionOk,
                                ' so Export stays True.
                                If pCheckExportSize = True Then rcdelete = SeReturnCode.ExecutionOk Else rcdelete = mTSE_CryptoVision.DeleteStoredData(mTSEDBInformations.TSEDirectAdmin, mTSEDBInformations.adminPin)

                                ' A failed delete turns the whole call into a failure even though
                                ' the export itself succeeded.
                                If rcdelete <> SeReturnCode.ExecutionOk Then
                                    Export = False
                                    Set_Exception("Die angefordeten Daten kannten nicht gelöscht werden")
                                End If

                            End If

                        ElseIf retCode = SeReturnCode.ErrorIO Then
                            Call SET_Connection(False)
                            Me.Close()
                            ' After an IO error the device is closed, then there is a wait of
                            ' `wait` before reopening. A successful first reopen restarts the
                            ' whole export from SE_RETRY.
                            Call Fl.waitSeconds(wait)
                            If Not ioRetried AndAlso Me.OPEN Then
                                ioRetried = True
                                Call SET_Connection(True)
                                GoTo SE_RETRY
                            End If
                        ElseIf retCode = SeReturnCode.ErrorTSETimeout Then
                            ' A timeout retries the export once without reconnecting.
                            If retries = False Then
                                retries = True
                                GoTo SE_RETRY
                            End If
                        ElseIf retCode = SeReturnCode.ErrorBufferTooSmall Then
                            If resetPerform = 0 Then
                                resetPerform = resetPerform + 1
                                GoTo SE_RETRY
                            ElseIf Me.mTSE_CryptoVision.Exception_ <> "" Then
                                Set_Exception(mTSE_CryptoVision.Exception_)
                            End If
                        ElseIf retCode = SeReturnCode.ErrorTimeNotSet Then

                            ' The time is set again with the last argument True, and the export
                            ' repeats only if that worked and no reset retry has been used yet.
                            Dim urc As SeReturnCode = mTSE_CryptoVision.UpdateTimeNow(mTSEDBInformations.TSEDirectTimeAdmin, mTSEDBInformations.timeAdminPin, Nothing, True)
                            If urc = SeReturnCode.ExecutionOk And urc = SeReturnCode.ExecutionOk AndAlso resetPerform = 0 Then
                                resetPerform = resetPerform + 1
                                GoTo SE_RETRY
                            End If
                        ElseIf Me.mTSE_CryptoVision.Exception_ <> "" Then
                            Set_Exception(mTSE_CryptoVision.Exception_)
                        End If

                        ' Message priority: a message already set wins, then the device object's
                        ' exception text, then the return code itself.
                        If Me.mException = "" Then
                            If Me.mTSE_CryptoVision.Exception_ <> "" Then
                                Set_Exception(mTSE_CryptoVision.Exception_)
                            End If
                            If Me.mException = "" Then
                                If Not retCode = SeErrorNo.seNoError Then
                                    Set_Exception(retCode)
                                End If
                            End If
                        End If

                        If Export = True AndAlso pAfterDelete = True AndAlso pCheckExportSize = False Then
                            mTSE_CryptoVision.DeleteStoredData(mTSEDBInformations.administrator, mTSEDBInformations.adminPin)
                        End If
                    Else
                        ' When not connected, the device is closed, the wait applies and a
                        ' successful OPEN restarts from SE_RETRY; a failed OPEN ends with the
                        ' connection-failure text.
                        Call SET_Connection(False)
                        Me.Close()
                        Call Fl.waitSeconds(wait)
                        If Me.OPEN Then
                            Call SET_Connection(True)
                            GoTo SE_RETRY
                        Else
                            Set_Exception("Es konnte keine Verbindung zur TSE hergestellt werden")

                        End If
                    End If

                Case eTSEprovider.EPSON

                Case eTSEprovider.Swissbit

                    Export = True

            End Select
        Catch ex As Exception

            ' Exceptions set pp.ErrorBehandelt and the exception text, and Export returns False.
            Export = False
            pp.ErrorBehandelt = True
            Set_Exception(ex.Message)

        End Try


    End Function

    ''' <summary>
    ''' Reads the device certificate into CertificateString and returns True on success. It follows
    ''' the retry scheme of Export without waits or a timeout case: one reopen after an IO error,
    ''' and one retry shared between buffer-too-small and time-not-set.
    ''' </summary>
    Public Function Certificate() As Boolean
        Dim resetPerform As Integer = 0

        Certificate = False
        Reset_Messages()
        CertificateString = ""

        Try

            Dim retries As Boolean = False
            Dim ioRetried As Boolean = False

SE_RETRY:
            Select Case mTSEDBInformations.TSEProvider

                Case eTSEprovider.EPSON

                Case eTSEprovider.Swissbit

                    ' This provider returns True with CertificateString left empty.
                    Certificate = True

                Case eTSEprovider.cryptovision
                    Dim retCode As SeReturnCode = SeReturnCode.NoErrorSet

                    If mTSEConnected = True Then

                        Dim c As New clsCryptovisionVB.clsCertificate
                        ' The result object carries both the return code and the certificate text;
                        ' the text is copied only when the code is seNoError.
                        c = Me.mTSE_CryptoVision.GetCertificates
                        retCode = c.ReturnCode

                        If c.ReturnCode = SeErrorNo.seNoError Then
                            CertificateString = c.Certificate

                            Certificate = True

                        ElseIf retCode = SeReturnCode.ErrorIO Then
                            Call SET_Connection(False)
                            Me.Close()

                            If Not ioRetried AndAlso Me.OPEN Then
                                ioRetried = True
                                Call SET_Connection(True)
                                GoTo SE_RETRY
                            End If

                        ElseIf retCode = SeReturnCode.ErrorBufferTooSmall Then
                            If resetPerform = 0 Then
                                resetPerform = resetPerform + 1
                                GoTo SE_RETRY
                            End If
                        ElseIf retCode = SeReturnCode.ErrorTimeNotSet Then
                            Dim urc As SeReturnCode = mTSE_CryptoVision.UpdateTimeNow(mTSEDBInformations.TSEDirectTimeAdmin, mTSEDBInformations.timeAdminPin, Nothing, True)
                            If urc = SeReturnCode.ExecutionOk And urc = SeReturnCode.ExecutionOk AndAlso resetPerform = 0 Then
                                resetPerform = resetPerform + 1
                                GoTo SE_RETRY
                            End If
                        Else
                            ' For any other code the device object's exception text is used if it
                            ' has one; otherwise no message is set.
                            If Me.mTSE_CryptoVision.Exception_ = "" Then

                            Else
                                Me.Set_Exception(mTSE_CryptoVision.Exception_)
                            End If
                        End If

                    Else
                        'Wenn offen dann SE_RETRY
                        If OPEN() Then
                            Call SET_Connection(True)
                            GoTo SE_RETRY
                        Else
                            Set_Exception("Es konnte keine Verbindung zur TSE hergestellt werden")
                        End If
                    End If
            End Select

        Catch ex As Exception
            Certificate = False
            pp.ErrorBehandelt = True
            Set_Exception(ex.Message)

        End Try
    End Function


    ''' <summary>
    ''' Number and serial are rewritten by TRANSACTION's post-processing on every call that reaches
    ''' it, while date, signature and counter keep the last successful step's values.
    ''' </summary>
    Public ReadOnly Property Response_TransactionNubmer() As String
        Get
            Return Me.mResponse_TransactionNumber
        End Get
    End Property
    Public ReadOnly Property Response_SerialNumber() As String
        Get
            Return mResponse_SerialNumber
        End Get
    End Property
    Public ReadOnly Property Response_Date() As String
        Get
            Return Me.mResponse_Date
        End Get
    End Property
    ''' <summary>
    ''' Set only by the clsTSEUnitDE branch of TRANSACTION, when its transaction throws.
    ''' </summary>
    Public ReadOnly Property Response_Caption() As String
        Get
            Return Me.mResponse_Caption
        End Get
    End Property
    ''' <summary>
    ''' Writable, unlike most response properties, so callers can replace the stored signature.
    ''' </summary>
    Public Property Response_Signatur() As String
        Get
            Return Me.mResponse_Signatur
        End Get
        Set(value As String)
            mResponse_Signatur = value
        End Set
    End Property

    Public ReadOnly Property Response_Status() As Integer
        Get
            Return Me.mResponse_Status
        End Get
    End Property
    Public ReadOnly Property Response_ZweitBeleg() As Integer
        Get
            Return Me.mResponse_ZweitBeleg
        End Get
    End Property
    ''' <summary>
    ''' Writable, so callers can replace the counter taken from the last successful transaction
    ''' step.
    ''' </summary>
    Public Property Response_SignaturCounter() As Integer
        Get
            Return Me.mResponse_SignaturCounter
        End Get
        Set(value As Integer)
            mResponse_SignaturCounter = value
        End Set
    End Property


End Class
