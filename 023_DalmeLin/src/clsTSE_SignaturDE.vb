' Hands German TSE signing requests to the signature program through the TSESIGNATUR table and
' reads its answers back. Each WriteTSE call inserts a JSON row through ConSig, sets its OK flag,
' then polls the same row every 0.2 seconds, up to 2000 times, until Erledigt is set. It then
' copies the signature, TSE ID, counter, status, caption, serial number and TSE date into instance
' fields, which the read-only and read/write properties expose until the next call overwrites
' them. Bookings are either collected with Buchung_Add and sent with SendBuchungen, or loaded for
' an account. They are formatted as "count;text;unit price" lines and marked as sent in Buchungen
' before the update request; if WriteTSE returns False, they are set back to not sent. WriteTSE
' only does work when the instance was built with an account.
Imports Newtonsoft.Json

''' <summary>
''' German TSE signing through the signature program: each request is a row in TSESignatur
''' (ResiGoSignatur.mdb), which the signature program answers. The main program's class
''' (019_ResiGo), taken over for the account and booking requests that DalmeLin sends; its parts for
''' bills and exports are left out, as they need the main program's bill class and backup path.
''' </summary>
Public Class clsTSE_SignaturDE
    ''' <summary>
    ''' Account whose KontoNr becomes the ProcessID in every request. While it is Nothing, both
    ''' WriteTSE overloads return False without writing any row. CheckSendTSEData also uses it when
    ''' its own argument is Nothing.
    ''' </summary>
    Private mProcessTSE As ClsKonto = Nothing
    ''' <summary>
    ''' Reader kept as a field, but it is opened and closed within LadePosBillMwSt only.
    ''' </summary>
    Private rdr As OleDb.OleDbDataReader
    ''' <summary>
    ''' Built by SetVatsListTaxonomie and Nothing before that runs. GetPercentDefinition reads its
    ''' Count, so it needs the list to exist.
    ''' </summary>
    Dim VatsList As List(Of jt_vat_definitions)
    ''' <summary>
    ''' Company VAT rates in key order 0 to 5. The list index equals the rate key, which lets
    ''' SendTSEBookingData pick a booking's rate with Item(MwStKey).
    ''' </summary>
    Dim VatsListPosBill As List(Of ClsMwstBasis)

    Public Enum eTSEProcessDataType
        Bestellung
        KassenBeleg
        sonstiges
    End Enum
    ''' <summary>
    ''' Request kind derived inside WriteTSE to decide whether the returned TSEDATE is a begin or a
    ''' finish time. Only the first three values are assigned in this class; the Bill values appear
    ''' only as extra Case labels.
    ''' </summary>
    Public Enum eTSEBelegType
        StartTransaction
        UpdateTransaction
        FinishTransaction
        StartTransactionBill = 10
        UpdateTransactionBill = 11
        FinishTransactionBill = 12
    End Enum
    ''' <summary>
    ''' Written numerically into the BelegType column, for example Update is stored as 2. The Wait
    ''' variants map to the same request kind as Start and Finish.
    ''' </summary>
    Public Enum eTseTransaction
        StartWait = 0
        Start = 1
        Update = 2
        Finish = 3
        FinishWait = 4
    End Enum

    ''' <summary>
    ''' Written numerically into the DbType column. In the account overload of WriteTSE, Bills and
    ''' BillsFinalFinish switch the transaction number to the account's final transaction ID.
    ''' </summary>
    Public Enum eTseDBType
        Process = 0
        ProcessFinish = 1
        ProcessFinal = 2
        ProcessFinalFinish = 3
        Bills = 4
        BillsFinish = 5
        BillsFinal = 6
        BillsFinalFinish = 7
        Depo = 8
        Kassenbuch = 9
    End Enum
    Public Enum eTSEExportType
        All
        Time
        AbschlagLetzte
        MonatsAbschlag
        Transactions
        SingleTransactions
    End Enum
    ''' <summary>
    ''' Serialized by Json.NET into the Signatur column, with the field names as JSON property
    ''' names. CloseConnection is always overwritten with the negation of gbl_TSE_ConnectionHold
    ''' before serializing.
    ''' </summary>
    <Serializable()> Public Class clsTSEContentClass
        Public TransactionNumber As String = ""
        Public Content As String = ""
        Public ProcessID As String = ""
        Public ProcessType As String = "Buchung"
        Public CloseConnection As Boolean = True

    End Class
    ''' <summary>
    ''' Parameter holder for an export request. ExportTimeFrom and ExportTimeTo have no initialiser,
    ''' so they start at the default Date value.
    ''' </summary>
    <Serializable()> Public Class clsTSEExportContentClass
        Public ExportType As eTSEExportType = eTSEExportType.All
        Public ExportPath As String = ""
        Public ExportTimeFrom As DateTime
        Public ExportTimeTo As DateTime
        Public ExportDelete As Boolean = False
        Public ExportClient As String = ""
        Public CliendID As String = ""
        Public ExportSingleTransactionNumber As Integer = 0
        Public ExportTransactionFrom As Integer = 0
        Public ExportTransactionTo As Integer = 0
        Public ExportCheckSize As Boolean = False
    End Class
    ''' <summary>
    ''' Leaves the account unset, so WriteTSE returns False for this instance. As a result,
    ''' SendTSEBookingData through this instance resets its rows to not sent.
    ''' </summary>
    Sub New()

    End Sub
    ''' <summary>
    ''' Loads the account by its ID through the ClsKonto constructor and keeps it as the signing
    ''' account.
    ''' </summary>
    Friend Sub New(ByVal pProcessID As Integer)
        Dim processTSE As New ClsKonto(pProcessID)
        mProcessTSE = processTSE
    End Sub
    Friend Sub New(ByVal pProcess As ClsKonto)
        mProcessTSE = pProcess
    End Sub
    ''' <summary>
    ''' Leaves the account unset, like the parameterless constructor; the flag is not read.
    ''' </summary>
    Public Sub New(ByVal pExport As Boolean)

    End Sub
    ''' <summary>
    ''' Reached when 2000 polls bring no answer. It does nothing, so control falls through to the
    ''' result check with whatever caption and status the fields still hold.
    ''' </summary>
    Private Sub EintragAusfall()
        'der Eintrag kam nicht rechtzeitig oder gar nicht 
    End Sub
    ''' <summary>
    ''' Appends one definition to VatsList, which must already exist.
    ''' </summary>
    Private Sub AddVas(ByVal pID As Integer, ByVal pPercent As Decimal, Optional ByVal pDescription As String = "")
        Dim VatDefinition As New jt_vat_definitions
        With VatDefinition
            .id = pID
            .percentage = pPercent
            .description = pDescription
        End With
        VatsList.Add(VatDefinition)
    End Sub
    ''' <summary>
    ''' Rebuilds VatsList with the fixed IDs 1 to 7, then adds each company rate not yet present
    ''' with IDs counting up from 1000. Example: company rates 0, 19, 7 and 16 give no new entry for
    ''' 0 (matches ID 5), 19 or 7, and give ID 1000 for 16.
    ''' </summary>
    Private Sub SetVatsListTaxonomie()
        If IsNothing(VatsList) Then
            VatsList = New List(Of jt_vat_definitions)
        End If
        VatsList.Clear()
        'VatsList mit Standart Bezeichnungen füllen

        AddVas(1, 19, "Regelsteuersatz")
        AddVas(2, 7, "Ermäßigt")
        AddVas(3, 10.7D, "Durchschnittsatz (§24(1) Nr.3 UStG) übrige Fälle")
        AddVas(4, 5.5D, "Durchschnittsatz (§24(1) Nr.1 UStG)")
        AddVas(5, 0, "Nicht steuerbar")
        AddVas(6, 0, "Umsatzsteuerfrei")
        AddVas(7, 0, "Umsatzsteuer nicht ermittelbar")

        ' LadePosBillMwSt appends to VatsListPosBill, which this method does not clear.
        LadePosBillMwSt()
        Dim NrCounter As Integer = 1000
        If Not IsNothing(VatsListPosBill) Then
            For Each Basis As ClsMwstBasis In VatsListPosBill
                ' The rate is compared as Decimal. Once a rate has been added with a 1000-range
                ' ID, a second company rate with the same percentage finds it and is skipped, so
                ' each percentage appears once.
                If IsNothing(GetPercentDefinition(Basis.Prozent)) Then
                    'nicht Vorhanden
                    AddVas(NrCounter, Basis.Prozent)
                    NrCounter += 1
                End If

            Next
        End If

    End Sub
    ''' <summary>
    ''' Reads the single Companys row and turns it into six ClsMwstBasis entries. Key 0 is a fixed
    ''' 0% entry with no name, and keys 1 to 5 come from the five column groups. If the query
    ''' returns no row, nothing is added.
    ''' </summary>
    Private Sub LadePosBillMwSt()
        If IsNothing(VatsListPosBill) Then
            VatsListPosBill = New List(Of ClsMwstBasis)
        End If
        ' Columns come in groups of four per rate (name, rate, Zusatz, Fibu), followed by five key
        ' columns. The reads below only use the first three of each group.
        Dim lst As String = "VatName1,Mwst1,Zusatz1,Fibu1," &
                 "VatName2,Mwst2,Zusatz2,Fibu2," &
                 "VatName3,Mwst3,Zusatz3,Fibu3," &
                 "VatName4,Mwst4,Zusatz4,Fibu4," &
                 "VatName5,Mwst5,Zusatz5,Fibu5," &
                 "MwSt1ProtelKey,MwSt2ProtelKey,MwSt3ProtelKey,MwSt4ProtelKey,MwSt5ProtelKey"

        Dim sq As String = "Select " & lst & " " &
                            "From Companys;"
        sq = ConDB.ImplantSQL(sq)

        rdr = ConDB.ReaderRead(sq)
        If rdr.Read Then
            With Fl
                Dim pMwSt As ClsMwstBasis
                pMwSt = New ClsMwstBasis
                ' Placeholder for key 0, so that MwStKey 0 resolves to a 0% rate instead of
                ' shifting the indexes.
                pMwSt.Key = 0
                pMwSt.Bezeichnung = ""
                pMwSt.Prozent = 0
                pMwSt.Zusatz = False
                VatsListPosBill.Add(pMwSt)

                pMwSt = New ClsMwstBasis
                pMwSt.Key = 1
                ' Group n starts at column 4*(n-1): key 1 reads columns 0, 1 and 2, and key 2
                ' reads 4, 5 and 6. The Fibu column at offset 3 is skipped.
                pMwSt.Bezeichnung = .GetString(0, rdr)
                pMwSt.Prozent = .GetSng(1, rdr)
                pMwSt.Zusatz = .GetBool(2, rdr)
                VatsListPosBill.Add(pMwSt)

                pMwSt = New ClsMwstBasis
                pMwSt.Key = 2
                pMwSt.Bezeichnung = .GetString(4, rdr)
                pMwSt.Prozent = .GetSng(5, rdr)
                pMwSt.Zusatz = .GetBool(6, rdr)
                VatsListPosBill.Add(pMwSt)

                pMwSt = New ClsMwstBasis
                pMwSt.Key = 3
                pMwSt.Bezeichnung = .GetString(8, rdr)
                pMwSt.Prozent = .GetSng(9, rdr)
                pMwSt.Zusatz = .GetBool(10, rdr)
                VatsListPosBill.Add(pMwSt)

                pMwSt = New ClsMwstBasis
                pMwSt.Key = 4
                pMwSt.Bezeichnung = .GetString(12, rdr)
                pMwSt.Prozent = .GetSng(13, rdr)
                pMwSt.Zusatz = .GetBool(14, rdr)
                VatsListPosBill.Add(pMwSt)

                pMwSt = New ClsMwstBasis
                pMwSt.Key = 5
                pMwSt.Bezeichnung = .GetString(16, rdr)
                pMwSt.Prozent = .GetSng(17, rdr)
                pMwSt.Zusatz = .GetBool(18, rdr)
                VatsListPosBill.Add(pMwSt)
            End With
        End If
        ' Closes the reader whether or not a row was read.
        ConDB.ReaderClos(rdr)
    End Sub
    ''' <summary>
    ''' Returns the first VatsList entry with exactly this percentage, or Nothing. Because the
    ''' search stops at the first match, 0% always resolves to ID 5 rather than 6 or 7.
    ''' </summary>
    Private Function GetPercentDefinition(ByVal pPercent As Decimal) As jt_vat_definitions
        Dim Result As jt_vat_definitions = Nothing
        If VatsList.Count > 0 Then
            Dim Found As jt_vat_definitions
            Found = VatsList.Find(Function(x) x.percentage = pPercent)
            If Not IsNothing(Found) Then
                Result = Found
            End If
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Sends one request whose content is passed in, using pTSEID as the transaction number. The
    ''' pro and pShowMessage parameters are not read. It returns True when the answer carries no
    ''' caption, when a finish meets ErrorNoTransaction, or when the status is 3; any exception
    ''' returns False.
    ''' </summary>
    Friend Function WriteTSE(pro As eTabelle, pProcessContent As String, ByVal pTSEID As String, ByVal pWorkstationId As String, ByVal pTransationTyp As eTseTransaction, ByVal pTSEProcessType As eTSEProcessDataType, ByVal pDBType As eTseDBType, Optional ByVal pFinish As Boolean = False, Optional pShowMessage As Boolean = True, Optional pWithoutErrorMessage As Boolean = True) As Boolean
        Dim Result As Boolean = False
        Dim Retry As Integer = 0
        Dim SavedError As String = ""
' Jump target for the single retry. Re-entering here inserts a completely new row, while Retry
' keeps its count across the jump.
CheckCreateAnother:
        Try
            If Not IsNothing(mProcessTSE) Then

                ' Maps the data type to the process type text sent in the JSON. The Kassenbeleg
                ' text is the default.
                Dim eProcessDataType As String = "Kassenbeleg-V1"
                Select Case pTSEProcessType
                    Case eTSEProcessDataType.KassenBeleg
                        eProcessDataType = "Kassenbeleg-V1"
                    Case eTSEProcessDataType.Bestellung
                        eProcessDataType = "Bestellung-V1"
                    Case eTSEProcessDataType.sonstiges
                        eProcessDataType = "SonstigerVorgang-V1"
                End Select
                Dim lTransaction As String = pTSEID

                Dim jsonString As String = JsonConvert.SerializeObject(New clsTSEContentClass With {.TransactionNumber = lTransaction,
                                                                                                    .ProcessID = mProcessTSE.KontoNr.ToString,
                                                                                                    .Content = pProcessContent,
                                                                                                    .ProcessType = eProcessDataType,
                                                                                                   .CloseConnection = Not gbl_TSE_ConnectionHold})

                ' pFinish forces a finish request regardless of pTransationTyp. Belegtyp is only
                ' used locally; the row stores pTransationTyp.
                Dim Belegtyp As eTSEBelegType = eTSEBelegType.StartTransaction
                If pFinish Then
                    Belegtyp = eTSEBelegType.FinishTransaction
                Else
                    Select Case pTransationTyp
                        Case eTseTransaction.StartWait, eTseTransaction.Start
                            Belegtyp = eTSEBelegType.StartTransaction
                        Case eTseTransaction.Finish, eTseTransaction.FinishWait
                            Belegtyp = eTSEBelegType.FinishTransaction
                        Case eTseTransaction.Update
                            Belegtyp = eTSEBelegType.UpdateTransaction
                    End Select
                End If

                Dim WorkstationID As String
                WorkstationID = Fl.TSE_GETSerialnumberFromWorkstationID(pWorkstationId)
                ' ExecuteQKey returns the new row's ID. That ID is the only link between this call
                ' and the answer rows polled below.
                Dim sql As String = ConDB.ImplantSQL("INSERT INTO TSESIGNATUR (Signatur,BelegType,DbType,ClientID) VALUES ({$},{#},{#},{$});", jsonString, pTransationTyp, pDBType, WorkstationID)
                Dim ID As Integer = ConSig.ExecuteQKey(sql)
                ' The OK flag is set in a separate statement after the row and its ID exist.
                sql = ConDB.ImplantSQL("UPDATE TSESIGNATUR SET OK={!} WHERE ID={#}", True, ID)
                ConSig.ExecuteNQ(sql)
                ' At 0.2 seconds per poll, 2000 polls wait at least about 400 seconds before
                ' giving up.
                Dim IterationLoops As Integer = 0
                Do
                    ' An answer counts only when Erledigt is True and INFORMATION is not empty.
                    ' Every later field is read by a separate query on the same row.
                    sql = ConDB.ImplantSQL("SELECT INFORMATION FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                    Dim TSEInfo As String = ConSig.ExecuteSCString(sql)
                    If TSEInfo <> "" Then
                        'Rückgaben

                        mTSESigantur = TSEInfo

                        'Transaktion ID
                        sql = ConDB.ImplantSQL("SELECT TSEID FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                        mTSEID = ConSig.ExecuteSCString(sql)
                        'Transaktion Counter
                        sql = ConDB.ImplantSQL("SELECT TSECOUNTER FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                        Dim TSETimeCache As String = ConSig.ExecuteSCString(sql)
                        ' A counter that is not numeric becomes 0 instead of raising a conversion
                        ' error.
                        If IsNumeric(TSETimeCache) Then
                            mTSECounter = TSETimeCache
                        Else
                            mTSECounter = 0
                        End If
                        'Status 
                        sql = ConDB.ImplantSQL("SELECT STATUS FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                        mTSEStatus = ConSig.ExecuteSCInt(sql)
                        'Caption 
                        sql = ConDB.ImplantSQL("SELECT Caption FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                        mTSECaption = ConSig.ExecuteSCString(sql)
                        'Seriennummer
                        sql = ConDB.ImplantSQL("SELECT SerialNumber FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                        mTSEUnitSerialNumber = ConSig.ExecuteSCString(sql)
                        'tsetime
                        Dim getTSEBegin As String
                        sql = ConDB.ImplantSQL("SELECT TSEDATE FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                        getTSEBegin = ConSig.ExecuteSCString(sql)
                        ' The TSE date goes into mTSEBegin for a start and into mTSEFinish for a
                        ' finish. An update leaves both untouched.
                        Select Case Belegtyp
                            Case eTSEBelegType.StartTransaction, eTSEBelegType.StartTransactionBill
                                mTSEBegin = getTSEBegin
                            Case eTSEBelegType.FinishTransaction, eTSEBelegType.FinishTransactionBill
                                mTSEFinish = getTSEBegin
                        End Select

                        GoTo TSEFILLED
                    Else
                        'Err?
                        sql = ConDB.ImplantSQL("SELECT Caption FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                        Dim ErrorCache As String = ConSig.ExecuteSCString(sql)
                        If ErrorCache <> "" Then
                            ' On the first pass, ErrorBufferTooSmall triggers one retry with a new
                            ' row. Any other error on the first pass leaves SavedError empty,
                            ' which later makes the result False.
                            If Retry = 0 Then
                                If ErrorCache.ToUpper = CStr(eSeReturnCode.ErrorBufferTooSmall).ToUpper Then
                                    Retry += 1
                                    GoTo CheckCreateAnother
                                End If
                            Else
                                If mTSECaption.ToUpper = CStr(eSeReturnCode.ErrorNoTransaction).ToUpper Then
                                    'EintragNachträglichSchließen
                                    SavedError = ErrorCache
                                    mTSECaption = "Vorgang wurde schon in der TSE geschlossen."
                                ElseIf mTSECaption.ToUpper = CStr(eSeReturnCode.ErrorBufferTooSmall).ToUpper Then
                                    'EintragNachträglichSchließen
                                    SavedError = ErrorCache
                                    mTSECaption = "Starten Sie die Signatur.exe neu, um weiter arbeiten zu können."
                                Else
                                    SavedError = ErrorCache

                                End If
                            End If
                            ' The connection message is shown only when the caller passed
                            ' pWithoutErrorMessage = False.
                            If pWithoutErrorMessage = False Then
                                If IsNumeric(mTSECaption) And mTSECaption = "4111" Or mTSECaption.ToUpper = "ERRORNOSTARTUP" Then
                                    Mel.Message("Es konnte keine Verbindung zur TSE hergestellt werden. Bitte starten Sie die Signatur.exe neu.")
                                End If
                            End If

                            ' Every error answer sets status 2. The caption ends up holding the
                            ' raw error text from the row, replacing the texts assigned just
                            ' above.
                            mTSEStatus = 2
                            mTSECaption = ErrorCache

                            sql = ConDB.ImplantSQL("SELECT TSEDATE FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                            Dim getTSEBegin As String
                            getTSEBegin = ConSig.ExecuteSCString(sql)
                            ' A failed start sets the TSE ID to "-" and still records the row's
                            ' date as the begin time.
                            Select Case Belegtyp
                                Case eTSEBelegType.StartTransaction
                                    mTSEID = "-"
                                    mTSEBegin = getTSEBegin
                                Case eTSEBelegType.FinishTransaction
                                    mTSEFinish = getTSEBegin
                            End Select

                            GoTo TSEFILLED
                        End If
                    End If
                    Fl.waitSeconds(0.2)
                    IterationLoops += 1
                    If IterationLoops >= 2000 Then
                        Exit Do
                    End If
                Loop
                EintragAusfall()
TSEFILLED:
                ' Unit data is loaded from clsTSEUnit only while mTSEAlgorithm is empty, so it is
                ' loaded once per instance. This also replaces the serial number read from the
                ' answer row.
                If mTSEAlgorithm = "" Then
                    Dim aTSEUnit As New clsTSEUnit
                    mTSEAlgorithm = aTSEUnit.signatureAlgorithm
                    mTSEDateFormat = aTSEUnit.tseDateformat
                    mTSEPublicKey = aTSEUnit.tsePublicKey
                    mTSEUnitSerialNumber = aTSEUnit.serialNumber
                End If
                ' An empty caption means success, because only error answers or the signature
                ' program fill Caption.
                If mTSECaption = "" Then
                    Result = True

                ElseIf SavedError <> "" Then
                    ' ErrorNoTransaction on a finish counts as success, since the transaction is
                    ' already closed in the TSE. It is logged only when the transaction number is
                    ' numeric.
                    If SavedError.ToUpper = eSeReturnCode.ErrorNoTransaction.ToString.ToUpper Then
                        'EintragNachträglichSchließen
                        If Belegtyp = eTSEBelegType.FinishTransaction Then
                            Result = True
                            If IsNumeric(lTransaction) Then
                                Dim ErrorMessage As String
                                ErrorMessage = "Die Transactionnummern ""#"" wurde nachträglich in der Kasse abgeschlossen."
                                ErrorMessage = ErrorMessage.Replace("#", lTransaction)
                                Fl.SchreibArbeitsProtokoll(ErrorMessage)
                                If pWithoutErrorMessage = False Then
                                    Mel.Message("Transaktion wurde in der TSE schon beendet, es wird ein Eintrag erstellt.")
                                End If
                                Result = True
                            End If
                        End If
                    ElseIf SavedError.ToUpper = eSeReturnCode.ErrorBufferTooSmall.ToString.ToUpper Then
                        If pWithoutErrorMessage = False Then
                            If IsNumeric(mTSECaption) And mTSECaption = "4111" Or mTSECaption.ToUpper = "ERRORNOSTARTUP" Then
                                Mel.Message("Es konnte keine Verbindung zur TSE hergestellt werden. Bitte starten Sie die Signatur.exe neu.")
                            End If
                        Else
                            If pWithoutErrorMessage = False Then
                                If IsNumeric(mTSECaption) And mTSECaption = "4111" Or mTSECaption.ToUpper = "ERRORNOSTARTUP" Then
                                    Mel.Message("Es konnte keine Verbindung zur TSE hergestellt werden. Bitte starten Sie die Signatur.exe neu.")
                                End If
                            End If
                        End If
                    End If
                End If
                ' Status 3 returns True whatever the caption, so callers can carry on.
                If mTSEStatus = 3 Then
                    'Defekt
                    'Eintrag in Defekt 
                    Result = True
                End If
            Else
                Result = False
            End If
        Catch ex As Exception
            Result = False
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Account variant: sends an empty content with the account's TSE transaction ID, or "-" when
    ''' that ID is empty. It works only when an account is set and pro is ProcessUndBuchungen, and
    ''' it gives the same kind of result as the overload above.
    ''' </summary>
    Friend Function WriteTSE(pro As eTabelle, ByVal pWorkstationId As String, ByVal pTransationTyp As eTseTransaction, ByVal pTSEProcessType As eTSEProcessDataType, ByVal pDBType As eTseDBType, Optional ByVal pFinish As Boolean = False, Optional pWithoutErrorMessage As Boolean = True) As Boolean
        Dim Result As Boolean = False
        Dim Retry As Integer = 0
        Dim SavedError As String = ""
CheckCreateAnother:
        Try
            If Not IsNothing(mProcessTSE) And pro = eTabelle.ProcessUndBuchungen Then

                Dim eProcessDataType As String = "Kassenbeleg-V1"
                Select Case pTSEProcessType
                    Case eTSEProcessDataType.KassenBeleg
                        eProcessDataType = "Kassenbeleg-V1"
                    Case eTSEProcessDataType.Bestellung
                        eProcessDataType = "Bestellung-V1"
                    Case eTSEProcessDataType.sonstiges
                        eProcessDataType = "SonstigerVorgang-V1"
                End Select
                Dim lTransaction As String = "-"
                If pro = eTabelle.ProcessUndBuchungen Then
                    If mProcessTSE.KontoSignatur.TSETransactionID <> "" Then
                        lTransaction = mProcessTSE.KontoSignatur.TSETransactionID
                    End If
                End If

                ' For bill DB types, the final transaction ID of the account replaces the running
                ' one.
                If pDBType = eTseDBType.Bills Or pDBType = eTseDBType.BillsFinalFinish Then
                    If pro = eTabelle.ProcessUndBuchungen Then
                        lTransaction = mProcessTSE.KontoSignatur.TSEFinalTRANSID
                    End If
                End If
                Dim TseTrans As New clsTSEContentClass

                With TseTrans
                    .TransactionNumber = lTransaction
                    ' Account requests carry no content.
                    .Content = ""
                    .ProcessID = mProcessTSE.KontoNr.ToString
                    If IsNothing(.Content) = True Then
                        .Content = ""
                    End If
                End With
                TseTrans.ProcessType = eProcessDataType
                TseTrans.CloseConnection = Not gbl_TSE_ConnectionHold
                ' The serialized JSON carries the transaction number, the account number as
                ' ProcessID, the empty content, the process type and the connection flag.
                Dim jsonString As String = JsonConvert.SerializeObject(TseTrans)

                Dim Belegtyp As eTSEBelegType = eTSEBelegType.StartTransaction
                If pFinish Then
                    Belegtyp = eTSEBelegType.FinishTransaction
                Else
                    Select Case pTransationTyp
                        Case eTseTransaction.StartWait, eTseTransaction.Start
                            Belegtyp = eTSEBelegType.StartTransaction
                        Case eTseTransaction.Finish, eTseTransaction.FinishWait
                            Belegtyp = eTSEBelegType.FinishTransaction
                        Case eTseTransaction.Update
                            Belegtyp = eTSEBelegType.UpdateTransaction
                    End Select
                End If

                Dim WorkstationID As String
                WorkstationID = Fl.TSE_GETSerialnumberFromWorkstationID(pWorkstationId)
                Dim sql As String = ConDB.ImplantSQL("INSERT INTO TSESIGNATUR (Signatur,BelegType,DbType,ClientID) VALUES ({$},{#},{#},{$});", jsonString, pTransationTyp, pDBType, WorkstationID)
                Dim ID As Integer = ConSig.ExecuteQKey(sql)
                sql = ConDB.ImplantSQL("UPDATE TSESIGNATUR SET OK={!} WHERE ID={#}", True, ID)
                ConSig.ExecuteNQ(sql)
                ' Waits once before the first poll, unlike the overload above.
                Fl.waitSeconds(0.2)
                Dim IterationLoops As Integer = 0
                Do
                    sql = ConDB.ImplantSQL("SELECT INFORMATION FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                    Dim TSEInfo As String = ConSig.ExecuteSCString(sql)
                    ' Trim makes an answer of only spaces count as not yet answered.
                    If TSEInfo.Trim <> "" Then
                        'Rückgaben

                        mTSESigantur = TSEInfo

                        'Transaktion ID
                        sql = ConDB.ImplantSQL("SELECT TSEID FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                        mTSEID = ConSig.ExecuteSCString(sql)
                        'Transaktion Counter
                        sql = ConDB.ImplantSQL("SELECT TSECOUNTER FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                        Dim TSETimeCache As String = ConSig.ExecuteSCString(sql)
                        If IsNumeric(TSETimeCache) Then
                            mTSECounter = TSETimeCache
                        Else
                            mTSECounter = 0
                        End If
                        'Status 
                        sql = ConDB.ImplantSQL("SELECT STATUS FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                        mTSEStatus = ConSig.ExecuteSCInt(sql)
                        'Caption 
                        sql = ConDB.ImplantSQL("SELECT Caption FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                        mTSECaption = ConSig.ExecuteSCString(sql)
                        'Seriennummer
                        sql = ConDB.ImplantSQL("SELECT SerialNumber FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                        mTSEUnitSerialNumber = ConSig.ExecuteSCString(sql)
                        'tsetime
                        Dim getTSEBegin As String
                        sql = ConDB.ImplantSQL("SELECT TSEDATE FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                        getTSEBegin = ConSig.ExecuteSCString(sql)
                        Select Case Belegtyp
                            Case eTSEBelegType.StartTransaction, eTSEBelegType.StartTransactionBill
                                mTSEBegin = getTSEBegin
                            Case eTSEBelegType.FinishTransaction, eTSEBelegType.FinishTransactionBill
                                mTSEFinish = getTSEBegin
                        End Select

                        GoTo TSEFILLED2
                    Else
                        'Err?
                        sql = ConDB.ImplantSQL("SELECT Caption FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                        Dim ErrorCache As String = ConSig.ExecuteSCString(sql)
                        If ErrorCache <> "" Then
                            If Retry = 9999 Then
                                If ErrorCache.ToUpper = eSeReturnCode.ErrorNoTransaction.ToString.ToUpper Then
                                    'EintragNachträglichSchließen
                                    SavedError = ErrorCache
                                ElseIf ErrorCache.ToUpper = eSeReturnCode.ErrorBufferTooSmall.ToString.ToUpper Then
                                    'MessageTryAgain
                                    Retry += 1
                                    GoTo CheckCreateAnother
                                End If
                            Else
                                ' Each error text is stored in SavedError. The two known codes
                                ' also set a caption, which the raw error text replaces two lines
                                ' further down.
                                If ErrorCache.ToUpper = eSeReturnCode.ErrorNoTransaction.ToString.ToUpper Then
                                    'EintragNachträglichSchließen
                                    SavedError = ErrorCache
                                    mTSECaption = "Vorgang wurde schon in der TSE geschlossen."
                                ElseIf ErrorCache.ToUpper = eSeReturnCode.ErrorBufferTooSmall.ToString.ToUpper Then
                                    'EintragNachträglichSchließen
                                    SavedError = ErrorCache
                                    mTSECaption = "Starten Sie die Signatur.exe neu, um weiter arbeiten zu können."
                                Else
                                    SavedError = ErrorCache
                                End If
                            End If

                            mTSEStatus = 2
                            mTSECaption = ErrorCache

                            sql = ConDB.ImplantSQL("SELECT TSEDATE FROM TSESIGNATUR WHERE ID={#} AND Erledigt={!}", ID, True)
                            Dim getTSEBegin As String
                            getTSEBegin = ConSig.ExecuteSCString(sql)
                            Select Case Belegtyp
                                Case eTSEBelegType.StartTransaction
                                    mTSEID = "-"
                                    mTSEBegin = getTSEBegin
                                Case eTSEBelegType.FinishTransaction
                                    mTSEFinish = getTSEBegin
                            End Select

                            GoTo TSEFILLED2
                        End If
                    End If
                    Fl.waitSeconds(0.2)
                    IterationLoops += 1
                    If IterationLoops >= 2000 Then
                        Exit Do
                    End If
                Loop
                EintragAusfall()
TSEFILLED2:
                If mTSEAlgorithm = "" Then
                    Dim aTSEUnit As New clsTSEUnit
                    mTSEAlgorithm = aTSEUnit.signatureAlgorithm
                    mTSEDateFormat = aTSEUnit.tseDateformat
                    mTSEPublicKey = aTSEUnit.tsePublicKey
                    mTSEUnitSerialNumber = aTSEUnit.serialNumber
                End If
                ' Success is an empty caption, or ErrorNoTransaction on a finish. In the latter
                ' case a note is written when the transaction number is numeric; this variant
                ' shows no message box.
                If mTSECaption = "" Then
                    Result = True
                Else
                    If SavedError <> "" Then
                        If SavedError.ToUpper = eSeReturnCode.ErrorNoTransaction.ToString.ToUpper Then
                            'EintragNachträglichSchließen
                            If Belegtyp = eTSEBelegType.FinishTransaction Then
                                Result = True
                                If IsNumeric(lTransaction) Then
                                    Dim ErrorMessage As String
                                    ErrorMessage = "Die Transactionnummern ""#"" wurde nachträglich in der Kasse abgeschlossen."
                                    ErrorMessage = ErrorMessage.Replace("#", lTransaction)
                                    Fl.Schreib_TSE_Eintrag(ErrorMessage)

                                End If
                            End If
                        End If
                    End If
                End If
                If mTSEStatus = 3 Then
                    'Defekt
                    'Eintrag in Defekt 
                    Result = True
                End If
            Else
                Result = False
            End If
        Catch ex As Exception
            Result = False
        End Try

        Return Result
    End Function


    ''' <summary>
    ''' Works only when the company's signing unit is SignaturDE and the account has bookings with
    ''' TSESTATE NotSend. If the account has no unfinished KontenSignatur row, a transaction is
    ''' started and saved first. The bookings are sent even when that start fails. Exceptions are
    ''' swallowed, and gbl_ErrorBehandelt is set.
    ''' </summary>
    Friend Sub CheckSendTSEData(ByVal pProcess As ClsKonto)
        ' And evaluates both sides. The fallback applies only when the argument is Nothing and an
        ' account is set.
        If IsNothing(pProcess) And Not IsNothing(mProcessTSE) Then
            pProcess = mProcessTSE
        End If

        Try
            If Fl.TSE_GetSignaturUnitCompany = ClsFuncLib.eSignaturUnit.SignaturDE Then
                Dim sql As String = ConDB.ImplantSQL("SELECT COUNT(BUCHID) FROM Buchungen WHERE KontenID={#} AND TSESTATE={#}", pProcess.KontoNr, eTSESend.NotSend)
                If ConDB.ExecuteSCInt(sql) > 0 Then
                    sql = ConDB.ImplantSQL("SELECT COUNT(ID) FROM KontenSignatur WHERE KontoID={#} AND FINISH={!}", pProcess.KontoNr, False)
                    If ConDB.ExecuteSCInt(sql) = 0 Then
                        'Transaction wurde nicht Gestartet daher erst starten
                        Dim okTSE As Boolean
                        okTSE = pProcess.SignaturKontoHandlingDE()
                        If Not okTSE Then
                            Mel.Message("Konto konnte nicht signiert werden")
                            Fl.SchreibProblemLog("Konto konnte nicht signiert werden" & pProcess.KontoNr)
                        Else
                            pProcess.KontoSignatur.SaveKontoSignatur(pProcess.KontoNr, False)
                        End If
                    End If
                    SendTSEBookingData(pProcess)
                End If
            End If
        Catch ex As Exception
            'Kein fehler weil es kommt gleich der Fehler wenn host gecloset 
            gbl_ErrorBehandelt = True
        End Try

    End Sub
    ''' <summary>
    ''' Loads the bookings of the account (account number passed as both arguments) and sends them
    ''' under the account's TSE transaction ID.
    ''' </summary>
    Friend Sub SendTSEBookingData(ByVal pProcess As ClsKonto)
        Dim ProcessBookings As New ClsBuchungen(pProcess.KontoNr, pProcess.KontoNr)
        SendTSEBookingData(pProcess.KontoSignatur.TSETransactionID, ProcessBookings)
    End Sub

    ''' <summary>
    ''' Collection state shared by Buchung_Add, ClearBuchungen and SendBuchungen. The transaction ID
    ''' of the last Add wins.
    ''' </summary>
    Private mBuchungsTransID As Integer = 0
    Private mBuchungen As New ClsBuchungen
    ''' <summary>
    ''' An empty ID becomes "0" before the implicit conversion to Integer, which makes SendBuchungen
    ''' skip the send. Non-numeric text fails the conversion.
    ''' </summary>
    Friend Sub Buchung_Add(ByVal pTransID As String, ByVal pBuchung As ClsBuchung)
        If pTransID = "" Then pTransID = "0"
        mBuchungsTransID = pTransID
        mBuchungen.Add(pBuchung)
    End Sub
    Friend Sub Buchung_Add(ByVal pTransID As Integer, ByVal pBuchung As ClsBuchung)
        mBuchungsTransID = pTransID
        mBuchungen.Add(pBuchung)
    End Sub
    Friend Sub ClearBuchungen()
        mBuchungsTransID = 0
        mBuchungen.Clear()
    End Sub
    ''' <summary>
    ''' Sends only for a transaction ID above 0, and clears in both cases, so bookings collected
    ''' under ID 0 are dropped.
    ''' </summary>
    Friend Sub SendBuchungen()
        If mBuchungsTransID > 0 Then
            SendTSEBookingData(mBuchungsTransID.ToString, mBuchungen)
        End If
        ClearBuchungen()
    End Sub
    ''' <summary>
    ''' Quotes a text as a single field: inner quotes are doubled and the whole text is wrapped.
    ''' Example: Cola "Zero" becomes "Cola ""Zero""".
    ''' </summary>
    Private Function SetBookingTexteBestellung(ByVal pItemPos As String) As String
        Dim Result As String = pItemPos
        Result = Result.Replace("""", """""")
        Result = """" & Result & """"
        Return Result
    End Function
    ''' <summary>
    ''' Runs only for a non-empty list and a numeric transaction ID. Each NotSend booking becomes
    ''' one line and, when its BuchID is not 0, one OR term of the UPDATE. The rows are marked Send
    ''' before WriteTSE and set back to NotSend if it returns False. WriteTSE is called even when no
    ''' booking was NotSend, with an empty content.
    ''' </summary>
    Friend Sub SendTSEBookingData(ByVal pTransactionID As String, ByVal pBuchungen As ClsBuchungen, Optional ByVal pRechnungsStorno As Boolean = False)


        If pBuchungen.Count > 0 Then
            If IsNumeric(pTransactionID) Then
                'BookingID

                Dim Sql As String = "UPDATE Buchungen SET TSESTATE={#} WHERE "
                Dim SqlRollback As String = Sql
                Dim SqlBottom As String = " BuchID={#}"
                Dim SqlMiddle As String = ""
                Dim IDsPreProcess As New List(Of Integer)
                Dim PosDatas As String = ""
                ' ";" separates the fields of a line, and a carriage return ends each line.
                Dim LineBreak As String = ";"
                Dim CollectionBreak As String = Chr(13)
                For Each buchung As ClsBuchung In pBuchungen
                    If buchung.TSESendState = eTSESend.NotSend Then
                        'Buchung noch nicht gesendet
                        IDsPreProcess.Add(buchung.BuchID)
                        ' A BuchID of 0 still produces a content line but no WHERE term, so such a
                        ' booking's state is never changed here.
                        If SqlMiddle = "" Then
                            If Not buchung.BuchID = 0 Then
                                SqlMiddle = ConDB.ImplantSQL(SqlBottom, buchung.BuchID)
                            End If
                        Else
                            If Not buchung.BuchID = 0 Then
                                SqlMiddle &= " OR " & ConDB.ImplantSQL(SqlBottom, buchung.BuchID)
                            End If
                        End If
                        Dim lAnzahl As Single = buchung.Anzahl
                        ' Cancelled bookings, or every booking when the whole bill is cancelled,
                        ' are sent with a negative count.
                        If buchung.Storniert Or pRechnungsStorno Then lAnzahl = lAnzahl * (-1)
                        ' The culture text is turned into a dot-decimal number by dropping dots
                        ' and then turning commas into dots. With German settings, -2,5 becomes
                        ' -2.5.
                        Dim tmpAnzahl As String = lAnzahl.ToString
                        tmpAnzahl = tmpAnzahl.Replace(".", "")
                        tmpAnzahl = tmpAnzahl.Replace(",", ".")
                        Dim tmpText As String = SetBookingTexteBestellung(buchung.Bezeichnung)
                        Dim lEpreis As Decimal = buchung.EPreis
                        ' With net prices, the gross unit price is sent. Example: EPreis 10 at key
                        ' 1 with 19% gives 10 + 1.90 = 11.90. The rate list is loaded on first
                        ' use.
                        If Cnf.Netto Then
                            If IsNothing(VatsListPosBill) Then LadePosBillMwSt()
                            lEpreis += Fl.CommercialRound(buchung.EPreis * CDec(VatsListPosBill.Item(buchung.MwStKey).Prozent) / 100, 2)
                        End If
                        ' With German currency settings, 1.234,50 € becomes 1234.50: thousands
                        ' dots removed, decimal comma turned into a dot, and the euro suffix
                        ' dropped.
                        Dim tmpEinzelPreis As String = FormatCurrency(lEpreis, 2)
                        tmpEinzelPreis = tmpEinzelPreis.Replace(".", "")
                        tmpEinzelPreis = tmpEinzelPreis.Replace(",", ".")
                        tmpEinzelPreis = tmpEinzelPreis.Replace(" €", "")

                        ' Example line: 2;"Cola";11.90 followed by a carriage return.
                        PosDatas &= tmpAnzahl & LineBreak & tmpText & LineBreak & tmpEinzelPreis & CollectionBreak

                    End If
                Next
                ' Sql still holds {#}, so ImplantSQL fills in the Send state before the OR list is
                ' appended. Rows are marked before sending so that a failure can reset exactly the
                ' same set.
                If SqlMiddle <> "" Then
                    Sql = ConDB.ImplantSQL(Sql, eTSESend.Send)
                    Sql &= SqlMiddle
                    ConDB.ExecuteNQ(Sql)
                End If

                'LetTSETransaction 
                Dim tmpResult As Boolean = WriteTSE(eTabelle.ProcessUndBuchungen, PosDatas, pTransactionID, iWorkstationID, eTseTransaction.Update, eTSEProcessDataType.Bestellung, eTseDBType.Process, , , True)


                If Not tmpResult Then
                    'Übergabe fehlgeschlagen
                    If SqlMiddle <> "" Then
                        ' SqlRollback is the untouched UPDATE prefix. It gets the NotSend state
                        ' and the same WHERE terms, undoing the earlier marking.
                        Sql = ConDB.ImplantSQL(SqlRollback, eTSESend.NotSend)
                        Sql &= SqlMiddle
                        ConDB.ExecuteNQ(Sql)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Serial number from the last answer row, or from clsTSEUnit after the first completed call on
    ''' this instance.
    ''' </summary>
    Public ReadOnly Property TSEUnitSerialNumber As String
        Get
            Return mTSEUnitSerialNumber
        End Get
    End Property
    Public ReadOnly Property TSEID As String
        Get
            Return mTSEID
        End Get
    End Property
    ''' <summary>
    ''' Parsed from the TSECOUNTER column, or 0 when that column is not numeric.
    ''' </summary>
    Public ReadOnly Property TSECounter As Integer
        Get
            Return mTSECounter
        End Get
    End Property
    ''' <summary>
    ''' Status from the answer row; 2 after an error answer, and 3 makes WriteTSE return True.
    ''' </summary>
    Public ReadOnly Property TSEStatus As Integer
        Get
            Return mTSEStatus
        End Get
    End Property
    Public ReadOnly Property TSECaption As String
        Get
            Return mTSECaption
        End Get
    End Property
    ''' <summary>
    ''' TSE date of the last start request; callers may also set it directly.
    ''' </summary>
    Public Property TSEBegin As String
        Get
            Return mTSEBegin
        End Get
        Set(ByVal value As String)
            mTSEBegin = value
        End Set
    End Property
    Private mTSEBegin As String
    ''' <summary>
    ''' TSE date of the last finish request; callers may also set it directly.
    ''' </summary>
    Public Property TSEFinish As String
        Get
            Return mTSEFinish
        End Get
        Set(ByVal value As String)
            mTSEFinish = value
        End Set
    End Property
    Private mTSEFinish As String
    ''' <summary>
    ''' INFORMATION column of the last successful answer; an error answer leaves it unchanged.
    ''' </summary>
    Public Property TSESigantur As String
        Get
            Return mTSESigantur
        End Get
        Set(ByVal value As String)
            mTSESigantur = value
        End Set
    End Property
    Private mTSESigantur As String

    Private mTSEUnitSerialNumber As String

    Public Property TSEDateFormat As String
        Get
            Return mTSEDateFormat
        End Get
        Set(value As String)
            mTSEDateFormat = value
        End Set
    End Property
    Private mTSEDateFormat As String
    ''' <summary>
    ''' While empty, the next WriteTSE loads algorithm, date format, public key and serial number
    ''' from clsTSEUnit.
    ''' </summary>
    Public Property TSEAlgorithm As String
        Get
            Return mTSEAlgorithm
        End Get
        Set(value As String)
            mTSEAlgorithm = value
        End Set
    End Property
    Private mTSEAlgorithm As String
    Public Property TSEPublicKey As String
        Get
            Return mTSEPublicKey
        End Get
        Set(value As String)
            mTSEPublicKey = value
        End Set
    End Property
    Private mTSEPublicKey As String
    Private mTSEID As String
    Private mTSECounter As Integer
    Private mTSEStatus As Integer
    Private mTSECaption As String

End Class

''' <summary>Buchungen.TSESTATE: 0 not yet sent to the signing unit, 1 sent.</summary>
Friend Enum eTSESend
    ''' <summary>
    ''' Counted by CheckSendTSEData and selected by SendTSEBookingData. A failed send restores this
    ''' value.
    ''' </summary>
    NotSend = 0
    Send = 1
End Enum
