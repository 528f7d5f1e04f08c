Imports System.Data.OleDb
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Net

''' <summary>
''' The class body drives the tray application: Load prepares texts, icons, menu and list;
''' Timer1_Tick runs the timed cycle; buttons and the tray menu start single steps by hand;
''' FormClosing decides whether and when the form may really close.
''' </summary>
Public Class FrmNordanex

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' PlaySound from winmm.dll plays a wave file by name. mPlaySound passes SND_ASYNC Or
    ''' SND_NODEFAULT, which is 1 Or 2 = 3: the call returns at once and no system default sound
    ''' plays if the file cannot be played.
    ''' </summary>
    Public Declare Auto Function PlaySound Lib "winmm.dll" Alias "PlaySound" (ByVal name As String, ByVal hmod As Integer, ByVal flags As Integer) As Integer
    Const SND_SYNC As Integer = &H0
    Const SND_ASYNC As Integer = &H1
    Const SND_NODEFAULT As Integer = &H2

    ''' <summary>
    ''' Shared booking helper. Timer1_Tick keeps the Boolean result of BucheReservierungInResiGo(0)
    ''' to learn whether bookings changed.
    ''' </summary>
    Dim cBuchen As New ClsBucheInResiGo
    Dim ContextMenu1 As New ContextMenu
    Private iErrorIcon As Boolean = False

    Private IconError As Icon
    Private IconOK As Icon
    Private IconAktion As Icon
    ''' <summary>
    ''' cWR is replaced on every Aufgehts run. WithEvents lets cWR_Action and cWR_ActionNew drive
    ''' the progress bar. DatenSenden later saves whatever the most recent run built, so it depends
    ''' on Aufgehts having run at least once.
    ''' </summary>
    Friend WithEvents cWR As clsWebRessourcen

    ''' <summary>
    ''' Translated status and menu texts, filled in Load at indices 0 to 16 of 0 to 20. The whole
    ''' array is handed to cWR.MeldeTexte, so moving an index changes what clsWebRessourcen receives
    ''' as well as what this form shows.
    ''' </summary>
    Dim Texte(20) As String

    ''' <summary>
    ''' mFensterOffen is True only after the window was opened from the tray menu. Aufgehts uses it
    ''' to choose between only listing and saving. The progress events touch the controls only while
    ''' it is True.
    ''' </summary>
    Dim mFensterOffen As Boolean = False
    ''' <summary>
    ''' BinAmArbeiten and JetztBeenden form a handshake. While a timed run is busy, FormClosing sets
    ''' JetztBeenden and cancels the close. The next Tick then stops the timer and closes the form.
    ''' </summary>
    Dim BinAmArbeiten As Boolean = False
    Dim JetztBeenden As Boolean = False
    ''' <summary>
    ''' Timer period in milliseconds: 30000 is 30 seconds. It only sets how often Timer1_Tick
    ''' checks. cConfig.Intervall, in minutes, decides whether a run is actually due.
    ''' </summary>
    Dim mInterval As Integer = 30000
    ''' <summary>
    ''' Set per timed run from the automatic booking result; when True the run plays the configured
    ''' sound and recreates NewRes.txt.
    ''' </summary>
    Dim iAenderungSetzen As Boolean = False

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Beenden()
    End Sub

    ''' <summary>
    ''' Hides the window back to the tray. Clearing mFensterOffen makes later Aufgehts runs save
    ''' instead of only listing, and the timer resumes.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        mFensterOffen = False
        Me.Visible = False
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' The timer stays off until initialisation and configuration loading succeed, so no Tick reads
    ''' cConfig before it exists. If Initialisierung fails, the form closes at once and FormClosing
    ''' must cope with missing objects.
    ''' </summary>
    Private Sub FrmNordanex_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Timer1.Enabled = False

        If StartModulNordanex.Initialisierung() = True Then
            StartModulNordanex.cConfig = New clsNordanexConfig(StartModulNordanex.DatinameConfig)

            Texte(0) = StartModulNordanex.Mu.TransText("Vorbereitungen")
            Texte(1) = StartModulNordanex.Mu.TransText("Datei für Übertagung erstellen")
            Texte(2) = StartModulNordanex.Mu.TransText("Daten speichern und senden")
            Texte(3) = StartModulNordanex.Mu.TransText("Übertragung erfolgreich abgeschlossen")
            Texte(4) = StartModulNordanex.Mu.TransText("Keine Kategorien für Nordanex gefunden")
            Texte(5) = StartModulNordanex.Mu.TransText("Daten ermitteln für Kategorie:")
            Texte(6) = StartModulNordanex.Mu.TransText("Daten auf Veränderungen prüfen")
            Texte(7) = StartModulNordanex.Mu.TransText("Einrichten und Einstellungen")
            Texte(8) = StartModulNordanex.Mu.TransText("Ressourcen manuell bearbeiten")
            Texte(9) = StartModulNordanex.Mu.TransText("Beendet das Programm")
            Texte(10) = StartModulNordanex.Mu.TransText("Warte auf nächste Aktion")
            Texte(11) = StartModulNordanex.Mu.TransText("Prüfe und übertrage Ressourcen")
            Texte(12) = StartModulNordanex.Mu.TransText("Suche neue Reservierungen")
            Texte(13) = StartModulNordanex.Mu.TransText("Neue Reservierungen werden gebucht")
            Texte(14) = StartModulNordanex.Mu.TransText("neue Reservierungen empfangen")
            Texte(15) = StartModulNordanex.Mu.TransText("Liste der Reservierungen anzeigen")
            Texte(16) = StartModulNordanex.Mu.TransText("Übertragung abgeschlossen")


            IconError = New Icon(GetType(FrmNordanex), "NordanexError.ico")
            IconOK = New Icon(GetType(FrmNordanex), "NordanexOK.ico")
            IconAktion = New Icon(GetType(FrmNordanex), "NordanexAktion.ico")


            ' ContextMenuClick dispatches on MenuItem.Index, so the add order fixes the meaning:
            ' settings 0, manual editing 1, reservation list 2, separator 3, exit 4. Inserting an
            ' item shifts every later case.
            Dim m As New MenuItem
            m.Text = Texte(7)
            AddHandler m.Click, AddressOf ContextMenuClick
            ContextMenu1.MenuItems.Add(m)

            m = New MenuItem
            m = New MenuItem
            m.Text = Texte(8)
            AddHandler m.Click, AddressOf ContextMenuClick
            ContextMenu1.MenuItems.Add(m)

            m = New MenuItem
            m = New MenuItem
            m.Text = Texte(15)
            AddHandler m.Click, AddressOf ContextMenuClick
            ContextMenu1.MenuItems.Add(m)


            m = New MenuItem
            m.Text = "-"
            ContextMenu1.MenuItems.Add(m)

            m = New MenuItem
            m.Text = Texte(9)
            AddHandler m.Click, AddressOf ContextMenuClick
            ContextMenu1.MenuItems.Add(m)

            NotifyIcon1.Icon = MyBase.Icon
            NotifyIcon1.Text = "Nordanex"
            NotifyIcon1.ContextMenu = ContextMenu1
            NotifyIcon1.Visible = True

            Dim DivBreite As Single
            With ListView1
                .MultiSelect = True
                .HideSelection = False
                .FullRowSelect = True
                .View = View.Details
                .LabelEdit = False
                ' Alle Spaltenüberschriften hinzufügen
                .Columns.Clear()
                ' DivBreite is one percent of the list width, rounded by CInt before it is
                ' multiplied. Width 500 gives 5 and columns 90, 75, 75, 75, 40, 40. Width 450
                ' gives 4.5, which rounds to 4 (banker's rounding) and gives 72, 60, 60, 60, 32,
                ' 32. The percentages add up to 79, so part of the row stays empty.
                DivBreite = CSng(.Width / 100)
                .Columns.Add("Datum", CInt(DivBreite) * 18, HorizontalAlignment.Left)
                .Columns.Add("Kategorie", CInt(DivBreite) * 15, HorizontalAlignment.Left)
                .Columns.Add("Nordanex-ID", CInt(DivBreite) * 15, HorizontalAlignment.Left)
                .Columns.Add("Personen", CInt(DivBreite) * 15, HorizontalAlignment.Left)
                .Columns.Add("Frei", CInt(DivBreite) * 8, HorizontalAlignment.Left)
                .Columns.Add("Neu", CInt(DivBreite) * 8, HorizontalAlignment.Left)

            End With

            StartModulNordanex.Mu.TrasWindow(Me)

            ' The connections are kept closed while idle. Every later operation opens all three
            ' itself and closes them again when it is done.
            StartModulNordanex.pp.ConDB.CloseConnection()
            StartModulNordanex.pp.ConSys.CloseConnection()
            StartModulNordanex.pp.ConNordanexDB.CloseConnection()
            ' With a loaded configuration the tray shows OK and polling starts. Otherwise the
            ' error icon is set and the settings dialog opens. That dialog re-enables the timer
            ' afterwards, because mFensterOffen is still False at startup.
            If StartModulNordanex.cConfig.Geladen = True Then
                NotifyIcon1.Icon = IconOK
                Me.lblMonate.Text = StartModulNordanex.cConfig.Monate.ToString
                Me.Timer1.Interval() = mInterval
                Me.Timer1.Enabled = True
            Else
                NotifyIcon1.Icon = IconError
                StarteEinstellungen()
            End If
        Else
            Me.Close()
        End If
    End Sub

    Protected Sub ContextMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim eleMenu1 As MenuItem = CType(sender, MenuItem)

        ' The indices match the add order in Load. Index 3 is the separator, which has no handler.
        Select Case eleMenu1.Index
            Case 0 'Einstellungen
                StarteEinstellungen()
            ' The manual-editing item opens the window. With the timer off, no timed run replaces
            ' cWR while days are being edited. Return skips nothing further, since the Select ends
            ' here.
            Case 1 'Anzeigen
                mFensterOffen = True
                Me.Timer1.Enabled = False
                Me.WindowState = FormWindowState.Normal
                Me.Show()
                Return
            Case 2
                ZeigResListe()
            Case 4 'Beenden
                Beenden()
        End Select

    End Sub
    Private Sub Beenden()
        Me.Close()
    End Sub

    Private Sub FrmNordanex_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim mOK As Boolean = True

        ' When NichtFragen is set, the confirmation is skipped and mOK stays True.
        If StartModulNordanex.NichtFragen Then
        Else
            mOK = EndeAbfragen()
        End If

        If mOK = True Then
            ' A close during a timed run is postponed, not refused: e.Cancel keeps the form open,
            ' and Timer1_Tick closes it once it sees JetztBeenden.
            If BinAmArbeiten = True Then
                JetztBeenden = True
                e.Cancel = True
            Else
                Me.Timer1.Enabled = False
                mFensterOffen = False
                NotifyIcon1.Visible = True
                ' Disposing the NotifyIcon removes the tray icon as the application ends.
                NotifyIcon1.Dispose()
                ' pp and each connection are checked for Nothing because Load calls Close when
                ' Initialisierung fails, before these objects may exist.
                If IsNothing(StartModulNordanex.pp) = False Then
                    If IsNothing(StartModulNordanex.pp.ConDB) = False Then StartModulNordanex.pp.ConDB.CloseConnection()
                    If IsNothing(StartModulNordanex.pp.ConSys) = False Then StartModulNordanex.pp.ConSys.CloseConnection()
                    If IsNothing(StartModulNordanex.pp.ConNordanexDB) = False Then StartModulNordanex.pp.ConNordanexDB.CloseConnection()
                End If
            End If
        Else
            e.Cancel = True
        End If
    End Sub
    Private Function EndeAbfragen() As Boolean
        Dim mOK As Boolean = True

        ' Without pp or Mel, no question can be asked and closing is allowed. Connections are
        ' closed between runs, so ConSys is opened before the message is shown. Any answer other
        ' than 1 to message 190 counts as declining to quit.
        If IsNothing(StartModulNordanex.pp) = False AndAlso IsNothing(StartModulNordanex.Mel) = False Then
            'Wirklich beenden ?????
            StartModulNordanex.pp.ConSys.OpenConnection()
            StartModulNordanex.Mel.Variablele_1 = "Nordanex"
            If StartModulNordanex.Mel.Message(190) <> 1 Then mOK = False
        End If
        Return mOK
    End Function

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' A Static local keeps its value between ticks. It blocks a second run while one is still
        ' in progress, for example when queued ticks are processed during the run.
        Static in_Timer1_Tick As Boolean
        ' Second half of the close handshake from FormClosing. Clearing BinAmArbeiten first lets
        ' FormClosing take its normal path this time.
        If JetztBeenden = True Then
            Me.Timer1.Enabled = False
            BinAmArbeiten = False
            Me.Close()
        End If

        ' A run is due only when Intervall is not 0 and LastAktion plus Intervall minutes lies in
        ' the past. With Intervall 15 and LastAktion 10:00, a tick at 10:14 does nothing and a
        ' tick at 10:16 runs. Intervall 0 switches timed runs off.
        If StartModulNordanex.cConfig.Intervall <> 0 And StartModulNordanex.cConfig.LastAktion.AddMinutes(StartModulNordanex.cConfig.Intervall) < Now() Then
            If in_Timer1_Tick = True Then Exit Sub
            ' Either stop file in pp.Path skips the run. The timer stays enabled, so the check
            ' repeats every mInterval until the files are gone.
            If File.Exists(StartModulNordanex.pp.Path & "DBStop.dat") = True Then Exit Sub
            If File.Exists(StartModulNordanex.pp.Path & "DBTagesabschlussStop.dat") = True Then Exit Sub

            NotifyIcon1.Icon = IconAktion
            in_Timer1_Tick = True
            BinAmArbeiten = True

            ' The timer is off for the whole run so no further ticks pile up. Each exit path below
            ' sets the interval again and re-enables it.
            Me.Timer1.Enabled = False
            Dim mOK As Boolean = True
            Try
                StartModulNordanex.pp.ConDB.OpenConnection()
                StartModulNordanex.pp.ConSys.OpenConnection()
                StartModulNordanex.pp.ConNordanexDB.OpenConnection()
            Catch ex As Exception
                StartModulNordanex.pp.ErrorBehandelt = True
                Me.lblAktion.Text = ex.Message
                Me.lblAktion.Refresh()
                Me.Timer1.Interval() = mInterval
                Me.Timer1.Enabled = True
                in_Timer1_Tick = False
                BinAmArbeiten = False
                NotifyIcon1.Icon = IconError
                Exit Sub
            End Try


            ' The working date is read first because Aufgehts uses pp.Arbeitsdatum as the start of
            ' the transmitted period.
            Call LeseArbeitsdatum()

            iAenderungSetzen = False

            ' Reservations are fetched only when ResTrans is set. They are booked automatically
            ' only when Autobuchen is also set. Otherwise iAenderungSetzen stays False.
            If StartModulNordanex.cConfig.ResTrans = True Then
                LeseReservierungenVonNordanex()
                If StartModulNordanex.cConfig.Autobuchen = True Then
                    iAenderungSetzen = cBuchen.BucheReservierungInResiGo(0)
                End If

            End If

            ' Resources are transmitted after reservations were handled. Aufgehts catches its own
            ' exceptions, so the connections are closed and LastAktion is saved even when it
            ' reported an error. The next run therefore waits a full Intervall.
            Call Aufgehts()
            StartModulNordanex.pp.ConDB.CloseConnection()
            StartModulNordanex.pp.ConSys.CloseConnection()
            StartModulNordanex.pp.ConNordanexDB.CloseConnection()

            StartModulNordanex.cConfig.SaveLastAction(Now())


            ' When bookings changed, the UI thread waits 2 seconds before signalling. An empty
            ' SoundDatei means no sound. A sound file that is not present in the Sound folder is
            ' skipped silently.
            If iAenderungSetzen = True Then
                System.Threading.Thread.Sleep(2000)
                If StartModulNordanex.cConfig.SoundDatei = "" Then
                Else
                    If File.Exists(StartModulNordanex.pp.Path & "Sound\" & StartModulNordanex.cConfig.SoundDatei) Then
                        mPlaySound(StartModulNordanex.pp.Path & "Sound\" & StartModulNordanex.cConfig.SoundDatei)
                    End If
                End If
                ' NewRes.txt is deleted and written again with a single space. It acts as a flag
                ' file whose presence marks that new bookings were made.
                Dim SaveFile As String = StartModulNordanex.pp.Path & "NewRes.txt"
                If File.Exists(SaveFile) Then File.Delete(SaveFile)
                Dim XWriter As New StreamWriter(SaveFile)
                XWriter.Write(" ")
                XWriter.Close()
            End If

            Me.Timer1.Interval() = mInterval
            Me.Timer1.Enabled = True
            in_Timer1_Tick = False
            BinAmArbeiten = False
            ' An error icon set during this run, by Aufgehts or by the reservation fetch, is left
            ' in place. Only an otherwise finished run switches back to OK.
            If NotifyIcon1.Icon Is IconError Then
            Else
                NotifyIcon1.Icon = IconOK
            End If

        End If

    End Sub

    Private Sub mPlaySound(ByVal Datei As String)
        ' The Static flag stops overlapping calls. Since playback is asynchronous, the flag only
        ' covers the call itself, not the sound. The return value in X is not used.
        Static in_mPlaySound As Boolean

        If in_mPlaySound = False Then
            in_mPlaySound = True
            Try
                Dim X As Long
                X = PlaySound(Datei, 0, SND_ASYNC Or SND_NODEFAULT)
            Catch ex As Exception
                StartModulNordanex.pp.ErrorBehandelt = True
            End Try
            in_mPlaySound = False
        End If
    End Sub

    ''' <summary>
    ''' Reads the working date of the current company (pp.CID) from Companys. If no row matches,
    ''' pp.Arbeitsdatum keeps its previous value. The reader is closed through ConDB in either case.
    ''' </summary>
    Private Sub LeseArbeitsdatum()
        Dim Datareader As OleDb.OleDbDataReader
        Dim mSQL As String

        mSQL = StartModulNordanex.pp.ConDB.ImplantSQL("SELECT Arbeitsdatum FROM Companys WHERE CID={$};", StartModulNordanex.pp.CID)
        Datareader = StartModulNordanex.pp.ConDB.ReaderRead(mSQL)
        If Datareader.Read = True Then
            StartModulNordanex.pp.Arbeitsdatum = StartModulNordanex.pp.ConDB.GetDate(0, Datareader)
        End If
        StartModulNordanex.pp.ConDB.ReaderClos(Datareader)
    End Sub

    Private Sub btnListAnzeigen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnListAnzeigen.Click
        ' Re-entry guard for the manual refresh. Aufgehts lists without saving when the window was
        ' opened from the tray, since mFensterOffen is then True.
        Static in_btnListAnzeigen_Click As Boolean
        If in_btnListAnzeigen_Click = True Then Exit Sub
        in_btnListAnzeigen_Click = True
        Cursor.Current = Cursors.WaitCursor
        StartModulNordanex.pp.ConDB.OpenConnection()
        StartModulNordanex.pp.ConSys.OpenConnection()
        StartModulNordanex.pp.ConNordanexDB.OpenConnection()
        Call Aufgehts()
        StartModulNordanex.pp.ConDB.CloseConnection()
        StartModulNordanex.pp.ConSys.CloseConnection()
        StartModulNordanex.pp.ConNordanexDB.CloseConnection()
        in_btnListAnzeigen_Click = False
    End Sub

    Private Sub Aufgehts()
        NotifyIcon1.Icon = IconAktion
        Try
            Dim Anfang As Date = StartModulNordanex.pp.Arbeitsdatum
            ' The period runs from the working date forward by cConfig.Monate months. DateAdd
            ' clamps to the month end: a working date of 31 January with Monate 1 ends on the last
            ' day of February.
            Dim Ende As Date = DateAdd(DateInterval.Month, CDbl(StartModulNordanex.cConfig.Monate), Anfang)
            Dim mtext As String = ""

            Me.pbAktion.Visible = True

            ' A fresh clsWebRessourcen is built for every run, so edits made in the list belong
            ' only to the cWR they were made on. A new run discards them unless DatenSenden saved
            ' them first.
            cWR = New clsWebRessourcen(Anfang, Ende)
            cWR.HotelID = StartModulNordanex.cConfig.HotelID
            cWR.MitPreise = False
            cWR.MeldeTexte(Texte)
            mtext = cWR.GO()

            ' With the window open, the result is only shown for review and editing. Nothing is
            ' saved here. DatenSenden (btnSenden) saves it later.
            If mFensterOffen = True Then
                ZeigListe()
                Me.pbAktion.Visible = False
                Me.lblAktion.Text = mtext
                Cursor.Current = Cursors.Default
                NotifyIcon1.Icon = IconOK
                Exit Sub
            Else

                ' In tray mode the data are saved right away. Save returns an empty string on
                ' success and an error text otherwise, which decides between the OK and error
                ' icon.
                mtext = cWR.Save()
                If mtext = "" Then
                    NotifyIcon1.Icon = IconOK
                Else
                    Me.lblAktion.Text = mtext
                    NotifyIcon1.Icon = IconError
                End If
            End If
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            Me.lblAktion.Text = ex.Message
            NotifyIcon1.Icon = IconError
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the list from cWR.Trans. BeginUpdate and EndUpdate keep the control from redrawing
    ''' for every added row.
    ''' </summary>
    Private Sub ZeigListe()
        Dim Ltem As ListViewItem
        Dim oDay As clsWebTransDay

        Dim mTransDays As clsWebTransDays
        mTransDays = Me.cWR.Trans

        With ListView1
            .BeginUpdate()
            .Sorting = SortOrder.None
            .Items.Clear()
            For Each oDay In mTransDays
                Ltem = .Items.Add(oDay.Datum.ToShortDateString)
                ' Each row keeps its clsWebTransDay in Tag. Edits through btnInListeEintragen
                ' change that object directly, so the edits reach cWR and are saved by the next
                ' Save.
                Ltem.Tag = oDay
                With Ltem.SubItems
                    .Add(oDay.Kategorie)
                    .Add(oDay.WebResKat)
                    .Add(oDay.Belegung.ToString)
                    .Add(oDay.FreigegebeneZimmer.ToString)
                    ' "X" in the Neu column marks a day flagged Changed, whether by
                    ' clsWebRessourcen or by a manual edit.
                    If oDay.Changed = True Then
                        .Add("X")
                    Else
                        .Add("")
                    End If

                End With 'SubItems

            Next oDay


            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Progress from cWR is shown only while the window is open. In tray mode the events are
    ''' ignored.
    ''' </summary>
    Private Sub cWR_Action(ByVal Value As Integer) Handles cWR.Action
        ' Übertragung
        If mFensterOffen = True Then
            Me.pbAktion.Value = Value
            Me.pbAktion.Refresh()
        End If
    End Sub

    Private Sub cWR_ActionNew(ByVal Text As String, ByVal MaxValue As Integer) Handles cWR.ActionNew
        ' Neue Übertragung
        If mFensterOffen = True Then
            Me.lblAktion.Text = Text
            Me.lblAktion.Refresh()
            ' Maximum is set before Value is reset to 0, so the following Action values fall
            ' inside the new range announced by ActionNew.
            Me.pbAktion.Maximum = MaxValue
            Me.pbAktion.Value = 0
            Me.pbAktion.Refresh()
        End If
    End Sub

    Private Sub btnSenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSenden.Click
        Call DatenSenden()
    End Sub
    Private Sub DatenSenden()
        ' Static re-entry guard. DatenSenden runs from btnSenden and at the end of btnAllesNeu.
        Static in_DatenSenden As Boolean
        If in_DatenSenden = True Then Exit Sub
        in_DatenSenden = True

        StartModulNordanex.pp.ConDB.OpenConnection()
        StartModulNordanex.pp.ConSys.OpenConnection()
        StartModulNordanex.pp.ConNordanexDB.OpenConnection()

        ' Without a prior Aufgehts run there is nothing to save, and message 191 is shown instead.
        If cWR Is Nothing Then
            StartModulNordanex.Mel.Message(191)
            in_DatenSenden = False
            Exit Sub
        Else
            Dim sFehler As String = ""
            NotifyIcon1.Icon = IconAktion
            ' Saves the current cWR, including any manual edits in the list. An empty return means
            ' success and shows Texte(16).
            sFehler = cWR.Save
            If sFehler = "" Then
                Me.lblAktion.Text = Texte(16)
                NotifyIcon1.Icon = IconOK
            Else
                Me.lblAktion.Text = sFehler
                NotifyIcon1.Icon = IconError
            End If
        End If
        StartModulNordanex.pp.ConDB.CloseConnection()
        StartModulNordanex.pp.ConSys.CloseConnection()
        StartModulNordanex.pp.ConNordanexDB.CloseConnection()
        in_DatenSenden = False
    End Sub

    ''' <summary>
    ''' Resets and locks the edit fields after an edit has been applied. They are unlocked again by
    ''' a new selection.
    ''' </summary>
    Private Sub EditorLeer()
        GroupBox1.Enabled = False
        unFrei.Value = 0
        unPers1.Value = 0
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' Only the first selected row fills the editor, even when several are selected. Applying
        ' the edit still writes to all of them.
        If ListView1.SelectedItems.Count > 0 Then
            ' Item aus der ListView holen
            Dim oDay As clsWebTransDay
            oDay = CType(ListView1.SelectedItems(0).Tag, clsWebTransDay)
            Me.unFrei.Value = oDay.FreigegebeneZimmer
            GroupBox1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Writes the unFrei value into every selected day and marks each one Changed. The list is then
    ''' rebuilt and scrolled to the last processed row. mListIndex stays -1 when nothing was
    ''' selected, so no scrolling happens.
    ''' </summary>
    Private Sub btnInListeEintragen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInListeEintragen.Click
        Dim mListIndex As Integer = -1
        If IsNothing(ListView1.SelectedItems) = False Then
            Dim oDay As clsWebTransDay
            Dim LItem As ListViewItem
            For Each LItem In ListView1.SelectedItems
                oDay = CType(LItem.Tag, clsWebTransDay)
                oDay.FreigegebeneZimmer = CInt(unFrei.Value)
                mListIndex = LItem.Index
                oDay.Changed = True
            Next
        End If
        Call ZeigListe()
        ' Errors from EnsureVisible are swallowed and only flagged through ErrorBehandelt.
        Try
            If mListIndex > -1 Then
                ListView1.EnsureVisible(mListIndex)
            End If
        Catch ex As Exception
            StartModulNordanex.pp.ErrorBehandelt = True
        End Try
        EditorLeer()
    End Sub

    ''' <summary>
    ''' The timer is stopped while the modal settings dialog is open. lblMonate is refreshed
    ''' afterwards because the dialog may change cConfig.Monate.
    ''' </summary>
    Private Sub StarteEinstellungen()
        Me.Timer1.Enabled = False
        Dim Cfg As New FrmNordanexEinstellungen
        Cfg.ShowDialog()
        Me.lblMonate.Text = StartModulNordanex.cConfig.Monate.ToString
        ' Polling resumes only when the window is minimised or hidden. While the window is open
        ' for editing, the timer stays off.
        If Me.WindowState = FormWindowState.Minimized OrElse mFensterOffen = False Then
            Me.Timer1.Enabled = True
        End If

    End Sub

    Private Sub btnEinstellungen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEinstellungen.Click
        StarteEinstellungen()
    End Sub

    ''' <summary>
    ''' Builds an OTA_ReadRQ request for this hotel as plain text, in the OpenTravel 2003/05
    ''' namespace. HotelID and HotelURL are wrapped in quotes here, and the same HotelCode string is
    ''' used in RequestorID and HotelReadRequest.
    ''' </summary>
    Private Function MachReservierungsanforderung() As String
        Dim HotelCode As String
        Dim HotelURL As String
        Dim mText As New StringBuilder()

        HotelCode = Chr(34) & StartModulNordanex.cConfig.HotelID & Chr(34)
        HotelURL = Chr(34) & StartModulNordanex.cConfig.HotelURL & Chr(34)

        With mText

            .Append("<?xml version=")
            .Append(Chr(34) & "1.0" & Chr(34))
            .Append(" ")
            .Append("encoding=")
            .Append(Chr(34) & "UTF-8" & Chr(34))
            .Append(" ")
            .Append("?>")
            .Append(vbCrLf)
            .Append("<OTA_ReadRQ xmlns=")
            .Append(Chr(34) & "http://www.opentravel.org/OTA/2003/05" & Chr(34))
            .Append(" ")
            .Append("TimeStamp=")
            ' GetTimeStamp is appended directly after TimeStamp=, so its result must already carry
            ' its own quotes for the attribute to be well formed.
            .Append(GetTimeStamp)
            .Append(" ")
            .Append("Target=")
            .Append(Chr(34) & "Production" & Chr(34))
            .Append(" ")
            .Append("Version=")
            .Append(Chr(34) & "3.0" & Chr(34))
            .Append(" ")
            .Append("PrimaryLangID=")
            .Append(Chr(34) & "de" & Chr(34))
            .Append(" ")
            .Append("ReservationType=")
            .Append(Chr(34) & "3" & Chr(34))
            .Append(" ")
            .Append("ReqRespVersion=")
            .Append(Chr(34) & "2.00" & Chr(34))
            .Append(" ")
            .Append(">")
            .Append(vbCrLf)
            .Append("<POS>")
            .Append("<Source AgentSine=")
            ' NordanexParamAgentSine and NordanexParamAgentDutyCode are appended without added
            ' quotes, so, like the timestamp, they must include their quotes.
            .Append(StartModulNordanex.NordanexParamAgentSine)
            .Append(" ")
            .Append("AgentDutyCode=")
            .Append(StartModulNordanex.NordanexParamAgentDutyCode)
            .Append(">")
            .Append(vbCrLf)
            .Append("<RequestorID URL=")
            .Append(HotelURL)
            .Append(" ")
            .Append("Type=")
            .Append(Chr(34) & "10" & Chr(34))
            .Append(" ")
            .Append("ID=")
            .Append(HotelCode)
            .Append(" ")
            .Append("ID_Context=")
            .Append(Chr(34) & "CLTZ" & Chr(34))
            .Append("/>")
            .Append("<BookingChannel Type=")
            .Append(Chr(34) & "4" & Chr(34))
            .Append("/>")
            .Append("</Source>")
            .Append("</POS>")
            .Append(vbCrLf)
            .Append("<ReadRequests>")
            .Append("<HotelReadRequest HotelCode=")
            .Append(HotelCode)
            .Append(" ")
            .Append("HotelCodeContext=")
            .Append(Chr(34) & "CLTZ" & Chr(34))
            .Append("/>")
            .Append("</ReadRequests></OTA_ReadRQ>")
        End With

        Return mText.ToString
    End Function

    Private Sub LeseReservierungenVonNordanex()
        Try
            ' Texte(12) is shown while the request runs. Afterwards the label reports the received
            ' count, is cleared when nothing arrived, or shows the error text.
            Me.lblAktion.Text = Texte(12)

            Dim Results As String
            Dim mText As String
            Dim mY As Integer = 0

            mText = MachReservierungsanforderung()
            ' mY is passed ByRef and is set only when the response was successful and parsed. It
            ' stays 0 otherwise.
            Results = LeseReservierungen(mText, mY)

            If Results = "" Then
                If mY > 0 Then
                    Me.lblAktion.Text = mY.ToString & " " & Texte(14)
                Else
                    Me.lblAktion.Text = ""
                End If
            Else
                Me.lblAktion.Text = Results
            End If

            Exit Sub
        Catch ex As Exception
            NotifyIcon1.Icon = IconError
            Me.lblAktion.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Sends the XML request and parses a successful answer. The return value is an empty string on
    ''' success or when the response is empty. Otherwise it holds an error text: either the
    ''' exception message, or a fixed text followed by the raw response. Anz receives the number of
    ''' reservations parsed.
    ''' </summary>
    Private Function LeseReservierungen(ByVal X As String, ByRef Anz As Integer) As String
        Dim request As WebRequest
        Dim mResult As WebResponse
        Dim Antwort As String
        Dim bOk As Boolean = False

        LeseReservierungen = ""

        Antwort = ""
        request = Nothing
        mResult = Nothing
        Try
            ' The XML is sent as the form field otaRQ, UTF-8 encoded. ContentLength is the byte
            ' count, not the character count, so characters such as ü count as two bytes.
            Dim postData As String = "otaRQ=" & X
            Dim byteSender As New Text.UTF8Encoding()
            Dim dataX As Byte() = byteSender.GetBytes(postData)
            request = WebRequest.Create(My.Settings.NordanexServiceURL)
            ' Timeout is in milliseconds: 60000 is 60 seconds for the request. A timeout surfaces
            ' as an exception whose message becomes the return value.
            request.Timeout = 60000
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.ContentLength = dataX.Length
            Dim newStream As IO.Stream = request.GetRequestStream()
            newStream.Write(dataX, 0, dataX.Length)
            newStream.Close()


            mResult = request.GetResponse
            Dim readStream As New IO.StreamReader(mResult.GetResponseStream)
            Antwort = readStream.ReadToEnd()
            readStream.Close()
            If request Is Nothing Then
            Else
                newStream.Close() ' the request stream itself: Mono refuses GetRequestStream once the request is sent
            End If
            If mResult Is Nothing Then
            Else
                mResult.GetResponseStream.Close()
            End If

            If Antwort = "" Then
            Else
                ' Success is recognised by the text <Success/> anywhere in the response. The
                ' response is then written to a new timestamped file and parsed from there.
                If Antwort.IndexOf("<Success/>") > 0 Then
                    Dim XmlTempFile As String = CreateTempFileName()
                    LeseReservierungen = ""

                    SaveTextToFile(Antwort, XmlTempFile)

                    'Erstelle Datensätze
                    Anz = ErstelleReservierungenAusXml(XmlTempFile)

                Else
                    LeseReservierungen = "Fehler beim übertragen der Reservierungen" & vbCrLf & Antwort
                End If

            End If

        Catch ex As Exception
            LeseReservierungen = ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Builds a name from year, month, day, hour, minute, second and millisecond. All parts except
    ''' year and millisecond are padded to two digits, and the millisecond is not padded. A time of
    ''' 09:05:03 with 7 ms contributes 0905037, so two calls in the same millisecond give the same
    ''' name.
    ''' </summary>
    Private Function CreateTempFileName() As String
        Dim sReturn As String
        Dim mSave As String = ""
        sReturn = Now.Year.ToString & Now.Month.ToString.PadLeft(2, "0"c) & Now.Day.ToString.PadLeft(2, "0"c) & Now.Hour.ToString.PadLeft(2, "0"c) & Now.Minute.ToString.PadLeft(2, "0"c) & Now.Second.ToString.PadLeft(2, "0"c) & Now.Millisecond.ToString
        mSave = StartModulNordanex.pp.Path & "\CuRes" & sReturn & ".XML"
        Return mSave
    End Function

    Private Function SaveTextToFile(ByVal strData As String, ByVal FullPath As String) As Boolean
        Dim mOK As Boolean = False

        Try
            ' The last argument True appends, so an existing file of the same name would grow
            ' rather than be replaced. A line break is added after the text.
            My.Computer.FileSystem.WriteAllText(FullPath, strData & vbCrLf, True)
            mOK = True
        Catch ex As Exception
            StartModulNordanex.pp.ErrorBehandelt = True
        End Try

        Return mOK
    End Function

    ''' <summary>
    ''' Manual booking run with the timer paused and all three connections open. It calls the same
    ''' helper as the timed run, but does not use the result.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Timer1.Enabled = False
        StartModulNordanex.pp.ConDB.OpenConnection()
        StartModulNordanex.pp.ConSys.OpenConnection()
        StartModulNordanex.pp.ConNordanexDB.OpenConnection()

        cBuchen.BucheReservierungInResiGo(0)

        StartModulNordanex.pp.ConDB.CloseConnection()
        StartModulNordanex.pp.ConSys.CloseConnection()
        StartModulNordanex.pp.ConNordanexDB.CloseConnection()

        Me.Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Manual reservation fetch with the timer paused. Unlike the timed run, it neither books nor
    ''' transmits resources.
    ''' </summary>
    Private Sub btnReservierunglesen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReservierunglesen.Click
        Timer1.Enabled = False
        StartModulNordanex.pp.ConDB.OpenConnection()
        StartModulNordanex.pp.ConSys.OpenConnection()
        StartModulNordanex.pp.ConNordanexDB.OpenConnection()
        LeseReservierungenVonNordanex()
        StartModulNordanex.pp.ConDB.CloseConnection()
        StartModulNordanex.pp.ConSys.CloseConnection()
        StartModulNordanex.pp.ConNordanexDB.CloseConnection()
        Timer1.Enabled = True
    End Sub

    Private Sub ZeigResListe()
        ' The timer is disabled for the duration of the ZeigeResListe call and enabled again when
        ' it returns.
        Timer1.Enabled = False
        Dim FrmReservierungsliste As New FrmListeReservierungen
        FrmReservierungsliste.ZeigeResListe()
        Timer1.Enabled = True
    End Sub


    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ZeigResListe()
    End Sub

    ''' <summary>
    ''' Reads the saved response with a forward-only XmlTextReader and builds one
    ''' ClsNordanexReservierung per HotelReservation element. Attributes are matched by name alone,
    ''' whichever element carries them, so a later ID, Type or Name in the same reservation
    ''' overwrites an earlier one. Returns the number of HotelReservation elements found.
    ''' </summary>
    Private Function ErstelleReservierungenAusXml(ByVal FileName As String) As Integer
        Dim mReader As XmlTextReader
        Dim mXmlReader As XmlReader
        Dim mMaxSatz As Integer = 0
        Dim mElement As String = ""
        Dim cReservierung As ClsNordanexReservierung
        Dim sNew As String = ""

        cReservierung = Nothing
        mReader = New XmlTextReader(FileName)
        ' Setting XmlResolver to Nothing stops the reader from resolving external resources such
        ' as DTDs referenced by the file.
        mReader.XmlResolver = Nothing
        mXmlReader = mReader
        While mXmlReader.Read()
            Select Case mXmlReader.NodeType
                Case XmlNodeType.Element
                    mElement = mXmlReader.Name

                    ' A new HotelReservation closes the previous record. That record is inserted
                    ' before the next one is created, so each reservation is stored as soon as the
                    ' following one begins.
                    If mXmlReader.Name = "HotelReservation" Then
                        ' Neuer Start
                        If IsNothing(cReservierung) = True Then
                        Else
                            cReservierung.Insert()
                            cReservierung = Nothing
                        End If
                        cReservierung = New ClsNordanexReservierung
                        mMaxSatz += 1
                    End If

                    If mXmlReader.AttributeCount > 0 Then
                        Do While mXmlReader.MoveToNextAttribute
                            Select Case mXmlReader.Name

                                Case "CreateDateTime"
                                    If IsDate(mXmlReader.Value) = True Then cReservierung.CreateDateTime = CDate(mXmlReader.Value)
                                Case "RoomStayReservation"
                                    ' Only the exact text "False" gives False. Any other value,
                                    ' including "false", sets True. The same rule applies to
                                    ' FormattedInd and GuestViewable.
                                    If mXmlReader.Value = "False" Then cReservierung.RoomStayReservation = False Else cReservierung.RoomStayReservation = True
                                Case "ID"
                                    If IsNumeric(mXmlReader.Value) = True Then cReservierung.ID = CInt(mXmlReader.Value)
                                Case "Type"
                                    If IsNumeric(mXmlReader.Value) = True Then cReservierung.Typ = CInt(mXmlReader.Value)
                                Case "NumberOfUnits"
                                    If IsNumeric(mXmlReader.Value) = True Then cReservierung.NumberOfUnits = CInt(mXmlReader.Value)
                                Case "RoomTypeCode"
                                    If IsNumeric(mXmlReader.Value) = True Then cReservierung.RoomTypeCode = CInt(mXmlReader.Value)
                                Case "Name"
                                    cReservierung.RoomName = mXmlReader.Value
                                Case "BookingCode"
                                    If IsNumeric(mXmlReader.Value) = True Then cReservierung.BookingCode = CInt(mXmlReader.Value)
                                Case "AmountAfterTax"
                                    ' IsNumeric checks the original text, then the dot is turned
                                    ' into a comma before CDec. With a comma decimal separator,
                                    ' "120.50" becomes "120,50" and parses as 120.50.
                                    If IsNumeric(mXmlReader.Value) = True Then cReservierung.AmountAfterTax = CDec(mXmlReader.Value.Replace(".", ","))
                                Case "CurrencyCode"
                                    cReservierung.CurrencyCode = mXmlReader.Value
                                Case "Start"
                                    If IsDate(mXmlReader.Value) = True Then cReservierung.Anreise = CDate(mXmlReader.Value)
                                Case "End"
                                    If IsDate(mXmlReader.Value) = True Then cReservierung.Abreise = CDate(mXmlReader.Value)
                                Case "ResGuestRPH"
                                    If IsNumeric(mXmlReader.Value) = True Then cReservierung.ResGuestRPH = CInt(mXmlReader.Value)
                                Case "ProfileType"
                                    If IsNumeric(mXmlReader.Value) = True Then cReservierung.ProfileType = CInt(mXmlReader.Value)
                                Case "Gender"
                                    cReservierung.Gender = mXmlReader.Value
                                Case "FormattedInd"
                                    If mXmlReader.Value = "False" Then cReservierung.FormattedInd = False Else cReservierung.FormattedInd = True
                                Case "Code"
                                    cReservierung.CountryName = mXmlReader.Value
                                Case "Count"
                                    If IsNumeric(mXmlReader.Value) = True Then cReservierung.Personen = CInt(mXmlReader.Value)
                                Case "GuestViewable"
                                    If mXmlReader.Value = "False" Then cReservierung.GuestViewable = False Else cReservierung.GuestViewable = True
                                Case "PhoneNumber"
                                    cReservierung.Telephone = mXmlReader.Value

                            End Select
                        Loop
                    End If


                ' CDATA content is assigned by the name of the most recently started element, kept
                ' in mElement. GivenName, Surname, address and remark values are therefore
                ' expected as CDATA directly inside their elements.
                Case XmlNodeType.CDATA
                    Select Case mElement
                        Case "GivenName"
                            cReservierung.GivenName = mXmlReader.Value
                        Case "Surname"
                            cReservierung.Surname = mXmlReader.Value
                        Case "Email"
                            cReservierung.Email = mXmlReader.Value
                        Case "StreetNmbr"
                            cReservierung.StreetNmbr = mXmlReader.Value
                        Case "CityName"
                            cReservierung.CityName = mXmlReader.Value
                        Case "PostalCode"
                            cReservierung.PostalCode = mXmlReader.Value
                        Case "Text"
                            cReservierung.Bemerkung = mXmlReader.Value
                    End Select
            End Select
        End While
        mXmlReader.Close()
        mXmlReader = Nothing
        ' The last reservation has no following HotelReservation to trigger its insert, so it is
        ' stored here. An empty response inserts nothing and returns 0.
        If IsNothing(cReservierung) = True Then
        Else
            cReservierung.Insert()
            cReservierung = Nothing
        End If
        Return mMaxSatz
    End Function

    ''' <summary>
    ''' Full resend: NordanexTrans.dat is deleted before the data are rebuilt and sent. A Static
    ''' flag blocks repeated clicks during the run.
    ''' </summary>
    Private Sub btnAllesNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllesNeu.Click
        Static in_btnAllesNeu_Click As Boolean
        Dim mDateiname As String

        If in_btnAllesNeu_Click = True Then Exit Sub
        in_btnAllesNeu_Click = True

        mDateiname = StartModulNordanex.pp.Path & "NordanexTrans.dat"

        If File.Exists(mDateiname) = True Then
            File.Delete(mDateiname)
        End If

        Cursor.Current = Cursors.WaitCursor
        StartModulNordanex.pp.ConDB.OpenConnection()
        StartModulNordanex.pp.ConSys.OpenConnection()
        StartModulNordanex.pp.ConNordanexDB.OpenConnection()
        ' In tray mode, Aufgehts already saves and DatenSenden saves again. With the window open,
        ' Aufgehts only lists and DatenSenden does the only save.
        Call Aufgehts()
        StartModulNordanex.pp.ConDB.CloseConnection()
        StartModulNordanex.pp.ConSys.CloseConnection()
        StartModulNordanex.pp.ConNordanexDB.CloseConnection()

        ' DatenSenden opens and closes the connections itself, so it runs after the block above
        ' has closed them.
        DatenSenden()

        in_btnAllesNeu_Click = False
    End Sub
End Class
