' Runs in the tray and drives two interfaces: a cash-register transfer file and a telephone
' interface, each set up from its own INI file. On load it reads both INI files, marks each
' interface active only when a file name is configured, hides itself and starts a one-second
' timer. Each tick calls StartKassenInterfaceUniversal, which counts ticks up to the configured
' interval and then hands an existing transfer file to cUniPos.ReadFile, and then calls
' StartTelefonInterface. Non-zero results make the tray icon blink. Saving writes both settings
' back to their INI files and regenerates TELCATCH.CFG for the telephone side.
Imports System.IO
Imports System.Text
Imports System.Net.Sockets
Imports System.Data.SqlClient
Imports RALBEZO.DataTransfer.Types
Imports System.Runtime.Serialization.Formatters.Binary
Imports DalmeLin.ClsFuncLib

Partial Public Class FrmDialog

#Region "Modul globale Variablen"
    'Icon Variable für das Tray-Icon  

    'Für die Event Prozeduren um eine doppel ausführung zu veremeiden
    Dim bInArbeit As Boolean
    'Für das Tray Icon
    Dim iBlinkZaehler As Integer
    ''' <summary>
    ''' Flipped on every tick while iErrorIcon is set, so the tray icon alternates between the form
    ''' icon and IconError once per second.
    ''' </summary>
    Dim bBlinkStatus As Boolean
#End Region

#Region "Interne Prozeduren"
    ''' <summary>
    ''' Timer1 is disabled first so no tick can run before FrmDialog_Load has read the INI files and
    ''' set the interface flags.
    ''' </summary>
    Private Sub Initialisierung()

        Timer1.Enabled = False
        ' The icons are loaded from resources embedded beside the FrmDialog type, so these names
        ' must match the embedded resource names exactly.
        IconError = New Drawing.Icon(GetType(FrmDialog), "POS_ERROR.ico")
        IconOK = New Drawing.Icon(GetType(FrmDialog), "POS_OK.ico")
        IconAktion = New Drawing.Icon(GetType(FrmDialog), "POS_ACTION.ico")

        ' Menu order matters: ContextMenuClick treats index 0 as "show window" and any other index
        ' as "end monitoring".
        Dim item As MenuItem
        item = New MenuItem
        item.Text = ModStart.Mu.TransText("Fenster anzeigen")
        AddHandler item.Click, AddressOf Me.ContextMenuClick
        ContextMenu1.MenuItems.Add(item)

        item = New MenuItem
        item.Text = ModStart.Mu.TransText("Überwachung beenden")
        AddHandler item.Click, AddressOf Me.ContextMenuClick
        ContextMenu1.MenuItems.Add(item)

        NotifyIcon1.Icon = Me.Icon
        NotifyIcon1.Visible = True
        NotifyIcon1.Text = ModStart.Mu.TransText("Schnittstelle")
        NotifyIcon1.ContextMenu = ContextMenu1

        ' The chosen text is stored unchanged under CashRegisterName in the INParms section and
        ' restored from it on load.
        With cbxKassen
            .Items.Clear()
            .Items.Add("Allegro")
            .Items.Add("Amadeus")
            .Items.Add("CARAT (TBT)")
            .Items.Add("MaxiKass Win")
            .Items.Add("PosBill")
            .Items.Add("PAD - Pos-Pad")
            .Items.Add("SEPTIM")
            .Items.Add("Synergy-Gastro (CDS)")
            .Items.Add("TOPOS (Lapso)")
            .Items.Add("XENIA")
        End With

        ' gbUmsatz is laid exactly over gbAuslage; cbxUmsatz_CheckedChanged shows only one of the
        ' two at a time.
        gbUmsatz.Size = gbAuslage.Size
        gbUmsatz.Location = gbAuslage.Location

        Me.Width = 544

        'Sprachvariablen
        Texte(0) = ModStart.Mu.TransText("Parameter bestimmen")
        ' Other methods pick these texts by index (3 waiting, 9 inactive, 12 unoccupied room), so
        ' reordering the assignments changes which status message appears.
        Texte(1) = ModStart.Mu.TransText("Daten wurden gespeichert")
        Texte(2) = ModStart.Mu.TransText("Maximal 100 Sekunden")
        Texte(3) = ModStart.Mu.TransText("Warte auf Daten")
        Texte(4) = ModStart.Mu.TransText("Der MwSt-Schlüssel muß zwischen 0 und 5 liegen.")
        Texte(5) = ModStart.Mu.TransText("Artikel existiert nicht")
        Texte(6) = ModStart.Mu.TransText("Die Übergabedatei kann nicht gelesen werden.")
        Texte(7) = ModStart.Mu.TransText("Die übergebene Gastnummer existiert nicht.")
        Texte(8) = ModStart.Mu.TransText("Es kann kein Konto gefunden werden.")
        Texte(9) = ModStart.Mu.TransText("Diese Schnittstelle ist nicht aktiv!")
        Texte(10) = ModStart.Mu.TransText("Gesprächsdauer:")
        Texte(11) = ModStart.Mu.TransText("Gesprächsende:")
        Texte(12) = ModStart.Mu.TransText("Telefonat aus nicht belegtem Zimmer")

        ' Only a default; LeseTelefonParameter overwrites it from ConversationDurationTransfer
        ' when the telephone INI exists.
        cbDauer.Checked = True

        ' The selected port goes into ErzeugeTelINI's settings line as the part before the colon.
        With cbxSchnittstelle.Items
            .Clear()
            .Add("COM1")
            .Add("COM2")
            .Add("COM3")
            .Add("COM4")
            .Add("COM5")
            .Add("COM6")
            .Add("COM7")
            .Add("COM8")
        End With
        With cbxBaud.Items
            .Clear()
            .Add("300")
            .Add("600")
            .Add("1200")
            .Add("2400")
            .Add("4800")
            .Add("9600")
            .Add("19200")
        End With

        With cbxParitaet.Items
            .Clear()
            .Add("N")
            .Add("E")
            .Add("O")
        End With

        With cbxBits.Items
            .Clear()
            .Add("8")
            .Add("7")
        End With
        With cbxStopBits.Items
            .Clear()
            .Add("1")
            .Add("2")
        End With

        ' In ErzeugeTelINI, "H" writes the line "DTR" to TELCATCH.CFG; any other value, including
        ' an empty one, writes "0".
        With cbxDTR.Items
            .Clear()
            .Add("L")
            .Add("H")
        End With
        With cbxProtokoll.Items
            .Clear()
            .Add("XON")
            .Add("RTS")
            .Add("NON")
        End With

        ' The first entry is translated text, so the value stored as DateFormat for it depends on
        ' the active language.
        With cbxDatum.Items
            .Clear()
            .Add(ModStart.Mu.TransText("Systemzeit"))
            .Add("DD.MM.YYYY")
            .Add("DD.MM.YY")
            .Add("DD.MM")
            .Add("DD.Mon.YY")
            .Add("DD.Mon.YYYY")
            .Add("MM.DD.YY")
            .Add("MM.DD.YYYY")
            .Add("MMDDYYYY")
            .Add("MM.DD")
            .Add("YYYY.MM.DD")
            .Add("YY.MM.DD")
        End With
    End Sub
#End Region


    ''' <summary>
    ''' Reads the register settings from the INParms section, decides which interfaces are active,
    ''' hides the form and starts the timer that does the polling.
    ''' </summary>
    Private Sub FrmDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim lsSection As String
        If System.IO.File.Exists(ModStart.mIniDateinameKasse) Then
            lsSection = "INParms"
            tbSendDateiNname.Text = ModStart.INIGetValue(ModStart.mIniDateinameKasse, lsSection, "DataName")
            tbSendPfad.Text = ModStart.INIGetValue(ModStart.mIniDateinameKasse, lsSection, "DataPath")
            ' kiuDateiname is built by plain concatenation, so the path needs a trailing
            ' backslash: "C:\POS" plus "OSUMSATZ.DAT" would otherwise become "C:\POSOSUMSATZ.DAT".
            If Not tbSendPfad.Text.EndsWith("\") Then
                tbSendPfad.Text &= "\"
            End If
            ' IntervalSec must hold a number; CInt raises an exception on non-numeric text.
            nudIntervall.Value = CInt(INIGetValue(mIniDateinameKasse, lsSection, "IntervalSec"))
            cbxKassen.Text = ModStart.INIGetValue(ModStart.mIniDateinameKasse, lsSection, "CashRegisterName")

            nudKasse.Value = 0
            ' kiuActiveKasse picks the CashRegisterNoNN section that LeseKasse reads, so the
            ' display starts at register 0.
            kiuActiveKasse = CInt(nudKasse.Value)
            ' Daten anzeigen
            LeseKasse()

            kiuDateiname = Me.tbSendPfad.Text & Me.tbSendDateiNname.Text
            ' An empty DataName disables the register interface. Otherwise cUniPos is created
            ' here, and the timer relies on it when it calls ReadFile.
            If Me.tbSendDateiNname.Text.Length = 0 Then
                lblStatus.Text = Texte(9)
                ModStart.mKassenInterfaceUniversal = False
            Else
                ModStart.mKassenInterfaceUniversal = True
                cUniPos = New clsResigoPOSUniversal
            End If
        Else
            lblStatus.Text = Texte(9)
            ModStart.mKassenInterfaceUniversal = False
        End If

        If System.IO.File.Exists(ModStart.mIniDateiNameTelefon) Then
            LeseTelefonParameter()
            ' telDateiname was just filled by LeseTelefonParameter from the FILE section; empty
            ' means the telephone interface stays off and cTel is not created.
            If telDateiname.Length = 0 Then
                lblStatusTelefon.Text = Texte(9)
                ModStart.mTelefonInterface = False
            Else
                ModStart.mTelefonInterface = True
                cTel = New ClsResigoTelefon
            End If
        Else
            lblStatusTelefon.Text = Texte(9)
            ModStart.mTelefonInterface = False
        End If

        ModStart.Mu.TrasWindow(Me)

        ' Hiding raises VisibleChanged, which closes the three database connections until the
        ' window is shown again.
        Me.Visible = False
        If ModStart.mKassenInterfaceUniversal Then
            Me.lblStatus.Text = Texte(3)
        End If
        If ModStart.mTelefonInterface Then
            Me.lblStatusTelefon.Text = Texte(3)
        End If
        Me.lblStatus.Refresh()
        Me.lblStatusTelefon.Refresh()

        ' Timer1 fires every 1000 ms, so kiuIntervall is the number of seconds between checks for
        ' the transfer file.
        kiuIntervall = CInt(Me.nudIntervall.Value)

        Timer1.Interval = 1000
        Timer1.Enabled = True

        NotifyIcon1.Icon = Me.Icon
    End Sub
    '''---------------------------------------------------------------------------------------------------
    Private Sub ContextMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)

        If CType(sender, MenuItem).Index = 0 Then
            Me.Show()
        Else
            Me.Show()
            Me.Visible = False
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' bInArbeit stops a tick from starting while the previous one is still running. The presence
    ''' of DBTagesabschlussStop.dat in AppPfad suspends all processing until the file is gone.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        If bInArbeit Then Exit Sub
        If System.IO.File.Exists(AppPfad & "DBTagesabschlussStop.dat") Then Exit Sub
        bInArbeit = True

        Dim iWert As Integer
        If ModStart.mKassenInterfaceUniversal Then
            iWert = StartKassenInterfaceUniversal()
            ' The Integer is converted to Boolean here, so any non-zero result, including code 2,
            ' raises the error flag.
            If iWert Then
                iErrorIcon = True
            End If
        End If
        If ModStart.mTelefonInterface Then
            iWert = StartTelefonInterface()
            If iWert Then
                iErrorIcon = True
                ' Result 5 with a list of unoccupied rooms is reported through message 141 instead
                ' of the blink. For example, NichtBelegteZimmer "101" shows that message, sets
                ' Texte(12) and clears iErrorIcon even if the register branch had set it in this
                ' tick.
                If iWert = 5 And NichtBelegteZimmer.Trim.Length > 0 Then
                    ' Message output needs ConSys open, so it is opened only if closed and closed
                    ' again after the message.
                    If ConSys.Status = ConnectionState.Closed Then
                        ConSys.OpenConection()
                    End If
                    ModStart.Mel.Variablele_1 = NichtBelegteZimmer
                    ModStart.Mel.Message(141)
                    lblStatusTelefon.Text = Texte(12)
                    iErrorIcon = False
                    ModStart.ConSys.CloseConection()
                Else
                    iErrorIcon = True
                    NotifyIcon1.Icon = Me.Icon
                End If
            End If
        End If

        ' In this method iErrorIcon is cleared only by the result-5 branch, so once set the icon
        ' keeps blinking on later ticks.
        If iErrorIcon Then
            bBlinkStatus = Not bBlinkStatus
            If bBlinkStatus Then
                NotifyIcon1.Icon = Me.Icon
            Else
                NotifyIcon1.Icon = IconError
            End If
        Else
            NotifyIcon1.Icon = Me.Icon
        End If

        bInArbeit = False
    End Sub

    ''' <summary>
    ''' Connections are opened only while the window is visible, because lookups such as the article
    ''' search run then. Hiding closes all three; the polling opens and closes its own connections.
    ''' </summary>
    Private Sub FrmDialog_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            If ConDB.Status = ConnectionState.Closed Then
                ConDB.OpenConection()
            End If

            If ConSys.Status = ConnectionState.Closed Then
                ConSys.OpenConection()
            End If
            If ConSig.Status = ConnectionState.Closed Then
                ConSig.OpenConection()
            End If

        Else
            ConDB.CloseConection()
            ConSys.CloseConection()
            ConSig.CloseConection()
        End If
    End Sub

    ''' <summary>
    ''' Disposing the NotifyIcon removes it from the tray before Application.Exit ends the process.
    ''' </summary>
    Private Sub FrmDialog_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Timer1.Enabled = False
        NotifyIcon1.Dispose()
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Message 140 asks for confirmation and needs ConSys open. A return of 1 lets the form close;
    ''' anything else cancels the close and re-enables the timer so polling continues.
    ''' </summary>
    Private Sub FrmDialog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If ModStart.ConSys.Status = ConnectionState.Closed Then
            ModStart.ConSys.OpenConection()
        End If

        If ModStart.Mel.Message(140) = 1 Then
            e.Cancel = False
            Exit Sub
        End If
        Timer1.Enabled = True
        e.Cancel = True
    End Sub

    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick
        NotifyIcon1.Icon = Me.Icon
        Me.Show()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves the register settings first, then the telephone settings, which also rewrites
    ''' TELCATCH.CFG.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SpeicherKasseUniversal()
        SpeicherTelefonParameter()
    End Sub

    Private Sub btnMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMin.Click
        Me.Visible = False
        NotifyIcon1.Icon = Me.Icon
    End Sub
#Region ""
    ''' <summary>
    ''' Fills blanks with defaults before writing, so the INI never holds an empty DataName or
    ''' DataPath from this form. It then refreshes kiuDateiname and kiuIntervall so the running
    ''' timer picks up the new values without a restart.
    ''' </summary>
    Private Sub SpeicherKasseUniversal()
        If IsLeerStr(tbSendDateiNname.Text) Then
            tbSendDateiNname.Text = "OSUMSATZ.DAT"
        End If
        If IsLeerStr(tbSendPfad.Text) Then
            tbSendPfad.Text = AppPfad
        End If
        If Not tbSendPfad.Text.EndsWith("\") Then
            tbSendPfad.Text &= "\"
        End If

        ' An interval of 0 would make iZaehler >= kiuIntervall true on every tick; 3 makes the
        ' file check run every third second.
        If Me.nudIntervall.Value = 0 Then
            Me.nudIntervall.Value = 3
        End If

        Dim lsSection As String = "INParms"
        INISetValue(mIniDateinameKasse, lsSection, "DataName", tbSendDateiNname.Text)
        INISetValue(mIniDateinameKasse, lsSection, "DataPath", tbSendPfad.Text)
        INISetValue(mIniDateinameKasse, lsSection, "IntervalSec", Me.nudIntervall.Value.ToString)
        INISetValue(mIniDateinameKasse, lsSection, "CashRegisterName", cbxKassen.Text)

        ' Writes the fields of the register currently shown under its own CashRegisterNoNN
        ' section.
        SpeicherKasse()

        kiuDateiname = Me.tbSendPfad.Text & Me.tbSendDateiNname.Text
        kiuIntervall = CInt(Me.nudIntervall.Value)

        Timer1.Enabled = True
        lblStatus.Text = Texte(1)
        lblStatus.Refresh()
    End Sub

    ''' <summary>
    ''' The section name carries the register number padded to two digits, e.g. 7 gives
    ''' "CashRegisterNo07". Umsatz "1" checks the box; any other value, including a missing key,
    ''' unchecks it.
    ''' </summary>
    Private Sub LeseKasse()
        Dim lsSection As String
        lsSection = "CashRegisterNo" & kiuActiveKasse.ToString.PadLeft(2, "0"c)
        tbKassenName.Text = ModStart.INIGetValue(ModStart.mIniDateinameKasse, lsSection, "Name")
        If ModStart.INIGetValue(ModStart.mIniDateinameKasse, lsSection, "Umsatz") = "1" Then
            cbxUmsatz.Checked = True
        Else
            cbxUmsatz.Checked = False
        End If

        tb1.Text = ModStart.INIGetValue(ModStart.mIniDateinameKasse, lsSection, "Gruppe1")
        tb2.Text = ModStart.INIGetValue(ModStart.mIniDateinameKasse, lsSection, "Gruppe2")
        tb3.Text = ModStart.INIGetValue(ModStart.mIniDateinameKasse, lsSection, "Gruppe3")
        tb4.Text = ModStart.INIGetValue(ModStart.mIniDateinameKasse, lsSection, "Gruppe4")

        tbArt1.Text = ModStart.INIGetValue(ModStart.mIniDateinameKasse, lsSection, "Item1")
        tbArt2.Text = ModStart.INIGetValue(ModStart.mIniDateinameKasse, lsSection, "Item2")
        tbArt3.Text = ModStart.INIGetValue(ModStart.mIniDateinameKasse, lsSection, "Item3")

        tbRT1.Text = ModStart.INIGetValue(ModStart.mIniDateinameKasse, lsSection, "Text1")
        tbRT2.Text = ModStart.INIGetValue(ModStart.mIniDateinameKasse, lsSection, "Text2")
        tbRT3.Text = ModStart.INIGetValue(ModStart.mIniDateinameKasse, lsSection, "Text3")
        tbRT4.Text = ModStart.INIGetValue(ModStart.mIniDateinameKasse, lsSection, "Text4")

    End Sub
    ''' <summary>
    ''' Uses the same section and keys as LeseKasse. It must run while kiuActiveKasse still holds
    ''' the register whose fields are on screen.
    ''' </summary>
    Private Sub SpeicherKasse()
        Dim lsSection As String
        lsSection = "CashRegisterNo" & kiuActiveKasse.ToString.PadLeft(2, "0"c)
        ModStart.INISetValue(ModStart.mIniDateinameKasse, lsSection, "Name", tbKassenName.Text)

        If cbxUmsatz.Checked Then
            ModStart.INISetValue(ModStart.mIniDateinameKasse, lsSection, "Umsatz", "1")
        Else
            ModStart.INISetValue(ModStart.mIniDateinameKasse, lsSection, "Umsatz", "0")
        End If
        ModStart.INISetValue(ModStart.mIniDateinameKasse, lsSection, "Gruppe1", tb1.Text)
        ModStart.INISetValue(ModStart.mIniDateinameKasse, lsSection, "Gruppe2", tb2.Text)
        ModStart.INISetValue(ModStart.mIniDateinameKasse, lsSection, "Gruppe3", tb3.Text)
        ModStart.INISetValue(ModStart.mIniDateinameKasse, lsSection, "Gruppe4", tb4.Text)

        ModStart.INISetValue(ModStart.mIniDateinameKasse, lsSection, "Item1", tbArt1.Text)
        ModStart.INISetValue(ModStart.mIniDateinameKasse, lsSection, "Item2", tbArt2.Text)
        ModStart.INISetValue(ModStart.mIniDateinameKasse, lsSection, "Item3", tbArt3.Text)

        ModStart.INISetValue(ModStart.mIniDateinameKasse, lsSection, "Text1", tbRT1.Text)
        ModStart.INISetValue(ModStart.mIniDateinameKasse, lsSection, "Text2", tbRT2.Text)
        ModStart.INISetValue(ModStart.mIniDateinameKasse, lsSection, "Text3", tbRT3.Text)
        ModStart.INISetValue(ModStart.mIniDateinameKasse, lsSection, "Text4", tbRT4.Text)

    End Sub
#End Region
    ''' <summary>
    ''' Order matters: save under the old number, switch kiuActiveKasse, then load. Loading first
    ''' would overwrite the unsaved fields; switching first would store them under the new register.
    ''' </summary>
    Private Sub nudKasse_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudKasse.ValueChanged
        SpeicherKasse()
        kiuActiveKasse = CInt(Me.nudKasse.Value)
        LeseKasse()
    End Sub


    ''' <summary>
    ''' Clamps the polling interval to 0 through 100 seconds; SpeicherKasseUniversal later replaces
    ''' 0 with 3.
    ''' </summary>
    Private Sub nudIntervall_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudIntervall.Validating
        If Me.nudIntervall.Value > 100 Then Me.nudIntervall.Value = 100
        If Me.nudIntervall.Value < 0 Then Me.nudIntervall.Value = 0
    End Sub

    ''' <summary>
    ''' Limiting the register to 0 through 99 keeps the section suffix at exactly two digits.
    ''' </summary>
    Private Sub nudKasse_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudKasse.Validating
        If Me.nudKasse.Value > 99 Then Me.nudKasse.Value = 99
        If Me.nudKasse.Value < 0 Then Me.nudKasse.Value = 0
    End Sub

    Private Sub cbxUmsatz_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxUmsatz.CheckedChanged
        If cbxUmsatz.Checked Then
            gbUmsatz.Visible = True
            gbAuslage.Visible = False
        Else
            gbUmsatz.Visible = False
            gbAuslage.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Records which article box and which description box the search button and TestArtikel work
    ''' on. kiuOldText lets TestArtikel skip validation when the number was not changed.
    ''' </summary>
    Private Sub tbArt1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbArt1.GotFocus

        kiuSuchFeld = tbArt1
        kiuSuchFeldtext = tbRT1
        kiuOldText = kiuSuchFeld.Text

        ' The single search button is moved level with whichever article box has focus.
        btnSuch.Top = tbArt1.Top
        btnSuch.Visible = True
    End Sub

    Private Sub tbArt2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbArt2.GotFocus
        kiuSuchFeld = tbArt2
        kiuSuchFeldtext = tbRT2
        kiuOldText = kiuSuchFeld.Text
        btnSuch.Top = tbArt2.Top
        btnSuch.Visible = True
    End Sub

    Private Sub tbArt3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbArt3.GotFocus
        kiuSuchFeld = tbArt3
        kiuSuchFeldtext = tbRT3
        kiuOldText = kiuSuchFeld.Text
        btnSuch.Top = tbArt3.Top
        btnSuch.Visible = True
    End Sub

    ''' <summary>
    ''' Fills the active article box with the number picked in FrmLeistungSuche and its description
    ''' box with the name. kiuOldText is updated so the following validation does not look the
    ''' article up again.
    ''' </summary>
    Private Sub btnSuch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuch.Click
        If Not kiuSuchFeld Is Nothing Then
            Dim v As New FrmLeistungSuche
            kiuSuchFeld.Text = v.StartLeistungSuche(True)
            kiuSuchFeldtext.Text = v.Bezeichnung
            kiuOldText = kiuSuchFeld.Text
            v.Close()

            ErrorProvider1.SetError(kiuSuchFeld, "")
            kiuSuchFeldtext.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when no article box was focused, the entry is blank or unchanged. Otherwise it
    ''' loads the article: an unknown number sets the Texte(5) error and clears both boxes, a known
    ''' one clears the error and fills in the description.
    ''' </summary>
    Private Sub TestArtikel()
        If kiuSuchFeld Is Nothing Then Exit Sub
        If kiuSuchFeld.Text.Trim.Length = 0 Then Exit Sub
        If kiuOldText = kiuSuchFeld.Text Then Exit Sub

        Dim ls As New clsArticle(kiuSuchFeld.Text)
        If ls.ArtikelGeladen = False Then
            ErrorProvider1.SetError(kiuSuchFeld, Texte(5))
            kiuSuchFeld.Text = ""
            kiuSuchFeldtext.Text = ""
        Else
            ErrorProvider1.SetError(kiuSuchFeld, "")
            kiuSuchFeldtext.Text = ls.Bezeichnung
        End If
    End Sub
    Private Sub tbArt1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbArt1.Validating
        TestArtikel()
    End Sub

    Private Sub tbArt2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbArt2.Validating
        TestArtikel()
    End Sub

    Private Sub tbArt3_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbArt3.Validating
        TestArtikel()
    End Sub

    Private Sub tbArt4_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        TestArtikel()
    End Sub

    ''' <summary>
    ''' Counts ticks and acts only when the counter reaches kiuIntervall. With an interval of 3,
    ''' ticks 1 and 2 return 0, and tick 3 processes the file if present and resets the counter.
    ''' ReadFile codes: 0 success, 1 unreadable file, 2 no status text, 3 unknown guest number, 4 no
    ''' account; any non-zero code shows the error icon.
    ''' </summary>
    Private Function StartKassenInterfaceUniversal() As Integer
        Dim iResult As Integer = 0

        iZaehler += 1
        If iZaehler >= kiuIntervall Then
            If File.Exists(kiuDateiname) Then
                If ConDB.Status = ConnectionState.Closed Then
                    ConDB.OpenConection()
                End If
                If ConSys.Status = ConnectionState.Closed Then
                    ConSys.OpenConection()
                End If
                If ConSig.Status = ConnectionState.Closed Then
                    ConSig.OpenConection()
                End If
                ' If the signature check fails, all connections are closed and 0 is returned
                ' without resetting iZaehler, so the next tick tries again instead of waiting a
                ' full interval.
                If Fl.SignaturBistDuDa(True) = False Then
                    ConDB.CloseConection()
                    ConSys.CloseConection()
                    ConSig.CloseConection()
                    Exit Function
                End If
                ' IconAktion stays in the tray while the file is being read; the result then
                ' replaces it with IconOK or IconError.
                NotifyIcon1.Icon = IconAktion

                iResult = cUniPos.ReadFile(kiuDateiname)
                Select Case iResult
                    Case 1
                        Me.lblStatus.Text = Texte(6)

                    Case 3
                        Me.lblStatus.Text = Texte(7)

                    Case 4
                        Me.lblStatus.Text = Texte(8)

                    Case 2
                        'keine Aktion

                    Case 0

                End Select

                If iResult = 0 Then
                    NotifyIcon1.Icon = IconOK
                Else
                    NotifyIcon1.Icon = IconError
                End If
                ' Connections are closed after each run, so every processing cycle opens fresh
                ' ones.
                ConDB.CloseConection()
                ConSys.CloseConection()
                ConSig.CloseConection()
            End If
            iZaehler = 0
        End If
        Return iResult
    End Function

    ''' <summary>
    ''' Switches the label between the duration and the call-end caption, matching what
    ''' ConversationDurationTransfer will be stored as.
    ''' </summary>
    Private Sub cbDauer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDauer.CheckedChanged
        If cbDauer.Checked Then
            lblGespraechsDauer.Text = Texte(10)
        Else
            lblGespraechsDauer.Text = Texte(11)
        End If
    End Sub

#Region "Telefoninterface"
    ''' <summary>
    ''' Writes the settings to the FILE, COMParms, Search and Splitting sections of the telephone
    ''' INI, then rebuilds TELCATCH.CFG from the same controls. Most Splitting keys come in From/Len
    ''' pairs taken from the matching Ab/Len fields.
    ''' </summary>
    Private Sub SpeicherTelefonParameter()
        Dim lsFile As String = mIniDateiNameTelefon
        Dim lsSection As String

        lsSection = "FILE"
        ModStart.INISetValue(lsFile, lsSection, "FileName", tbTelDateiName.Text)

        lsSection = "COMParms"
        ModStart.INISetValue(lsFile, lsSection, "Port", cbxSchnittstelle.Text)
        ModStart.INISetValue(lsFile, lsSection, "Baud", cbxBaud.Text)
        ModStart.INISetValue(lsFile, lsSection, "Parity", cbxParitaet.Text)
        ModStart.INISetValue(lsFile, lsSection, "DataBits", cbxBits.Text)
        ModStart.INISetValue(lsFile, lsSection, "StopBits", cbxStopBits.Text)
        ModStart.INISetValue(lsFile, lsSection, "Protocol", cbxProtokoll.Text)
        ModStart.INISetValue(lsFile, lsSection, "DTR", cbxDTR.Text)

        lsSection = "Search"
        ModStart.INISetValue(lsFile, lsSection, "StartChar1", unStart1.Text)
        ModStart.INISetValue(lsFile, lsSection, "StartChar2", unStart2.Text)
        ModStart.INISetValue(lsFile, lsSection, "EndChar1", unEnde1.Text)
        ModStart.INISetValue(lsFile, lsSection, "EndChar2", unEnde2.Text)
        ModStart.INISetValue(lsFile, lsSection, "SearchEndFrom", unSuchab.Text)

        lsSection = "Splitting"
        ModStart.INISetValue(lsFile, lsSection, "BranchNoFrom", unNebenstelleAb.Text)
        ModStart.INISetValue(lsFile, lsSection, "BranchNoLen", unNebenstelleLen.Text)
        ModStart.INISetValue(lsFile, lsSection, "PhoneNumberFrom", unRufnummerAb.Text)
        ModStart.INISetValue(lsFile, lsSection, "PhoneNumberLen", unRufnummerLen.Text)

        ModStart.INISetValue(lsFile, lsSection, "UnitiesFrom", unEinheitenAB.Text)
        ModStart.INISetValue(lsFile, lsSection, "UnitiesLen", unEinheitenLen.Text)
        ModStart.INISetValue(lsFile, lsSection, "TotalpriceFrom", unBetragAB.Text)
        ModStart.INISetValue(lsFile, lsSection, "TotalpriceLen", unBetragLen.Text)
        ModStart.INISetValue(lsFile, lsSection, "DateFrom", unDatumAb.Text)
        ModStart.INISetValue(lsFile, lsSection, "DateLen", unDatumLen.Text)
        ModStart.INISetValue(lsFile, lsSection, "DateFormat", cbxDatum.Text)
        ModStart.INISetValue(lsFile, lsSection, "PriceUnity", tbBuchartikel.Text)
        If cbDauer.Checked Then
            ModStart.INISetValue(lsFile, lsSection, "ConversationDurationTransfer", "1")
        Else
            ModStart.INISetValue(lsFile, lsSection, "ConversationDurationTransfer", "0")
        End If

        ModStart.INISetValue(lsFile, lsSection, "StartTimeHourFrom", unBeginnStundeAb.Text)
        ModStart.INISetValue(lsFile, lsSection, "StartTimeHourLen", unBeginnStundeLen.Text)
        ModStart.INISetValue(lsFile, lsSection, "EndTimeHourFrom", unEndeStundeAb.Text)
        ModStart.INISetValue(lsFile, lsSection, "EndTimeHourLen", unEndeStundeLen.Text)

        ModStart.INISetValue(lsFile, lsSection, "StartTimeMinuteFrom", unBeginnMinuteAb.Text)
        ModStart.INISetValue(lsFile, lsSection, "StartTimeMinuteLen", unBeginnMinuteLen.Text)
        ModStart.INISetValue(lsFile, lsSection, "EndTimeMinuteFrom", unEndeMinuteAb.Text)
        ModStart.INISetValue(lsFile, lsSection, "EndTimeMinuteLen", unEndeMinuteLen.Text)

        ModStart.INISetValue(lsFile, lsSection, "StartTimeSecondFrom", unBeginnSekundeAb.Text)
        ModStart.INISetValue(lsFile, lsSection, "StartTimeSecondLen", unBeginnSekundeLen.Text)
        ModStart.INISetValue(lsFile, lsSection, "EndTimeSecondFrom", unEndeSekundeAb.Text)
        ModStart.INISetValue(lsFile, lsSection, "EndTimeSecondLen", unEndeSekundeLen.Text)

        ErzeugeTelINI()

        lblStatusTelefon.Text = Texte(1)
    End Sub
    ''' <summary>
    ''' Mirrors SpeicherTelefonParameter key for key. The FILE name is also copied to telDateiname,
    ''' which FrmDialog_Load uses to decide whether the telephone interface is active.
    ''' </summary>
    Private Sub LeseTelefonParameter()
        Dim lsFile As String = mIniDateiNameTelefon
        Dim lsSection As String
        'Telefon
        lsSection = "FILE"
        tbTelDateiName.Text = ModStart.INIGetValue(lsFile, lsSection, "FileName")
        telDateiname = tbTelDateiName.Text

        lsSection = "COMParms"
        cbxSchnittstelle.Text = ModStart.INIGetValue(lsFile, lsSection, "Port")
        cbxBaud.Text = ModStart.INIGetValue(lsFile, lsSection, "Baud")
        cbxParitaet.Text = ModStart.INIGetValue(lsFile, lsSection, "Parity")
        cbxBits.Text = ModStart.INIGetValue(lsFile, lsSection, "DataBits")
        cbxStopBits.Text = ModStart.INIGetValue(lsFile, lsSection, "StopBits")
        cbxProtokoll.Text = ModStart.INIGetValue(lsFile, lsSection, "Protocol")
        cbxDTR.Text = ModStart.INIGetValue(lsFile, lsSection, "DTR")
        lsSection = "Search"
        unStart1.Text = ModStart.INIGetValue(lsFile, lsSection, "StartChar1")
        unStart2.Text = ModStart.INIGetValue(lsFile, lsSection, "StartChar2")
        unEnde1.Text = ModStart.INIGetValue(lsFile, lsSection, "EndChar1")
        unEnde2.Text = ModStart.INIGetValue(lsFile, lsSection, "EndChar2")
        unSuchab.Text = ModStart.INIGetValue(lsFile, lsSection, "SearchEndFrom")

        lsSection = "Splitting"
        unNebenstelleAb.Text = ModStart.INIGetValue(lsFile, lsSection, "BranchNoFrom")
        unNebenstelleLen.Text = ModStart.INIGetValue(lsFile, lsSection, "BranchNoLen")
        unRufnummerAb.Text = ModStart.INIGetValue(lsFile, lsSection, "PhoneNumberFrom")
        unRufnummerLen.Text = ModStart.INIGetValue(lsFile, lsSection, "PhoneNumberLen")

        unEinheitenAB.Text = ModStart.INIGetValue(lsFile, lsSection, "UnitiesFrom")
        unEinheitenLen.Text = ModStart.INIGetValue(lsFile, lsSection, "UnitiesLen")
        unBetragAB.Text = ModStart.INIGetValue(lsFile, lsSection, "TotalpriceFrom")
        unBetragLen.Text = ModStart.INIGetValue(lsFile, lsSection, "TotalpriceLen")
        unDatumAb.Text = ModStart.INIGetValue(lsFile, lsSection, "DateFrom")
        unDatumLen.Text = ModStart.INIGetValue(lsFile, lsSection, "DateLen")
        cbxDatum.Text = ModStart.INIGetValue(lsFile, lsSection, "DateFormat")
        tbBuchartikel.Text = ModStart.INIGetValue(lsFile, lsSection, "PriceUnity")

        If ModStart.INIGetValue(lsFile, lsSection, "ConversationDurationTransfer") = "1" Then
            cbDauer.Checked = True
        Else
            cbDauer.Checked = False
        End If
        unBeginnStundeAb.Text = ModStart.INIGetValue(lsFile, lsSection, "StartTimeHourFrom")
        unBeginnStundeLen.Text = ModStart.INIGetValue(lsFile, lsSection, "StartTimeHourLen")
        unEndeStundeAb.Text = ModStart.INIGetValue(lsFile, lsSection, "EndTimeHourFrom")
        unEndeStundeLen.Text = ModStart.INIGetValue(lsFile, lsSection, "EndTimeHourLen")

        unBeginnMinuteAb.Text = ModStart.INIGetValue(lsFile, lsSection, "StartTimeMinuteFrom")
        unBeginnMinuteLen.Text = ModStart.INIGetValue(lsFile, lsSection, "StartTimeMinuteLen")
        unEndeMinuteAb.Text = ModStart.INIGetValue(lsFile, lsSection, "EndTimeMinuteFrom")
        unEndeMinuteLen.Text = ModStart.INIGetValue(lsFile, lsSection, "EndTimeMinuteLen")

        unBeginnSekundeAb.Text = ModStart.INIGetValue(lsFile, lsSection, "StartTimeSecondFrom")
        unBeginnSekundeLen.Text = ModStart.INIGetValue(lsFile, lsSection, "StartTimeSecondLen")
        unEndeSekundeAb.Text = ModStart.INIGetValue(lsFile, lsSection, "EndTimeSecondFrom")
        unEndeSekundeLen.Text = ModStart.INIGetValue(lsFile, lsSection, "EndTimeSecondLen")

    End Sub
    ''' <summary>
    ''' Builds a port settings line such as "COM1:9600,N,8,1,RB1024,XON" and writes TELCATCH.CFG
    ''' from scratch. Nothing is written when no telephone file name is set.
    ''' </summary>
    Private Sub ErzeugeTelINI()
        If tbTelDateiName.Text.Length = 0 Then Exit Sub
        Dim b As StringBuilder
        Dim suchstring As String
        Dim writer As StreamWriter

        b = New StringBuilder
        b.Append(cbxSchnittstelle.Text & ":")
        b.Append(cbxBaud.Text & ",")
        b.Append(cbxParitaet.Text & ",")
        b.Append(cbxBits.Text & ",")
        b.Append(cbxStopBits.Text & ",")
        b.Append("RB1024,")
        b.Append(cbxProtokoll.Text)


        suchstring = b.ToString

        ' LastIndexOf returns -1 when the name has no backslash, which sends the file to AppPfad.
        Dim iTrenser As Integer = tbTelDateiName.Text.LastIndexOf("\")

        Dim lsDateipfad As String

        ' The CFG file goes next to the telephone file when that folder exists: "C:\TEL\CALLS.TXT"
        ' gives "C:\TEL\TELCATCH.CFG". Otherwise it goes into AppPfad.
        If iTrenser > -1 And tbTelDateiName.Text.Length > iTrenser Then
            Dim lsPath As String = tbTelDateiName.Text.Substring(0, iTrenser)
            If System.IO.Directory.Exists(lsPath) Then
                lsDateipfad = lsPath & "\TELCATCH.CFG"
            Else
                lsDateipfad = AppPfad & "TELCATCH.CFG"
            End If
        Else
            lsDateipfad = AppPfad & "TELCATCH.CFG"
        End If

        ' The old file is deleted first, so the new file holds only the lines written below.
        If File.Exists(lsDateipfad) Then
            File.Delete(lsDateipfad)
        End If
        writer = New StreamWriter(lsDateipfad)

        ' Line order is fixed: file name, port settings line, the four start/end characters, DTR
        ' flag, then SearchEndFrom.
        writer.WriteLine(tbTelDateiName.Text)
        writer.WriteLine(suchstring)
        ' The start and end characters are padded to three digits, e.g. "2" becomes "002".
        writer.WriteLine(unStart1.Text.PadLeft(3, "0"c))
        writer.WriteLine(unStart2.Text.PadLeft(3, "0"c))
        writer.WriteLine(unEnde1.Text.PadLeft(3, "0"c))
        writer.WriteLine(unEnde2.Text.PadLeft(3, "0"c))

        If cbxDTR.Text = "H" Then
            writer.WriteLine("DTR")
        Else
            writer.WriteLine("0")
        End If
        writer.WriteLine(unSuchab.Text)
        ' Closing flushes the writer and releases the file; lines still buffered would otherwise
        ' not reach the disk.
        writer.Close()

    End Sub
#End Region

End Class
