' Runs the TSE workflows of the main form: swapping a TSE device, registering settings against a
' connected TSE, initializing a new TSE, showing status text in the message panel, and keeping a
' swap state flag in TSEINFOS. The swap flow (TSE_BUChange) works through a chain of steps. It
' starts the signature process, estimates and confirms a TSE export, and finishes open signatures.
' It then exports, frees the device, finds the drive holding TSE-IO.bin and polls the hardware
' version. Finally it calls TSE_BuInitialisierung with pStateChangeAfterInit True. All three
' workflows share mTSEDBInformations (drive, PINs, PUKs, serial), which is saved and reloaded
' between steps.
Imports ResiGo
#Region "Imports"

Imports System
Imports System.IO
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Diagnostics

#End Region

Partial Public Class frmTSEMain
    Inherits System.Windows.Forms.Form

#Region "Define"

    ''' <summary>
    ''' Set by Check_ShownChangeMust when it is called with pFirstChange while a swap is pending.
    ''' The next call without a pending swap consumes it once: that call disables btnTSEChange
    ''' instead of hiding it.
    ''' </summary>
    Private tmpFirstShownChangeMask As Boolean
    ''' <summary>
    ''' Written only by Set_Change_ShownStateChangeDB together with the database update.
    ''' Get_Change_ShownStateChangeDB returns the stored database value, not this field.
    ''' </summary>
    Private mdbState As eTSEStateChange  'Statusinformation

    ''' <summary>
    ''' Both btnregister and btnsave are disabled after a successful register or initialization run.
    ''' btnTSEChange is shown, disabled or hidden according to the swap state.
    ''' </summary>
    Friend WithEvents btnregister As System.Windows.Forms.Button
    Friend WithEvents btnsave As System.Windows.Forms.Button
    Friend WithEvents btnTSEChange As System.Windows.Forms.Button

#End Region


#Region "Aktivitäten neu"

    ''' <summary>
    ''' Runs only when the stored state is ChangeMustCrypto and the serial check passes. Each step
    ''' can end the sub: a declined dialog, a failed export or an abort leaves the state at
    ''' ChangeMustCrypto, so the whole flow must be run again. Only a completed initialization at
    ''' the end moves the state to ChangeDoneCrypto.
    ''' </summary>
    Private Sub TSE_BUChange()

        'Prüfen ob die Hardware verändert werden muss, hierzu wird geprüft ob irgendetwas in der DB steht
        If Me.Get_Change_ShownStateChangeDB = eTSEStateChange.ChangeMustCrypto Then

            If Check_SerialNumberFromTSEFile Then

                Dim i As Integer = 0
                Dim tmpStarteSignaturExe As Boolean = True
                ' The signature process is started before it is checked. The check result below
                ' decides whether the export and swap part runs at all.
                InitialisiereSignaturEXE()
                ' When the check fails, the start is attempted again and tmpStarteSignaturExe
                ' becomes False, so every later step is skipped and the sub ends without changes.
                If SignaturExe_Check(True) Then
                    tmpStarteSignaturExe = True
                Else
                    If i = 0 Then
                        ' Eventuell versucht das Programm RESIGOSIGNATUR.EXE zu starten
                        InitialisiereSignaturEXE()
                        i = i + 1
                    Else
                        modResiStart.Mel.Message("Die Signatur.exe muss für Umstellung der Cryptovsion TSE laufen.")
                        Exit Sub
                    End If
                    tmpStarteSignaturExe = False
                End If


                Dim tmptitel As String = ""
                Dim tmpBemerkung As String = ""
                Dim tmpCaption As String = ""

                'Schritt 1 Daten sichern
                If tmpStarteSignaturExe Then

                    ' The "++" marker is replaced by the estimated duration once the size has been
                    ' computed.
                    Dim tmpINFOEinleitung As String = "Geschätzte Dauer für den Export sind " & vbCrLf & "++ Minuten."
                    'Export vorher machen
                    Dim tmpExportSize As Long = 0

                    ' The "##" custom format adds no leading zero, so single-digit months and days
                    ' stay one digit. The colon from the short time string is replaced by an
                    ' underscore below, because Windows file names cannot contain colons.
                    Dim tmpDatum As String = System.DateTime.Now.Year & "_" & System.DateTime.Now.Month.ToString("##") & "_" & System.DateTime.Now.Day.ToString("##") & "_" & System.DateTime.Now.ToShortTimeString

                    ' Gives "Sicherung_<customer number>_<stamp>.tar". Two runs within the same
                    ' minute produce the same name, which is why an existing file is deleted
                    ' below.
                    Dim tmpFilename As String = "Sicherung_" + Me.Get_KundenNr() + "_" + tmpDatum.Replace(":", "_") & ".tar"

                    ' An empty configured backup path falls back to the Backup folder under the
                    ' application path.
                    Dim tmpExportDir As String = modResiStart.Cnf.SicherungsPfad
                    If tmpExportDir = "" Then
                        tmpExportDir = modResiStart.gbl_AppPfad + "Backup"
                    End If

                    'sicherstellen das Sicherkopie als Verzeichnis vorhanden ist.
                    If tmpExportDir.EndsWith("\") = False Then tmpExportDir = tmpExportDir & "\"

                    Dim tmpExportFullFilePath As String = IO.Path.Combine(tmpExportDir, tmpFilename)
                    ' Removes a leftover archive with the same name so the export does not meet an
                    ' existing file.
                    If IO.File.Exists(tmpExportFullFilePath) Then
                        IO.File.Delete(tmpExportFullFilePath)
                    End If

                    Dim tmpExportFullFilePathTemp As String = ""

                    Dim tmpINFOWaitScreen As String = "Daten für den Export werden ermittelt." & vbCrLf & "Dies kann einen Moment dauern."
                    ' The wait screen stays up while the export size is determined and is closed
                    ' after the dialog is answered.
                    ShowExportInfo(tmpINFOWaitScreen, True)

                    Others_Running_Kill()
                    ' This first call passes eTSEExportType.All and tmpExportSize. tmpExportSize
                    ' is read afterward to build the size and duration text. A False result skips
                    ' the dialog and ends the flow.
                    If Me.Export_TSEFile(tmpExportDir, tmpFilename, True, clsTSE_SignaturDE.eTSEExportType.All, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, True, tmpExportSize) Then

                        'Exportgrösse umrechnen und die Dauer errechnen

                        Dim tmpGrösse As String = Me.Convert_ExportSize(tmpExportSize)
                        ' Despite its name, this variable holds the duration text from
                        ' Convert_ExportTime. It fills every "++" marker in the dialog and info
                        ' texts.
                        tmpExportFullFilePathTemp = Me.Convert_ExportTime(tmpExportSize)


                        'Anzeigen das ein Export erstell wird.
                        tmptitel = "TSE-Umstellung"
                        tmpCaption = "Vorbereitung Umstellung TSE"
                        ' "##" receives the formatted size and "++" receives the duration. For
                        ' example, 5,242,880 bytes shows as "5.00 MB" (separators depend on
                        ' culture).
                        tmpBemerkung = "Es wird vor der Umstellung ein TSE-Export erstellt. Dieser kann eine Größe von ## haben. Die geschätzte Dauer für den Export beträgt ++ Minuten. " & vbCrLf & "Soll die Umstellung durchgeführt werden?"
                        tmpBemerkung = tmpBemerkung.Replace("##", tmpGrösse)
                        tmpBemerkung = tmpBemerkung.Replace("++", tmpExportFullFilePathTemp)

                        tmpINFOEinleitung = tmpINFOEinleitung.Replace("++", tmpExportFullFilePathTemp)

                        ' Resets the wait cursor so the confirmation dialog can be used. The wait
                        ' cursor is set again after the info screen closes.
                        Cursor.Current = Cursors.Default
                        'Dialog zur Umstellung 
                        If modResiStart.Mel.Message(tmpBemerkung, tmpCaption, tmptitel, "Weiter", "Abbruch") = MessageReturn.YES Then
                            tmpStarteSignaturExe = True
                        Else
                            tmpStarteSignaturExe = False
                        End If
                    Else
                        tmpStarteSignaturExe = False
                    End If

                    ' Runs whether or not the export step succeeded, so the info screen never
                    ' stays open.
                    ShowExportInfo("", False)
                    Cursor.Current = Cursors.WaitCursor


                    If tmpStarteSignaturExe Then

                        Dim tmpINFO As String = "Der TSE Export wird nun durchgeführt." & vbCrLf & "Die geschätzte Dauer für den Export beträgt ++ Minuten. "
                        tmpINFO = tmpINFO.Replace("++", tmpExportFullFilePathTemp)

                        ShowExportInfo(tmpINFO, True)

                        ' Runs before the real export, so that every KontenSignatur row still
                        ' marked unfinished is finished on the current TSE first.
                        Close_Open_Signatur()

                        Dim tmpExportCertSNList As New clsExportCertificateList
                        tmpExportCertSNList.GetCertificateFromSerialnumber(Me.mTSEDBInformations.serialNumber)

                        ' The real export goes to the same directory and file name. Its success
                        ' alone decides whether the device swap dialog follows.
                        Dim tmpExportSuccess As Boolean = Me.Export_TSEFile(tmpExportDir, tmpFilename, True, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        If tmpExportSuccess Then
                            tmpStarteSignaturExe = True
                        Else
                            tmpStarteSignaturExe = False
                        End If
                        ShowExportInfo("", False)


                        If tmpStarteSignaturExe Then

                            ' iCount is the retry budget for finding the new hardware. With the
                            ' start value 3, failed detections show 3, 2 and 1 before each retry.
                            ' The fourth failed detection finds iCount at 0 and leaves the loop
                            ' with tmpStarteSignaturExe False. Any detected version other than
                            ' version1 leaves the loop early with True.
                            Dim iCount As Integer = 3
                            While (True)
                                'Anzeigen das ein Export erstell wird.
                                tmptitel = "TSE Umstellung"
                                tmpCaption = "Wechsel TSE"
                                tmpBemerkung = "Die Initialisierung der neuen TSE kann nun gestartet werden. Bitte ersetze hierfür die alte TSE durch die neue TSE."

                                Cursor.Current = Cursors.Default
                                'Dialog zur Umstellung 
                                If modResiStart.Mel.Message(tmpBemerkung, tmpCaption, tmptitel, "Initialisieren", "Abbrechen") = MessageReturn.YES Then
                                    tmpStarteSignaturExe = True
                                Else
                                    tmptitel = "TSE Umstellung"
                                    tmpCaption = "Abbruch"
                                    tmpBemerkung = "Ein Abbruch der Initialisierung führt dazu das der Ablauf zum Austausch der TSE erneut durchgeführt werden muss." & vbCrLf & "Soll die Initialisierung durchgeführt werden?"

                                    If modResiStart.Mel.Message(tmpBemerkung, tmpCaption, tmptitel, "Ja", "Nein") = MessageReturn.YES Then
                                        tmpStarteSignaturExe = True
                                        ' Confirming after a cancel grants one extra detection
                                        ' attempt. This offsets the decrement that follows a
                                        ' failed check.
                                        iCount = iCount + 1
                                    Else
                                        tmpStarteSignaturExe = False
                                        Exit Sub
                                    End If
                                End If

                                ' Ends the TSE connection and kills every process named
                                ' resigosignatur, with half-second pauses. The device is then
                                ' searched with no connection or signature process active.
                                modResiStart.Fl.TSE_ConnectionEnd()
                                modResiStart.Fl.waitSeconds(0.5)
                                Dim tmpProcessList() As Process = System.Diagnostics.Process.GetProcessesByName("resigosignatur")

                                For Each objProzess As Process In tmpProcessList
                                    objProzess.Kill()
                                Next
                                modResiStart.Fl.waitSeconds(0.5)

                                ' The drive search only runs when TSE-IO.bin is missing on the
                                ' stored TSEDrive. If it is present there, the stored drive is
                                ' kept.
                                Dim HasRemoveableDevice As Boolean = False
                                Dim tmpRemoveableDevices As New List(Of String)
                                Dim tmpTSEIOFilename As String = "TSE-IO.bin"
                                Dim tmpTSE_IO_FileName As String = Path.Combine(mTSEDBInformations.TSEDrive, tmpTSEIOFilename)
                                'prüfen ob die Datei vorhanden ist.
                                If File.Exists(tmpTSE_IO_FileName) = False Then
                                    HasRemoveableDevice = True
                                End If

                                If HasRemoveableDevice Then
                                    ' Collects the root of each removable drive that reports
                                    ' IsReady. Drives that are not ready are ignored.
                                    For Each objdrive As System.IO.DriveInfo In System.IO.DriveInfo.GetDrives
                                        If objdrive.DriveType = DriveType.Removable Then
                                            If objdrive.IsReady Then
                                                tmpRemoveableDevices.Add(objdrive.RootDirectory.Root.ToString)
                                            End If
                                        End If
                                    Next

                                    'Datei suchen
                                    If tmpRemoveableDevices.Count > 0 Then
                                        Dim tmpFileexistsDrive As Boolean = False
                                        Dim tmpStick As String = ""
                                        For Each item As String In tmpRemoveableDevices
                                            ' The first removable drive holding TSE-IO.bin wins.
                                            ' Its root, for example "E:\", becomes "E:" once
                                            ' backslashes are removed.
                                            If File.Exists(Path.Combine(item, tmpTSEIOFilename)) Then
                                                tmpStick = item.Replace("\", "")
                                                tmpFileexistsDrive = True
                                                Exit For
                                            End If
                                        Next
                                        If tmpFileexistsDrive Then
                                            Me.txtbConPath.Text = tmpStick
                                            mTSEDBInformations.TSEDrive = tmpStick
                                            ' Trims the drive to two characters and ensures a
                                            ' trailing colon. "E:" stays "E:", and "E" becomes
                                            ' "E:". It is then saved and reloaded so later calls
                                            ' see the new drive.
                                            If mTSEDBInformations.TSEDrive.Length > 2 Then
                                                mTSEDBInformations.TSEDrive = mTSEDBInformations.TSEDrive.Remove(2)
                                            End If
                                            If mTSEDBInformations.TSEDrive.EndsWith(":") = False Then mTSEDBInformations.TSEDrive += ":"
                                            mTSEDBInformations.Save()
                                            mTSEDBInformations.LoadInfomations()
                                        End If
                                    End If
                                End If


                                ' Any hardware version other than version1 counts as the new
                                ' device being present. This is the only way the loop ends with
                                ' True.
                                If GetHardwareVersionCryptoStandAlone() <> clsCryptovisionVB.cvgetHardwareVersion.version1 Then
                                    tmpStarteSignaturExe = True
                                    Exit While
                                End If

                                ' Treats a budget of zero or below as exhausted.
                                If iCount = 0 Or iCount < 0 Then
                                    tmpStarteSignaturExe = False
                                    Exit While
                                End If

                                ' The lowercase "x" in the text is replaced by the remaining
                                ' attempt count before the count is decremented.
                                Dim tmpAnzahl As String = "Es wurde keine angeschlossene CryptovisionV2 TSE gefunden. Dieser Vorgang kann noch x mal wiederholt werden."
                                tmpAnzahl = tmpAnzahl.Replace("x", iCount.ToString)
                                modResiStart.Mel.Message(tmpAnzahl)
                                iCount = iCount - 1
                                modResiStart.Fl.waitSeconds(1)

                            End While


                            modResiStart.Fl.waitSeconds(1)
                            Cursor.Current = Cursors.Default
                            'Hier starten, wenn die TSE wieder geschrieben ist.
                            If tmpStarteSignaturExe Then

                                ' Passing True skips Others_Running_Kill and the pending-swap
                                ' guard inside initialization. On success the state becomes
                                ' ChangeDoneCrypto and the signature process is restarted.
                                Me.TSE_BuInitialisierung(True)

                            End If
                        End If


                    End If
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Finishes every KontenSignatur row with FINISH False by writing a FinishWait transaction to
    ''' the TSE, then stores the returned data. If no such row exists, nothing is opened. A row
    ''' whose WriteTSE returns False stays unfinished and is not updated.
    ''' </summary>
    Private Sub Close_Open_Signatur()

        Dim tmpSQL As String = ""
        tmpSQL = "SELECT Count(KONTOID) FROM KontenSignatur WHERE FINISH={!};"
        ' ImplantSQL fills the {!} marker with False, so only unfinished rows are counted.
        tmpSQL = modResiStart.Fl.ImplantSQL(tmpSQL, False)

        If modResiStart.Con.ExecuteSCInt(tmpSQL) > 0 Then

            'Alle offenen Signaturen ermitteln
            Dim tmpKontoList As New ArrayList
            tmpSQL = "SELECT KONTOID FROM KontenSignatur WHERE FINISH={!};"
            tmpSQL = modResiStart.Fl.ImplantSQL(tmpSQL, False)
            ' The IDs are collected and the reader is closed before the TSE connection opens and
            ' before any UPDATE runs on the same connection.
            Dim tmpReader As OleDbDataReader = modResiStart.Con.ReaderRead(tmpSQL)
            While tmpReader.Read()
                tmpKontoList.Add(modResiStart.Fl.GetInt(0, tmpReader))
            End While
            modResiStart.Con.ReaderClos(tmpReader)

            modResiStart.Fl.TSE_ConnectionStart()

            For Each tmpKontoID As Integer In tmpKontoList
                Dim tmpKonto As New ClsKonto(tmpKontoID)
                Dim tmpSignatur As New clsTSE_SignaturDE(tmpKonto)
                ' On success, the finish data, signature and counter from the TSE are copied into
                ' the account's KontoSignatur before the row is written back.
                If tmpSignatur.WriteTSE(modResiStart.eTabelle.ProcessUndBuchungen, modResiStart.iWorkstationID, clsTSE_SignaturDE.eTseTransaction.FinishWait, clsTSE_SignaturDE.eTSEProcessDataType.Bestellung, clsTSE_SignaturDE.eTseDBType.ProcessFinish, True, True) Then
                    tmpKonto.KontoSignatur.TSEFINISH = tmpSignatur.TSEFinish
                    tmpKonto.KontoSignatur.TSESIGNATUR = tmpSignatur.TSESigantur
                    tmpKonto.KontoSignatur.TSETransactionCounter = tmpSignatur.TSECounter
                    ' A caption that is already stored is kept. The TSE caption is used only when
                    ' the stored one is empty.
                    If tmpKonto.KontoSignatur.TSECaption = "" And tmpSignatur.TSECaption <> "" Then
                        tmpKonto.KontoSignatur.TSECaption = tmpSignatur.TSECaption
                    End If

                    ' The WHERE clause also requires FINISH False, so a row finished in the
                    ' meantime is not overwritten. FINISH is set to True in the same statement.
                    Dim tmpSQLUpdate As String = "UPDATE KontenSignatur SET TSESerialNumber={$},TSESignatur={$}, TSEFINISH={$}, TSESignaturCounter={$},TSECaption={$},FINISH={!} WHERE KontoID={#} AND FINISH={!};"
                    tmpSQLUpdate = modResiStart.Fl.ImplantSQL(tmpSQLUpdate, tmpKonto.KontoSignatur.TSESerialNumber, tmpKonto.KontoSignatur.TSESIGNATUR, tmpKonto.KontoSignatur.TSEFINISH, tmpKonto.KontoSignatur.TSETransactionCounter, tmpKonto.KontoSignatur.TSECaption, True, tmpKonto.KontoNr, False)
                    modResiStart.Con.ExecuteNQ(tmpSQLUpdate)
                End If
            Next

            ' The connection is ended only after all accounts have been processed.
            modResiStart.Fl.TSE_ConnectionEnd()

        End If

    End Sub


#End Region

#Region "Register"

    ''' <summary>
    ''' Runs only when SignaturExe_Check(False) returns False. The run passes a license check, an
    ''' optional backup and drive normalization, and a connection and TSE-state check. The TSE is
    ''' then opened to read its identity data and both admin logins are verified. Both logins must
    ''' succeed before the device serial numbers are registered and the company's signature unit is
    ''' stored.
    ''' </summary>
    Private Sub TSE_BuRegister()
        If SignaturExe_Check(False) = False Then

            Try
                Dim config As ClsLizezNeu = New ClsLizezNeu
                config.LeseConfigDatei()
                ' KundenNrInt 0 stops the run as unlicensed. An exception while reading the config
                ' only sets gbl_ErrorBehandelt, and the run continues.
                If config.KundenNrInt = 0 Then
                    modResiStart.Mel.Message("SyreRio ist nicht lizenziert. Die TSE kann nur aktiviert werden, wenn SyreRio lizenziert ist")
                    Exit Sub
                End If
            Catch ex As Exception
                modResiStart.gbl_ErrorBehandelt = True
            End Try

            'Sicherung durchführen
            'nur falls sich etwas ändert!

            'Überprüfen ob sich ein Einstellung in der DB verändert hat
            Dim tmpHasChange As Boolean = False
            ' Only SignaturDE companies compare the input fields. For any other unit, a change is
            ' assumed, so a backup is always required.
            If modResiStart.Fl.TSE_GetSignaturUnitCompany = ClsFuncLib.eSignaturUnit.SignaturDE Then
                'Prüfen auf Änderung
                If Me.Compare_Input_TextFields(True) Then
                    tmpHasChange = True
                End If
            Else
                'Einstellungen werden immer geschrieben
                tmpHasChange = True
            End If


            If tmpHasChange = True Then
                ' A failed backup ends the run and writes proTexte(20) to the TSE log.
                If TSEBackup(False) = False Then
                    modResiStart.Mel.Message("Es konnte kein Backup erstellt werden. Vorgang wird abgebrochen.")
                    SchreibTSEEintrag(proTexte(20))
                    Exit Sub
                End If
            End If

            ' The If converts the nonzero Integer to True, so the settings below are saved and
            ' reloaded on every run.
            Dim tmpStoreConfig As Integer = 1


            ' Keeps only the drive letter part. "E:\TSE" becomes "E:", and "E" becomes "E:".
            Me.mTSEDBInformations.TSEDrive = Me.txtbConPath.Text
            If Me.mTSEDBInformations.TSEDrive.Length > 2 Then
                Me.mTSEDBInformations.TSEDrive = Me.mTSEDBInformations.TSEDrive.Remove(2)
            End If
            If Me.mTSEDBInformations.TSEDrive.EndsWith(":") = False Then Me.mTSEDBInformations.TSEDrive += ":"


            If tmpStoreConfig Then
                Me.mTSEDBInformations.Save()
                Me.mTSEDBInformations.LoadInfomations()
            End If

            If Me.CheckConnection(True) Then

                'Prüfen ob sich etwas verändert hat!
                If Not Me.Compare_Input_TextFields(True) OrElse modResiStart.Mel.Message("Es wurden Änderungen an den Passwörtern vorgenommen. Soll weiter fortgeführt werden?", "", "Passwörter", "JA", "NEIN") = MessageReturn.YES Then

                    Me.InitializeTSE(False)

                    ' The rest of the run needs CheckTSEState(False, 1) to be True and correctly
                    ' filled password fields.
                    If Me.CheckTSEState(False, 1) Then

                        If Me.CheckInput(False) = False Then
                            modResiStart.Mel.Message("Es müssen die Passwordfelder richtig gefüllt werden.")
                            Exit Sub
                        End If

                        Me.Compare_Input_TextFields(False)

                        Dim tmpCheckClound As Boolean = True
                        ' A stored TSEUniqID enables cloud use. A failed internet check then does
                        ' not stop the run, while without an ID it ends it.
                        Dim tmpEnableCloud As Boolean = Me.mTSEDBInformations.TSEUniqID <> ""

                        If Me.Check_InternetConnection(tmpEnableCloud) = False Then
                            tmpCheckClound = False
                            If Not tmpEnableCloud Then
                                Exit Sub
                            End If
                        End If

                        'Versionsnummer mailen
                        If Me.Check_SerialNumberFromTSEFile = False Then Exit Sub

                        ' Reports "V1" only for version1 hardware. Every other result is reported
                        ' as "V2".
                        Dim tmpVersion As String = "V2"
                        If GetHardwareVersionCryptoStandAlone() = clsCryptovisionVB.cvgetHardwareVersion.version1 Then
                            tmpVersion = "V1"
                        End If
                        Me.WRITEACTIONMAIL(tmpVersion)

                        Dim tmpAdminUser As Boolean = False
                        Dim tmpTimeUser As Boolean = False


                        Try

                            ' The Finally closes the device and waits one second on every path
                            ' out, including the Exit Sub after a failed open.
                            Try

                                If Me.dd.OpenDirect(Me.mTSEDBInformations.TSEDrive) <> ReturnCodeFromOpen.ExecutionOk Then
                                    modResiStart.Mel.Message("Es konnte keine Verbindung zur TSE hergestellt werden")
                                    Exit Sub
                                End If

                                ' Warte zwei Sekunden, da sonst bei bestimmten Verbindungen die Anmeldung fehlschlagen kann
                                ' Dies ist abhängig, vom USB-Anschluss und der Karton-Geschwindigkeit
                                modResiStart.Fl.waitSeconds(2)

                                ' Each value read from the device is copied only on ExecutionOk. A
                                ' failed read leaves the value already held in mTSEDBInformations
                                ' unchanged.
                                Dim tmpRetSerialNumber As clsCryptovisionVB.cvReturnSerialnumber = Me.dd.GetSerialNumbers
                                If tmpRetSerialNumber.ReturnCode = ReturnCodeFromOpen.ExecutionOk Then
                                    Me.mTSEDBInformations.serialNumber = tmpRetSerialNumber.serialNumber
                                Else
                                    'Platz für weitere Fehlerbehandlung
                                End If

                                Dim tmpRetSignatureAlgorithm As clsCryptovisionVB.cvReturnSignatureAlgorithm = Me.dd.GetSignatureAlgorithm
                                If tmpRetSignatureAlgorithm.ReturnCode = ReturnCodeFromOpen.ExecutionOk Then
                                    Me.mTSEDBInformations.signatureAlgorithm = tmpRetSignatureAlgorithm.SignatureAlgorithm
                                Else
                                    'Platz für weitere Fehlerbehandlung
                                End If

                                Dim tmpRetGetTimeSync As clsCryptovisionVB.cvReturnGetGetTimeSyncVariant = Me.dd.GetTimeSyncVariant
                                If tmpRetGetTimeSync.ReturnCode = ReturnCodeFromOpen.ExecutionOk Then
                                    Me.mTSEDBInformations.tseDateformat = tmpRetGetTimeSync.getSupportedTransactionUpdateVariants.ToString
                                Else
                                    'Dauert ist default leer
                                End If

                                ' The public key is fetched only when the serial read succeeded,
                                ' because it needs the hex serial. Its own return code is not
                                ' checked.
                                If tmpRetSerialNumber.ReturnCode = ReturnCodeFromOpen.ExecutionOk Then
                                    Dim tmpRetExportPublicKey As clsCryptovisionVB.cvReturnExportPublicKey = Me.dd.ExportPublicKey(tmpRetSerialNumber.serialNumbersHex)
                                    Me.mTSEDBInformations.tsePublicKey = tmpRetExportPublicKey.PublicKey
                                End If

                                Dim tmpRetGetUniqueID As clsCryptovisionVB.cvReturnUniqueId = Me.dd.GetUniqueId
                                If tmpRetGetUniqueID.ReturnCode = ReturnCodeFromOpen.ExecutionOk Then
                                    Me.mTSEDBInformations.TSEUniqID = tmpRetGetUniqueID.TSEUniqueID
                                Else
                                    'Platz für weitere Fehlerbehandlung
                                End If


                                ' The time admin is logged in and out again. If the login fails,
                                ' this branch always tries an unblock with the PUK and the same
                                ' PIN. Only a successful unblock sets tmpTimeUser; otherwise the
                                ' remaining retries or a missing-credentials message is shown.
                                Dim tmpLoginTime As clsCryptovisionVB.cvReturnAuthenticateUser = Me.dd.AuthenticateUser(Me.mTSEDBInformations.TSEDirectTimeAdmin, Me.mTSEDBInformations.timeAdminPin)
                                If tmpLoginTime.AuthenticationResult = CryptovisonAuthentificationResult.authUserOk Then
                                    'In den Protokoll schreiben
                                    Me.dd.Logout(Me.mTSEDBInformations.TSEDirectTimeAdmin)
                                    tmpTimeUser = True
                                Else
                                    tmpTimeUser = False
                                    If tmpLoginTime.RemainRetries <> 0 Or tmpLoginTime.AuthenticationResult <> CryptovisonAuthentificationResult.authUserOk Then

                                        Dim tmpRetUnlockTimeUser As clsCryptovisionVB.cvReturnUnblockUser = Me.dd.UnblockUser(Me.mTSEDBInformations.TSEDirectTimeAdmin, Me.mTSEDBInformations.timeAdminPuk, Me.mTSEDBInformations.timeAdminPin)
                                        If tmpRetUnlockTimeUser.ReturnCode = SeReturnCode.ExecutionOk And tmpRetUnlockTimeUser.Unblock = SeUnblockResult.unblockOk Then
                                            tmpTimeUser = True
                                        Else
                                            If tmpLoginTime.RemainRetries <> 0 Then
                                                Dim tmpAnzahl As String = "Mit dem angegebenen TimeAdminPin sind nur noch X Anmeldungen möglich"
                                                modResiStart.Mel.Message(tmpAnzahl.Replace("X", tmpLoginTime.RemainRetries.ToString))
                                            Else
                                                modResiStart.Mel.Message("Es sind keine gültigen Anmeldedaten hinterlegt")
                                            End If
                                        End If
                                    End If
                                End If


                                ' The admin user follows the same pattern: login, or unblock with
                                ' adminPuk and adminPin, and otherwise a message with the
                                ' remaining retries.
                                Dim tmpLoginAdmin As clsCryptovisionVB.cvReturnAuthenticateUser = Me.dd.AuthenticateUser(Me.mTSEDBInformations.TSEDirectAdmin, Me.mTSEDBInformations.adminPin)
                                If tmpLoginAdmin.AuthenticationResult = CryptovisonAuthentificationResult.authUserOk Then
                                    'In den Protokoll schreiben
                                    Me.dd.Logout(Me.mTSEDBInformations.TSEDirectTimeAdmin)
                                    tmpAdminUser = True
                                Else
                                    tmpAdminUser = False
                                    If tmpLoginAdmin.RemainRetries <> 0 Or tmpLoginAdmin.AuthenticationResult <> CryptovisonAuthentificationResult.authUserOk Then

                                        Dim tmpRetUnlockAdminUser As clsCryptovisionVB.cvReturnUnblockUser = Me.dd.UnblockUser(Me.mTSEDBInformations.TSEDirectAdmin, Me.mTSEDBInformations.adminPuk, Me.mTSEDBInformations.adminPin)
                                        If tmpRetUnlockAdminUser.ReturnCode = SeReturnCode.ExecutionOk And tmpRetUnlockAdminUser.Unblock = SeUnblockResult.unblockOk Then
                                            tmpAdminUser = True
                                        Else
                                            If tmpLoginAdmin.RemainRetries <> 0 Then
                                                Dim tmpAnzahl As String = "Mit dem angegebenen Admin sind nur noch X Anmeldungen möglich"
                                                modResiStart.Mel.Message(tmpAnzahl.Replace("X", tmpLoginAdmin.RemainRetries.ToString))
                                            Else
                                                modResiStart.Mel.Message("Es sind keine gültigen Anmeldedaten hinterlegt")
                                            End If
                                        End If
                                    End If

                                    'TSE wurde nicht entsperrt und keine gültigen Anmeldedaten

                                End If

                            Catch ex As Exception
                                ' An unexpected device error is shown to the user. Both login
                                ' flags keep their values, so a flag that is still False ends the
                                ' run below.
                                modResiStart.gbl_ErrorBehandelt = True
                                modResiStart.Mel.Message("Unbekannter Fehler aufgetreten: " & ex.Message)
                            Finally
                                Me.dd.Close()
                                modResiStart.Fl.waitSeconds(1)
                            End Try

                            ' Continuing requires both logins, or both unblocks, to have
                            ' succeeded.
                            If Not tmpAdminUser Or Not tmpTimeUser Then
                                Exit Sub
                            End If

                        Catch exOuter As Exception

                        End Try

                        ' The cash register serial number from the Fiskal table is registered
                        ' before any per-device serial numbers.
                        Dim crSeriaNumber As String = modResiStart.Con.ExecuteSCString("SELECT CRSERIALNUMBER FROM Fiskal")

                        'CRSERIALNUMBER aus der Signatur laden

                        Me.RegistrationECR(crSeriaNumber)

                        ' Only a company on the German signature unit (SignaturDE) gets the stored
                        ' provider and has all devices registered. Otherwise the settings are just
                        ' saved.
                        If modResiStart.Fl.TSE_GetSignaturUnitCompany = ClsFuncLib.eSignaturUnit.SignaturDE Then
                            'Anpassung TSE

                            If tmpAdminUser AndAlso tmpTimeUser Then

                                ' The UPDATE has no WHERE, so every Companys row gets SignaturDE
                                ' and the stored TSEProvider.
                                Dim tmpSignaturUnit As ClsFuncLib.eSignaturUnit = ClsFuncLib.eSignaturUnit.SignaturDE
                                Dim tmpSQLCompany As String = modResiStart.Fl.ImplantSQL("UPDATE Companys SET SIGNATURUNIT={#}, SIGNATURUNITOPERATOR={#}", tmpSignaturUnit, mTSEDBInformations.TSEProvider)
                                modResiStart.Con.ExecuteNQ(tmpSQLCompany)

                                modResiStart.Mel.Message("Einstellungen wurden gespeichert")
                                Me.mTSEDBInformations.Save()

                                'Alle Kassen und POS auf registriert setzen.
                                Dim tmpRegister As List(Of clsTSEWorkStationRegister)
                                ' Each workstation returned with a non-empty CRSERIALNUMBER is
                                ' registered as well. Entries with an empty serial are skipped.
                                tmpRegister = Me.RegisterAllDevices()

                                If tmpRegister.Count > 0 Then
                                    For Each item In tmpRegister
                                        If item.CRSERIALNUMBER <> "" Then
                                            Me.RegistrationECR(item.CRSERIALNUMBER)
                                        End If
                                    Next
                                End If

                            End If

                        Else

                            ' Other signature units only save the settings and register no
                            ' devices.
                            If tmpAdminUser AndAlso tmpTimeUser Then
                                modResiStart.Mel.Message("Einstellungen wurden gespeichert")
                                Me.mTSEDBInformations.Save()
                            End If

                        End If


                        'Kontrolle ob die Daten gespeichert wurden.
                        Me.LoadTSE()

                        Me.CheckWorkstations()

                        Me.btnregister.Enabled = False
                        Me.btnsave.Enabled = False

                        WritePWINFOErrorLog()
                        modResiStart.Mel.Message("Speicherung wurde erfolgreich durchgeführt")

                    End If

                End If

            End If

        End If

    End Sub

#End Region

#Region "Initialisierung"


    ''' <summary>
    ''' pStateChangeAfterInit True marks a call from the swap flow. It skips Others_Running_Kill and
    ''' the pending-swap guard, sets ChangeDoneCrypto, disables btnTSEChange and restarts the
    ''' signature process at the end. Otherwise the same chain runs: agreement, backup, state and
    ''' input checks, device reset and initialization, company update, log entry, workstation check,
    ''' second backup.
    ''' </summary>
    Private Sub TSE_BuInitialisierung(Optional ByVal pStateChangeAfterInit As Boolean = False)

        Dim tmpTitle As String
        Dim tmpCaption As String
        Dim tmpBemerkung As String


        If pStateChangeAfterInit = False Then
            Others_Running_Kill()
        End If

        If SignaturExe_Check(False) = False Then

            'Warten damit die Ordner wieder geschlossen sind, die Dateioperationen vorher sind nicht perfekt.
            modResiStart.Fl.waitSeconds(0.5)

            ' version1 hardware is always refused here. Only other hardware versions get past this
            ' check.
            If GetHardwareVersionCryptoStandAlone() = clsCryptovisionVB.cvgetHardwareVersion.version1 Then
                Dim tmpFehlerText As String = "Die TSE kann nicht initialisiert werden, da die Gültigkeit dieser TSE abgelaufen ist. Es können nur noch Cryptovision V2 TSE initialisiert werden."
                modResiStart.Mel.Message(tmpFehlerText)
                Exit Sub
            End If

            ' A direct call while a swap is pending is refused, so the swap flow must run first.
            If Me.Get_Change_ShownStateChangeDB() = eTSEStateChange.ChangeMustCrypto And pStateChangeAfterInit = False Then
                Dim tmpFehlerText As String = "Vor der Initialisierung muss der Austausch der TSE durchgeführt werden."
                modResiStart.Mel.Message(tmpFehlerText)
                Exit Sub
            End If

            Try
                Dim config As ClsLizezNeu = New ClsLizezNeu
                config.LeseConfigDatei()
                If config.KundenNrInt = 0 Then
                    modResiStart.Mel.Message("SyreRio ist nicht lizenziert. Die TSE kann nur aktiviert werden, wenn SyreRio lizenziert ist")
                    Exit Sub
                End If
            Catch ex As Exception
                modResiStart.gbl_ErrorBehandelt = True
            End Try


            'Prüfung durchführen
            'Überprüfen ob alle Eingabefelder gefüllt sind.
            'Überprüfen ob ein Com ausgewählt wurde.
            'daraufhin Verbindung überprüfen ob alles Richtig gewählt wurde.
            'Reaktion auf Com überprüfen

            Dim blnTestKonnekt As Boolean
            Dim blnAgreement As Boolean = False

            ' The agreement is shown again until the user accepts it or confirms the abort with
            ' "Ja". An abort leaves blnAgreement False; the abort is logged and the sub ends.
            Do
                If Me.MessageInfoTSEAgreement = True Then
                    blnAgreement = True
                    Exit Do
                Else
                    blnTestKonnekt = False

                    tmpTitle = "TSE Initialisierung"
                    tmpCaption = "Abbruch"
                    tmpBemerkung = "Durch den Abbruch kann die Initialisierung nicht durchgeführt werden. Der Ablauf zum Austausch der TSE müsste wieder durchgeführt werden." & vbCrLf & "Soll die Initialisierung abgebrochen werden?"

                    If modResiStart.Mel.Message(tmpBemerkung, tmpCaption, tmpTitle, "Ja", "Nein") = MessageReturn.YES Then
                        blnTestKonnekt = False
                    Else
                        blnTestKonnekt = True
                    End If
                End If
            Loop While blnTestKonnekt

            If blnAgreement = False Then
                tmpBemerkung = "Abbruch der TSE Cryptovision Initialisierung"
                tmpBemerkung = tmpBemerkung.Replace("#", modResiStart.Cnf.Users_ID)

                SchreibTSEEintrag(tmpBemerkung)
                Exit Sub
            End If


            ' A backup is mandatory before initialization. If it fails, proTexte(19) is logged and
            ' nothing on the TSE is changed.
            If TSEBackup(False) = False Then
                modResiStart.Mel.Message("Es konnte kein Backup erstellt werden. Vorgang wird abgerbochen.")
                SchreibTSEEintrag(proTexte(19))
                Exit Sub
            End If

            WaitScreen(True)

            ' Initialization proceeds only when CheckTSEState(True, 1) returns False.
            If CheckTSEState(True, 1) = False Then

                If CheckInput(True) Then

                    If Check_InternetConnection(False) Then

                        If CheckConnection(True) = True Then

                            If Check_SerialNumberFromTSEFile Then

                                'Version mailen
                                WRITEACTIONMAIL("V2")

                                ' Devices are unregistered and stored TSE data is reset before
                                ' InitializeTSE(True), so no old registration remains attached to
                                ' the new device.
                                UnRegisterAllDevices()


                                Me.ResetDataFromTSE()


                                If Me.InitializeTSE(True) Then

                                    If pStateChangeAfterInit Then
                                        Me.Set_Change_ShownStateChangeDB(eTSEStateChange.ChangeDoneCrypto)
                                        Me.btnTSEChange.Enabled = False
                                    End If


                                    'Setting Signaturunit auf SignaturDE
                                    Dim tmpSignaturUnit As ClsFuncLib.eSignaturUnit = ClsFuncLib.eSignaturUnit.SignaturDE
                                    ' Unlike registration, the provider here is a fixed
                                    ' eTSEprovider value rather than the stored TSEProvider. The
                                    ' statement updates every Companys row.
                                    Dim tmpSQLCompany As String = modResiStart.Fl.ImplantSQL("UPDATE Companys SET SIGNATURUNIT={#}, SIGNATURUNITOPERATOR={#}", tmpSignaturUnit, eTSEprovider.cryptovision)
                                    modResiStart.Con.ExecuteNQ(tmpSQLCompany)

                                    Me.LoadTSE()

                                    'reseten der PW in das Protokoll schreiben!
                                    tmpBemerkung = proTexte(1)
                                    ' The doubled markers "##" and "&&" must be replaced before
                                    ' the single "#" and "&". Replacing "#" first would turn "##"
                                    ' into two copies of the admin PIN.
                                    tmpBemerkung = tmpBemerkung.Replace("##", Me.mTSEDBInformations.adminPuk)
                                    tmpBemerkung = tmpBemerkung.Replace("&&", Me.mTSEDBInformations.timeAdminPuk)
                                    tmpBemerkung = tmpBemerkung.Replace("#", Me.mTSEDBInformations.adminPin)
                                    tmpBemerkung = tmpBemerkung.Replace("&", Me.mTSEDBInformations.timeAdminPin)
                                    SchreibTSEEintrag(tmpBemerkung)

                                    'CheckWorkstations auch bei der Inbetriebnahme ausführen
                                    Me.CheckWorkstations()

                                    ' This second backup stores the new settings. A failure here
                                    ' is only logged with proTexte(21) and does not undo the
                                    ' initialization.
                                    If TSEBackup(True) = False Then
                                        modResiStart.Mel.Message("Es konnte kein Backup zur Sicherung der Einstellungen vorgenommen werden.")
                                        SchreibTSEEintrag(proTexte(21))
                                    End If

                                    WaitScreen(True)

                                    WritePWINFOErrorLog()
                                    modResiStart.Mel.Message("Die Initialisierung wurde erfolgreich abgeschlossen")

                                    ' The swap flow killed the signature process before detection,
                                    ' so it is started again only in that case.
                                    If pStateChangeAfterInit Then
                                        Me.InitialisiereSignaturEXE()
                                    End If

                                    Me.btnregister.Enabled = False
                                    Me.btnsave.Enabled = False


                                End If

                            End If


                        End If

                    End If

                End If

            End If

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Starts the signature executable from the application's startup folder. StartBatch catches
    ''' its own exceptions and returns a text, which is not read here.
    ''' </summary>
    Friend Sub InitialisiereSignaturEXE()

        Dim tmpPathSignaturEXE As String = System.IO.Path.Combine(Application.StartupPath, "ResiGoSignatur.exe")
        Try
            Me.StartBatch(tmpPathSignaturEXE)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            modResiStart.gbl_ErrorBehandelt = True
        End Try

    End Sub

    ''' <summary>
    ''' Starts the file hidden, with no window and the argument "w", and does not wait for it. It
    ''' returns "test" once Process.Start has been reached, or the exception message if the start
    ''' fails.
    ''' </summary>
    Private Function StartBatch(ByVal pFilename As String) As String
        Dim tmpReturn As String = "Unbekanntes Problem ist aufgetreten"
        Try

            Dim psi As New ProcessStartInfo(pFilename)

            psi.WindowStyle = ProcessWindowStyle.Hidden
            psi.Arguments = "w"
            ' Redirecting standard output requires UseShellExecute False. That is also what lets
            ' CreateNoWindow take effect.
            psi.RedirectStandardOutput = True
            psi.UseShellExecute = False
            psi.CreateNoWindow = True
            tmpReturn = "test"
            System.Diagnostics.Process.Start(psi)

        Catch ex As Exception
            modResiStart.gbl_ErrorBehandelt = True
            tmpReturn = ex.Message
        End Try
        StartBatch = tmpReturn
    End Function


#Region "Nachrichten in der rechten Spalte der Maske mittels LabelControl anzeigen"

    ''' <summary>
    ''' Ausgabe eine Statusmeldung in der rechten Spalte der Maske
    ''' </summary>
    Public Sub DisplayMessageReset()
        ' Empty text with pVisible False hides the message panel.
        Me.DisplayMessage("", , False)
    End Sub

    ''' <summary>
    ''' Ausgabe eine Statusmeldung in der rechten Spalte der Maske
    ''' </summary>
    ''' <param name="pMessage">Message-Text</param>
    ''' <param name="pBGColor">optional, Background-Farbe der Message. Default= White</param>
    ''' <param name="pVisible">optional, Default= True = The Messagepanel is visible</param>
    ''' <remarks>derzeit ohne MultiLanguage!</remarks>
    Public Sub DisplayMessage(ByVal pMessage As String, Optional ByVal pBGColor As System.Drawing.Color = Nothing, Optional ByVal pVisible As Boolean = True, Optional ByVal pLinkLabeltext As String = "")

        Dim tmpFarbe As System.Drawing.Color
        If Not IsNothing(pBGColor) Then
            tmpFarbe = pBGColor
        Else
            tmpFarbe = Color.FromArgb(235, 236, 239)
        End If

        ' While the form is hidden, the fixed gray is used whatever color was passed.
        If Me.Visible = False Then tmpFarbe = Color.FromArgb(235, 236, 239)

        Me.lblMessage.Text = pMessage
        ' A non-empty pLinkLabeltext is shown in lblMessageLink; otherwise the link text is
        ' cleared.
        If pLinkLabeltext <> "" Then
            Me.lblMessageLink.Text = pLinkLabeltext
            Me.lblMessageLink.Visible = True
        Else
            Me.lblMessageLink.Text = ""
            Me.lblMessageLink.Visible = True
        End If

        ' The chosen color is applied to the panel's ForeColor, and the panel visibility follows
        ' pVisible.
        Me.pnlMessage.ForeColor = tmpFarbe
        Me.pnlMessage.Visible = pVisible

    End Sub

#End Region


#Region "Text im Textobjekt"


    ''' <summary>
    ''' A pending swap shows btnTSEChange and a red instruction message with a link. Otherwise the
    ''' button is disabled once, if the first-shown flag was set, and hidden on every later call.
    ''' After a swap finishes in the same session, the button therefore stays visible but unusable
    ''' until the next check.
    ''' </summary>
    Private Sub Check_ShownChangeMust(Optional ByVal pFirstChange As Boolean = False)

        If Me.Get_Change_ShownStateChangeDB() = eTSEStateChange.ChangeMustCrypto Then
            Me.btnTSEChange.Visible = True
            Me.DisplayMessage("Anleitungen zum notwendigen Austausch" & ControlChars.CrLf &
                          "der Cryptovision-TSE findest Du unter", Color.Red, True, "anleitung.kassenhilfe.example")
            If pFirstChange Then tmpFirstShownChangeMask = True
        Else
            If tmpFirstShownChangeMask Then
                Me.tmpFirstShownChangeMask = False
                Me.btnTSEChange.Enabled = False
            Else
                Me.btnTSEChange.Visible = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' The result always comes from the ChangeTSEVersion column via ExecuteSCInt, cast to
    ''' eTSEStateChange. It reflects the stored value rather than mdbState.
    ''' </summary>
    Private Function Get_Change_ShownStateChangeDB() As eTSEStateChange
        Dim tmpState As eTSEStateChange = Me.mdbState
        Dim tmpSQL As String = "SELECT ChangeTSEVersion FROM TSEINFOS"
        Return CType(modResiStart.Con.ExecuteSCInt(tmpSQL), eTSEStateChange)
    End Function

    Private Sub Set_Change_ShownStateChangeDB(ByVal pState As eTSEStateChange)
        ' Without a WHERE clause, every TSEINFOS row gets the new state. The field is updated
        ' after the statement has run.
        Dim tmpSQL As String = modResiStart.Fl.ImplantSQL("UPDATE TSEINFOS SET ChangeTSEVersion={#};", pState)
        modResiStart.Con.ExecuteNQ(tmpSQL)
        Me.mdbState = pState
    End Sub


    ''' <summary>
    ''' Divides the byte count by 1024 twice as a Decimal and formats it with two decimals plus " MB
    ''' ". For example, 1,572,864 bytes gives "1.50 MB " (separators depend on culture).
    ''' </summary>
    Private Function Convert_ExportSize(ByVal pExportSize As Long) As String
        'Daten Umrechnen
        Dim tmpGr As New Decimal(pExportSize)
        pExportSize = pExportSize / 1024
        pExportSize = pExportSize / 1024

        tmpGr = tmpGr / 1024
        tmpGr = tmpGr / 1024
        Convert_ExportSize = tmpGr.ToString("N2") & " MB "

    End Function

#End Region


End Class
