Imports ResiGo
Imports System.IO
Imports System.Data.SqlClient
Imports System.Text
Imports PBUtilitys
Partial Public Class frmTSEMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Joined with TSEDrive by Check_SerialNumberFromTSEFile to find the serial-number text file on
    ''' the TSE drive.
    ''' </summary>
    Dim cryptovisionSerialFileName As String
    ''' <summary>
    ''' Set only by Check_SerialNumberFromTSEFile when it finds a TSE-Seriennummer line.
    ''' WRITEACTIONMAIL writes it as TSE-Seriennummer, so the file check has to succeed first, or
    ''' that entry is empty.
    ''' </summary>
    Private UniqIDausState As String




    ''' <summary>
    ''' These boxes mirror the credential and device fields of mTSEDBInformations. LoadTSE fills
    ''' them, CheckInput validates them, and Compare_Input_TextFields and InitializeTSE copy them
    ''' back.
    ''' </summary>
    Friend WithEvents txtbTSESecret As System.Windows.Forms.TextBox
    Friend WithEvents txtbTimeAdminPuk As System.Windows.Forms.TextBox
    Friend WithEvents txtbTimeAdminPin As System.Windows.Forms.TextBox
    Friend WithEvents txtbAdminPuk As System.Windows.Forms.TextBox
    Friend WithEvents txtbAdminPin As System.Windows.Forms.TextBox
    Friend WithEvents txtbTSEDateFormat As System.Windows.Forms.TextBox

    Friend WithEvents txtbTSEAlgorithm As System.Windows.Forms.TextBox
    Friend WithEvents txtbTSESerial As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Both hold enum values as integer text, for example "1". InitializeTSE parses uConnection
    ''' with CInt, so any text that is not a number throws there.
    ''' </summary>
    Friend WithEvents uConnection As HGUniTextBox.cTextBoxNum
    Friend WithEvents uProvider As HGUniTextBox.cTextBoxNum

    ''' <summary>
    ''' Returns False at once for an empty serial, without a device call or a database write.
    ''' Otherwise the result of RegisterECR decides everything: True with TSESTATE and TSEINITIAL
    ''' set to 1, or False with both reset to 0. Either way, the matching protocol text gets '#'
    ''' replaced by the serial and is written.
    ''' </summary>
    Private Function RegistrationECR(ByVal pSerialNumber As String) As Boolean
        Dim retBoolean As Boolean = False
        If pSerialNumber = "" Then
            Return retBoolean
        End If
        ' The admin PIN and PUK come from mTSEDBInformations and not from the text boxes, so
        ' InitializeTSE must have copied them there first.
        If dd.RegisterECR(mTSEDBInformations.TSEDrive, mTSEDBInformations.TSEDirectAdmin, mTSEDBInformations.adminPin, pSerialNumber, mTSEDBInformations.adminPuk) = SeReturnCode.ok Then
            Dim SQL As String = "UPDATE WORKSTATIONS SET TSESTATE={#}, TSEINITIAL={!} WHERE CRSerialNumber={$};"
            ' ImplantSQL receives one argument per placeholder, in the order the placeholders
            ' appear in the statement.
            SQL = Fl.ImplantSQL(SQL, 1, 1, pSerialNumber)
            Con.ExecuteNQ(SQL)
            retBoolean = True
            Dim proText As String = proTexte(5)
            proText = proText.Replace("#", pSerialNumber)
            SchreibTSEEintrag(proText)
        Else
            ' A failed registration writes 0 into both columns, which overwrites any earlier
            ' successful state for that workstation.
            Dim SQL As String = "UPDATE WORKSTATIONS SET TSESTATE={#}, TSEINITIAL={!} WHERE CRSerialNumber={$};"
            SQL = Fl.ImplantSQL(SQL, 0, 0, pSerialNumber)
            Con.ExecuteNQ(SQL)
            Dim proText As String = proTexte(6)
            proText = proText.Replace("#", pSerialNumber)
            SchreibTSEEintrag(proText)
        End If
        Return retBoolean
    End Function

    Private Sub LoadTSE()
        ' Both shared objects are created here: mTSEDBInformations and the device wrapper dd.
        ' Every other method in this file dereferences mTSEDBInformations, so LoadTSE has to run
        ' before them.
        mTSEDBInformations = New clsTSEUnit
        dd = New clsCryptovisionVB

        If mTSEDBInformations Is Nothing Then

            Exit Sub
        End If
        ' Daten anzeigen
        uProvider.Text = CType(mTSEDBInformations.TSEProvider, Integer).ToString
        uConnection.Text = CType(mTSEDBInformations.TSEConnection, Integer).ToString
        txtbConPath.Text = mTSEDBInformations.TSEDrive

        txtbAdminPin.Text = mTSEDBInformations.adminPin
        txtbAdminPuk.Text = mTSEDBInformations.adminPuk
        txtbTimeAdminPin.Text = mTSEDBInformations.timeAdminPin
        txtbTimeAdminPuk.Text = mTSEDBInformations.timeAdminPuk
        txtbTSESecret.Text = mTSEDBInformations.secretKey
        txtbTSESerial.Text = mTSEDBInformations.serialNumber

        txtbTSEAlgorithm.Text = mTSEDBInformations.signatureAlgorithm
        txtbTSEDateFormat.Text = mTSEDBInformations.tseDateformat
        ' Probes the device after the boxes are filled, because the checks read txtbConPath.
        CheckMaskAvailes()
    End Sub




    ''' <summary>
    ''' Each check opens and closes the device and then sleeps: 1.5 s in CheckConnection and 1 s in
    ''' CheckTSEState. Calling this therefore blocks the UI for at least 2.5 s. The visible effects
    ''' are the refreshed txtbTSEState and, possibly, an updated TSEDrive.
    ''' </summary>
    Private Sub CheckMaskAvailes()
        Dim IsConPath As Boolean = CheckConnection(False)
        Dim istate As Boolean = CheckTSEState(False)
        Dim reb As Boolean = SignaturExe_Check(True)
        If txtbConPath.Text <> "" Then
            If IsConPath = False Then
            Else
            End If
        End If
    End Sub

    ''' <summary>
    ''' Path rule, shared with CheckTSEState and GetHardwareVersionCryptoStandAlone: the stored
    ''' TSEDrive is used unless txtbConPath holds a different, non-empty value. In that case the box
    ''' wins and is written into TSEDrive in memory, not saved. Example: stored "E:" and box "F:"
    ''' means F: is opened and TSEDrive becomes "F:".
    ''' </summary>
    Private Function CheckConnection(Optional pWithMessage As Boolean = True) As Boolean
        Dim retBoolean As Boolean = False
        Dim baseConPath As String = ""
        If mTSEDBInformations.TSEDrive <> "" Then
            baseConPath = mTSEDBInformations.TSEDrive
        End If
        If txtbConPath.Text <> baseConPath And txtbConPath.Text.Length > 0 Then
            baseConPath = txtbConPath.Text
            mTSEDBInformations.TSEDrive = baseConPath
        End If
        Dim cryptovisionTSE As New clsCryptovisionVB
        Try
            If cryptovisionTSE.OpenDirect(baseConPath) = SeReturnCode.ok Then
                ' True means only that the device opened. If the PIN-state query then fails, the
                ' result is still True and txtbTSEState keeps its old text.
                retBoolean = True
                Dim tmpRetPinState As clsCryptovisionVB.cvReturnPinState
                tmpRetPinState = cryptovisionTSE.GetPinStates()
                If tmpRetPinState.ReturnCode = SeReturnCode.ok Then
                    If tmpRetPinState.PinState = cvAuthentificationState.Initialized Then
                        txtbTSEState.Text = "Initializiert"
                    Else
                        txtbTSEState.Text = "Uninitializiert"
                    End If
                End If
            Else
                If pWithMessage Then
                    Mel.Message("Es konnte keine Verbindung zur TSE hergestellt werden. Pfad:*".Replace("*", baseConPath))
                End If
            End If
        Catch ex As Exception
            ' Exceptions are shown even when pWithMessage is False.
            Mel.Message(ex.Message)
        Finally
            ' The Finally block runs on every path, so the device is always closed and the 1.5 s
            ' pause always happens, even after a failed open.
            cryptovisionTSE.Close()
            Fl.waitSeconds(1.5F)
        End Try

        Return retBoolean
    End Function

    Private Function Get_KundenNr() As String
        Dim SQL As String = "SELECT # FROM Versionskontrolle"
        ' Reads the RettModule column of Versionskontrolle as text. An empty result counts as "no
        ' customer number" in CheckKundenNr.
        Return Con.ExecuteSCString(SQL.Replace("#", "RettModule"))
    End Function

    ''' <summary>
    ''' Only shows a message. It returns no result, so a caller cannot stop its own flow on a
    ''' missing customer number.
    ''' </summary>
    Private Sub CheckKundenNr()
        Dim KundenNr As String = Get_KundenNr()
        If KundenNr = "" Then
            Mel.Message("Lizenzieren Sie die Kasse vorher tragen Sie die Lizenznummer über die Front ein.")
            Exit Sub
        End If
    End Sub

    Private Function Check_InternetConnection(Optional pWithoutMessage As Boolean = False) As Boolean
        Dim retBoolean As Boolean = False


        ' The result depends only on Fl.CheckURL for this host.
        If Fl.CheckURL("vendor-service.example") Then
            retBoolean = True
        End If
        If retBoolean = False Then
            ' The message and the proTexte(18) protocol entry appear only when pWithoutMessage is
            ' True. With the default False, a missing connection is reported silently through the
            ' return value.
            If pWithoutMessage Then
                Mel.Message("Für die Inbetriebnahme der TSE muss die Kasse mit dem Internet verbunden werden")
                SchreibTSEEintrag(proTexte(18))
            End If
        End If
        Return retBoolean
    End Function

    ''' <summary>
    ''' Returns False when TSEDrive is empty, when the file is missing or when reading throws; in
    ''' that last case gbl_ErrorBehandelt is set. True also requires a non-empty serial, and only
    ''' then is UniqIDausState overwritten.
    ''' </summary>
    Private Function Check_SerialNumberFromTSEFile() As Boolean
        Dim retBoolean As Boolean = False
        Dim TSEDateiPfad As String = ""
        Dim UniqID As String = ""
        If mTSEDBInformations.TSEDrive <> "" Then
            TSEDateiPfad = Path.Combine(mTSEDBInformations.TSEDrive, cryptovisionSerialFileName)
            If File.Exists(TSEDateiPfad) Then
                Dim FileStreams As New StreamReader(TSEDateiPfad)
                Dim inSArr As String = ""
                Dim StartsFrom1 As String = "Logistik-Seriennummer="
                Dim StartsFrom2 As String = "TSE-Seriennummer="
                Dim StartsFrom3 As String = "Ablaufdatum="
                Dim StartsFrom4 As String = "BSI-Zertifikats-Nummer="
                Dim StartsFrom5 As String = "Hersteller="
                Dim tempStr As String = ""
                Try
                    Do While Not FileStreams.EndOfStream
                        tempStr = FileStreams.ReadLine()
                        ' Prefixes are compared in upper case, so the match ignores case.
                        If tempStr.ToUpper.StartsWith(StartsFrom1.ToUpper) Then
                            tempStr.Replace(StartsFrom1, "")
                        ElseIf tempStr.ToUpper.StartsWith(StartsFrom2.ToUpper) Then
                            ' Replace uses the exact spelling: "TSE-Seriennummer=ABC" yields
                            ' "ABC". If the file holds several such lines, the last one wins.
                            UniqID = tempStr.Replace(StartsFrom2, "")
                        ElseIf tempStr.ToUpper.StartsWith(StartsFrom3.ToUpper) Then
                            tempStr.Replace(StartsFrom3, "")
                        ElseIf tempStr.ToUpper.StartsWith(StartsFrom4.ToUpper) Then
                            tempStr.Replace(StartsFrom4, "")
                        ElseIf tempStr.ToUpper.StartsWith(StartsFrom5.ToUpper) Then
                            tempStr.Replace(StartsFrom5, "")
                        End If
                        inSArr &= tempStr
                    Loop
                    If UniqID <> "" Then
                        Me.UniqIDausState = UniqID
                        retBoolean = True
                    End If
                Catch ex As Exception
                    gbl_ErrorBehandelt = True
                    retBoolean = False
                Finally
                    ' The reader is closed on every path after opening, including after an
                    ' exception.
                    FileStreams.Close()
                End Try
            End If
        End If

        Return retBoolean
    End Function

    Private Function CheckInput(Optional pWithContentCreation As Boolean = True) As Boolean
        Dim retBoolean As Boolean = False
        ' The local named Path hides System.IO.Path inside this method.
        Dim Path As String = txtbConPath.Text
        If Path.EndsWith("\") Then
            ' Replace removes every backslash, not only the trailing one. "E:\" becomes "E:" and
            ' passes, while "E:\TSE\" becomes "E:TSE" and fails the next check.
            Path = Path.Replace("\", "")
        End If
        If Not Path.EndsWith(":") Then
            Mel.Message("Bitte geben Sie ein gültiges Verzeichnis an")
            Return False
        End If
        ' Together with the colon check, only a bare drive such as "E:" is accepted. The cleaned
        ' value is not written back to the box.
        If Path.Length <> 2 Then
            Mel.Message("Bitte geben Sie ein gültiges Verzeichnis an")
            Return False
        End If
        If txtbAdminPin.Text.Length = 0 Then
            ' An empty field either gets a random value of the required length or, with
            ' pWithContentCreation False, makes the method return False without a message.
            If pWithContentCreation Then
                txtbAdminPin.Text = Fl.GeneratePWString(8, False)
            Else
                Return False
            End If
        Else
            ' The check is for exactly 8 characters: 9 fails just like 7. The PUK checks below
            ' likewise require exactly 10.
            If txtbAdminPin.Text.Length <> 8 Then
                Mel.Message("Geben Sie mindesten 8 Zeichen für beim AdminPin ein")
                Return False
            End If
        End If
        If txtbAdminPuk.Text.Length = 0 Then
            If pWithContentCreation Then
                txtbAdminPuk.Text = Fl.GeneratePWString(10, False)
            Else
                Return False
            End If
        Else
            If txtbAdminPuk.Text.Length <> 10 Then
                Mel.Message("Geben Sie mindesten 10 Zeichen für beim AdminPuk ein")
                Return False
            End If
        End If
        ' The method returns at the first failure, so values generated for earlier fields stay in
        ' their boxes.
        If txtbTimeAdminPin.Text.Length = 0 Then
            If pWithContentCreation Then
                txtbTimeAdminPin.Text = Fl.GeneratePWString(8, False)
            Else
                Return False
            End If
        Else
            If txtbTimeAdminPin.Text.Length <> 8 Then
                Mel.Message("Geben Sie mindesten 8 Zeichen für beim TimeAdminPin ein")
                Return False
            End If
        End If
        If txtbTimeAdminPuk.Text.Length = 0 Then
            If pWithContentCreation Then
                txtbTimeAdminPuk.Text = Fl.GeneratePWString(10, False)
            Else
                Return False
            End If
        Else
            If txtbTimeAdminPuk.Text.Length <> 10 Then
                Mel.Message("Geben Sie mindesten 10 Zeichen für beim TimeAdminPuk ein")
                Return False
            End If
        End If


        retBoolean = True
        Return retBoolean
    End Function

    ''' <summary>
    ''' Returns True if any of the four credential boxes differs from mTSEDBInformations. All four
    ''' are always compared. With pOnlyCompre False, each differing value is also copied into
    ''' mTSEDBInformations, in memory only, without Save.
    ''' </summary>
    Private Function Compare_Input_TextFields(Optional pOnlyCompre As Boolean = True) As Boolean
        Dim retBoolean As Boolean = False
        With mTSEDBInformations
            If txtbTimeAdminPin.Text <> .timeAdminPin Then
                retBoolean = True
                If pOnlyCompre = False Then
                    .timeAdminPin = txtbTimeAdminPin.Text
                End If
            End If

            If txtbTimeAdminPuk.Text <> .timeAdminPuk Then
                retBoolean = True
                If pOnlyCompre = False Then
                    .timeAdminPuk = txtbTimeAdminPuk.Text
                End If
            End If

            If txtbAdminPin.Text <> .adminPin Then
                retBoolean = True
                If pOnlyCompre = False Then
                    .adminPin = txtbAdminPin.Text
                End If
            End If

            If txtbAdminPuk.Text <> .adminPuk Then
                retBoolean = True
                If pOnlyCompre = False Then
                    .adminPuk = txtbAdminPuk.Text
                End If
            End If
        End With
        Return retBoolean
    End Function
    ''' <summary>
    ''' Uses the same path rule as CheckConnection. The result is True only for an initialized TSE
    ''' with pWithMessage False. With the default pWithMessage True, every path returns False, so
    ''' callers must pass False to test the state.
    ''' </summary>
    Private Function CheckTSEState(Optional pWithMessage As Boolean = True, Optional pWaitoutTime As Single = 1.0F) As Boolean
        Dim retBoolean As Boolean = False
        Dim baseConPath As String = ""
        If mTSEDBInformations.TSEDrive <> "" Then
            baseConPath = mTSEDBInformations.TSEDrive
        End If
        If txtbConPath.Text <> baseConPath And txtbConPath.Text.Length > 0 Then
            baseConPath = txtbConPath.Text
            mTSEDBInformations.TSEDrive = baseConPath
        End If
        Dim cryptovisionTSE As New clsCryptovisionVB
        Try
            If cryptovisionTSE.OpenDirect(baseConPath) = SeReturnCode.ok Then
                Dim tmpRetPinState As clsCryptovisionVB.cvReturnPinState
                tmpRetPinState = cryptovisionTSE.GetPinStates()
                If tmpRetPinState.ReturnCode = SeReturnCode.ok Then
                    If tmpRetPinState.PinState = cvAuthentificationState.Initialized Then
                        txtbTSEState.Text = "Initializiert"
                        If pWithMessage Then
                            Mel.Message("TSE wurde schon eingerichtet")
                            retBoolean = False
                        Else
                            retBoolean = True
                        End If

                    Else
                        txtbTSEState.Text = "Uninitializiert"
                    End If
                End If
            Else
                If pWithMessage Then
                    Mel.Message("Es konnte keine Verbindung zur TSE hergestellt werden. Pfad:*".Replace("*", baseConPath))
                End If
            End If
        Catch ex As Exception
            Mel.Message(ex.Message)
        Finally
            cryptovisionTSE.Close()
            ' The pause after closing is set by the caller, 1 s by default.
            Fl.waitSeconds(pWaitoutTime)
        End Try

        Return retBoolean
    End Function


    ''' <summary>
    ''' Unlike CheckInput, the path check here only requires a trailing colon after backslashes are
    ''' removed. With pWithSave False, the box values are copied into mTSEDBInformations and True is
    ''' returned without touching the device or saving.
    ''' </summary>
    Private Function InitializeTSE(Optional pWithSave As Boolean = True) As Boolean
        Dim retBoolean As Boolean = False
        Dim tsePath As String = txtbConPath.Text
        If tsePath.EndsWith("\") Then
            tsePath = tsePath.Replace("\", "")
        End If
        If Not tsePath.EndsWith(":") Then
            Mel.Message("Bitte geben Sie ein gültiges Verzeichnis an")
            Return False
        End If

        mTSEDBInformations.TSEProvider = eTSEprovider.cryptovision
        ' CInt throws if uConnection does not hold a number.
        mTSEDBInformations.TSEConnection = CType(CInt(uConnection.Text), eTSEConnection)
        mTSEDBInformations.TSEDrive = tsePath
        mTSEDBInformations.adminPin = txtbAdminPin.Text
        mTSEDBInformations.adminPuk = txtbAdminPuk.Text
        mTSEDBInformations.timeAdminPin = txtbTimeAdminPin.Text
        mTSEDBInformations.timeAdminPuk = txtbTimeAdminPuk.Text
        mTSEDBInformations.secretKey = txtbTSESecret.Text
        ' The CRSERIALNUMBER from Fiskal becomes the client ID passed to the device
        ' initialization.
        Dim clientId As String = Con.ExecuteSCString("SELECT CRSERIALNUMBER FROM Fiskal")
        mTSEDBInformations.clientId = clientId

        If pWithSave Then
            ' The credentials are saved before the device is initialized, so they stay stored even
            ' if initialization fails.
            mTSEDBInformations.Save()
            Dim cryptovisionTSE As New clsCryptovisionVB

            cryptovisionTSE.Close()
            Fl.waitSeconds(0.5F)

            ' The device is set up with the four credentials, the client ID and the fixed user
            ' names "Admin" and "TimeAdmin".
            If cryptovisionTSE.InitializeTSE(mTSEDBInformations.TSEDrive, mTSEDBInformations.adminPin, mTSEDBInformations.adminPuk, _
                                            mTSEDBInformations.timeAdminPin, mTSEDBInformations.timeAdminPuk, _
                                            clientId, "Admin", "TimeAdmin") = SeReturnCode.ok Then
                SchreibTSEEintrag(proTexte(0))

                ' Waits 2 s after a successful initialization before the read-back starts, which
                ' uses the shared dd object rather than the local instance.
                Fl.waitSeconds(2)
                Try
                    dd.OpenDirect(mTSEDBInformations.TSEDrive)
                    Dim tmpRetSerialNumber As clsCryptovisionVB.cvReturnSerialnumber = dd.GetSerialNumbers
                    ' Each value read back is stored only when its call returns ok, so a failed
                    ' read keeps the previous value.
                    If tmpRetSerialNumber.ReturnCode = SeReturnCode.ok Then
                        mTSEDBInformations.serialNumber = tmpRetSerialNumber.serialNumber
                    End If

                    Dim tmpRetSignatureAlgorithm As clsCryptovisionVB.cvReturnSignatureAlgorithm
                    tmpRetSignatureAlgorithm = dd.GetSignatureAlgorithm()
                    If tmpRetSignatureAlgorithm.ReturnCode = SeReturnCode.ok Then
                        mTSEDBInformations.signatureAlgorithm = tmpRetSignatureAlgorithm.SignatureAlgorithm
                    End If
                    Dim tmpRetGetTimeSync As clsCryptovisionVB.cvReturnGetGetTimeSyncVariant

                    tmpRetGetTimeSync = dd.GetTimeSyncVariant()
                    If tmpRetGetTimeSync.ReturnCode = SeReturnCode.ok Then
                        mTSEDBInformations.tseDateformat = tmpRetGetTimeSync.getSupportedTransactionUpdateVariants.ToString
                    End If

                    ' Uses serialNumbersHex from the serial query even when that query did not
                    ' return ok.
                    Dim tmpRetExportPublicKey As clsCryptovisionVB.cvReturnExportPublicKey = dd.ExportPublicKey(tmpRetSerialNumber.serialNumbersHex)
                    If tmpRetExportPublicKey.ReturnCode = SeReturnCode.ok Then
                        mTSEDBInformations.tsePublicKey = tmpRetExportPublicKey.PublicKey
                    End If

                    Dim tmpRetGetUniqueID As clsCryptovisionVB.cvReturnUniqueId

                    tmpRetGetUniqueID = dd.GetUniqueId()
                    If tmpRetGetUniqueID.ReturnCode = SeReturnCode.ok Then
                        mTSEDBInformations.TSEUniqID = tmpRetGetUniqueID.TSEUniqueID
                    Else
                        ' A failed unique-ID read clears the stored ID instead of keeping an older
                        ' one.
                        If mTSEDBInformations.TSEUniqID <> "" Then
                            mTSEDBInformations.TSEUniqID = ""
                        End If
                    End If

                Catch ex As Exception
                    gbl_ErrorBehandelt = True
                    Mel.Message(ex.Message)
                Finally
                    dd.Close()
                    Fl.waitSeconds(1.5F)
                End Try

                ' The second Save stores the values read back from the device.
                mTSEDBInformations.Save()
                Dim allWorkstations As List(Of clsTSEWorkStationRegister)
                allWorkstations = RegisterAllDevices()

                If allWorkstations.Count > 0 Then
                    ' Each workstation with a non-empty CRSERIALNUMBER is registered; the result
                    ' of RegistrationECR is ignored here.
                    For Each wst As clsTSEWorkStationRegister In allWorkstations
                        If wst.CRSERIALNUMBER <> "" Then
                            RegistrationECR(wst.CRSERIALNUMBER)
                        End If
                    Next
                End If

                retBoolean = True

            Else
                retBoolean = False
                If cryptovisionTSE.Exception_ <> "" Then
                    Mel.Message(cryptovisionTSE.Exception_)
                End If
            End If

            ' The refresh runs after both a successful and a failed initialization.
            DeviceRefresh()
        Else
            retBoolean = True
        End If
        Return retBoolean
    End Function

    Private Sub CheckWorkstations()
        ' Nothing happens until a device serial is stored.
        If mTSEDBInformations.serialNumber = "" Then
            Exit Sub
        End If
        ' This counts registered workstations (TSESTATE=1) whose signing is already started. If
        ' any exist, nothing changes. Otherwise, with exactly one registered workstation that is
        ' not started, that one is activated. With several, for example 3,
        ' Start_WorkstationSignatur decides, and the user gets a message if it returns False.
        Dim SQL As String = Fl.ImplantSQL("SELECT COUNT(Workstations_ID) FROM WORKSTATIONS WHERE TSESTATE=1 AND SignaturStart={!}", True)
        Dim anz As Integer = Con.ExecuteSCInt(SQL)
        If anz = 0 Then
            SQL = Fl.ImplantSQL("SELECT COUNT(Workstations_ID) FROM WORKSTATIONS WHERE TSESTATE=1 AND SignaturStart={!}", False)
            anz = Con.ExecuteSCInt(SQL)
            If anz = 1 Then
                SQL = Fl.ImplantSQL("SELECT Workstations_ID FROM WORKSTATIONS WHERE TSESTATE=1 AND SignaturStart={!}", False)
                Dim wsid As String = Con.ExecuteSCString(SQL)
                UpdateWorkstation(wsid)
            ElseIf anz > 0 Then
                If Start_WorkstationSignatur() = False Then
                    Mel.Message("Es ist mehr als 1 Arbeitsplatz vorhanden. Bitte wählen Sie nach der Initialisierung im Menü Arbeitsplätze aus, an welchem die Signatureinheit gestartet werden soll")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing for an empty ID. It activates the signing unit, logs the step, and then sets
    ''' SignaturStart. Once SignaturStart is set, the first count in CheckWorkstations is non-zero,
    ''' so a repeated run makes no further change.
    ''' </summary>
    Private Sub UpdateWorkstation(pWorkstationID As String)
        If pWorkstationID = "" Then
            Exit Sub
        End If
        Dim SQL As String = Fl.ImplantSQL("UPDATE WORKSTATIONS SET SIGNATUREINHEITAKTIV={!} WHERE Workstations_ID={$}", True, pWorkstationID)
        Con.ExecuteNQ(SQL)
        Dim protoText As String = "Dem Arbeitsplatz ""#"" wurde autom. die Signatureinheit zugewiesen."
        protoText = protoText.Replace("#", pWorkstationID)
        SchreibeEintrag(protoText, "", eSignaturProtokollDB.SignaturDE, clsSignaturMessage.eSignaturMessage.Andere, True)
        SQL = Fl.ImplantSQL("UPDATE WORKSTATIONS SET SignaturStart={!} WHERE Workstations_ID={$};", True, pWorkstationID)
        Con.ExecuteNQ(SQL)
    End Sub

    ''' <summary>
    ''' On SQL Server, this returns True when INFORMATION_SCHEMA lists the column in that table. On
    ''' any other database, it returns True without checking.
    ''' </summary>
    Private Function Get_DateTypeFieldExist(pTable As String, pField As String) As Boolean
        Dim retBoolean As Boolean = False
        If Con.SQLServer = True Then
            Dim SQL As String = Fl.ImplantSQL("SELECT COUNT(DATA_TYPE) FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = {$} AND COLUMN_NAME = {$}", pTable, pField)
            Dim FF As Integer = Con.ExecuteSCInt(SQL)
            If FF > 0 Then
                retBoolean = True
            End If
        Else
            retBoolean = True
        End If
        Return retBoolean
    End Function


    ''' <summary>
    ''' Returns the column's DATA_TYPE name on SQL Server. It returns "" on other databases, or when
    ''' the query yields an empty string.
    ''' </summary>
    Private Function Get_DateTypeField(pTable As String, pField As String) As String
        Dim retStr As String = ""
        Dim SQL As String = ""
        If Con.SQLServer = True Then
            SQL = Fl.ImplantSQL("SELECT DATA_TYPE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = {$} AND COLUMN_NAME = {$}", pTable, pField)
        Else
            SQL = ""
        End If
        If SQL <> "" Then
            retStr = Con.ExecuteSCString(SQL)
        End If
        Return retStr
    End Function


    ''' <summary>
    ''' Writes nothing while adminPin is empty. Otherwise it builds one line with the four
    ''' credentials and the serial, each as "Key=value ||", and hands it to WriteInfoTOErrorLog.
    ''' </summary>
    Private Sub WritePWINFOErrorLog()
        Dim TextToSave As String = ""
        If mTSEDBInformations.adminPin <> "" Then
            With mTSEDBInformations
                TextToSave = "AdminPin=" & .adminPin & " || "
                TextToSave &= "AdminPuk=" & .adminPuk & " || "
                TextToSave &= "TimeAdminPin=" & .timeAdminPin & " || "
                TextToSave &= "TimeAdminPuk=" & .timeAdminPuk & " || "
                TextToSave &= "Seriennummer=" & .serialNumber & " ||"
            End With
        End If
        If TextToSave <> "" Then
            WriteInfoTOErrorLog(TextToSave)
        End If

    End Sub

    Private Sub WriteInfoTOErrorLog(pText As String)
        Try
            ' The log receives only the encrypted text, never pText as given.
            Dim newTextToSave2 As String = cEncryptDecrypt.StringVerschluesseln(pText, "ENCRYPTION_KEY_PLACEHOLDER")
            Dim TextToSavePre As String = "TTA_"
            Dim TextToSavePos As String = "_TTE"
            ' The TTA_ and _TTE markers delimit each encrypted entry inside the shared log file.
            Dim TextToSave As String = vbCrLf & TextToSavePre & newTextToSave2 & TextToSavePos & vbCrLf
            ' gbl_AppPfad is joined by plain concatenation, so it must already end with a
            ' directory separator.
            Dim AppData As String = gbl_AppPfad & "ProblemLog.txt"
            ' The True argument appends, so earlier entries stay. The extra line breaks here plus
            ' those in TextToSave put two line breaks before and after each entry.
            My.Computer.FileSystem.WriteAllText(AppData, vbCrLf & TextToSave & vbCrLf, True)
        Catch ex As Exception
            ' Write failures are swallowed; only the flag records them.
            gbl_ErrorBehandelt = True
        End Try

    End Sub

    ''' <summary>
    ''' Builds a key=value text from the company address, UniqIDausState, the four credentials, the
    ''' given TSE version and the license data.
    ''' </summary>
    Private Sub WRITEACTIONMAIL(pTSEVersion As String)
        Dim retStr As String = ""

        Dim AdressDRZV As New ClsCompanyAdress
        Dim stBuilder As StringBuilder = New StringBuilder(1024)
        stBuilder.Append("TSE ACTIVATION" & vbCrLf & vbCrLf)
        stBuilder.Append("Name1=" & AdressDRZV.Name1 & vbCrLf)
        stBuilder.Append("Name2=" & AdressDRZV.Name2 & vbCrLf)
        stBuilder.Append("Street=" & AdressDRZV.Strasse & vbCrLf)
        stBuilder.Append("Zip=" & AdressDRZV.PLZ & vbCrLf)
        stBuilder.Append("City=" & AdressDRZV.Ort & vbCrLf)
        stBuilder.Append("Country=" & AdressDRZV.Nation & vbCrLf)
        stBuilder.Append("CountryKey=" & AdressDRZV.NationKurz & vbCrLf)
        stBuilder.Append("State=" & AdressDRZV.Land & vbCrLf)
        stBuilder.Append("StateKey=" & AdressDRZV.LandKurz & vbCrLf)
        stBuilder.Append("UID=" & AdressDRZV.UmsatzSteuerID & vbCrLf)
        stBuilder.Append("Tel=" & AdressDRZV.Telefon & vbCrLf)
        stBuilder.Append("Fax=" & AdressDRZV.TeleFax & vbCrLf)
        stBuilder.Append("Url=" & AdressDRZV.URL & vbCrLf)
        stBuilder.Append("eMail=" & AdressDRZV.EMail & vbCrLf & vbCrLf)
        stBuilder.Append("TSE-Seriennummer=" & UniqIDausState & vbCrLf & vbCrLf)
        stBuilder.Append("AdminPin=" & mTSEDBInformations.adminPin & vbCrLf)
        stBuilder.Append("AdminPuk=" & mTSEDBInformations.adminPuk & vbCrLf)
        stBuilder.Append("TimeAdminPin=" & mTSEDBInformations.timeAdminPin & vbCrLf)
        stBuilder.Append("TimeAdminPuk=" & mTSEDBInformations.timeAdminPuk & vbCrLf)
        stBuilder.Append("TSE-Version=" & pTSEVersion & vbCrLf)
        ' If reading the license configuration throws, the text ends after the TSE-Version line
        ' and no error is shown.
        Try
            Dim LizezNeu As New ClsLizezNeu
            LizezNeu.LeseConfigDatei()
            stBuilder.Append(vbCrLf)
            stBuilder.Append("KundenNr=" & LizezNeu.KundenNr & vbCrLf)
            stBuilder.Append("PrivatKey=" & LizezNeu.PrivatKey & vbCrLf)
            stBuilder.Append("Lizenzversion=" & LizezNeu.Version.ToString & vbCrLf)

        Catch ex As Exception
            gbl_ErrorBehandelt = True
        End Try

        retStr = stBuilder.ToString
        stBuilder = Nothing
    End Sub

    Private Function GetHardwareVersionCryptoStandAlone() As clsCryptovisionVB.cvgetHardwareVersion
        ' version1 is returned whenever the device cannot be opened or an exception occurs.
        Dim retHW As clsCryptovisionVB.cvgetHardwareVersion = clsCryptovisionVB.cvgetHardwareVersion.version1
        Dim baseConPath As String = ""
        If mTSEDBInformations.TSEDrive <> "" Then
            baseConPath = mTSEDBInformations.TSEDrive
        End If
        If txtbConPath.Text <> baseConPath And txtbConPath.Text.Length > 0 Then
            baseConPath = txtbConPath.Text
            mTSEDBInformations.TSEDrive = baseConPath
        End If
        Dim cryptovisionTSE As New clsCryptovisionVB

        Dim numTry As Integer = 0
        ' Only ErrorIO is retried, with at most 2 attempts in total: ErrorIO twice gives numTry 1
        ' and then 2, and the loop ends. Any other failure code ends the loop at once.
        Dim maxTry As Integer = 2
        Try
            Dim ReturnValue As SeReturnCode

            Do
                ReturnValue = cryptovisionTSE.OpenDirect(baseConPath)
                If ReturnValue = SeReturnCode.ok Then
                    retHW = cryptovisionTSE.GetHardwareVersion()
                    Exit Do
                ElseIf ReturnValue = SeReturnCode.ErrorIO Then
                    cryptovisionTSE.Close()
                    numTry += 1
                Else
                    Exit Do
                End If

            Loop While numTry < maxTry
        Catch ex As Exception
            gbl_ErrorBehandelt = True
            Mel.Message(ex.Message)
        Finally
            ' The device is closed again here even after an ok open, followed by a 0.2 s pause.
            cryptovisionTSE.Close()
            Fl.waitSeconds(0.2)
        End Try

        Return retHW
    End Function

End Class
