' Runs as a tray application that fetches pending reservations from a SOAP web service, stores
' them in a local database, can book them through cBuchen, and then builds and uploads
' availability and price data per category and day through clsWebRessourcen. Timer1 drives the
' automatic cycle: each run opens the three pp connections, reads the working date, reads and
' optionally books reservations, calls Aufgehts, closes the connections and stores the time of the
' run in cConfig. While the window is open for manual editing, Aufgehts only fills ListView1 so
' rows can be changed before DatenSenden uploads them; otherwise it uploads at once. The flags for
' open dialogs and a running job keep the timer off, and delay closing until the job ends.
Imports TorriVel.de.lanlavik.pmsif
Imports System.Web.Services

Public Class FrmSylaza
    ''' <summary>
    ''' Collects (day, category) pairs from cBuchen and from the reservation list form; Aufgehts
    ''' flags matching transfer days as Changed and then clears the list, so each pair affects one
    ''' run.
    ''' </summary>
    Public iBuchList As New List(Of iBuchSave)

    ''' <summary>
    ''' A transfer day is flagged only when Kat equals its Kategorie and Datum equals its Datum
    ''' under VB Date equality, which compares the time of day as well.
    ''' </summary>
    Public Structure iBuchSave
        Public Datum As Date
        Public Kat As String
    End Structure

    ''' <summary>
    ''' With SND_ASYNC (1) plus SND_NODEFAULT (2), as mPlaySound passes them, the call returns at
    ''' once and plays no fallback sound when the file cannot be played.
    ''' </summary>
    Declare Auto Function PlaySound Lib "winmm.dll" Alias "PlaySound" (ByVal name As String, ByVal hmod As Integer, ByVal flags As Integer) As Integer
    Const SND_SYNC = &H0
    Const SND_ASYNC = &H1
    Const SND_NODEFAULT = &H2

    Private cBuchen As New ClsBucheInResiGo

    Private ContextMenu1 As New ContextMenu
    Private iErrorIcon As Boolean = False
    Private IconError As System.Drawing.Icon
    Private IconOK As System.Drawing.Icon
    Private IconAktion As System.Drawing.Icon


    Friend WithEvents cWR As clsWebRessourcen
    ''' <summary>
    ''' Slots 0 to 16 are filled in FrmSylaza_Load and used by index for status labels and menu
    ''' captions; the higher slots stay Nothing. The whole array is also passed to cWR.MeldeTexte.
    ''' </summary>
    Private Texte(20) As String
    ''' <summary>
    ''' True while the window is open for manual editing. Aufgehts then shows results instead of
    ''' uploading them, and the cWR progress events update the form only while it is set.
    ''' </summary>
    Private mFensterOffen As Boolean = False
    ''' <summary>
    ''' Set only for the duration of a timer run. FormClosing checks it to delay closing until the
    ''' run is over.
    ''' </summary>
    Private BinAmArbeiten As Boolean = False
    ''' <summary>
    ''' Set when a close was requested during a run; the next tick then closes the form.
    ''' </summary>
    Private JetztBeenden As Boolean = False
    ''' <summary>
    ''' Timer period in milliseconds, 30000 = 30 s. It only sets how often the interval check runs;
    ''' real work also depends on cConfig.Intervall in minutes.
    ''' </summary>
    Private mInterval As Integer = 30000
    ''' <summary>
    ''' Holds the result of the booking step of the current run and decides whether the sound and
    ''' the NewRes.txt marker follow.
    ''' </summary>
    Private iAenderungSetzen As Boolean = False
    ''' <summary>
    ''' This flag and the next two mark open dialogs or editing modes; the timer is re-enabled only
    ''' when all three are False.
    ''' </summary>
    Friend startEinstellungenOffen As Boolean = False
    Friend RessourcenmanuellOffen As Boolean = False
    Friend ResListeOffen As Boolean = False
    ''' <summary>
    ''' Goes through Beenden, so FormClosing still asks for confirmation and waits for a running
    ''' job.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        Beenden()
    End Sub
    ''' <summary>
    ''' Hides the form back to the tray and ends manual editing. Because mFensterOffen becomes
    ''' False, the next Aufgehts uploads directly.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        mFensterOffen = False
        Me.Visible = False
        RessourcenmanuellOffen = False
        If startEinstellungenOffen = False And RessourcenmanuellOffen = False And ResListeOffen = False Then Timer1.Enabled = True

    End Sub
    ''' <summary>
    ''' The timer stays off during setup. If Initialisierung fails the form closes at once; if the
    ''' config did not load, the settings dialog opens instead of starting the timer.
    ''' </summary>
    Private Sub FrmSylaza_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Timer1.Enabled = False

        If Initialisierung() Then
            cConfig = New clsDirs21Config(DatinameConfig)

            Texte(0) = Mu.TransText("Vorbereitungen") ' 0
            Texte(1) = Mu.TransText("Datei für Übertagung erstellen") '1
            Texte(2) = Mu.TransText("Daten speichern und senden") '2
            Texte(3) = Mu.TransText("Übertragung erfolgreich abgeschlossen") '3
            Texte(4) = Mu.TransText("Keine Kategorien für LANLAVIK gefunden") '4
            Texte(5) = Mu.TransText("Daten ermitteln für Kategorie:") ' 5
            Texte(6) = Mu.TransText("Daten auf Veränderungen prüfen") ' 6
            Texte(7) = Mu.TransText("Einrichten und Einstellungen") ' 7
            Texte(8) = Mu.TransText("Ressourcen manuell bearbeiten") ' 8
            Texte(9) = Mu.TransText("Beendet das Programm") ' 9
            Texte(10) = Mu.TransText("Warte auf nächste Aktion") ' 10
            Texte(11) = Mu.TransText("Prüfe und übertrage Ressourcen") ' 11
            Texte(12) = Mu.TransText("Suche neue Reservierungen") ' 12
            Texte(13) = Mu.TransText("Neue Reservierungen werden gebucht") ' 13
            Texte(14) = Mu.TransText("neue Reservierungen empfangen") '14
            Texte(15) = Mu.TransText("Liste der Reservierungen anzeigen") '15
            Texte(16) = Mu.TransText("Übertragung abgeschlossen") ' 16

            ' The icons are embedded resources, looked up by name within FrmSylaza's namespace.
            IconError = New System.Drawing.Icon(GetType(FrmSylaza), "D21Error.ico")
            IconOK = New System.Drawing.Icon(GetType(FrmSylaza), "D21OK.ico")
            IconAktion = New System.Drawing.Icon(GetType(FrmSylaza), "D21Aktion.ico")

            ' Menu item order fixes the indexes that ContextMenuClick switches on.
            Dim submenu1 As New MenuItem()
            submenu1.Text = Texte(7)
            AddHandler submenu1.Click, AddressOf ContextMenuClick
            ContextMenu1.MenuItems.Add(submenu1)
            submenu1 = New MenuItem()
            submenu1 = New MenuItem()
            submenu1.Text = Texte(8)
            AddHandler submenu1.Click, AddressOf ContextMenuClick
            ContextMenu1.MenuItems.Add(submenu1)
            submenu1 = New MenuItem()
            submenu1 = New MenuItem()
            submenu1.Text = Texte(15)
            AddHandler submenu1.Click, AddressOf ContextMenuClick
            ContextMenu1.MenuItems.Add(submenu1)

            submenu1 = New MenuItem()
            submenu1.Text = "-"
            ContextMenu1.MenuItems.Add(submenu1)


            submenu1 = New MenuItem()
            submenu1.Text = Texte(9)
            AddHandler submenu1.Click, AddressOf ContextMenuClick
            ContextMenu1.MenuItems.Add(submenu1)

            ' The form icon is shown only until the config check below replaces it with IconOK or
            ' IconError.
            NotifyIcon1.Icon = Me.Icon
            NotifyIcon1.Text = "Lanlavik"
            NotifyIcon1.ContextMenu = ContextMenu1
            NotifyIcon1.Visible = True
            With ListView1
                .MultiSelect = True
                .HideSelection = False
                .FullRowSelect = True

                .View = View.Details

                .LabelEdit = False

                .Columns.Clear()
                ' abstand is one percent of the list width, and columns get 15 or 8 percent. For a
                ' width of 750, abstand is 7.5, CInt rounds it to 8, and columns are 120 or 64
                ' pixels wide, 91 percent in total.
                Dim abstand As Single = .Width / 100

                .Columns.Add("Datum", (CInt(abstand) * 15), HorizontalAlignment.Left)
                .Columns.Add("Kategorie", (CInt(abstand) * 15), HorizontalAlignment.Left)
                .Columns.Add("Lanlavik-ID", (CInt(abstand) * 15), HorizontalAlignment.Left)
                .Columns.Add("Personen", (CInt(abstand) * 15), HorizontalAlignment.Left)
                .Columns.Add("Frei", (CInt(abstand) * 8), HorizontalAlignment.Left)
                .Columns.Add("Zimmerpreis", (CInt(abstand) * 15), HorizontalAlignment.Right)
                .Columns.Add("Neu", (CInt(abstand) * 8), HorizontalAlignment.Left)
            End With

            Mu.TrasWindow(Me)

            ' All three connections are closed here; DatenbankAnpassen opens ConD21DB itself and
            ' each later job opens what it needs.
            pp.ConDB.CloseConnection()
            pp.ConSys.CloseConnection()
            pp.ConD21DB.CloseConnection()

            DatenbankAnpassen()
            If cConfig.Geladen Then
                NotifyIcon1.Icon = IconOK
                lblMonate.Text = cConfig.Monate.ToString
                ' Automatic runs start only with a loaded config.
                Timer1.Interval = mInterval
                Timer1.Enabled = True

            Else
                NotifyIcon1.Icon = IconError
                StarteEinstellungen()
            End If
        Else
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Widens the money columns of the local Lanlavik.mdb to DECIMAL(18,2) once. The file's
    ''' creation time marks completion: after all statements succeed it is set to the cutoff date,
    ''' so on later starts the "&lt;" test fails and nothing runs again.
    ''' </summary>
    Private Sub DatenbankAnpassen()
        Dim D21N As String = pp.Path & "Lanlavik.mdb"
        If IO.File.Exists(D21N) Then
            Dim FI As New IO.FileInfo(D21N)
            If FI.CreationTime < New Date(2015, 3, 6) Then
                ' When any statement fails, the catch swallows the error and leaves the creation
                ' time unchanged, so the whole set is tried again from the first ALTER on the next
                ' start.
                Try
                    pp.ConD21DB.OpenConnection()
                    Dim D21SQL As String = "ALTER TABLE AddOns ALTER COLUMN PricePerPice DECIMAL(18,2)"
                    pp.ConD21DB.ExecuteNQ(D21SQL)
                    D21SQL = "ALTER TABLE AddOns ALTER COLUMN Price DECIMAL(18,2)"
                    pp.ConD21DB.ExecuteNQ(D21SQL)
                    D21SQL = "ALTER TABLE Rates ALTER COLUMN PricePerPiece DECIMAL(18,2)"
                    pp.ConD21DB.ExecuteNQ(D21SQL)
                    D21SQL = "ALTER TABLE Rates ALTER COLUMN Price DECIMAL(18,2)"
                    pp.ConD21DB.ExecuteNQ(D21SQL)

                    D21SQL = "ALTER TABLE Reservations ALTER COLUMN SumTotal DECIMAL(18,2)"
                    pp.ConD21DB.ExecuteNQ(D21SQL)
                    D21SQL = "ALTER TABLE Reservations ALTER COLUMN SumRooms DECIMAL(18,2)"
                    pp.ConD21DB.ExecuteNQ(D21SQL)
                    D21SQL = "ALTER TABLE Reservations ALTER COLUMN SumAddOns DECIMAL(18,2)"
                    pp.ConD21DB.ExecuteNQ(D21SQL)
                    D21SQL = "ALTER TABLE Reservations ALTER COLUMN SumThirdPartyAddOns DECIMAL(18,2)"
                    pp.ConD21DB.ExecuteNQ(D21SQL)
                    D21SQL = "ALTER TABLE ThirdPartyAddOn ALTER COLUMN Price DECIMAL(18,2)"
                    pp.ConD21DB.ExecuteNQ(D21SQL)

                    pp.ConD21DB.CloseConnection()
                    FI.CreationTime = New Date(2015, 3, 6)
                Catch ex As Exception
                    pp.ErrorBehandelt = True

                End Try
            End If
            FI = Nothing
        End If
    End Sub
    Protected Sub ContextMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The index follows the order of the Add calls in FrmSylaza_Load: 0 settings, 1 manual
        ' editing, 2 reservation list, 3 separator (no handler), 4 exit. Adding or reordering
        ' items means changing these cases too.
        Select Case DirectCast(sender, System.Windows.Forms.MenuItem).Index
            Case 0
                StarteEinstellungen()
            ' Opens the form for manual editing with the timer stopped. mFensterOffen makes the
            ' next Aufgehts fill the list instead of uploading.
            Case 1
                mFensterOffen = True
                Timer1.Enabled = False
                RessourcenmanuellOffen = True
                Me.WindowState = FormWindowState.Normal
                Me.Show()

            Case 2
                ZeigResListe()
            Case 4
                Beenden()
        End Select

    End Sub
    Private Sub Beenden()
        Me.Close()
    End Sub
    ''' <summary>
    ''' NichtFragen skips the confirmation. During a timer run the close is cancelled and
    ''' JetztBeenden is set, so the tick that follows closes the form. Otherwise the timer stops,
    ''' the tray icon is disposed so it leaves the tray, and each existing connection is closed.
    ''' </summary>
    Private Sub FrmDrirs21_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim DarfGehen As Boolean = True
        If NichtFragen = False Then DarfGehen = EndeAbfragen()
        If DarfGehen Then

            If BinAmArbeiten Then
                JetztBeenden = True
                e.Cancel = True
            Else

                Timer1.Enabled = False
                mFensterOffen = False
                NotifyIcon1.Visible = True
                NotifyIcon1.Dispose()

                If Not IsNothing(pp) Then
                    If Not IsNothing(pp.ConDB) Then pp.ConDB.CloseConnection()
                    If Not IsNothing(pp.ConSys) Then pp.ConSys.CloseConnection()
                    If Not IsNothing(pp.ConD21DB) Then pp.ConD21DB.CloseConnection()
                End If
            End If
        Else
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Returns True without asking when pp or Mel is Nothing. Otherwise ConSys is opened, message
    ''' 190 is shown with "LANLAVIK" as its variable, and only an answer of 1 allows closing.
    ''' </summary>
    Private Function EndeAbfragen() As Boolean

        Dim ret As Boolean = True
        If Not IsNothing(pp) AndAlso Not IsNothing(Mel) Then
            pp.ConSys.OpenConnection()
            Mel.Variablele_1 = "LANLAVIK"
            If Mel.Message(190) <> 1 Then ret = False
        End If
        Return ret
    End Function

    ''' <summary>
    ''' The Static mutex keeps its value between calls and stops a second run from starting while
    ''' one is active.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Static mutex As Boolean


        If JetztBeenden Then
            Timer1.Enabled = False
            BinAmArbeiten = False
            Me.Close()
        End If

        ' Work runs only when Intervall is not 0 and the last action plus Intervall minutes lies
        ' in the past. Example: Intervall 15 and LastAktion 10:00 skip at 10:14:59 and run at
        ' 10:15:01; Intervall 0 turns automatic runs off.
        If Not (cConfig.Intervall = 0 Or cConfig.LastAktion.AddMinutes(cConfig.Intervall) >= Now) Then


            ' On the first run of a new day Dirs21Trans.dat is removed; btnAllesNeu deletes the
            ' same file on demand.
            If cConfig.LastAktion.Date < Now.Date Then
                Dim DaiN As String = pp.Path & "Dirs21Trans.dat"
                If IO.File.Exists(DaiN) Then
                    IO.File.Delete(DaiN)
                End If

            End If

            ' When DBStop.dat or DBTagesabschlussStop.dat exists, the run is skipped. LastAktion
            ' is not updated, so each later tick checks again.
            If Not mutex AndAlso Not IO.File.Exists(pp.Path & "DBStop.dat") AndAlso Not IO.File.Exists(pp.Path & "DBTagesabschlussStop.dat") Then
                NotifyIcon1.Icon = IconAktion

                mutex = True
                BinAmArbeiten = True

                ' The timer is off during the job so ticks cannot pile up; the Finally below turns
                ' it back on.
                Timer1.Enabled = False
                Try

                    pp.ConDB.OpenConnection()
                    pp.ConSys.OpenConnection()
                    pp.ConD21DB.OpenConnection()

                Catch ex As Exception
                    pp.ErrorBehandelt = True
                    lblAktion.Text = ex.Message
                    lblAktion.Refresh()
                    Timer1.Interval = mInterval
                    Timer1.Enabled = True
                    mutex = False
                    BinAmArbeiten = False
                    NotifyIcon1.Icon = IconError
                    Exit Sub
                End Try



                ' An exception here still ends in the Finally, so the next tick runs again.
                Try
                    ' Must come first because Aufgehts uses pp.Arbeitsdatum as the start of the
                    ' range it builds.
                    LeseArbeitsdatum()
                    iAenderungSetzen = False
                    If cConfig.ResTrans Then
                        LeseReservierungenVonLanlavik()
                        If cConfig.Autobuchen Then
                            ' Returns whether anything was booked. The booked pairs are copied
                            ' into iBuchList so Aufgehts flags those days as changed.
                            iAenderungSetzen = cBuchen.BucheReservierungInResiGo(0)
                            For Each inn As iBuchSave In cBuchen.iBuchList
                                iBuchList.Add(inn)
                            Next

                        End If
                    End If
                    Aufgehts()
                    pp.ConDB.CloseConnection()
                    pp.ConSys.CloseConnection()
                    pp.ConD21DB.CloseConnection()
                    ' Reached only after Aufgehts returns, so a run that throws before this point
                    ' leaves LastAktion unchanged.
                    cConfig.SaveLastAction(Now)
                    If iAenderungSetzen Then
                        ' Blocks the UI thread for two seconds before the sound and the marker
                        ' file.
                        Threading.Thread.Sleep(2000)

                        If cConfig.SoundDatei <> "" Then
                            If IO.File.Exists(pp.Path & "Sound\" & cConfig.SoundDatei) Then mPlaySound(pp.Path & "Sound\" & cConfig.SoundDatei)
                        End If
                        ' After a run that booked something, NewRes.txt exists and holds a single
                        ' space.
                        Dim FliN As String = pp.Path & "NewRes.txt"
                        If IO.File.Exists(FliN) Then IO.File.Delete(FliN)
                        Dim sW As New IO.StreamWriter(FliN)
                        sW.Write(" ")
                        sW.Close()
                    End If
                Finally
                    Timer1.Interval = mInterval
                    Timer1.Enabled = True
                    mutex = False
                    BinAmArbeiten = False
                End Try
                ' The OK icon is restored unless the error icon was set during the run; Is
                ' compares the icon objects by reference.
                If Not NotifyIcon1.Icon Is IconError Then NotifyIcon1.Icon = IconOK
            End If
        End If

    End Sub
    ''' <summary>
    ''' The Static flag ignores a call made while a previous call is still inside PlaySound. Errors
    ''' are recorded on pp and not raised further.
    ''' </summary>
    Private Sub mPlaySound(ByVal Datei As String)
        Static spielt As Boolean
        If spielt = True Then Exit Sub

        spielt = True
        Try
            PlaySound(Datei, 0, SND_ASYNC + SND_NODEFAULT)
        Catch ex As Exception
            pp.ErrorBehandelt = True
        End Try
        spielt = False

    End Sub

    ''' <summary>
    ''' ImplantSQL puts pp.CID in place of {$}. ConDB must be open. If no row matches,
    ''' pp.Arbeitsdatum keeps its earlier value.
    ''' </summary>
    Private Sub LeseArbeitsdatum()
        Dim SQL As String = pp.ConDB.ImplantSQL("SELECT Arbeitsdatum FROM Companys WHERE CID={$};", pp.CID)
        Dim myReader As OleDb.OleDbDataReader = pp.ConDB.ReaderRead(SQL)

        If myReader.Read Then
            pp.Arbeitsdatum = pp.ConDB.GetDate(0, myReader)
        End If
        pp.ConDB.ReaderClos(myReader)
    End Sub

    ''' <summary>
    ''' Rebuilds the list on demand. The Static mutex ignores clicks made while a rebuild is
    ''' running; Aufgehts restores the cursor because the window is open.
    ''' </summary>
    Private Sub btnListAnzeigen_Click(sender As Object, e As EventArgs) Handles btnListAnzeigen.Click
        Static mutex As Boolean
        If Not mutex Then
            mutex = True
            Cursor.Current = Cursors.WaitCursor

            pp.ConDB.OpenConnection()
            pp.ConSys.OpenConnection()
            pp.ConD21DB.OpenConnection()

            Aufgehts()
            pp.ConDB.CloseConnection()
            pp.ConSys.CloseConnection()
            pp.ConD21DB.CloseConnection()
            mutex = False
        End If
    End Sub
    ''' <summary>
    ''' Builds transfer days from the working date to Monate months later. DateAdd clamps the day,
    ''' so the 31st plus one month gives the last day of a 30-day month. Results are shown in the
    ''' list when the window is open and uploaded otherwise.
    ''' </summary>
    Friend Sub Aufgehts()

        NotifyIcon1.Icon = IconAktion
        Try
            Dim a1 As Date = pp.Arbeitsdatum
            Dim a2 As Date = DateAdd(DateInterval.Month, cConfig.Monate, a1)
            Dim Meldung As String = ""
            pbAktion.Visible = True
            cWR = New clsWebRessourcen(a1, a2)
            cWR.HotelID = cConfig.HotelID
            cWR.MitPreise = cConfig.MitPreis
            cWR.MeldeTexte(Texte)

            Meldung = cWR.GO()

            ' The inner loop stops at the first matching pair, so each day is flagged at most
            ' once.
            If Not IsNothing(iBuchList) Then
                For Each nTr As clsWebTransDay In cWR.Trans
                    For Each BuchSave As iBuchSave In iBuchList
                        If nTr.Kategorie = BuchSave.Kat And nTr.Datum = BuchSave.Datum Then
                            nTr.Changed = True
                            Exit For
                        End If
                    Next
                Next
            End If
            ' Cleared only when no exception occurred above, so after an error the pairs stay for
            ' the next run.
            iBuchList.Clear()

            ' In manual mode nothing is uploaded here; the user edits rows and then uploads
            ' through btnSenden or btnAllesNeu.
            If mFensterOffen Then
                ZeigListe()
                pbAktion.Visible = False
                lblAktion.Text = Meldung
                Cursor.Current = Cursors.Default
                NotifyIcon1.Icon = IconOK
            Else
                ' Save returns an empty string on success and an error text otherwise.
                Meldung = cWR.Save
                If Meldung = "" Then
                    NotifyIcon1.Icon = IconOK
                Else
                    lblAktion.Text = Meldung
                    NotifyIcon1.Icon = IconError
                End If
            End If
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            lblAktion.Text = ex.Message
            NotifyIcon1.Icon = IconError
        End Try

    End Sub
    ''' <summary>
    ''' Each row's Tag holds the clsWebTransDay it shows; ListView1_SelectedIndexChanged and
    ''' btnInListeEintragen read and edit it through the Tag.
    ''' </summary>
    Private Sub ZeigListe()
        Dim wTR As clsWebTransDays = cWR.Trans
        With ListView1
            .BeginUpdate()
            .Sorting = SortOrder.None
            .Items.Clear()

            For Each view As clsWebTransDay In wTR
                Dim listViewItem As ListViewItem
                listViewItem = .Items.Add(view.Datum.ToShortDateString)
                listViewItem.Tag = view
                With listViewItem.SubItems
                    ' The order of the subitems must match the columns added in FrmSylaza_Load.
                    .Add(view.Kategorie)
                    .Add(view.WebResKat)
                    .Add(view.Belegung.ToString) '3
                    .Add(view.FreigegebeneZimmer.ToString)  '4
                    ' FormatCurrency uses the current culture's currency format.
                    .Add(FormatCurrency(view.Preis1))
                    If view.Changed Then
                        .Add("X")
                    Else
                        .Add("")
                    End If

                End With
            Next
            .EndUpdate()
        End With


    End Sub
    ''' <summary>
    ''' Value must lie within the range that cWR_ActionNew set on pbAktion, or the ProgressBar
    ''' throws.
    ''' </summary>
    Private Sub cWR_Action(ByVal Value As Integer) Handles cWR.Action
        If mFensterOffen Then
            pbAktion.Value = Value
            pbAktion.Refresh()
        End If


    End Sub
    ''' <summary>
    ''' Each new step resets the bar to 0 with a new maximum and shows the step's text, only while
    ''' the window is open.
    ''' </summary>
    Private Sub cWR_ActionNew(ByVal Text As String, ByVal MaxValue As Integer) Handles cWR.ActionNew
        If mFensterOffen Then
            lblAktion.Text = Text
            lblAktion.Refresh()
            pbAktion.Maximum = MaxValue
            pbAktion.Value = 0
            pbAktion.Refresh()


        End If

    End Sub
    Private Sub btnSenden_Click(sender As Object, e As EventArgs) Handles btnSenden.Click
        DatenSenden()
    End Sub
    ''' <summary>
    ''' Requires cWR from an earlier Aufgehts; without it, message 191 is shown and nothing is sent.
    ''' The Static mutex ignores calls made while a send is running.
    ''' </summary>
    Private Sub DatenSenden()
        Static mutex As Boolean
        If Not mutex Then

            mutex = True
            pp.ConDB.OpenConnection()
            pp.ConSys.OpenConnection()
            pp.ConD21DB.OpenConnection()

            If cWR Is Nothing Then
                Mel.Message(191)
                mutex = False
                Exit Sub
            End If
            Dim Meldung As String = ""
            NotifyIcon1.Icon = IconAktion
            Meldung = cWR.Save
            If Meldung = "" Then
                lblAktion.Text = Texte(16)
                NotifyIcon1.Icon = IconOK
            Else
                lblAktion.Text = Meldung
                NotifyIcon1.Icon = IconError
            End If
            pp.ConDB.CloseConnection()
            pp.ConSys.CloseConnection()
            pp.ConD21DB.CloseConnection()
            mutex = False

        End If
    End Sub
    ''' <summary>
    ''' Clears the editor and disables it until a row is selected.
    ''' </summary>
    Private Sub EditorLeer()
        GroupBox1.Enabled = False
        unFrei.Value = 0
        unPers1.Value = 0
    End Sub
    ''' <summary>
    ''' Loads the first selected row into the editor. Up-down controls throw when a value lies
    ''' outside their Minimum and Maximum.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
        If ListView1.SelectedItems.Count > 0 Then
            Dim clsWTr As clsWebTransDay = ListView1.SelectedItems(0).Tag
            unFrei.Value = clsWTr.FreigegebeneZimmer
            unPers1.Value = clsWTr.Preis1
            GroupBox1.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Applies the editor values to every selected row and flags each as Changed. ListSel ends as
    ''' the index of the last selected item. ZeigListe rebuilds the rows in the same order, so that
    ''' index still points to the edited row; a failed scroll is only recorded.
    ''' </summary>
    Private Sub btnInListeEintragen_Click(sender As Object, e As EventArgs) Handles btnInListeEintragen.Click
        Dim ListSel As Integer = -1
        If Not IsNothing(ListView1.SelectedItems) Then
            For Each lvi As ListViewItem In ListView1.SelectedItems

                Dim clsWTr As clsWebTransDay = lvi.Tag
                clsWTr.FreigegebeneZimmer = unFrei.Value
                clsWTr.Preis1 = unPers1.Value
                ListSel = lvi.Index
                clsWTr.Changed = True

            Next
        End If

        ZeigListe()
        Try
            If ListSel > -1 Then ListView1.EnsureVisible(ListSel)
        Catch
            pp.ErrorBehandelt = True
        End Try

        EditorLeer()

    End Sub
    ''' <summary>
    ''' Builds a day detail with the given availability and date, price 0 and a minimum stay of 1.
    ''' </summary>
    Private Function SetzeDetails(Anzahl As Integer, Datum As Date) As DayRateDetail
        Return New DayRateDetail() With {.Date = Datum, .Available = Anzahl,
                                        .Price = 0,
                                        .MinStay = 1}
    End Function
    ''' <summary>
    ''' Runs the settings dialog modally with the timer stopped. The timer restarts only when the
    ''' form is minimized and no other dialog flag is set; otherwise another path must turn it back
    ''' on.
    ''' </summary>
    Private Sub StarteEinstellungen()
        Timer1.Enabled = False
        startEinstellungenOffen = True
        Dim ho As New FrmDirs21Einstellungen
        ho.ShowDialog()
        lblMonate.Text = cConfig.Monate.ToString
        startEinstellungenOffen = False
        If Me.WindowState = FormWindowState.Minimized AndAlso startEinstellungenOffen = False And RessourcenmanuellOffen = False And ResListeOffen = False Then Timer1.Enabled = True

    End Sub
    Private Sub btnEinstellungen_Click(sender As Object, e As EventArgs) Handles btnEinstellungen.Click
        StarteEinstellungen()
    End Sub

    ''' <summary>
    ''' Reads pending bookings, maps each into clsd21Reservation with rooms, nights, rates, guests
    ''' and add-ons, saves it locally and then commits it to the service. An exception ends the
    ''' loop, so bookings after the failing one wait for a later call.
    ''' </summary>
    Private Sub LeseReservierungenVonLanlavik()
        Try
            lblAktion.Text = Texte(12)


            Dim header As New AccessHeader()
            header.PropertyID = cConfig.HotelID
            header.PropertyPassword = cConfig.PW
            header.ProviderName = "syrerio"
            header.ProviderPassword = My.Settings.ProviderPassword
            ' The header is set on the shared proxy, so the CommitBookings calls below send the
            ' same credentials.
            My.WebServices.DIRS21PMSInterfaceVersion20.AccessHeaderValue = header

            Dim bookings() As Reservation = My.WebServices.DIRS21PMSInterfaceVersion20.ReadPendingBookings(False)
            Dim dFile As String

            ' With Log = 1, each query and each received UID and status are appended to
            ' Dirs21Send.LOG.
            If cConfig.Log = 1 Then
                dFile = pp.Path & "Dirs21Send.LOG"
                My.Computer.FileSystem.WriteAllText(dFile, Now.ToString & " Abfrage gestartet" & vbNewLine, True)


                If bookings.Count = 0 Then
                    My.Computer.FileSystem.WriteAllText(dFile, Now.ToString & " Keine Daten empfangen" & vbNewLine, True)

                Else
                    Dim txt As String
                    For Each r As Reservation In bookings
                        txt = Now.ToString & " UID:" & r.UID.ToString & " Status:" & r.Status.ToString
                        My.Computer.FileSystem.WriteAllText(dFile, txt & vbNewLine, True)
                    Next

                End If


            End If

            Dim CountResNeu As Integer = 0


            For Each objBooking As Reservation In bookings
                CountResNeu = CountResNeu + 1
                lblAktion.Text = Texte(13)
                Dim R21Res As New clsd21Reservation
                With R21Res
                    .Comments = objBooking.Comments
                    .Created = objBooking.Created
                    .Currency = objBooking.Currency
                    .CurrencyString = objBooking.Currency.ToString
                    .LanguageAsIso6392 = objBooking.LanguageAsIso6392
                    .PropertyID = objBooking.ProptertyID
                    .RefUID = objBooking.RefUID
                    .Title = objBooking.Title
                    .Typ = objBooking.Type
                    .TypString = objBooking.Type.ToString
                    .UID = objBooking.UID
                    .Status = objBooking.Status
                    .StatusString = objBooking.Status.ToString
                    If Not IsNothing(objBooking.Agent) Then
                        .AgentName = objBooking.Agent.Name
                        .AgentUID = objBooking.Agent.UID
                    End If

                    ' Address and card fields are copied only when both Customer and its Address
                    ' exist.
                    If Not IsNothing(objBooking.Customer) AndAlso Not IsNothing(objBooking.Customer.Address) Then
                        If Not IsNothing(objBooking.Customer) Then
                            .City = objBooking.Customer.Address.City
                            .Country = objBooking.Customer.Address.Country
                            .CountryAsIso6392 = objBooking.Customer.Address.CountryAsIso3662
                            .Email = objBooking.Customer.Address.Email
                            .Email2 = objBooking.Customer.Address.Email2
                            .Fax = objBooking.Customer.Address.Fax
                            .Fax2 = objBooking.Customer.Address.Fax2
                            .Mobile = objBooking.Customer.Address.Mobile
                            .Mobile2 = objBooking.Customer.Address.Mobile2
                            If Not IsNothing(objBooking.Customer.CreditCard) Then
                                .Owner = objBooking.Customer.CreditCard.Owner
                            End If
                            .Phone = objBooking.Customer.Address.Phone
                            .Phone2 = objBooking.Customer.Address.Phone2
                            .State = objBooking.Customer.Address.State
                            .Street = objBooking.Customer.Address.Street
                            .Url = objBooking.Customer.Address.Url
                            .Url2 = objBooking.Customer.Address.Url2
                            .ZipCode = objBooking.Customer.Address.ZipCode


                        End If

                        If Not IsNothing(objBooking.Customer.CreditCard) Then
                            .NumberMasked = objBooking.Customer.CreditCard.NumberMasked
                            .CardType = objBooking.Customer.CreditCard.CardType
                            .CardTypeString = objBooking.Customer.CreditCard.CardType.ToString
                            .ValidUntilMonth = objBooking.Customer.CreditCard.ValidUntilMonth
                            .ValidUntilYear = objBooking.Customer.CreditCard.ValidUntilYear
                        End If
                    End If


                    If Not IsNothing(objBooking.Options) Then

                        .OptionsArrivalTime = objBooking.Options.ArrivalTime
                        .OptionsNewsletterSubscribed = objBooking.Options.NewsletterSubscribed
                        .OptionsSmokingPreferece = objBooking.Options.SmokingPreference
                        .OptionsSmokingPrefereceString = objBooking.Options.SmokingPreference.ToString
                    End If



                    If Not IsNothing(objBooking.Channel) Then
                        .ChannelName = objBooking.Channel.Name
                        .ChannelUID = objBooking.Channel.UID

                    End If

                    If Not IsNothing(objBooking.ExternalData) Then
                        .ResExternalAgentyIATA = objBooking.ExternalData.Agency.IATA
                        .ResExternalCancellationPeriod = objBooking.ExternalData.CancellationPeriod
                        .ResExternalCancellationValue = objBooking.ExternalData.CancellationValue
                        .ResExternalCancellationValueType = objBooking.ExternalData.CancellationValueType
                        .ResExternalCancellationValueTypeString = objBooking.ExternalData.CancellationValueType.ToString
                        .ResExternalDataNumber = objBooking.ExternalData.Number
                        .ResExternalDataRateCode = objBooking.ExternalData.RateCode
                        .ResExternalDataUniqueID = objBooking.ExternalData.UniqueID
                        .ResExternalHasCancellationFees = objBooking.ExternalData.HasCancellationFees
                    End If
                    If Not IsNothing(objBooking.Sums) Then
                        .SumAddOns = objBooking.Sums.SumAddOns
                        .SumRooms = objBooking.Sums.SumRooms
                        .SumThirdPartyAddOns = objBooking.Sums.SumThirdPartyAddOns
                        .SumTotal = objBooking.Sums.SumTotal
                    End If

                End With

                ' Rebuilds the room, night and rate tree under R21Res in the order the service
                ' returns it.
                For Each R21R As ReservationRoom In objBooking.Rooms
                    Dim d21Room As New clsD21Room
                    With d21Room
                        .Category = R21R.Category
                        .CategoryString = R21R.Category.ToString
                        .Name = R21R.Name
                        .UID = R21R.UID
                    End With
                    R21Res.Rooms.Add(d21Room)


                    For Each Rni As ReservationNight In R21R.Nights
                        Dim rniD21 As New clsD21Night
                        rniD21.Datum = Rni.Date
                        d21Room.Nights.Add(rniD21)

                        For Each RRa As ReservationRate In Rni.Rates
                            Dim d21Rate As New clsD21Rate
                            d21Rate.Name = RRa.Name
                            d21Rate.NumberOfPersons = RRa.NumberOfPersons
                            d21Rate.Price = RRa.Price
                            d21Rate.PricePerPiece = RRa.PricePerPiece
                            d21Rate.Quantity = RRa.Quantity
                            d21Rate.UID = RRa.UID
                            rniD21.Rates.Add(d21Rate)
                        Next

                    Next
                Next

                For Each rGuest As ReservationGuest In objBooking.Guests
                    Dim d21Guest As New clsD21Guest

                    With d21Guest
                        .City = rGuest.Address.City
                        .Company = rGuest.Company
                        .Country = rGuest.Address.Country
                        .CountryAsIso6392 = rGuest.Address.CountryAsIso3662
                        .Email = rGuest.Address.Email
                        .Email2 = rGuest.Address.Email2
                        .FamilyName = rGuest.FamilyName
                        .ForeName = rGuest.ForeName
                        .Fax = rGuest.Address.Fax
                        .Fax2 = rGuest.Address.Fax2
                        .MiddleName = rGuest.MiddleName
                        .Mobile = rGuest.Address.Mobile
                        .Mobile2 = rGuest.Address.Mobile2
                        .Phone = rGuest.Address.Phone
                        .Phone2 = rGuest.Address.Phone2
                        .Salutation = rGuest.Salutation
                        .State = rGuest.Address.State
                        .Street = rGuest.Address.Street
                        .Title = rGuest.Title
                        .Url = rGuest.Address.Url
                        .Url2 = rGuest.Address.Url2
                        .ZipCode = rGuest.Address.ZipCode
                    End With
                    R21Res.Guests.Add(d21Guest)
                Next
                For Each RAo As ReservationAddOn In objBooking.AddOns
                    Dim D21AddOn As New clsD21AddOn
                    With D21AddOn
                        .CategoryString = RAo.Category.ToString
                        .Category = RAo.Category
                        .Name = RAo.Name
                        .Price = RAo.Price
                        .PricePerPice = RAo.PricePerPiece
                        .PrimarySelected = RAo.PrimarySelected
                        .SecondarySelected = RAo.SecondarySelected
                        .UID = RAo.UID

                    End With
                    R21Res.AddOns.Add(D21AddOn)
                Next
                For Each RTpAo As ReservationThirdPartyAddOn In objBooking.ThirdPartyAddOns
                    Dim d21TPaddOn As New clsD21TPAddOn
                    With d21TPaddOn
                        .Category = RTpAo.Category
                        .CategoryString = RTpAo.Category.ToString
                        .Description = RTpAo.Description
                        .Price = RTpAo.Price


                    End With
                    R21Res.TPAddOns.Add(d21TPaddOn)
                Next
                ' Must run before the commit; R21Res.ResID is used below to delete this row again
                ' if the commit fails.
                R21Res.SaveD21Reservation()

                Dim bookingUIDs() As Integer = New Integer() {objBooking.UID}
                Dim comiIt As Boolean = False
                Dim isCommited As Integer = 0
                ' Tries up to four commits. Trace: failures raise isCommited to 1, 2 and 3, each
                ' followed by a one-second wait; the fourth failure makes it 4 and leaves the loop
                ' without waiting.
                Do Until (comiIt Or isCommited > 3)
                    comiIt = My.WebServices.DIRS21PMSInterfaceVersion20.CommitBookings(bookingUIDs)

                    If Not comiIt Then
                        If cConfig.Log = 1 Then
                            dFile = pp.Path & "Dirs21Send.LOG"
                            My.Computer.FileSystem.WriteAllText(dFile, Now.ToString & " CommitBooking = FALSE " & objBooking.UID & vbNewLine, True)
                        End If
                        isCommited = isCommited + 1
                        If isCommited > 3 Then Exit Do

                        Fl.waitSeconds(1)

                    End If
                Loop

                ' After four failed commits the locally saved reservation is deleted, so the local
                ' data keeps only committed bookings. This log line is written whatever the Log
                ' setting is.
                If Not comiIt Then
                    Dim dSQl As String = "DELETE FROM Reservations WHERE ResID ={#};"
                    dSQl = pp.ConD21DB.ImplantSQL(dSQl, R21Res.ResID)
                    pp.ConD21DB.ExecuteNQ(dSQl)
                    dFile = pp.Path & "Dirs21Send.LOG"
                    My.Computer.FileSystem.WriteAllText(dFile, Now.ToString & " CommitBooking = FALSE ; DELETE Reservation " & objBooking.UID & vbNewLine, True)
                Else
                    If cConfig.Log = 1 Then
                        dFile = pp.Path & "Dirs21Send.LOG"
                        My.Computer.FileSystem.WriteAllText(dFile, Now.ToString & " CommitBooking " & objBooking.UID & vbNewLine, True)
                    End If
                End If
            Next


            ' CountResNeu counts every booking processed, including those whose commit failed.
            If CountResNeu > 0 Then lblAktion.Text = CountResNeu.ToString & " " & Texte(14)
        Catch ex As Exception
            NotifyIcon1.Icon = IconError
            lblAktion.Text = ex.Message

            Dim dFile As String
            dFile = pp.Path & "Dirs21TEST.LOG"
            My.Computer.FileSystem.WriteAllText(dFile, Now.ToString & " " & ex.Message & vbNewLine, True)
        End Try

    End Sub

    ''' <summary>
    ''' Runs only the booking step with the timer paused; its result and booked pairs are not passed
    ''' on to Aufgehts.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs)

        Timer1.Enabled = False

        pp.ConDB.OpenConnection()
        pp.ConSys.OpenConnection()
        pp.ConD21DB.OpenConnection()

        cBuchen.BucheReservierungInResiGo(0)
        pp.ConDB.CloseConnection()
        pp.ConSys.CloseConnection()
        pp.ConD21DB.CloseConnection()
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs the reservation read on demand with the timer paused, then re-enables the timer without
    ''' checking the dialog flags.
    ''' </summary>
    Private Sub btnReservierunglesen_Click(sender As Object, e As EventArgs) Handles btnReservierunglesen.Click

        Timer1.Enabled = False

        pp.ConDB.OpenConnection()
        pp.ConSys.OpenConnection()
        pp.ConD21DB.OpenConnection()

        LeseReservierungenVonLanlavik()

        pp.ConDB.CloseConnection()
        pp.ConSys.CloseConnection()
        pp.ConD21DB.CloseConnection()
        Timer1.Enabled = True
    End Sub
    ''' <summary>
    ''' Collects the pairs booked in the reservation list form, then rebuilds the transfer data so
    ''' those days are flagged. The timer stays off for the whole sequence.
    ''' </summary>
    Private Sub ZeigResListe()
        Timer1.Enabled = False
        ResListeOffen = True
        Dim Lrs As New FrmListeReservierungen()

        Lrs.ZeigeResListe()
        For Each inn As iBuchSave In Lrs.iBuchList
            iBuchList.Add(inn)
        Next


        pp.ConDB.OpenConnection()
        pp.ConSys.OpenConnection()
        pp.ConD21DB.OpenConnection()
        Aufgehts()
        pp.ConDB.CloseConnection()
        pp.ConSys.CloseConnection()
        pp.ConD21DB.CloseConnection()
        ResListeOffen = False
        If startEinstellungenOffen = False And RessourcenmanuellOffen = False And ResListeOffen = False Then Timer1.Enabled = True

    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ZeigResListe()
    End Sub

    ''' <summary>
    ''' Deletes Dirs21Trans.dat, rebuilds all transfer days and uploads them. DatenSenden opens and
    ''' closes the connections again on its own.
    ''' </summary>
    Private Sub btnAllesNeu_Click(sender As Object, e As EventArgs) Handles btnAllesNeu.Click
        Static mutex As Boolean
        If Not mutex Then
            mutex = True
            Dim DaiN As String = pp.Path & "Dirs21Trans.dat"
            If IO.File.Exists(DaiN) Then IO.File.Delete(DaiN)
            Cursor.Current = Cursors.WaitCursor
            pp.ConDB.OpenConnection()
            pp.ConSys.OpenConnection()
            pp.ConD21DB.OpenConnection()
            Aufgehts()
            pp.ConDB.CloseConnection()
            pp.ConSys.CloseConnection()
            pp.ConD21DB.CloseConnection()

            DatenSenden()
            mutex = False
        End If
    End Sub
End Class
