' Polls for pending signature requests on a timer and hands each one to an Austrian or a German
' signing path, chosen from what the database contains. On load it settles the signature unit and
' then prepares that path: the German TSE from the TSEINFOS row, or the Austrian device or
' service. It also builds the tray menu and starts Timer1. Each tick settles the unit again, reads
' the unfinished request rows, carries each one out and writes the result back with Erledigt set
' to true, switching the tray icon between its error, OK and activity icons. mTSEDBStatus holds a
' cached copy of the TSEINFOS serial number, error counter and state, which later comparisons and
' increments rely on, so it must be loaded first. Closing the form stops the timer before the
' German TSE is closed.
Imports Newtonsoft.Json

Partial Public Class FrmSignatur

    ''' <summary>
    ''' Each Bill member is its plain counterpart plus 10, for example FinishTransaction 2 and
    ''' FinishTransactionBill 12.
    ''' </summary>
    Public Enum eTSEBelegType
        StartTransaction = 0
        UpdateTransaction = 1
        FinishTransaction = 2
        StartTransactionBill = 10
        UpdateTransactionBill = 11
        FinishTransactionBill = 12
    End Enum

    Private iDLLType As String = ""

    ''' <summary>
    ''' Attached to NotifyIcon1 in Load; ContextMenuClick treats item index 0 as "show window" and
    ''' any other index as "quit", so the order in which items are added matters.
    ''' </summary>
    Dim ContextMenu1 As New System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' The three tray icons are loaded from embedded resources in Load; they stand for error,
    ''' success and work in progress.
    ''' </summary>
    Dim IconError As Icon
    Dim IconOK As Icon
    Dim IconAktion As Icon

    ''' <summary>
    ''' When false, Timer1_Tick and Form_LoadingSignaturAT skip some status texts. The "show window"
    ''' menu item sets it to true, and confirming quit from the menu sets it to false.
    ''' </summary>
    Dim mFensterOffen As Boolean = True

    ''' <summary>
    ''' Button6 sets iBeenden, Timer1_Tick closes the form when JetztBeenden is true, and
    ''' BinAmArbeiten is true only while a tick is processing requests.
    ''' </summary>
    Dim iBeenden As Boolean = False
    Dim JetztBeenden As Boolean = False
    Dim BinAmArbeiten As Boolean = False

    ''' <summary>
    ''' Set in Load and again at the start of every tick, so a change in the database takes effect
    ''' on the next tick.
    ''' </summary>
    Dim mSignaturUnit As eSignaturUnit = eSignaturUnit.None
    ''' <summary>
    ''' rkw, zdaId and sigCertSerial are filled by GetInfo on the Austrian local-device path and
    ''' passed to StartSignature for every request; rkw is set to Nothing if that setup throws.
    ''' </summary>
    Dim rkw As Registrierkasse.RKWrapper
    Dim zdaId As String
    Dim sigCertSerial As String
    Dim sigCertSerialTest As String
    ''' <summary>
    ''' Copied from the TSEINFOS row in LoadTSEInit.
    ''' </summary>
    Public TSEIPADDRESS As String = ""
    Public TSEPORT As String = ""
    ''' <summary>
    ''' Created in Load only in German mode, before LoadTSEInit, which writes into it without a null
    ''' check.
    ''' </summary>
    Dim mTSEDBInformations As clsTSEUnit
    Dim mTSEDBStatus As New clsTSEStatus

    ''' <summary>
    ''' Created on first use in LoadTSEInit; only the export and time buttons use it, and they do
    ''' nothing while it is Nothing.
    ''' </summary>
    Dim mEpsonTSE As clsTSEUnitDE
    ''' <summary>
    ''' Created on demand in several places, and each creation is followed by InitialTSECOMPLETE;
    ''' callers check Exception_ afterwards to detect a failed initialisation.
    ''' </summary>
    Dim mTSEMAIN As clsTSEMain

#Region "Signaturversionsübersicht"

    ''' <summary>
    ''' Companys.SignaturUnit decides first; only when it gives None do the data-based fallbacks
    ''' run, in order. The order is a TSE public key in KontenSignatur (German), a bill with a TSE
    ''' serial (German), any BarsummenList row (Austrian), then a non-empty Fiskal Cashboxid
    ''' (Austrian). Example: SignaturUnit None, no TSEPubKey, three bills with a serial gives
    ''' SignaturDE, even if BarsummenList also has rows, because German evidence is checked first.
    ''' </summary>
    Private Function GetSignaturUnit() As eSignaturUnit

        Dim iSQL As String

        Dim iInt As Integer
        Dim iRet As Integer = eSignaturUnit.None

        iSQL = "SELECT SignaturUnit FROM Companys"
        iInt = pp.ConDB.ExecuteSCInt(iSQL)
        Try
            ' Converting an integer to an enum does not check its range, so an undefined stored
            ' number passes through unchanged; only the value equal to None leads to the
            ' fallbacks.
            iRet = CType(iInt, eSignaturUnit)
        Catch ex As Exception
            pp.ErrorBehandelt = True
        End Try

        If iRet = eSignaturUnit.None Then
            iSQL = "SELECT COUNT(*) FROM KontenSignatur WHERE TSEPubKey<>''"
            If pp.ConDB.ExecuteSCInt(iSQL) > 0 Then
                iRet = eSignaturUnit.SignaturDE
            End If
        End If

        If iRet = eSignaturUnit.None Then
            iSQL = "SELECT COUNT(*) FROM Bills WHERE TSESerialNumber<>''"
            If pp.ConDB.ExecuteSCInt(iSQL) > 0 Then
                iRet = eSignaturUnit.SignaturDE
            End If
        End If

        If iRet = eSignaturUnit.None Then
            iSQL = "SELECT COUNT(*) FROM BarsummenList"
            iInt = pp.ConDB.ExecuteSCInt(iSQL)
            If iInt > 0 Then
                iRet = eSignaturUnit.SignaturAT
            End If
        End If

        If iRet = eSignaturUnit.None Then
            iSQL = "SELECT Cashboxid FROM Fiskal"
            If pp.ConDB.ExecuteSCString(iSQL) <> "" Then
                iRet = eSignaturUnit.SignaturAT
            End If
        End If

        GetSignaturUnit = CType(iRet, eSignaturUnit)

    End Function

    ''' <summary>
    ''' Returns the configured Companys value alone, without the fallbacks of GetSignaturUnit, so it
    ''' can be None where GetSignaturUnit finds a unit.
    ''' </summary>
    Private Function GetSignaturOperating() As eSignaturUnit

        Dim iSQL As String

        Dim iInt As Integer
        Dim iRet As Integer = eSignaturUnit.None

        iSQL = "SELECT SignaturUnit FROM Companys"
        iInt = pp.ConDB.ExecuteSCInt(iSQL)
        Try
            iRet = CType(iInt, eSignaturUnit)
        Catch ex As Exception
            pp.ErrorBehandelt = True
        End Try

        GetSignaturOperating = CType(iRet, eSignaturUnit)

    End Function
#End Region

#Region "TSE"

    ''' <summary>
    ''' Refreshes the cached status, then copies the TSEINFOS connection and key data into
    ''' mTSEDBInformations. If the table has several rows the last one read wins; if it has none the
    ''' fields keep their previous values. Then makes sure both TSE objects exist and opens the main
    ''' one. A failed open is only logged to the command list, so the caller carries on.
    ''' </summary>
    Private Sub LoadTSEInit()
        Dim iSQL As String
        LoadTSEStatusInfo()
        iSQL = "SELECT TSE_IP, TSE_PORT, TSE_PUK, TSE_ADMINPIN, TSE_TIMEADMINPIN, TSE_ADMINISTRATOR, TSE_CLIENDID, TSE_SECRETKEY,TSE_SERIALNUMBER,TSE_SIGNATUREALGORITHM,TSE_PUBLICKEY FROM TSEINFOS"
        pp.ConDB.ReaderRead(iSQL)
        With pp.ConDB
            Do While .Read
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
            Loop
        End With
        pp.ConDB.ReaderClos()

        TSEIPADDRESS = mTSEDBInformations.IPAddress
        TSEPORT = mTSEDBInformations.Port

        If IsNothing(mEpsonTSE) = True Then
            mEpsonTSE = New clsTSEUnitDE
        End If

        If IsNothing(mTSEMAIN) = True Then
            mTSEMAIN = New clsTSEMain
            mTSEMAIN.InitialTSECOMPLETE()
            If mTSEMAIN.Exception_ <> "" Then
            End If
        End If
        ' pro.CommandList_AddDoku records step markers, such as before and after opening, in the
        ' command list.
        pro.CommandList_AddDoku("Oeffnen")
        If mTSEMAIN.OPEN() = False Then
            pro.CommandList_AddDoku("Fehler Oeffnen")
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the TSEINFOS status columns into mTSEDBStatus; with no row the cached values stay as
    ''' they were.
    ''' </summary>
    Public Sub LoadTSEStatusInfo()
        Dim iSQL As String
        iSQL = "SELECT FEHLERZAEHLER, TSE_STATE,TSE_STATEDATE, TSE_SERIALNUMBER FROM TSEINFOS"
        pp.ConDB.ReaderRead(iSQL)
        With pp.ConDB
            Do While .Read
                mTSEDBStatus.Fehlerzeahler = .GetInt(0)
                mTSEDBStatus.Status = CType(.GetInt(1), eStatus)
                mTSEDBStatus.AusfallDatum = .GetDate(2)
                mTSEDBStatus.SerialNumber = .GetString(3)
            Loop
        End With
        pp.ConDB.ReaderClos()
    End Sub

    ''' <summary>
    ''' Answers from the cache, so it is only current after LoadTSEStatusInfo or
    ''' SaveNewSerialNumber.
    ''' </summary>
    Private Function GetTSESerialNumber() As String
        Return mTSEDBStatus.SerialNumber
    End Function

    ''' <summary>
    ''' Ignores a blank serial and writes only when it differs from the cache. Example: cached "A1"
    ''' and new "A1" does nothing; new "B2" updates TSEINFOS and the cache.
    ''' </summary>
    Private Sub SetSerialNumber(ByVal pNewSerialNumber As String)
        If pNewSerialNumber.Trim <> "" Then
            If pNewSerialNumber <> mTSEDBStatus.SerialNumber Then
                SaveNewSerialNumber(pNewSerialNumber)
            End If
        End If
    End Sub
    Private Sub SaveNewSerialNumber(ByVal pSerialNumber As String)
        Dim iSQL As String

        ' Without a WHERE clause every TSEINFOS row receives the new serial number.
        iSQL = pp.ConDB.ImplantSQL("UPDATE TSEINFOS SET TSE_SERIALNUMBER={$}", {pSerialNumber})
        pp.ConDB.ExecuteNQ(iSQL)
        mTSEDBStatus.SerialNumber = pSerialNumber
    End Sub

    ''' <summary>
    ''' Increments the cached counter and then persists it, for example 4 becomes 5, which is stored
    ''' and returned. A stale cache therefore overwrites the stored value.
    ''' </summary>
    Private Function GetNewFehlerzaehler() As Integer
        Dim iSQL As String

        mTSEDBStatus.Fehlerzeahler = mTSEDBStatus.Fehlerzeahler + 1
        iSQL = pp.ConDB.ImplantSQL("UPDATE TSEINFOS SET FEHLERZAEHLER={#}", {mTSEDBStatus.Fehlerzeahler})
        pp.ConDB.ExecuteNQ(iSQL)

        GetNewFehlerzaehler = mTSEDBStatus.Fehlerzeahler
    End Function

    ''' <summary>
    ''' The cache is updated before the database, so GetStatusDE reflects the new state right away.
    ''' </summary>
    Private Sub SetStatusDE(ByVal pNewStatus As eStatus)
        Dim iSQL As String

        mTSEDBStatus.Status = pNewStatus

        iSQL = pp.ConDB.ImplantSQL("UPDATE TSEINFOS SET TSE_STATE={#}", {mTSEDBStatus.Status})
        pp.ConDB.ExecuteNQ(iSQL)
    End Sub

    Private Function GetStatusDE() As eStatus
        GetStatusDE = mTSEDBStatus.Status
    End Function

    ''' <summary>
    ''' Opens its own Jet connection to ResiGoSignatur.mdb in pp.Path, with the password from the
    ''' SignaturDBPassword app setting. It reads all unfinished TSESignatur rows in ID order into a
    ''' list before handling any of them. Each request is then dispatched by its content: marker
    ''' strings for check, open, close, certificate and export, or otherwise a JSON transaction.
    ''' Returns True when at least one row was read, whatever the outcome of each request.
    ''' </summary>
    Private Function PruefeAnfragenDE() As Boolean

        Dim cn As ADODB.Connection
        Dim cre As JRO.JetEngine
        Dim iSQL As String
        Dim rs As ADODB.Recordset
        Dim iStr As String
        Dim Anfrage As clsAnfragenDE
        Dim AnfragenListe As List(Of clsAnfragenDE)

        Dim iConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & pp.Path & "ResiGoSignatur.mdb;Jet OLEDB:Database Password=" & Configuration.ConfigurationManager.AppSettings("SignaturDBPassword")
        cn = New ADODB.Connection
        cn.ConnectionString = iConnectionString
        Try
            cn.Open()
        Catch ex As Exception
            pp.ErrorBehandelt = True
        End Try
        cre = New JRO.JetEngine
        ' RefreshCache makes Jet read rows that other processes have just written, so new requests
        ' are not missed by a stale cache.
        cre.RefreshCache(cn)


        iStr = ""
        Dim Zeilen As New List(Of String)
        Dim oErledigt As Boolean = False

        AnfragenListe = New List(Of clsAnfragenDE)


        ' Judging by the values passed to ImplantSQL, {$} takes text, {#} numbers and {!}
        ' booleans.
        iSQL = "Select ID, Signatur, BELEGTYPE,Information,DBType,ClientID FROM TSESignatur WHERE ERLEDIGT = {!} ORDER BY ID;"
        iSQL = pp.ConSig.ImplantSQL(iSQL, {False})
        rs = cn.Execute(iSQL)

        Do While rs.EOF = False
            Anfrage = New clsAnfragenDE

            Anfrage.ID = CInt(rs.Fields(0).Value)
            Anfrage.Content = CStr(rs.Fields(1).Value)
            Dim iTrans As Integer = CInt(rs.Fields(2).Value)
            Anfrage.TransactionType = CType(iTrans, eTseTransaction)
            ' Information and ClientID may be DBNull; CStr then throws, so the catch leaves the
            ' field at its default instead of dropping the request.
            Dim iInfo As Object = rs.Fields(3).Value
            Try
                Anfrage.Information = CStr(iInfo)
            Catch ex As Exception
                pp.ErrorBehandelt = True
            End Try

            Anfrage.TseDBType = CType(CInt(rs.Fields(4).Value), eTseDBType)
            iInfo = rs.Fields(5).Value
            Try
                Anfrage.ClientID = CStr(iInfo)
            Catch ex As Exception
                pp.ErrorBehandelt = True
            End Try


            AnfragenListe.Add(Anfrage)
            ' Set as soon as any row is read, so the caller reports "no requests" only when the
            ' table had none pending.
            oErledigt = True

            rs.MoveNext()
        Loop

        If AnfragenListe.Count > 0 Then
            lblAktion.Text = "Verarbeite Anfragen"
            lblAktion.Refresh()
        End If

        Dim mCurrentData As clsTSEUnit
        mCurrentData = New clsTSEUnit
        ' The command list is cleared once per batch and saved after every transaction request
        ' below.
        pro.CommandList_Clear()
        For Each Anfrage In AnfragenListe
            ' The marker comparisons for EXEPRUEFUNG, UPDATE and EXPORT are case-sensitive, while
            ' OPEN, CLOSE and CERTIFICATE are compared in upper case.
            If Anfrage.Content = "**EXEPRUEFUNG**" Then
                If IsNothing(mTSEMAIN) = True Then
                    mTSEMAIN = New clsTSEMain
                    mTSEMAIN.InitialTSECOMPLETE()
                End If
                ' The check request is always answered with "OK" and marked done.
                Dim iImportResult As String = "OK"
                Dim mTSEProvider As eTSEprovider
                If IsNothing(mTSEMAIN) = False Then
                    mTSEProvider = mTSEMAIN.mTSEDBInformations.TSEProvider
                End If

                iSQL = pp.ConSig.ImplantSQL("UPDATE TSESignatur Set Signatur={$}, Erledigt = {!} WHERE ID={#}", {iImportResult, True, Anfrage.ID})
                cn.Execute(iSQL)

            ElseIf Anfrage.Content.ToUpper = "**OPEN**" Then
                ' A failed initialisation leaves the function at once, so this request and all
                ' later ones keep Erledigt false and are read again on a later tick.
                If IsNothing(mTSEMAIN) = True Then
                    mTSEMAIN = New clsTSEMain
                    mTSEMAIN.InitialTSECOMPLETE()
                    If mTSEMAIN.Exception_ <> "" Then
                        Exit Function
                    End If
                End If
                ' OPEN is only acknowledged by echoing its content into Signatur; the device
                ' itself is opened in LoadTSEInit.
                Dim iImportResult As String = Anfrage.Content

                iSQL = pp.ConSig.ImplantSQL("UPDATE TSESignatur Set Signatur={$}, Erledigt = {!} WHERE ID={#}", {iImportResult, True, Anfrage.ID})
                pp.ConSig.ExecuteNQ(iSQL)

            ElseIf Anfrage.Content.ToUpper = "**CLOSE**" Then

                If IsNothing(mTSEMAIN) = True Then
                    mTSEMAIN = New clsTSEMain
                    mTSEMAIN.InitialTSECOMPLETE()
                    If mTSEMAIN.Exception_ <> "" Then
                        Exit Function
                    End If
                End If

                ' Closes the TSE connection; later transactions depend on the TRANSACTION call of
                ' mTSEMAIN coping with that state.
                mTSEMAIN.Close()

                Dim iImportResult As String = Anfrage.Content

                iSQL = pp.ConSig.ImplantSQL("UPDATE TSESignatur Set Signatur={$}, Erledigt = {!} WHERE ID={#}", {iImportResult, True, Anfrage.ID})
                pp.ConSig.ExecuteNQ(iSQL)

            ElseIf Anfrage.Content = "**UPDATE**" Then

            ElseIf Anfrage.Content.ToUpper = "**CERTIFICATE**" Then
                If IsNothing(mTSEMAIN) = True Then
                    mTSEMAIN = New clsTSEMain
                    mTSEMAIN.InitialTSECOMPLETE()
                    If mTSEMAIN.Exception_ <> "" Then
                        Exit Function
                    End If
                End If
                ' On success Caption becomes "OK" and Information receives the certificate text;
                ' otherwise Caption is "FAIL" with an empty Information.
                Dim iCaption As String = "FAIL"
                Dim iInformation As String = ""
                If mTSEMAIN.Certificate() Then
                    iCaption = "OK"
                    iInformation = mTSEMAIN.CertificateString
                End If
                iSQL = pp.ConSig.ImplantSQL("UPDATE TSESignatur Set Caption={$},Information={$}, Erledigt={!}  WHERE ID={#}", {iCaption, iInformation, True, Anfrage.ID})
                pp.ConSig.ExecuteNQ(iSQL)


            ElseIf Anfrage.Content = "**EXPORT**" Then

                ' Information carries the export options as JSON; an empty Information marks the
                ' request done with "OK" and exports nothing.
                If Anfrage.Information <> "" Then

                    Dim iDataInfo As clsTSEExportContentClass = JsonConvert.DeserializeObject(Of clsTSEExportContentClass)(Anfrage.Information)

                    Select Case iDataInfo.ExportType
                        Case eTSEExportType.SignSessions_SinglePeriod

                    End Select

                    If IsNothing(mTSEMAIN) = True Then
                        mTSEMAIN = New clsTSEMain
                        mTSEMAIN.InitialTSECOMPLETE()
                        If mTSEMAIN.Exception_ <> "" Then
                            Exit Function
                        End If
                    End If

                    ' The activity icon shows while the export runs and is replaced by the OK or
                    ' error icon afterwards.
                    NotifyIcon1.Icon = IconAktion
                    If mTSEMAIN.Export(iDataInfo.ExportPath, iDataInfo.ExportType, iDataInfo.CliendID, iDataInfo.ExportSingleTransactionNumber, iDataInfo.ExportTimeFrom, iDataInfo.ExportTimeTo, iDataInfo.ExportTransactionFrom, iDataInfo.ExportTransactionTo, iDataInfo.ExportDelete, iDataInfo.ExportCheckSize, iDataInfo.ExportLenght) Then
                        NotifyIcon1.Icon = IconOK
                        ' When a size check was requested and a non-zero length came back, that
                        ' length is stored in the Signatur column before Caption is set to "OK".
                        If iDataInfo.ExportCheckSize And iDataInfo.ExportLenght <> 0 Then
                            iSQL = pp.ConSig.ImplantSQL("UPDATE TSESignatur Set signatur={$} WHERE ID={#}", {iDataInfo.ExportLenght, Anfrage.ID})
                            pp.ConSig.ExecuteNQ(iSQL)
                        End If

                        iSQL = pp.ConSig.ImplantSQL("UPDATE TSESignatur Set Caption={$}, Erledigt = {!} WHERE ID={#}", {"OK", True, Anfrage.ID})
                        cn.Execute(iSQL)
                    Else
                        Dim iCaption As String = ""
                        NotifyIcon1.Icon = IconError
                        ' The caption takes the TSE's exception text, or a generic German message
                        ' when that text is empty.
                        If mTSEMAIN.Exception_ <> "" Then
                            iCaption = mTSEMAIN.Exception_
                        Else
                            iCaption = "Es ist ein unbekanntes Problem mit dem Export aufgetreten."
                        End If
                        iSQL = pp.ConSig.ImplantSQL("UPDATE TSESignatur Set Caption={$}, Erledigt = {!} WHERE ID={#}", {iCaption, True, Anfrage.ID})
                        cn.Execute(iSQL)
                    End If
                Else
                    iSQL = pp.ConSig.ImplantSQL("UPDATE TSESignatur Set Signatur={$}, Erledigt = {!} WHERE ID={#}", {"OK", True, Anfrage.ID})
                    cn.Execute(iSQL)
                End If

            Else

                ' Any other content is taken as a JSON transaction with a content, a process type
                ' and a transaction number.
                Dim iTransaktionsnummer As String = ""
                Dim iZeitMalSEreserved As String = ""
                Dim iSeriennummer2 As String = ""
                Dim iCaption2 As String = ""
                Dim iInfo As String = ""
                Dim iDatum As String = ""
                Dim iStatus As Integer = 0
                Dim iSignatureCounter As Integer = 0
                Dim iQrCode As Integer = 0

                pro.CommandList_AddDoku("In Liste")
                Dim iData As clsTSEContentClass = JsonConvert.DeserializeObject(Of clsTSEContentClass)(Anfrage.Content)
                pro.CommandList_AddDoku("vor Trans")
                ' The Wait variants are reduced to their plain steps, StartWait to Start and
                ' FinishWait to Finish; any other value passes through unchanged.
                Dim iTransactionState As eTseTransaction = Anfrage.TransactionType
                Select Case Anfrage.TransactionType
                    Case eTseTransaction.StartWait
                        iTransactionState = eTseTransaction.Start
                    Case eTseTransaction.Start
                        iTransactionState = Anfrage.TransactionType
                    Case eTseTransaction.Update
                        iTransactionState = Anfrage.TransactionType
                    Case eTseTransaction.Finish
                        iTransactionState = Anfrage.TransactionType
                    Case eTseTransaction.FinishWait
                        iTransactionState = eTseTransaction.Finish
                End Select

                Dim iLoadValues As Boolean = False
                ' Relies on mTSEMAIN having been created by LoadTSEInit or by an earlier marker
                ' request.
                If mTSEMAIN.TRANSACTION(Anfrage.ClientID, iData.Content, iData.ProcessType, iData.TransactionNumber, iTransactionState) Then
                    iLoadValues = True
                End If
                pro.CommandList_AddDoku("nach Trans")
                If iLoadValues = True Then

                    With mTSEMAIN
                        iTransaktionsnummer = .Response_TransactionNubmer
                        iSeriennummer2 = .Response_SerialNumber
                        iDatum = .Response_Date
                        iCaption2 = .Response_Caption
                        iInfo = .Response_Signatur
                        iStatus = .Response_Status
                        iQrCode = .Response_ZweitBeleg
                        iSignatureCounter = .Response_SignaturCounter
                    End With
                End If

                ' A Start records a newly reported serial number and falls back to the cached one
                ' when none came back. Update and Finish keep the request's own transaction number
                ' and use the cached serial.
                If iTransactionState = eTseTransaction.Start Then
                    SetSerialNumber(iSeriennummer2)
                    If iSeriennummer2 = "" Then
                        iSeriennummer2 = GetTSESerialNumber()
                    End If
                ElseIf iTransactionState = eTseTransaction.Update Or iTransactionState = eTseTransaction.Finish Then
                    iTransaktionsnummer = iData.TransactionNumber
                    iSeriennummer2 = GetTSESerialNumber()
                End If


                ' On failure the transaction number becomes "-", and the caption takes the TSE
                ' exception text. Only an exception exactly equal to the connection-failure text
                ' gets " Sicherheitsmodul ausgefallen" appended and sets Status to 3. Any other
                ' exception leaves Status at 0.
                If iLoadValues = False Then
                    With mTSEMAIN
                        iTransaktionsnummer = "-"
                        If iSeriennummer2 = "" Then
                            iSeriennummer2 = GetTSESerialNumber()
                        End If
                        If .Exception_ <> "Es konnte keine Verbindung zur TSE hergestellt werden" Then
                            If iCaption2 = "" Then
                                iCaption2 = .Exception_
                            Else
                                iCaption2 = iCaption2 & vbCrLf & .Exception_
                            End If
                        Else
                            If iCaption2 = "" Then
                                iCaption2 = .Exception_
                                If iCaption2.StartsWith("Es konnte keine Verbindung zur TSE hergestellt werden") Then
                                    iCaption2 = iCaption2 & " Sicherheitsmodul ausgefallen"
                                End If
                            Else
                                If iCaption2.StartsWith("Es konnte keine Verbindung zur TSE hergestellt werden") Then
                                    iCaption2 = iCaption2 & " Sicherheitsmodul ausgefallen"
                                End If
                            End If
                            iStatus = 3
                        End If
                        ' The failure time is written in the same text format used for TSE dates.
                        iDatum = UnixTimeStampToString(Date.Now)
                    End With

                    ' Any failed transaction marks the TSE as temporarily failed; a successful one
                    ' resets it to KeinFehler.
                    SetStatusDE(eStatus.TempAusfall)
                    NotifyIcon1.Icon = IconError
                Else
                    SetStatusDE(eStatus.KeinFehler)
                    NotifyIcon1.Icon = IconOK
                End If


                ' Writes the transaction result and marks the request done in one statement, so
                ' the calling side sees either the complete result or nothing.
                iSQL = pp.ConSig.ImplantSQL("UPDATE TSESignatur Set TSEID={$},SERIALNUMBER={$},Caption={$},Status={#},Information={$},TSEDATE={$}, TSECOUNTER={$}, Erledigt = {!}  WHERE ID={#}", {iTransaktionsnummer, iSeriennummer2, iCaption2, iStatus, iInfo, iDatum, iSignatureCounter, True, Anfrage.ID})
                cn.Execute(iSQL)

                iSQL = pp.ConSig.ImplantSQL("UPDATE TSESignatur SET TSEID={$},SerialNumber={$},CAPTION={$},INFORMATION={$},STATUS={#},ZWEITBELEG={#},TSEDATE={$},TSECOUNTER={$}, Erledigt={!} WHERE ID={#}", {iTransaktionsnummer, iSeriennummer2, iCaption2, iInfo, iStatus, iQrCode, iDatum, iZeitMalSEreserved, True, Anfrage.ID})
                pro.CommandList_AddDoku("eingetragen")
                pro.CommandList_Save()
            End If
        Next

        cn.Close()

        Return oErledigt
    End Function

    ''' <summary>
    ''' Formats the local time with a literal T and a trailing literal Z. No conversion to UTC or to
    ''' a Unix number takes place, whatever the name suggests.
    ''' </summary>
    Public Function UnixTimeStampToString(pDate As Date) As String

        UnixTimeStampToString = pDate.ToString("yyyy-MM-ddTHH:mm:ssZ")

    End Function

#End Region

#Region "Atrust"

    ''' <summary>
    ''' Both paths return False because iRet is never set to True. When Fiskal has no Cashboxid it
    ''' also shows the missing-signature text and the error icon.
    ''' </summary>
    Private Function PruefenachSignaturAT() As Boolean
        Dim iSQL As String
        Dim iRet As Boolean = False


        iSQL = "SELECT Cashboxid FROM Fiskal"
        If pp.ConDB.ExecuteSCString(iSQL) = "" Then
            Label2.Text = "Es ist keine Signatur vorhanden"
            NotifyIcon1.Icon = IconError
            Return False
        End If
        Return iRet
    End Function

    ''' <summary>
    ''' Reads every unfinished row of the Austrian Signatur table into a list and closes the reader
    ''' before any update runs, so the updates do not collide with an open reader on the same
    ''' connection. Returns True when at least one row was pending.
    ''' </summary>
    Private Function PruefeAnfragenAT() As Boolean

        Dim Zeilen As New List(Of String)
        Dim iRet As Boolean = False
        Dim iStr As String = ""

        Dim AnfragenListe As List(Of Anfragen)
        AnfragenListe = New List(Of Anfragen)

        Dim iSQL As String = "Select ID,TXT FROM Signatur WHERE ERLEDIGT = {!} ORDER BY ID;"
        iSQL = pp.ConSig.ImplantSQL(iSQL, {False})

        pp.ConSig.ReaderRead(iSQL)
        With pp.ConSig
            Do While .Read
                Dim Anfrage As New Anfragen
                Anfrage.ID = .GetInt(0)
                Anfrage.Text = .GetString(1)
                AnfragenListe.Add(Anfrage)
                iRet = True
                iStr = iStr & Anfrage.Text & vbCrLf

            Loop
        End With
        pp.ConSig.ReaderClos()

        If AnfragenListe.Count > 0 Then
            lblAktion.Text = "Verarbeite Anfragen"
            lblAktion.Refresh()
        End If


        For Each Anfrage In AnfragenListe
            ' The check request is answered with "OK" without touching a signing device.
            If Anfrage.Text = "**EXEPRUEFUNG**" Then

                iSQL = pp.ConSig.ImplantSQL("UPDATE Signatur SET Signatur={$}, Erledigt={!} WHERE ID={#}", {"OK", True, Anfrage.ID})
                pp.ConSig.ExecuteNQ(iSQL)

            Else
                ' The service path creates a fresh client per request. Its results are written
                ' back and the request is marked done even when the connection test fails, in
                ' which case the written values are whatever the client holds.
                If pp.IsFiskaltrust = True Then
                    Dim iAtrust As New clsfiskaltrust
                    If iAtrust.Verbindungstest Then
                        iAtrust.SearchBill(Anfrage)
                    Else
                        NotifyIcon1.Icon = IconError
                        lblAktion.Text = "Es konnte keine Verbindung zum Dienst hergestellt werden."
                        lblAktion.Refresh()
                    End If
                    iSQL = pp.ConSig.ImplantSQL("UPDATE Signatur SET Signatur={$},Fehler={$},Caption={$},Erledigt={!},Information={$}, Belegtyp={#},Status={#} WHERE ID={#}", {iAtrust.Signature, iAtrust.Exception, iAtrust.Caption, True, iAtrust.Information, iAtrust.Belegart, iAtrust.Status, Anfrage.ID})

                    pp.ConSig.ExecuteNQ(iSQL)
                Else
                    Dim iAtrust As New clsAtrust
                    ' StartSignature fills the Anfrage object that is written back below; a True
                    ' result sets the error icon, False the OK icon.
                    If iAtrust.StartSignature(Anfrage, rkw, zdaId, sigCertSerial) Then
                        NotifyIcon1.Icon = IconError
                    Else
                        NotifyIcon1.Icon = IconOK
                    End If
                    iSQL = pp.ConSig.ImplantSQL("UPDATE Signatur SET Header={$},Signatur={$},Fehler={$},Caption={$},Erledigt={!},Dauer={$},Payload={$},Information={$}, Belegtyp={#},Status={#} WHERE ID={#}", {Anfrage.Header, Anfrage.Signatur, Anfrage.Fehler, Anfrage.Caption, True, Anfrage.Differenz, Anfrage.Payload, Anfrage.Information, Anfrage.Belegart, Anfrage.Status, Anfrage.ID})

                    pp.ConSig.ExecuteNQ(iSQL)
                End If


            End If
        Next

        Return iRet
    End Function

    ''' <summary>
    ''' Reads the Status table; if the read or the conversion throws, the result stays KeinFehler.
    ''' </summary>
    Private Function GetStatus() As eStatus
        Dim iSQL As String

        Dim iRet As Integer = eStatus.KeinFehler

        iSQL = "SELECT Status FROM Status"
        Try
            iRet = CType(pp.ConDB.ExecuteSCInt(iSQL), eStatus)
        Catch ex As Exception
            pp.ErrorBehandelt = True
        End Try
        Return CType(iRet, eStatus)
    End Function

    ''' <summary>
    ''' An empty serial is skipped; otherwise every Fiskal row receives it, because there is no
    ''' WHERE clause.
    ''' </summary>
    Private Sub UpdateZertifikat(ByVal pZerti As String)
        Dim iSQL As String

        If pZerti <> "" Then
            iSQL = "UPDATE Fiskal Set ZertifikatSeriennummer={$}"
            iSQL = pp.ConDB.ImplantSQL(iSQL, {pZerti})
            pp.ConDB.ExecuteNQ(iSQL)
        End If
    End Sub

    ''' <summary>
    ''' An empty value is skipped; otherwise ZertifikatKennung is set on every Fiskal row.
    ''' </summary>
    Private Sub UpdateAnbieter(ByVal pAnbieter As String)
        Dim iSQL As String

        If pAnbieter <> "" Then
            iSQL = "UPDATE Fiskal Set ZertifikatKennung={$}"
            iSQL = pp.ConDB.ImplantSQL(iSQL, {pAnbieter})
            pp.ConDB.ExecuteNQ(iSQL)
        End If
    End Sub

    ''' <summary>
    ''' Connects to the local signing device, takes the provider id and certificate serial from
    ''' GetInfo, stores both in Fiskal on success and starts Timer1 at 500 ms. A non-zero result or
    ''' an exception shows the error text and the stop button and unloads the crypto library. An
    ''' exception also clears rkw and sigCertSerialTest.
    ''' </summary>
    Private Sub LoadAtrustnew()

        Try
            rkw = New Registrierkasse.RKWrapper()
            Dim sigCert As System.Security.Cryptography.X509Certificates.X509Certificate = Nothing
            Dim encCert As System.Security.Cryptography.X509Certificates.X509Certificate = Nothing
            Dim res As Integer = rkw.GetInfo(zdaId, sigCert, encCert)
            sigCertSerial = sigCert.GetSerialNumberString()
            sigCertSerialTest = sigCertSerial
            lblAktion.Text = "Prüfe Signatureinheit"
            lblAktion.Refresh()

            If res <> 0 Then ' Fehler bei GetInfo! --> üblicherweise wurde der Prozess "fisksigned_gui.exe" nicht gefunden
                Label2.Text = rkw.LastError
                BtnAngehalten.Visible = True

                NotifyIcon1.Icon = IconError
                ' Unloading here means the library has to be loaded again by a new RKWrapper
                ' before a retry can work.
                Registrierkasse.RKWrapper.UnloadCryptoLibrary()
            Else

                UpdateZertifikat(sigCertSerial)
                UpdateAnbieter(zdaId)

                Timer1.Interval = 500
                Timer1.Enabled = True


                NotifyIcon1.Icon = IconOK
            End If

        Catch ex As Exception
            sigCertSerialTest = ""
            pp.ErrorBehandelt = True
            Label2.Text = ex.Message
            BtnAngehalten.Visible = True

            NotifyIcon1.Icon = IconError
            Registrierkasse.RKWrapper.UnloadCryptoLibrary()
            rkw = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Runs once at load in Austrian mode; because PruefenachSignaturAT returns False, the body
    ''' always runs. In service mode it handles pending requests once right away and returns without
    ''' touching a local device. Otherwise it performs the same GetInfo setup as LoadAtrustnew.
    ''' </summary>
    Private Sub Form_LoadingSignaturAT()

        If PruefenachSignaturAT() = False Then

            If pp.IsFiskaltrust = True Then
                If mFensterOffen Then
                    lblAktion.Text = "Prüfe auf Anfragen"
                    lblAktion.Refresh()
                    Label2.Text = ""
                End If

                If PruefeAnfragenAT() = False Then
                    lblAktion.Text = "Keine Anfragen vorhanden"
                    lblAktion.Refresh()
                End If
                NotifyIcon1.Icon = IconOK
                Exit Sub
            End If


            Try
                rkw = New Registrierkasse.RKWrapper()
                Dim sigCert As System.Security.Cryptography.X509Certificates.X509Certificate = Nothing
                Dim encCert As System.Security.Cryptography.X509Certificates.X509Certificate = Nothing
                Dim res As Integer = rkw.GetInfo(zdaId, sigCert, encCert)
                ' Unlike LoadAtrustnew, this reads the certificate serial only after the result
                ' has been checked.
                If res <> 0 Then ' Fehler bei GetInfo! --> üblicherweise wurde der Prozess "fisksigned_gui.exe" nicht gefunden
                    Label2.Text = rkw.LastError
                    BtnAngehalten.Visible = True

                    NotifyIcon1.Icon = IconError
                    Registrierkasse.RKWrapper.UnloadCryptoLibrary()

                Else
                    sigCertSerial = sigCert.GetSerialNumberString()
                    sigCertSerialTest = sigCertSerial


                    UpdateZertifikat(sigCertSerial)
                    UpdateAnbieter(zdaId)
                    ' Load sets Interval back to 100 right after this method returns.
                    Timer1.Interval = 500
                    Timer1.Enabled = True
                    NotifyIcon1.Icon = IconOK
                End If

            Catch ex As Exception
                sigCertSerialTest = ""
                pp.ErrorBehandelt = True
                Label2.Text = ex.Message
                BtnAngehalten.Visible = True

                NotifyIcon1.Icon = IconError
                Registrierkasse.RKWrapper.UnloadCryptoLibrary()
                rkw = Nothing
            End Try

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Each tick clears the status labels and skips its work while a pass is still running or while
    ''' DBStop.dat exists in pp.Path. Otherwise it settles the signature unit again and handles
    ''' pending requests for the Austrian or the German path. Any exception from a pass is caught,
    ''' shows the error icon and, with the window open, the message. The timer is then enabled again
    ''' whatever happened.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Static binimbetrieb As Boolean
        lblAktion.Text = ""
        Label2.Text = ""

        If JetztBeenden = True Then
            BinAmArbeiten = False
            Me.Close()
        End If

        ' The static flag survives between calls, so a tick arriving during Refresh or DoEvents in
        ' a running pass returns at once.
        If binimbetrieb = True Then Exit Sub

        ' The timer stays enabled here, so processing resumes on the first tick after the file is
        ' deleted.
        If System.IO.File.Exists(pp.Path & "DBStop.dat") = True Then Exit Sub

        binimbetrieb = True
        BinAmArbeiten = True

        ' Disabled during the pass so slow requests do not build up more ticks.
        Timer1.Enabled = False

        mSignaturUnit = GetSignaturUnit()

        Try
            If mFensterOffen Then
                lblAktion.Text = "Prüfe auf Anfragen"
                lblAktion.Refresh()
            End If

            If mSignaturUnit = eSignaturUnit.SignaturAT Then
                If PruefeAnfragenAT() = False Then
                    lblAktion.Text = "Keine Anfragen vorhanden"
                    lblAktion.Refresh()
                End If
            ElseIf mSignaturUnit = eSignaturUnit.SignaturDE Then
                If PruefeAnfragenDE() = False Then
                    lblAktion.Text = "Keine Anfragen vorhanden"
                    lblAktion.Refresh()
                End If
            End If

        Catch ex As Exception
            pp.ErrorBehandelt = True
            NotifyIcon1.Icon = IconError
            If mFensterOffen Then
                Label2.Text = ex.Message
            End If

        End Try
        Timer1.Enabled = True
        binimbetrieb = False
        BinAmArbeiten = False
        Application.DoEvents()


    End Sub

    ''' <summary>
    ''' Clears the error display and tries again. In Austrian mode this only repeats the Cashboxid
    ''' check, without calling GetInfo again. In German mode it reloads the TSE settings, reopens
    ''' the device and handles pending requests at once.
    ''' </summary>
    Private Sub BtnAngehalten_Click(sender As System.Object, e As System.EventArgs) Handles BtnAngehalten.Click
        BtnAngehalten.Visible = False
        NotifyIcon1.Icon = IconOK
        Label2.Text = ""
        If mSignaturUnit = eSignaturUnit.SignaturAT Then
            PruefenachSignaturAT()
        ElseIf mSignaturUnit = eSignaturUnit.SignaturDE Then
            LoadTSEInit()
            PruefeAnfragenDE()
        End If
    End Sub


    ''' <summary>
    ''' Index 0 shows the window and marks it open. Any other item asks for confirmation through
    ''' Mel.Message(240) and closes when the answer is 1; if that dialog throws, the form closes
    ''' anyway.
    ''' </summary>
    Protected Sub ContextMenuClick(ByVal sender As Object, ByVal e As EventArgs)
        If CType(sender, Windows.Forms.MenuItem).Index = 0 Then
            mFensterOffen = True
            WindowState = FormWindowState.Normal
            Me.Show()
            Exit Sub
        End If

        Try
            If Mel.Message(240) = 1 Then
                mFensterOffen = False
                Close()
            End If
        Catch ex As Exception
            Me.Close()
        End Try


    End Sub

    ''' <summary>
    ''' Hiding keeps the form and its timer running behind the tray icon.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' After confirmation through Mel.Message(409) the tray icon is disposed, so it does not stay
    ''' behind in the notification area once the form closes.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If Mel.Message(409) = 1 Then
            NotifyIcon1.Visible = True
            NotifyIcon1.Dispose()
            iBeenden = True
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Closes at once if Initialisierung fails. Otherwise it settles the signature unit and
    ''' prepares that path, with mTSEDBInformations created before LoadTSEInit. It then builds the
    ''' tray menu and icons, runs the Austrian start-up, and finally starts Timer1 at 100 ms, so the
    ''' first pass happens shortly after load.
    ''' </summary>
    Private Sub FrmSignatur_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Initialisierung() = False Then
            Me.Close()
            Exit Sub
        End If

        mSignaturUnit = GetSignaturUnit()

        Timer1.Enabled = False
        If mSignaturUnit = eSignaturUnit.SignaturAT Then
            ' In Austrian mode Fiskal.Fiskaltyp chooses fiskaltrust or the local device before
            ' Form_LoadingSignaturAT reads the flag.
            pp.IsFiskaltrust = pp.Signature_GetSignierungTyp(eSignierTyp.Fiskaltrust)
        ElseIf mSignaturUnit = eSignaturUnit.SignaturDE Then
            If IsNothing(mTSEDBInformations) = True Then
                mTSEDBInformations = New clsTSEUnit
            End If

            LoadTSEInit()
            TSE_Start()
        End If
        ' Added first so that it has index 0, which ContextMenuClick relies on.
        Dim iMenu As New Windows.Forms.MenuItem
        iMenu.Text = Mu.TransText("Fenster anzeigen")
        AddHandler iMenu.Click, AddressOf ContextMenuClick
        ContextMenu1.MenuItems.Add(iMenu)

        iMenu = New Windows.Forms.MenuItem
        iMenu.Text = Mu.TransText("ResiGo Signatur beenden")
        AddHandler iMenu.Click, AddressOf ContextMenuClick
        ContextMenu1.MenuItems.Add(iMenu)

        ' The icons are read as manifest resources resolved relative to the namespace of
        ' FrmSignatur.
        IconError = New Icon(GetType(FrmSignatur), "Red.ico")
        IconOK = New Icon(GetType(FrmSignatur), "Green.ico")
        IconAktion = New Icon(GetType(FrmSignatur), "White.ico")
        NotifyIcon1.Icon = IconAktion
        NotifyIcon1.Text = "ResiGo Signatur"
        NotifyIcon1.Visible = True
        NotifyIcon1.ContextMenu = ContextMenu1
        Mu.TrasWindow(Me)

        NotifyIcon1.Icon = IconAktion

        If mSignaturUnit = eSignaturUnit.SignaturAT Then
            Form_LoadingSignaturAT()
        Else
            Select Case mSignaturUnit
            End Select
        End If

        ' This overrides the 500 ms that the Austrian start-up may have set.
        Timer1.Interval = 100
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Stops the timer before the German TSE is closed, so no tick can start a transaction on a
    ''' closed device.
    ''' </summary>
    Private Sub FrmPBPrinter_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Timer1.Enabled = False
        System.Threading.Thread.Sleep(1)
        If mSignaturUnit = eSignaturUnit.SignaturAT Then

        ElseIf mSignaturUnit = eSignaturUnit.SignaturDE Then
            TSE_End()
        End If

    End Sub

    Private Sub TSE_Start()

    End Sub

    ''' <summary>
    ''' Closes the main TSE only if it was ever created, so it does nothing in Austrian mode.
    ''' </summary>
    Private Sub TSE_End()
        If IsNothing(mTSEMAIN) = False Then
            mTSEMAIN.Close()
        End If
    End Sub

    Private Sub btnTSE_Start_Click(sender As Object, e As EventArgs) Handles btnTSE_Start.Click
        TSE_Start()
    End Sub

    Private Sub btnTSE_End_Click(sender As Object, e As EventArgs) Handles btnTSE_End.Click
        TSE_End()
    End Sub

    ''' <summary>
    ''' Saves the command list of mEpsonTSE; the button does nothing until LoadTSEInit has created
    ''' that object.
    ''' </summary>
    Private Sub btnTSE_CExport_Click(sender As Object, e As EventArgs) Handles btnTSE_CExport.Click
        If IsNothing(mEpsonTSE) = False Then
            mEpsonTSE.CommandList_Save()
        End If

    End Sub

    ''' <summary>
    ''' Sets the TSE time with the TimeAdmin user; like the export button it needs mEpsonTSE to
    ''' exist.
    ''' </summary>
    Private Sub btnTSE_UpdateTime_Click(sender As Object, e As EventArgs) Handles btnTSE_UpdateTime.Click
        If IsNothing(mEpsonTSE) = False Then
            mEpsonTSE.UpdateTime(eTSeUser.TimeAdmin)
        End If
    End Sub
End Class
