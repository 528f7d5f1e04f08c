' A Windows Forms screen for managing a TSE signature unit: initializing and registering it,
' swapping in a new unit, exporting its data and choosing which workstation starts the signature
' process. Button handlers guard against running twice through the inarbeit flag, which LockMask
' sets while it also disables the tab control and shows a wait cursor; FormClosing refuses to
' close while that flag is set. Exports go through Export_TSEFile, which needs the signature
' process to be running. Workstation registration and start changes act only while that process is
' not running, as checked by SignaturExe_Check. Workstation state lives in the WORKSTATIONS table
' and is reconciled with the serial numbers the unit reports.
Imports System.IO

Imports ResiGo.modResiStart

Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Data.Sql

Imports Spire.Barcode
Imports Newtonsoft.Json
Imports ZenteLor.clsBilder

Imports System.Net.Mail

Imports System.Security.Cryptography
Imports ADODB
Imports System.Security.AccessControl
Imports System.Net.Sockets

Imports System.Security.Cryptography.RSACryptoServiceProvider

Imports System.Security.Permissions

Imports BERcodec.libBERcodec

Partial Public Class frmTSEMain
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Zu- , Abgang, Änderung der Signatureinheit in einer ResiGo-Arbeitsplatzlizenz muss dokumentiert werden
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum eTSEProtokoll


        'Sicherung
        Backup

    End Enum

    ''' <summary>
    ''' State read through Get_Change_ShownStateChangeDB; Start_ChangeRoutine does anything only
    ''' when it equals ChangeMustCrypto.
    ''' </summary>
    Private Enum eTSEStateChange

        Open = 0
        ChangeMustCrypto = 1
        ChangeDoneCrypto = 2

    End Enum

    ''' <summary>
    ''' Pairs a workstation id with its serial number; CheckRegistrationFromWorkstations compares
    ''' CRSERIALNUMBER against the serials the unit reports.
    ''' </summary>
    Private Class clsTSEWorkStationRegister

        Sub New(ByVal pWID As String, ByVal pSerNr As String)
            WorkstationID = pWID
            CRSERIALNUMBER = pSerNr
        End Sub

        Public WorkstationID As String
        Public CRSERIALNUMBER As String

    End Class

    Private firststart As Boolean
    ''' <summary>
    ''' Busy flag: set and cleared only through LockMask, checked by the button handlers to ignore
    ''' clicks during work and by FormClosing to block closing.
    ''' </summary>
    Private inarbeit As Boolean
    ''' <summary>
    ''' Must hold an instance before GetWorkstationsListFromTSE runs, because that method calls
    ''' GetERSMappings on it directly.
    ''' </summary>
    Private dd As clsCryptovisionVB
    ''' <summary>
    ''' Holds the unit's drive letter and key data; Start_ChangeRoutine rewrites TSEDrive and
    ''' ResetDataFromTSE clears and saves the key fields.
    ''' </summary>
    Private mTSEDBInformations As clsTSEUnit
    ''' <summary>
    ''' Message texts indexed by number; the workstation handlers read entries 15, 16 and 17.
    ''' </summary>
    Private proTexte() As String


    ''' <summary>
    ''' Written by Export_CheckedChanged when a radio button becomes checked, read by Export_TSE to
    ''' pick which range fields to pass on.
    ''' </summary>
    Private SelectedExport As clsTSE_SignaturDE.eTSEExportType

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents txtbConPath As System.Windows.Forms.TextBox
    Friend WithEvents btnExportStart As System.Windows.Forms.Button
    Friend WithEvents dtpExportDateBis As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpExportDateVon As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtbFilename As System.Windows.Forms.TextBox
    Friend WithEvents txtbExportPath As System.Windows.Forms.TextBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents lvDevices As System.Windows.Forms.ListView
    Friend WithEvents txtbTSEState As System.Windows.Forms.TextBox
    Friend WithEvents pnlExportSingle As System.Windows.Forms.Panel
    Friend WithEvents nudExportSingle As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnlExportTransactions As System.Windows.Forms.Panel
    Friend WithEvents nudExportBis As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudExportVon As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnlExportDate As System.Windows.Forms.Panel
    Friend WithEvents pnlExportKomplett As System.Windows.Forms.Panel
    Friend WithEvents cbExportDelete As System.Windows.Forms.CheckBox
    Friend WithEvents rbtnExportSingleTransaction As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnExportTransactions As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnExportDate As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnExportComplete As System.Windows.Forms.RadioButton
    Friend WithEvents lblMessageLink As System.Windows.Forms.LinkLabel
    Friend WithEvents lblExportInfo As System.Windows.Forms.Label


    ''' <summary>
    ''' Berechnung der Exportzeit
    ''' </summary>
    ''' <param name="pExportSize"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Convert_ExportTime(pExportSize As Long) As String

        ' Converts a size in bytes to an estimated duration in minutes at 0.2 minutes per megabyte
        ' plus a fixed 5: 524,288,000 bytes becomes 500 MB, times 0.2 is 100, plus 5 gives "105".
        Dim mTimeText As Decimal = 0
        Dim mzeit As Decimal = 0.2D
        'Größe wird von Bytes in MBytes duchgerechnet
        pExportSize = pExportSize / 1024
        pExportSize = pExportSize / 1024

        ' Convert.ToInt32 rounds the product to a whole number of minutes before the fixed margin
        ' is added.
        mTimeText = Convert.ToInt32(pExportSize * mzeit)
        'Berechnung der Ausgabe der Kalkulierte Dauer
        mTimeText = mTimeText + 5
        Return mTimeText.ToString

    End Function

    Private Sub Start_ChangeRoutine()

        ' The whole swap sequence runs only when the stored change state demands it; any other
        ' state skips straight to the closing Check_ShownChangeMust call.
        If Get_Change_ShownStateChangeDB() = eTSEStateChange.ChangeMustCrypto Then

            Dim mOK As Boolean = True


            Dim mtitel As String = "TSE-Umstellung"
            Dim mueberschrift As String = "Vorbereitung Umstellung TSE"
            Dim mdetail As String = "Vor der Umstellung der TSE muss eine Sicherung der Daten erfolgen." & vbCrLf &
                                            "Soll die Sicherung jetzt gestartet werden?"


            If mOK Then


                ' An empty configured backup path falls back to the Backup folder under the
                ' application path, and a trailing backslash is ensured so the file name can be
                ' appended.
                Dim mPath As String = Cnf.SicherungsPfad

                If mPath = "" Then

                    mPath = gbl_AppPfad & "Backup"

                End If

                If Not mPath.EndsWith("\") Then mPath += "\"


                ' Colons from the short time string are replaced by underscores in the next line
                ' so the result is a valid file name.
                Dim mZeitstempel As String = Date.Now.Year & "_" & Date.Now.Month.ToString("##") & "_" & Date.Now.Day.ToString("##") & "_" & Date.Now.ToShortTimeString
                Dim mDateiname As String = "Sicherung_" & Get_KundenNr() & "_" & mZeitstempel.Replace(":", "_") & ".tar"
                Dim mSignaturExeNotRunningCheckCounter As Integer = 0

                ' An internet check and the running signature process are both required before the
                ' export; either failure ends the method with a message.
                If Fl.CheckURL("vendor.example") Then

                    If SignaturExe_Check(True) Then

                        mOK = True


                    Else


                        ' The counter is still 0 here, so when the process is missing it is
                        ' started and mOK keeps its earlier True value, letting the flow go on to
                        ' the export.
                        If mSignaturExeNotRunningCheckCounter = 0 Then

                            InitialisiereSignaturEXE()
                            mSignaturExeNotRunningCheckCounter += 1

                        Else

                            Mel.Message("Die Signatur.exe muss für Umstellung der Cryptovsion TSE laufen.")
                            Exit Sub

                        End If

                    End If

                Else


                    Mel.Message("Für die Umstellung der TSE muss eine aktive Internetverbindung vorhanden sein.")
                    Exit Sub


                End If


                ' Template whose ++ is replaced with the estimated minutes once the export size is
                ' known.
                Dim mZeitWarnung As String = "Geschätzte Dauer für den Export sind " & vbCrLf & "++ Minuten."


                If mOK Then

                    Dim mSize As Long = 0

                    ' Exports all data with the size check on; mSize is passed ByRef and receives
                    ' the byte count used for the size and duration estimates shown to the user.
                    If Export_TSEFile(mPath, mDateiname, True, clsTSE_SignaturDE.eTSEExportType.All, Nothing, Nothing, Nothing, Nothing, Nothing, False, True, mSize) Then

                        Dim mExportGroesse As String = Convert_ExportSize(mSize)
                        Dim mExportdauer As String = Convert_ExportTime(mSize)

                        mtitel = "TSE-Umstellung"
                        mueberschrift = "Vorbereitung Umstellung TSE"
                        mdetail = "Es wird vor der Umstellung ein TSE-Export erstellt. Dieser kann eine Größe von ## haben. Die geschätzte Dauer für den Export beträgt ++ Minuten. " & vbCrLf & "Soll die Umstellung durchgeführt werden?"

                        ' The ## and ++ placeholders in the prompt are filled with the formatted
                        ' size and the estimate from Convert_ExportTime.
                        mdetail = mdetail.Replace("##", mExportGroesse)
                        mdetail = mdetail.Replace("++", mExportdauer)

                        mZeitWarnung = mZeitWarnung.Replace("++", mExportdauer)

                        ' Only a YES answer continues; any other answer, or a failed export,
                        ' leaves mOK False and ends the swap.
                        If Mel.Message(mdetail, mueberschrift, mtitel, "Weiter", "Abbruch") = MessageReturn.YES Then


                            mOK = True


                        Else

                            mOK = False

                        End If

                    Else

                        mOK = False

                    End If

                End If

                If mOK Then


                    Dim mTestCounter As Integer


                    Dim mSerial As String = Get_KundenNr()


                    ' Allows three extra attempts to detect the new unit; the label below is the
                    ' jump target, so each retry asks again for the swap before checking the
                    ' hardware.
                    mTestCounter = 3
WiederholungGetTSE:


                    mtitel = "TSE Umstellung"
                    mueberschrift = "Wechsel TSE"
                    mdetail = "Die Initialisierung der neuen TSE kann nun gestartet werden. Bitte ersetze hierfür die alte TSE durch die neue TSE."

                    ' A refusal gets a second question explaining that cancelling means the whole
                    ' swap must be run again; only a second refusal sets mOK False.
                    If Mel.Message(mdetail, mueberschrift, mtitel, "Initialisieren", "Abbrechen") = MessageReturn.YES Then

                        mOK = True


                    Else

                        mtitel = "TSE Umstellung"
                        mueberschrift = "Abbruch"
                        mdetail = "Ein Abbruch der Initialisierung führt dazu das der Ablauf zum Austausch der TSE erneut durchgeführt werden muss." & vbCrLf &
                                                "Soll die Initialisierung durchgeführt werden?"


                        If Mel.Message(mdetail, mueberschrift, mtitel, "Ja", "Nein") = MessageReturn.YES Then

                            mOK = True

                        Else
                            mOK = False


                        End If


                    End If

                    If mOK Then

                        ' All processes named "signatur" are ended and a short pause follows, so a
                        ' running instance does not pick up the new unit on its own before the
                        ' initialization below.
                        Dim mProcsessList = Process.GetProcessesByName("signatur")

                        Dim i As Integer = 0

                        While i < mProcsessList.Length

                            mProcsessList(i).Kill()

                            i += 1

                        End While

                        Fl.waitSeconds(0.2)

                        'Bei wechseln der TSE muss hier abgebrochen werden, da über die Autostart-Methode eine schon angeschlossene TSE erkannt
                        ' und an den Umstellungprozess übergeben wird.
                        'oder das die Configdatei am Laufwerk ist.

                        'Prüfung ob überhaupt die Datei irgendwo am Rechner liegt aufTSE-Platte oder Anderen.

                        Dim mGetTSE As Boolean = False


                        Dim mTSELaufwerkListe As New List(Of String)

                        Dim mTesteTSE As String = "TSE-IO.bin"


                        ' The unit is recognised by the TSE-IO.bin file on its drive; if it is not
                        ' on the stored drive, all ready removable drives are searched.
                        If Not IO.File.Exists(IO.Path.Combine(Me.mTSEDBInformations.TSEDrive, mTesteTSE)) Then

                            mGetTSE = True

                        End If

                        If mGetTSE Then

                            Dim mdrivesTest As DriveInfo() = DriveInfo.GetDrives()

                            For Each di As DriveInfo In mdrivesTest


                                If di.DriveType = DriveType.Removable AndAlso di.IsReady Then

                                    ' Collects root paths such as "E:\" for the search below.
                                    mTSELaufwerkListe.Add(di.RootDirectory.Root.ToString)

                                End If

                            Next

                            If mTSELaufwerkListe.Count > 0 Then


                                Dim mGefunden As Boolean = False
                                Dim mFoundDrive As String = ""

                                For Each msc In mTSELaufwerkListe

                                    If IO.File.Exists(IO.Path.Combine(msc, mTesteTSE)) Then

                                        ' The first drive holding the file wins; removing
                                        ' backslashes turns "E:\" into "E:".
                                        mFoundDrive = msc.Replace("\", "")

                                        mGefunden = True

                                        Exit For

                                    End If

                                Next


                                If mGefunden Then

                                    txtbConPath.Text = mFoundDrive
                                    Me.mTSEDBInformations.TSEDrive = mFoundDrive
                                    ' Normalizes the stored drive to a letter plus colon: anything
                                    ' after the first two characters is cut off and a missing
                                    ' colon is appended.
                                    If Me.mTSEDBInformations.TSEDrive.Length > 2 Then Me.mTSEDBInformations.TSEDrive = Me.mTSEDBInformations.TSEDrive.Remove(2)
                                    If Not Me.mTSEDBInformations.TSEDrive.EndsWith(":") Then Me.mTSEDBInformations.TSEDrive += ":"


                                End If

                            End If

                        End If


                        ' An old-generation unit counts as not found: while mTestCounter is above
                        ' 0 the user is told how many tries remain, the counter drops by one and
                        ' the flow jumps back, so after three retries mOK becomes False.
                        Dim mTSEHardwareVersion As clsCryptovisionVB.cvgetHardwareVersion = GetHardwareVersionCryptoStandAlone()


                        If mTSEHardwareVersion = clsCryptovisionVB.cvgetHardwareVersion.version1 Then
                            If mTestCounter > 0 And Not mTestCounter = 0 Then
                                Dim mText As String = "Es wurde keine angeschlossene CryptovisionV2 TSE gefunden. Dieser Vorgang kann noch x mal wiederholt werden."

                                mText = mText.Replace("x", mTestCounter.ToString)

                                Mel.Message(mText)

                                mTestCounter -= 1

                                Fl.waitSeconds(1)

                                GoTo WiederholungGetTSE

                            End If

                            mOK = False


                        Else

                            mOK = True

                        End If

                        ' Only a newer-generation unit reaches the initialization, called with
                        ' True for the swap case.
                        If mOK Then

                            'Hier soll eine Initialisierung der TSE erfolgen.
                            TSE_BuInitialisierung(True)

                        End If


                    End If


                End If

            End If

        End If

' Reached only when the method runs to its end; the Exit Sub returns above skip the
' Check_ShownChangeMust call.
Exit_Sub:

        Check_ShownChangeMust(False)

    End Sub


    ''' <summary>
    ''' Returns True when a process named resigosignatur is running; the warning is shown only when
    ''' it is running and pWithoutMessage is False.
    ''' </summary>
    Private Function SignaturExe_Check(Optional pWithoutMessage As Boolean = False) As Boolean

        Dim mSerBereit As Boolean = AppPrevInstance("resigosignatur")

        If mSerBereit Then

            If pWithoutMessage = False Then

                Mel.Message("Um Einstellungen zu speichern oder zu Ändern darf die Signatur.exe nicht laufen.")

            End If

        End If

        Return mSerBereit

    End Function


    ''' <summary>
    ''' True when at least one process has the given name; any exception while listing processes
    ''' yields False.
    ''' </summary>
    Private Function AppPrevInstance(ByVal pExename As String) As Boolean



        Try


            If Process.GetProcessesByName(pExename).Length > 0 Then

                Return True

            Else

                Return False

            End If

        Catch : Return False

        End Try


    End Function


    ''' <summary>
    ''' Backs the database up into the signature backup folder and returns True only when Fl.BackUp
    ''' returns 0.
    ''' </summary>
    Public Function TSEBackup(Optional pAfterInitial As Boolean = False) As Boolean

        TSEBackup = False

        Dim mDateiname As String = ""
        Dim mEndung As String = ".mdb"

        ' SQL Server databases get a .bak file, others a .mdb file.
        If Con.SQLServer Then

            mEndung = ".bak"


        End If

        ' Names look like ResiGo_BackUp_BTSE<year>_<month>_<day>_<ticks>, with ATSE instead of
        ' BTSE after initialization; the tick count keeps names from repeated calls on one day
        ' apart.
        mDateiname = "ResiGo_BackUp_BTSE" & DateTime.Now.Year.ToString & "_" & DateTime.Now.Month.ToString & "_" & DateTime.Now.Day.ToString & "_" & DateTime.Now.Ticks.ToString
        If pAfterInitial Then

            mDateiname = "ResiGo_BackUp_ATSE" & DateTime.Now.Year.ToString & "_" & DateTime.Now.Month.ToString & "_" & DateTime.Now.Day.ToString & "_" & DateTime.Now.Ticks.ToString

        End If
        mDateiname &= mEndung

        Dim mBack As Integer = Fl.BackUp(Fl.GetSignaturBackupPath, mDateiname, True, False)

        If mBack = 0 Then

            TSEBackup = True


        Else


        End If

    End Function

    Private Sub ErstelleEintrag(pEintrag As eTSEProtokoll)

    End Sub

    ''' <summary>
    ''' Returns False without exporting, after a message, when the signature process is not running;
    ''' otherwise it hands every range and option to clsTSE_SignaturDE.ExportData and returns that
    ''' call's result.
    ''' </summary>
    Private Function Export_TSEFile(pPathFile As String, pUploadFilename As String, Optional pWithoutUpload As Boolean = True, Optional pExportType As clsTSE_SignaturDE.eTSEExportType = clsTSE_SignaturDE.eTSEExportType.All, Optional pDateFrom As Date = Nothing, Optional pDateTo As Date = Nothing, Optional pTransactionNumberFrom As Integer = Nothing, Optional pTransactionNumberTo As Integer = Nothing, Optional pSingleTransactionNumber As Integer = Nothing, Optional pAfterDelete As Boolean = False, Optional pCheckExportSize As Boolean = False, Optional ByRef pExportLenght As Long = 0) As Boolean

        Export_TSEFile = False


        If Not SignaturExe_Check(True) Then

            Mel.Message("Die Signatur.exe muss für den Export laufen.")

            Return False

        Else


            Dim mTSEDaten As New clsTSE_SignaturDE(True)

            Dim mSerial As String = Get_KundenNr()


            ' pExportLenght is passed on ByRef, so the caller sees whatever value ExportData
            ' leaves in it.
            If mTSEDaten.ExportData(pPathFile, pUploadFilename, pExportType, pDateFrom, pDateTo, pTransactionNumberFrom, pTransactionNumberTo, pSingleTransactionNumber, pAfterDelete, pCheckExportSize, pExportLenght) Then

                Export_TSEFile = True


            End If


        End If

    End Function

    ''' <summary>
    ''' Collects the serial numbers the unit reports in its mappings; when the call does not return
    ''' ok, the list stays empty.
    ''' </summary>
    Private Function GetWorkstationsListFromTSE() As List(Of String)

        Dim mReturnList As New List(Of String)

        Dim mWSinTSE As clsCryptovisionVB.cvReturnGetECRMappsings = dd.GetERSMappings


        If mWSinTSE.ReturnCode = SeReturnCode.ok Then
            If mWSinTSE.listECRs.Count > 0 Then
                For Each mws In mWSinTSE.listECRs

                    mReturnList.Add(mws.ECRSerialNumber)

                Next
            End If
        Else


        End If

        Return mReturnList

    End Function

    ''' <summary>
    ''' Reads this machine's workstation id from LocalWorkstationID.INI and sets SignaturStart True
    ''' for it; returns True only when the file exists, the id is not empty and the id is found in
    ''' WORKSTATIONS.
    ''' </summary>
    Private Function Start_WorkstationSignatur() As Boolean
        Start_WorkstationSignatur = False


        Dim mDateiname As String = gbl_LokalerExeStartPfad & "LocalWorkstationID.INI"
        Dim mSection As String = "Workstation"
        Dim mKey As String = "WorkstationID"
        Dim mWS As String = ""
        If File.Exists(mDateiname) Then

            mWS = ini.INIGetValue(mDateiname, mSection, mKey)
            If mWS <> "" Then

                Dim mSQL1 As String
                Dim mAnzahl As Integer
                ' Placeholders {$} and {!} are filled by Fl.ImplantSQL from the arguments that
                ' follow, in order.
                mSQL1 = Fl.ImplantSQL("SELECT COUNT(WORKSTATIONS_ID) FROM WORKSTATIONS WHERE WORKSTATIONS_ID={$}", mWS)

                mAnzahl = Con.ExecuteSCInt(mSQL1)

                If mAnzahl > 0 Then


                    mSQL1 = Fl.ImplantSQL("UPDATE WORKSTATIONS SET SignaturStart={!} WHERE WORKSTATIONS_ID={$}", True, mWS)
                    Con.ExecuteNQ(mSQL1)
                    Start_WorkstationSignatur = True

                End If


            Else

            End If

        End If


    End Function


    ''' <summary>
    ''' Clears TSE state, initialization and start flag for every workstation, then marks again
    ''' those whose serials the unit still reports.
    ''' </summary>
    Private Sub UnRegisterAllDevices()


        Dim mSQI As String = Fl.ImplantSQL("UPDATE workstations SET tsestate=0,tseinitial=0,SignaturStart={!};", False)
        Con.ExecuteNQ(mSQI)


        CheckRegistrationFromWorkstations()

    End Sub

    Private Sub CheckRegistrationFromWorkstations()


        ' The unit's serial list is fetched once and compared against each registered device.
        Dim mERSinTSE As List(Of String) = GetWorkstationsListFromTSE()

        Dim mDeviceList As List(Of clsTSEWorkStationRegister) = RegisterAllDevices()

        ' With an empty serial list no row is changed, so after UnRegisterAllDevices all
        ' workstations stay reset.
        If mERSinTSE.Count > 0 Then

            For Each mReg In mDeviceList

                Dim mInTSE As Boolean = False

                For Each mSto In mERSinTSE

                    If mSto = mReg.CRSERIALNUMBER Then

                        mInTSE = True

                        Exit For

                    End If

                Next

                If mInTSE Then


                    ' A device found in the unit gets both TSESTATE and TSEINITIAL set to 1;
                    ' devices not found are left as they are.
                    Dim mSQI As String = "UPDATE WORKSTATIONS SET TSESTATE={!}, TSEINITIAL={!} WHERE CRSerialNumber={$};"
                    mSQI = Fl.ImplantSQL(mSQI, 1, 1, mReg.CRSERIALNUMBER)
                    Con.ExecuteNQ(mSQI)

                Else

                End If

            Next

        End If

    End Sub


    ''' <summary>
    ''' Empties the key, algorithm, id, secret and date-format fields and saves them at once.
    ''' </summary>
    Private Sub ResetDataFromTSE()
        mTSEDBInformations.tsePublicKey = ""
        mTSEDBInformations.signatureAlgorithm = ""
        mTSEDBInformations.TSEUniqID = ""
        mTSEDBInformations.secretKey = ""
        mTSEDBInformations.TSELOGDATEFORMAT = ""
        mTSEDBInformations.Save()
    End Sub


    ''' <summary>
    ''' Returns True only on a YES answer, after writing the confirmed text to the TSE log; any
    ''' other answer returns False.
    ''' </summary>
    Private Function MessageInfoRealMode() As Boolean


        MessageInfoRealMode = False

        Dim mMessage As String = ""
        Dim mText As String = "Nach der aktivierung des TSE ist es nicht mehr möglich die Funktion ""System für Echtbetrieb vorbereiten"" zu "
        mMessage = mText & " TSE aktivieren?"

        If Mel.Message(mMessage, "", "Hinweis", "Ja", "Nein") = MessageReturn.YES Then

            Dim mEintrag As String = "Bestätigung der Meldung /""" & mText & "/"""

            SchreibTSEEintrag(mEintrag)

            Return True


        End If
    End Function


    ''' <summary>
    ''' Sets the message variable before showing message 241 and clears it afterwards so the text
    ''' does not carry over into later messages; returns False unless the answer is YES.
    ''' </summary>
    Private Function MessageInfoTSEAgreement() As Boolean

        MessageInfoTSEAgreement = True

        Mel.Variablele_1 = "Der Einzug erfolgt per SEPA Lastschriftmandat. Die Kündigungsfrist beträgt 3 Monate vor Ablauf der Jahreslizenz."

        If Mel.Message(241) <> MessageReturn.YES Then

            MessageInfoTSEAgreement = False

        Else


        End If

        Mel.Variablele_1 = ""

    End Function

    ''' <summary>
    ''' Refresh repaints the label and form at once, so the text appears even while long work runs
    ''' on the UI thread.
    ''' </summary>
    Private Sub ShowExportInfo(pText As String, Optional pVisible As Boolean = True)

        lblExportInfo.Text = pText
        lblExportInfo.Visible = pVisible
        lblExportInfo.Refresh()
        Me.Refresh()

    End Sub

    Private Sub WaitScreen(pWait As Boolean)

        If pWait Then

            If Cursor.Current <> Cursors.WaitCursor Then

                Cursor.Current = Cursors.WaitCursor

            End If


        Else

            Cursor.Current = Cursors.Default

        End If

        ' DoEvents lets pending window messages run so the cursor change shows before the blocking
        ' work starts.
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Lock and unlock must be called in pairs around every long action, because the busy flag also
    ''' blocks the form from closing.
    ''' </summary>
    Private Sub LockMask(pLock As Boolean)

        inarbeit = pLock
        TabControl1.Enabled = Not pLock
        WaitScreen(pLock)


    End Sub

    Private Sub btnRegister_Click(sender As System.Object, e As System.EventArgs) Handles btnregister.Click

        If inarbeit = True Then Exit Sub

        ' Initialization starts only after the user confirms the real-mode notice.
        If Not MessageInfoRealMode() Then Exit Sub

        LockMask(True)

        TSE_BuInitialisierung(False)
        LockMask(False)


        ' Runs after the mask is unlocked, once initialization has returned.
        Others_Running_Start()


    End Sub


    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnsave.Click


        If inarbeit = True Then Exit Sub

        LockMask(True)


        TSE_BuRegister()
        LockMask(False)


    End Sub

    Private Sub btnTSEChange_Click(sender As System.Object, e As System.EventArgs) Handles btnTSEChange.Click

        If inarbeit = True Then Exit Sub

        LockMask(True)


        TSE_BUChange()
        LockMask(False)
        Others_Running_Start()


    End Sub

    Private Sub btnConPath_Click(sender As System.Object, e As System.EventArgs) Handles btnConPath.Click

        Dim mConPath As New FolderBrowserDialog

        mConPath.ShowNewFolderButton = False

        If mConPath.ShowDialog = DialogResult.OK Then

            ' Removing backslashes turns a selected drive root such as "E:\" into "E:".
            txtbConPath.Text = mConPath.SelectedPath.Replace("\", "")

            CheckMaskAvailes()

        End If

    End Sub

    Private Sub btnWorkRefresh_Click(sender As Object, e As EventArgs) Handles btnWorkRefresh.Click

        DeviceRefresh()

    End Sub


    Private Sub btnWrokRegistration_Click(sender As Object, e As EventArgs) Handles btnWrokRegistration.Click

        ' Registration is refused, with a message, while the signature process runs.
        If SignaturExe_Check() Then Exit Sub

        If IsNothing(lvDevices.SelectedItems) Then Exit Sub

        If lvDevices.SelectedItems.Count > 0 Then

            ' The second column of the selected row holds the value passed to RegistrationECR.
            Dim mSelectedDriver As String = lvDevices.SelectedItems(0).SubItems(1).Text


            If Not SignaturExe_Check() Then

                Dim mRegist As Boolean = RegistrationECR(mSelectedDriver)

                If mRegist Then

                    Mel.Message(proTexte(15))


                Else

                    Mel.Message(proTexte(16))

                End If


                ' The list is reloaded after every attempt so the shown state matches the
                ' database.
                DeviceRefresh()

            Else


            End If


        Else

            Mel.Message(proTexte(17))

        End If

    End Sub


    ''' <summary>
    ''' The list view columns must exist before DeviceRefresh fills them.
    ''' </summary>
    Private Sub frmTSEMain_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        BuiltListview()
        DeviceRefresh()
    End Sub

    Private Sub frmTSEMain_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

        ' Loading the TSE data and the first-start check run on Shown, after the form is visible,
        ' rather than on Load.
        firststart = False

        LoadTSE()

        FristStartCheck()

        'Backup

        If SignaturExe_Check(True) Then

            txtbTSEState.Text = "Kein Zugriff, Signatur.exe läuft"

        End If

        Dim mPath As String = Cnf.SicherungsPfad

        If mPath = "" Then

            mPath = gbl_AppPfad & "Backup"

        End If

        ' Same fallback as in Start_ChangeRoutine: the Backup folder under the application path
        ' when no backup path is configured, always ending in a backslash.
        If Not mPath.EndsWith("\") Then mPath += "\"

        'Export
        If txtbExportPath.Text = "" Then

            txtbExportPath.Text = mPath

        End If

        Dim mOrt As String = Get_KundenNr()

        ' Month and day are padded to two digits, giving names like
        ' TSE_Backup_<customer>_<yyyy>_<MM>_<dd>.tar.
        txtbFilename.Text = "TSE_Backup_" & mOrt & "_" & Date.Now.Year.ToString & "_" & Date.Now.Month.ToString.PadLeft(2, "0"c) & "_" & Date.Now.Day.ToString.PadLeft(2, "0"c) & ".tar"


    End Sub


    Private Sub SimpleButton1_Click(sender As System.Object, e As System.EventArgs)

    End Sub


    Private Sub btnSigstart_Click(sender As Object, e As EventArgs) Handles btnSigstart.Click

        If IsNothing(lvDevices.SelectedItems) Then Exit Sub

        If lvDevices.SelectedItems.Count > 0 Then

            ' Column 0 holds the workstation id and column 3 shows "Ja" when the signature start
            ' is set for that row.
            Dim mArbeitsplatzID As String = lvDevices.SelectedItems(0).Text
            Dim mSignaturWorking As String = lvDevices.SelectedItems(0).SubItems(3).Text

            If Not SignaturExe_Check() Then

                ' Auf Status der anderen Pces prüfen und wenn einer auf true liegt , dann Meldung auslösen


                If mSignaturWorking = "Ja" Then

                    ' Stopping the start for this row proceeds only when no other workstation has
                    ' SignaturStart set; otherwise the method ends with a message.
                    Dim mSQL As String = Fl.ImplantSQL("SELECT COUNT(*) FROM WORKSTATIONS WHERE SignaturStart={!} AND Workstations_ID<>{$}", True, mArbeitsplatzID)
                    Dim mWorkstations As Integer = Con.ExecuteSCInt(mSQL)

                    If mWorkstations > 0 Then
                        Mel.Message("Die Signatur ist bereits an einem Arbeitsplatz aktiviert. Die Signatureinheit kann nur an einem Arbeitsplatz gestartet werden.")
                        Exit Sub
                    End If

                    Dim mMessage As Integer = Mel.Message("Sind Sie sicher, dass die Signatureinheit an diesem Arbeitsplatz nicht mehr gestartet werden soll?", "Signatureinheit starten", "FRAGE", "Ja", "Abbrechen")
                    If mMessage <> MessageReturn.YES Then Exit Sub

                    Dim mSQL2 As String = Fl.ImplantSQL("UPDATE WORKSTATIONS SET SignaturStart={!} WHERE Workstations_ID={$};", False, mArbeitsplatzID)
                    Con.ExecuteNQ(mSQL2)

                Else

                    ' Setting the start for a row asks only for confirmation, without checking
                    ' other workstations.
                    Dim mMessage As Integer = Mel.Message("Sind Sie sicher, dass die Signatureinheit an diesem Arbeitsplatz gestartet werden soll?", "Signatureinheit starten", "FRAGE", "Ja", "Abbrechen")
                    If mMessage <> MessageReturn.YES Then Exit Sub

                    Dim mSQL2 As String = Fl.ImplantSQL("UPDATE WORKSTATIONS SET SignaturStart={!} WHERE Workstations_ID={$};", True, mArbeitsplatzID)
                    Con.ExecuteNQ(mSQL2)

                End If

                DeviceRefresh()


            End If


        Else

            Mel.Message(proTexte(17))

        End If


    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        ' The device list is reloaded each time the workstation tab is selected.
        If TabControl1.SelectedTab Is TabPage4 Then

            DeviceRefresh()

        End If

    End Sub


    Private Sub frmTSEMain_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If inarbeit Then

            ' Closing is cancelled while work is running, so locked actions cannot be cut off.
            e.Cancel = True


        Else

        End If



    End Sub

    Private Sub btnExportStart_Click(sender As Object, e As EventArgs) Handles btnExportStart.Click
        If inarbeit = True Then Exit Sub

        LockMask(True)

        Export_TSE()
        LockMask(False)

    End Sub


    Private Sub Export_TSE()

        ' Without an export folder nothing happens; without a file name the Try block does
        ' nothing, and Finally still re-enables the form.
        If txtbExportPath.Text = "" Then

            Exit Sub

        End If

        Try
            btnExportStart.Enabled = False
            Me.Enabled = False

            Cursor.Current = Cursors.WaitCursor


            If Not txtbFilename.Text = "" Then

                Dim mExportFilename As String = System.IO.Path.Combine(txtbExportPath.Text, txtbFilename.Text)
                Dim mUploadName As String = txtbFilename.Text


                ' An existing target file stops the export; Exit Sub inside Try still runs
                ' Finally, so the form is enabled again.
                If File.Exists(mExportFilename) Then

                    Dim mMessage As String = "Es ist existiert schon Datei mit dem Namen #. Export kann nicht durchgeführt werden."
                    mMessage = mMessage.Replace("#", mExportFilename)
                    Mel.Message(mMessage)

                    Exit Sub

                End If


                Dim SelectedExportType As clsTSE_SignaturDE.eTSEExportType = SelectedExport
                Dim mDateFrom As Date = Nothing
                Dim mDateTo As Date = Nothing
                Dim mTransactionNumberFrom As Integer = 0
                Dim mTransactionNumberTo As Integer = 0
                Dim mSingleTransactionNumber As Integer = 0

                Dim mAfterDelete As Boolean = False


                ' Only the fields for the chosen type are filled; the rest keep their zero or
                ' Nothing defaults.
                Select Case SelectedExportType

                    Case clsTSE_SignaturDE.eTSEExportType.All

                        ' Deleting data after export is offered only for a complete export.
                        mAfterDelete = cbExportDelete.Checked


                    Case clsTSE_SignaturDE.eTSEExportType.Time

                        ' The range covers whole days, from 00:00:00 of the start date to 23:59:59
                        ' of the end date.
                        mDateFrom = New Date(dtpExportDateVon.Value.Year, dtpExportDateVon.Value.Month, dtpExportDateVon.Value.Day, 0, 0, 0)
                        mDateTo = New Date(dtpExportDateBis.Value.Year, dtpExportDateBis.Value.Month, dtpExportDateBis.Value.Day, 23, 59, 59)

                    Case clsTSE_SignaturDE.eTSEExportType.Transactions

                        ' The NumericUpDown Decimal values are converted implicitly to Integer.
                        mTransactionNumberFrom = nudExportVon.Value
                        mTransactionNumberTo = nudExportBis.Value


                    Case clsTSE_SignaturDE.eTSEExportType.SingleTransactions

                        mSingleTransactionNumber = nudExportSingle.Value


                End Select


                ' The file name is passed as the upload name together with the folder; the size
                ' check and ByRef length keep their defaults here.
                If Export_TSEFile(txtbExportPath.Text, mUploadName, True, SelectedExportType, mDateFrom, mDateTo,
                        mTransactionNumberFrom, mTransactionNumberTo, mSingleTransactionNumber, mAfterDelete) Then

                    ' A complete export with deletion is written to the TSE log with the file
                    ' name.
                    If SelectedExport = clsTSE_SignaturDE.eTSEExportType.All AndAlso cbExportDelete.Checked Then

                        Dim mEintrag As String = "Ein Export mit Datenlöschung wurde durchgeführt. Die Exportdatei wurde unter # abgespeichert."
                        mEintrag = mEintrag.Replace("#", mUploadName)
                        SchreibTSEEintrag(mEintrag)

                    End If

                    Mel.Message("Export wurde erstellt")

                End If


            End If


        Catch ex As Exception

            ' Any exception is shown to the user instead of being passed on.
            Mel.Message(ex.Message)

        Finally

            Cursor.Current = Cursors.Default
            btnExportStart.Enabled = True
            Me.Enabled = True

        End Try


    End Sub

    ''' <summary>
    ''' Fires for the button being unchecked and for the one being checked; only the checked one
    ''' acts, so panels and SelectedExport are set once per switch.
    ''' </summary>
    Private Sub Export_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnExportSingleTransaction.CheckedChanged, rbtnExportTransactions.CheckedChanged, rbtnExportDate.CheckedChanged, rbtnExportComplete.CheckedChanged

        Dim mVisibleComplete As Boolean = False
        Dim mVisibleDate As Boolean = False
        Dim mVisibleTransactions As Boolean = False
        Dim mVisibleSingle As Boolean = False

        If CType(sender, RadioButton).Checked Then


            If sender Is rbtnExportComplete Then

                mVisibleComplete = True
                SelectedExport = clsTSE_SignaturDE.eTSEExportType.All


            ElseIf sender Is rbtnExportDate Then

                mVisibleDate = True
                SelectedExport = clsTSE_SignaturDE.eTSEExportType.Time
            ElseIf sender Is rbtnExportTransactions Then

                mVisibleTransactions = True
                SelectedExport = clsTSE_SignaturDE.eTSEExportType.Transactions

            ElseIf sender Is rbtnExportSingleTransaction Then

                mVisibleSingle = True
                SelectedExport = clsTSE_SignaturDE.eTSEExportType.SingleTransactions


            Else

                ' An unexpected sender falls back to the complete export.
                mVisibleComplete = True
                SelectedExport = clsTSE_SignaturDE.eTSEExportType.All
            End If

            pnlExportKomplett.Visible = mVisibleComplete
            pnlExportDate.Visible = mVisibleDate
            pnlExportTransactions.Visible = mVisibleTransactions
            pnlExportSingle.Visible = mVisibleSingle

        Else

        End If


    End Sub


    Private Sub lblMessageLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblMessageLink.LinkClicked


        ' Opens the fixed web address with the system's default handler only when the label has
        ' text.
        If Not lblMessageLink.Text = "" Then

            Process.Start("https://tse.vendor.example")

        End If

    End Sub


End Class
