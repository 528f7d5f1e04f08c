' Handles setting up the form that manages the security device: localized message texts, finding
' the device by its marker file TSE-IO.bin, storing its path, and writing hash-chained protocol
' entries. It also lists and resets workstation registrations, and can stop and later relaunch two
' helper programs. SetTexte must run before the form is shown, because BuiltListview reads column
' headers from proTexte. The two running flags are shared by the helper-process methods:
' Others_Running_Check sets them, Others_Running_Kill relies on them, and Others_Running_Start
' consumes them and then clears them.
Imports ResiGo
Imports System.Collections.Generic
Imports ADODB
Imports System.Data.OleDb
Imports System.Security
Imports System.IO
Imports System.Drawing.Printing
Partial Public Class frmTSEMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents pnlExportAuswahl As System.Windows.Forms.Panel
    Friend WithEvents grbpExport As GroupBox
    Friend WithEvents pnlMessage As GroupBox
    Friend WithEvents lblMessage As Label
    ''' <summary>
    ''' Hidden until SetWorkstationText finds a non-empty workstation ID in the local INI file.
    ''' </summary>
    Friend WithEvents lblWorkstationCurrent As Label


    ''' <summary>
    ''' Fills proTexte indices 0 to 22 through Mu.TransText so every message is translated. Indices
    ''' 12 to 14 later become the list view column headers in BuiltListview. Index 1 carries the
    ''' placeholders #, ##, &amp; and &amp;&amp;.
    ''' </summary>
    Private Sub SetProTexte()
        proTexte(0) = Mu.TransText("Initialisierung der TSE erfolgreich durchgeführt")
        proTexte(1) = Mu.TransText("Daten übernommen: AdminPIN: # AdminPUK: ## TimeadminPIN: & TimeadminPUK: &&")
        proTexte(2) = Mu.TransText("Initialisierung der TSE wurde nicht durchgeführt Grund: ")
        proTexte(3) = Mu.TransText("Speicherung der TSE-Daten nicht möglich. Grund: ")
        proTexte(4) = Mu.TransText("Speicherung der TSE-Daten erfolgreich durchgeführt.")
        proTexte(5) = Mu.TransText("# Arbeitsplatz konnte erfolgreich registriert werden.")
        proTexte(6) = Mu.TransText("# Arbeitsplatz konnte nicht registriert werden.")
        proTexte(7) = Mu.TransText("Kassenversion ist veraltet. Update die Kasse um die TSE verwenden zu können.")
        proTexte(8) = Mu.TransText("TSE kann nur mit einer lizenziertern Version verwendet werden. Lizenziere die Kasse über die Kassenfront - Lizenzierung")
        proTexte(9) = Mu.TransText("Es wurde eine ungültige Nummer übertragen. Wende dich an den Support für Hilfe.")
        proTexte(10) = Mu.TransText("Für den angegebenen Anbieter wurde keine TSE gefunden.")
        proTexte(11) = Mu.TransText("Die TSE wurde nicht in unserem System hinterlegt.")
        proTexte(12) = Mu.TransText("Kennung des Arbeitsplatzes")
        proTexte(13) = Mu.TransText("Seriennummer")
        proTexte(14) = Mu.TransText("Angemeldet")
        proTexte(15) = Mu.TransText("Arbeitsplatz wurde erfolgreich registriert")
        proTexte(16) = Mu.TransText("Arbeitsplatz konnte nicht registriert werden.")
        proTexte(17) = Mu.TransText("Es wurde kein Arbeitsplatz aus der Liste ausgewählt.")
        proTexte(18) = Mu.TransText("Für die verwendung der TSE ist eine vorhandene Internetverbindung vorraussetzung.")
        proTexte(19) = Mu.TransText("Sicherung vor Initialiserung konnte nicht erstellt werden. Vorgang wird abgebrochen")
        proTexte(20) = Mu.TransText("Sicherung vor Registrierung konnte nicht erstellt werden. Vorgang wird abgeborchen")
        proTexte(21) = Mu.TransText("Sicherung nach Registrierung konnte nicht erstellt werden.")
        proTexte(22) = Mu.TransText("Sicherung nach Registrierung konnte nicht erstellt werden.")

        ' The two-character placeholders are replaced before their one-character forms, so "##"
        ' and "&&" are not split into single "#" and "&" matches.
        proTexte(1).Replace("##", "").Replace("&&", "").Replace("#", "").Replace("&", "")
    End Sub

    ''' <summary>
    ''' Called by Initialisierung before ShowDialog, so the texts exist before any list view column
    ''' or message uses them.
    ''' </summary>
    Private Sub SetTexte()
        SetProTexte()
    End Sub

    ''' <summary>
    ''' Returns True when pPath is an existing folder that contains TSE-IO.bin. Otherwise it
    ''' searches the removable drives, and if the user accepts a new location it stores that path
    ''' and logs the change. An empty pPath returns False without any search or message.
    ''' pWithoutMessage suppresses only the "no path found" message; the Yes/No question is still
    ''' shown.
    ''' </summary>
    Private Function Check_TSEPath(pPath As String, Optional pWithoutMessage As Boolean = False) As Boolean
        Check_TSEPath = False
        Dim lCheckNewPath As Boolean = True
        If pPath <> "" Then
            If Directory.Exists(pPath) Then
                Dim lDateiName As String = "TSE-IO.bin"
                If File.Exists(Path.Combine(pPath, lDateiName)) Then
                    Check_TSEPath = True
                    lCheckNewPath = False
                End If
            End If
            ' Still True when the folder is missing or when the folder lacks the marker file; both
            ' cases fall through to the drive search.
            If lCheckNewPath Then
                Dim lTSEPath As String = Get_NewTSEPath()
                If lTSEPath = "" Then
                    Check_TSEPath = False
                    If Not pWithoutMessage Then
                        Mel.Message("Es konnte kein gültiger Pfad zur TSE gefunden werden. Schließe eine TSE an und starte die Kasse neu.")
                    End If
                Else
                    ' The default text covers the refusal branch, where # becomes the current user
                    ' ID.
                    Dim lEntryTextTSE As String = "Pfadänderung wurde vom Benutzer # abgebrochen"
                    If Mel.Message("Es wurde eine Änderung des TSE-Pfades entdeckt. Soll diese angewendet werden?") = MessageReturn.YES Then
                        SpeicherPfad(lTSEPath)
                        ' Example: old path "E:" and new path "F:" produce "Zugriffpfad der TSE
                        ' wurde von E: zu F: geändert". The "#" placeholder is replaced before
                        ' "&".
                        lEntryTextTSE = "Zugriffpfad der TSE wurde von # zu & geändert"
                        lEntryTextTSE = lEntryTextTSE.Replace("#", pPath)
                        lEntryTextTSE = lEntryTextTSE.Replace("&", lTSEPath)
                        SchreibTSEEintrag(lEntryTextTSE)
                        Check_TSEPath = True
                    Else
                        lEntryTextTSE = lEntryTextTSE.Replace("#", Cnf.Users_ID)
                        SchreibTSEEintrag(lEntryTextTSE)
                        Check_TSEPath = False
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the path into TSE_PATH with no WHERE clause, so every TSEINFOS row gets it. Any
    ''' exception is swallowed and only flagged through gbl_ErrorBehandelt.
    ''' </summary>
    Private Function SpeicherPfad(pNewPath As String) As Boolean
        Try
            Dim lSqlString As String = Fl.ImplantSQL("UPDATE TSEINFOS SET TSE_PATH={$}", {pNewPath})
            Con.ExecuteNQ(lSqlString)
        Catch ex As Exception
            gbl_ErrorBehandelt = True
        End Try
    End Function

    ''' <summary>
    ''' Logs into the German signature protocol with an empty user, so SchreibeEintrag falls back to
    ''' Cnf.Users_ID, and uses the message type Andere.
    ''' </summary>
    Private Sub SchreibTSEEintrag(ByVal pText As String)
        SchreibeEintrag(pText, "", eSignaturProtokollDB.SignaturDE, clsSignaturMessage.eSignaturMessage.Andere, True)
    End Sub

    ''' <summary>
    ''' Inserts one protocol row, reads back its key, finds the previous row's id, and stores a SHA1
    ''' hash over both ids, the timestamp, the user and the text. Each entry is thereby chained to
    ''' the one before it. An empty pWorkText writes nothing at all.
    ''' </summary>
    Private Sub SchreibeEintrag(pWorkText As String, pUser As String, pDBType As eSignaturProtokollDB, Optional pMessageTyp As clsSignaturMessage.eSignaturMessage = clsSignaturMessage.eSignaturMessage.Andere, Optional pErfassungDaten As Boolean = True)
        Dim lPVers As String = ""
        Dim lTSE As String = ""
        Dim lTypID As ClsFuncLib.eSignierTyp = ClsFuncLib.eSignierTyp.Kein
        Dim lAesKEy As String = ""
        Dim lUser As String = ""

        If pUser <> "" Then
            lUser = pUser
        Else
            lUser = Cnf.Users_ID
        End If

        If pWorkText <> "" Then
            ' The adjusted text is the value that is both inserted and hashed, so the stored text
            ' and the hash input match.
            pWorkText = Fl.TeststringLen(pWorkText, 255)

            Dim lDBName As String = Get_MessageDB(pDBType)
            ' One timestamp feeds both the inserted Datum column and the hash input.
            Dim lSDatum As DateTime = DateAndTime.Now
            Dim lSQL As String = ""

            ' The Austrian table also records the cashbox ID, fiscal type and key from Fiskal, but
            ' only when pErfassungDaten is set; otherwise empty values and Kein are stored.
            If pDBType = eSignaturProtokollDB.SignaturAT Then
                If pErfassungDaten Then 'Erkennungsnummern des Systems abrufen für den Export die Daten sichern
                    Con.ExecuteSCString("SELECT CASHBOXID FROM Fiskal")
                    lTSE = Con.ExecuteSCString("SELECT CASHBOXID FROM Fiskal")
                    lPVers = Application.ProductVersion
                    lTypID = CType(Con.ExecuteSCInt("SELECT Fiskaltyp FROM Fiskal"), ClsFuncLib.eSignierTyp)
                    lAesKEy = Con.ExecuteSCString("SELECT Aeskey FROM Fiskal")
                End If
                lSQL = "INSERT INTO " & lDBName & " (Worktext,UsersID,Datum,MessageTyp,PVersion,CashboxID,SignaturTyp,AesKey) VALUES ({$},{$},{§},{#},{$},{$},{#},{$})"
                lSQL = Fl.ImplantSQL(lSQL, {pWorkText, lUser, lSDatum, pMessageTyp, lPVers, lTSE, lTypID, lAesKEy})
            ElseIf pDBType = eSignaturProtokollDB.SignaturDE Then
                'SignaturDEProtokoll
                If pErfassungDaten Then 'Erkennungsnummern des Systems abrufen für den Export die Daten sichern
                    lTSE = Con.ExecuteSCString(Fl.ImplantSQL("SELECT TOP 1 CRSerialnumber FROM Fiskal"))
                    lPVers = Application.ProductVersion
                End If
                ' The German table's PROTOKOLLTYPE receives pMessageTyp; the other two numeric
                ' columns receive lTypID, which stays Kein in this branch.
                lSQL = "INSERT INTO " & lDBName & " (WORKTEXT,USERID,DATUM,PROTOKOLLTYPE,ANZEIGETYP,MESSAGENUMBER) VALUES ({$},{$},{§},{#},{#},{#})"
                lSQL = Fl.ImplantSQL(lSQL, {pWorkText, lUser, lSDatum, pMessageTyp, lTypID, lTypID})
            End If
            ' The key returned by ExecuteQKey is treated as the new row's ID for the chain lookup
            ' and the hash update below.
            Dim lID As Integer = Con.ExecuteQKey(lSQL)

            ' The predecessor is the highest id below the new one, so gaps from deleted rows do
            ' not break the chain.
            lSQL = "SELECT TOP 1 id FROM " & lDBName & " WHERE id < {#} ORDER BY id DESC"
            lSQL = Fl.ImplantSQL(lSQL, {lID})
            Dim lPrevID As Integer = Con.ExecuteSCInt(lSQL)

            ' Example: previous id 41, new id 42, user "7", text "X" hash "PosSig4142" followed by
            ' the date string and then "7X".
            Dim lHash As String = SHA1StringHash("PosSig" & lPrevID.ToString & lID.ToString & lSDatum.ToString & lUser & pWorkText)

            ' Done as a separate update because the ID that the hash needs is only known after the
            ' insert.
            lSQL = Fl.ImplantSQL("UPDATE " & lDBName & " SET Hashcode={$} WHERE ID={#}", {lHash, lID})
            Con.ExecuteNQ(lSQL)
        End If
    End Sub

    ''' <summary>
    ''' Maps the protocol type to its table name. Any other value yields "", which would leave the
    ''' INSERT without a table.
    ''' </summary>
    Private Function Get_MessageDB(pDBType As eSignaturProtokollDB) As String
        Get_MessageDB = ""
        Select Case pDBType
            Case eSignaturProtokollDB.SignaturAT
                Get_MessageDB = "FiskalMessage"
            Case eSignaturProtokollDB.SignaturDE
                Get_MessageDB = "SignaturDEProtokoll"
        End Select
    End Function

    ''' <summary>
    ''' Collects the ready removable drives in GetDrives order and returns the first one whose root
    ''' holds TSE-IO.bin. Backslashes are stripped, so "F:\" becomes "F:". Returns "" when no drive
    ''' matches or none is ready.
    ''' </summary>
    Private Function Get_NewTSEPath() As String
        Get_NewTSEPath = ""
        Dim lList As New List(Of String)
        For Each drive As DriveInfo In DriveInfo.GetDrives()
            If drive.DriveType = DriveType.Removable Then
                If drive.IsReady Then
                    lList.Add(drive.RootDirectory.Root.ToString)
                End If
            End If
        Next
        If lList.Count > 0 Then
            Dim lDateiName As String = "TSE-IO.bin"
            Dim lDateiFound As Boolean = False
            Dim lFolderName As String = ""
            For Each pFolder As String In lList
                If File.Exists(Path.Combine(pFolder, lDateiName)) Then
                    lFolderName = pFolder.Replace("\", "")
                    lDateiFound = True
                    Exit For
                End If
            Next
            If lDateiFound Then
                Get_NewTSEPath = lFolderName
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads the WorkstationID key from the Workstation section of LocalWorkstationID.INI in the
    ''' program's start folder. If the file or the value is missing, the label keeps its previous
    ''' state.
    ''' </summary>
    Private Sub SetWorkstationText()
        Dim lIniFilePath As String = gbl_LokalerExeStartPfad & "LocalWorkstationID.INI"
        Dim lSection As String = "Workstation"
        Dim lKey As String = "WorkstationID"
        Dim lCurrentText As String = "Aktuell verwendeter Arbeitsplatz ist : " & vbNewLine
        Dim lWorkstationID As String = ""

        If IO.File.Exists(lIniFilePath) Then
            lWorkstationID = ini.INIGetValue(lIniFilePath, lSection, lKey)
            If lWorkstationID <> "" Then
                lblWorkstationCurrent.Visible = True
                lblWorkstationCurrent.Text = lCurrentText & lWorkstationID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Searches the removable drives only while txtbConPath is empty. On Yes it fills the textbox
    ''' with the found drive, for example "F:", and calls CheckMaskAvailes.
    ''' Check_ShownChangeMust(True) runs in every case, whether or not a device was found.
    ''' </summary>
    Private Sub FristStartCheck()
        SetWorkstationText()
        Dim lList As New List(Of String)
        If txtbConPath.Text = "" Then
            For Each drive As DriveInfo In DriveInfo.GetDrives()
                If drive.DriveType = DriveType.Removable Then
                    If drive.IsReady Then
                        lList.Add(drive.RootDirectory.Root.ToString)
                    End If
                End If
            Next
        End If
        If lList.Count > 0 Then
            Dim lDateiName As String = "TSE-IO.bin"
            Dim lDateiFound As Boolean = False
            Dim lFolderName As String = ""
            For Each pFolder As String In lList
                If File.Exists(Path.Combine(pFolder, lDateiName)) Then
                    lFolderName = pFolder.Replace("\", "")
                    lDateiFound = True
                    Exit For
                End If
            Next
            If lDateiFound Then
                If Mel.Message("Es wurde eine angeschlossene TSE erkannt. Soll diese automatisch zugeordnet werden?", "TSE", "Frage", "Ja", "Nein") = MessageReturn.YES Then
                    txtbConPath.Text = lFolderName
                    CheckMaskAvailes()
                End If
            End If
        End If
        Check_ShownChangeMust(True)
    End Sub

    ''' <summary>
    ''' Sets up the window and then blocks in ShowDialog until the form closes; the texts are filled
    ''' first.
    ''' </summary>
    Public Sub Initialisierung()
        MinimizeBox = False
        MaximizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        SetTexte()
        ShowDialog()
    End Sub

    ''' <summary>
    ''' Latched flags: set by Others_Running_Check, used by Others_Running_Kill and
    ''' Others_Running_Start, and cleared only at the end of Others_Running_Start.
    ''' </summary>
    Dim DialogExeRunning As Boolean
    Dim Dirs21ExeRunning As Boolean

    Dim DialogExeName As String = "DalmeLin"
    Dim Dirs21ExeName As String = "TorriVel"

    ''' <summary>
    ''' Queries a process name only while its flag is False, so a flag that is already True stays
    ''' True. Each loop exits on its first element, which amounts to testing whether any process
    ''' with that name exists.
    ''' </summary>
    Private Sub Others_Running_Check()

        If DialogExeRunning = False Then
            Dim plist() As Process
            plist = Process.GetProcessesByName(DialogExeName)
            For Each p As Process In plist
                DialogExeRunning = True
                Exit For
            Next
        End If
        If Dirs21ExeRunning = False Then
            Dim pList2() As Process
            pList2 = Process.GetProcessesByName(Dirs21ExeName)
            For Each p As Process In pList2
                Dirs21ExeRunning = True
                Exit For
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs the check first, so the flags remember which helpers were running. It then ends every
    ''' process with either name, and Others_Running_Start can relaunch exactly those helpers later.
    ''' </summary>
    Private Sub Others_Running_Kill()
        Others_Running_Check()
        If DialogExeRunning Then
            Dim plist() As Process
            plist = Process.GetProcessesByName(DialogExeName)
            For Each p As Process In plist
                p.Kill()
            Next
        End If
        If Dirs21ExeRunning Then
            Dim pList2() As Process
            pList2 = Process.GetProcessesByName(Dirs21ExeName)
            For Each p As Process In pList2
                p.Kill()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Relaunches only the helpers whose flags are set and whose executables exist in the start
    ''' folder. A Users_ID of a single space selects the SERVICE argument, as the inline comments
    ''' describe.
    ''' </summary>
    Private Sub Others_Running_Start()
        If DialogExeRunning Then
            Dim lParameter As String = ""
            Dim ldestfullPath As String = gbl_LokalerExeStartPfad & "DalmeLin.exe"
            If IO.File.Exists(ldestfullPath) Then
                If Cnf.Users_ID = " " Then
                    'Kasse wurde vom Service gestartet
                    lParameter = ldestfullPath & " LIZENZ SERVICE CID=" & Cnf.CID
                Else
                    'Kasse wurde vom User gestartet
                    lParameter = ldestfullPath & " LIZENZ CID=" & Cnf.CID
                End If
                Shell(lParameter, AppWinStyle.MinimizedFocus)
            End If
        End If

        If Dirs21ExeRunning Then
            Dim ldestfullPath As String = gbl_LokalerExeStartPfad & "TorriVel.exe"
            If IO.File.Exists(ldestfullPath) Then
                ' Shell returns 0 when it cannot start the program; only the second helper reports
                ' that failure.
                If Shell(ldestfullPath & " " & Cnf.CID, AppWinStyle.MinimizedFocus) = 0 Then
                    Mel.Message("Der Programmstart für die Schnittstelle Lanlavik ist gescheitert", "Problem")
                End If
            End If
        End If

        ' Clearing the flags lets the next Others_Running_Check query both processes again.
        DialogExeRunning = False
        Dirs21ExeRunning = False
    End Sub

    ''' <summary>
    ''' Column widths are percentages of the list width: 30, 35, 17 and 17. Example: a width of 500
    ''' gives 5 per percent, so the columns are 150, 175, 85 and 85 wide. The widths are computed
    ''' once here and do not follow later resizing.
    ''' </summary>
    Private Sub BuiltListview()
        With lvDevices
            .MultiSelect = False
            .FullRowSelect = True
            .CheckBoxes = False
            .View = View.Details
            .LabelEdit = False

            .Columns.Clear()

            Dim spaltenBreite = CSng(.Width / 100)
            .Columns.Add(proTexte(12), CInt(spaltenBreite * 30), HorizontalAlignment.Left)
            .Columns.Add(proTexte(13), CInt(spaltenBreite * 35), HorizontalAlignment.Left)
            .Columns.Add(proTexte(14), CInt(spaltenBreite * 17), HorizontalAlignment.Left)
            .Columns.Add("Start", CInt(spaltenBreite * 17), HorizontalAlignment.Left)

            .Items.Clear()

        End With
    End Sub

    ''' <summary>
    ''' Builds one clsTSEWorkStationRegister per WORKSTATIONS row from its ID and serial number
    ''' columns. The reader is closed after the loop.
    ''' </summary>
    Private Function RegisterAllDevices() As List(Of clsTSEWorkStationRegister)
        RegisterAllDevices = New List(Of clsTSEWorkStationRegister)
        Dim lOleRead As OleDbDataReader
        Dim lSQl As String = Fl.ImplantSQL("SELECT WORKSTATIONS_ID, CRSERIALNUMBER, TSESTATE FROM WORKSTATIONS")
        lOleRead = Con.ReaderRead(lSQl)
        While lOleRead.Read()
            Dim lWorkStations As New clsTSEWorkStationRegister(Fl.GetString(0, lOleRead), Fl.GetString(1, lOleRead))
            RegisterAllDevices.Add(lWorkStations)
        End While
        Con.ReaderClos(lOleRead)
    End Function

    ''' <summary>
    ''' Acts only when no workstation is both signature-active and in TSESTATE 1. If exactly one
    ''' workstation has TSESTATE 1, it is marked active automatically. With zero or several
    ''' candidates, the user is asked to choose the workstation the device is attached to.
    ''' </summary>
    Private Sub Check_SignaturWorkstations()
        Dim SSQL As String = ""
        Dim lkasse As String = ""
        SSQL = Fl.ImplantSQL("SELECT COUNT(WORKSTATIONS_ID) FROM WORKSTATIONS WHERE SIGNATUREINHEITAKTIV={!} AND TSESTATE={#}", {True, 1})
        If Con.ExecuteSCInt(SSQL) = 0 Then
            Dim lCount As Integer
            SSQL = Fl.ImplantSQL("SELECT COUNT(WORKSTATIONS_ID) FROM WORKSTATIONS WHERE TSESTATE={#}", {1})
            lCount = Con.ExecuteSCInt(SSQL)
            If lCount = 1 Then
                SSQL = Fl.ImplantSQL("SELECT WORKSTATIONS_ID FROM WORKSTATIONS WHERE TSESTATE={#}", {1})
                lkasse = Con.ExecuteSCString(SSQL)
                If lkasse <> "" Then
                    SSQL = Fl.ImplantSQL("UPDATE WORKSTATIONS SET SIGNATUREINHEITAKTIV={!} WHERE WORKSTATIONS_ID={$}", {True, lkasse})
                    Con.ExecuteNQ(SSQL)
                End If
            Else
                Mel.Message("Es muss noch ein Arbeitsplatz ausgewählt werden, andem die TSE angeschlossen ist (Sicherheitseinrichtung starten)")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the signature unit on every Companys row and sets TSESTATE and TSEINITIAL to 0 on
    ''' every workstation. It then reloads the list so the reset is visible.
    ''' </summary>
    Private Sub ResetCashRegister()
        Dim lSus As ClsFuncLib.eSignaturUnit = ClsFuncLib.eSignaturUnit.None
        Dim SSQL As String = Fl.ImplantSQL("UPDATE Companys SET SIGNATURUNIT={#}, SIGNATURUNITOPERATOR={#}", {lSus, eTSEprovider.cryptovision})
        Con.ExecuteNQ(SSQL)
        SSQL = Fl.ImplantSQL("UPDATE WORKSTATIONS SET TSESTATE={#}, TSEINITIAL={!};", {0, 0})
        Con.ExecuteNQ(SSQL)
        DeviceRefresh()
    End Sub

    ''' <summary>
    ''' Rebuilds the list from WORKSTATIONS. Column three shows "Ja" only for TSESTATE 1, and column
    ''' four reflects SignaturStart. Fl.GenerateSerialNumberWorkstation runs after the reader has
    ''' been closed.
    ''' </summary>
    Private Sub DeviceRefresh()
        lvDevices.Items.Clear()
        Dim lOleRead As OleDbDataReader
        Dim lSQL As String = Fl.ImplantSQL("SELECT WORKSTATIONS_ID, CRSERIALNUMBER, TSESTATE,SignaturStart FROM WORKSTATIONS")
        lOleRead = Con.ReaderRead(lSQL)

        While lOleRead.Read()
            Dim lTitem As New ListViewItem
            lTitem.Text = Fl.GetString(0, lOleRead)
            lTitem.SubItems.Add(Fl.GetString(1, lOleRead))
            Dim lstate As Integer = Fl.GetInt(2, lOleRead)

            If lstate = 1 Then
                lTitem.SubItems.Add("Ja")
            Else
                lTitem.SubItems.Add("Nein")
            End If
            Dim lst1 As Boolean = Fl.GetBool(3, lOleRead)

            If lst1 Then
                lTitem.SubItems.Add("Ja")
            Else
                lTitem.SubItems.Add("Nein")
            End If
            ' The Tag holds the serial number, not the workstation ID shown in the first column,
            ' so code that reads the selection receives the serial number.
            lTitem.Tag = Fl.GetString(1, lOleRead)
            lvDevices.Items.Add(lTitem)
        End While

        Con.ReaderClos(lOleRead)


        Fl.GenerateSerialNumberWorkstation()


    End Sub

End Class
