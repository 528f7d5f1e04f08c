' Runs a window that shows rooms against days: picZimmer lists the rooms and PicZimTag holds a
' grid whose cells carry a GastID, filled from room, guest and event lists loaded for a start date
' and a number of visible days. StarteBelegungsplan sets texts, start date and sizes, loads the
' data, then shows or closes the form. Changes to day count, sort key, sort direction or wait-room
' setting reload through LadeAlleDaten and then redraw through ZeichneRasterUndDatum; display-only
' toggles just redraw. MouseDown stores the hit cell and the pressed button in fields that the
' following Click and MouseUp handlers read. Layout changes set mLayoutChange, which makes
' FormClosed save the day count and column ratio.
Imports ResiGo
Imports System.Math


Namespace Global.SyreRio

Partial Friend Class frmBLP
    Inherits System.Windows.Forms.Form

#Region "Deklarationen"
    ''' <summary>
    ''' Rooms the grid may show; LadeAlleDaten resets it from RettAnzZimmerImRaster on every load
    ''' and then lowers it to mAnzRooms when fewer rooms come back.
    ''' </summary>
    Private mAnzZimmerImRaster As Integer
    Private cfgTagVor As Integer
    Private cfgBreite As Integer
    Private cfgDoppelAnzeigen, cfgWartezimmer As Boolean
    ''' <summary>
    ''' Sort key passed to GetBPLZimmer: 0 is set by the room-number button, 1 by the category
    ''' button, and 2 or 3 by the feature button depending on MerkmalAnzeige.
    ''' </summary>
    Private cfgZimSort As Integer
    Private RH As Integer
    ''' <summary>
    ''' Grid cell under the last PicZimTag mouse press, as column and row indexes; PicZimTag_Click
    ''' reads them to index arMatrix.
    ''' </summary>
    Private mFocusPosX, mFocusPosY As Integer
    Private FirstRoomInRaster As Integer
    ''' <summary>
    ''' Row of the last press in picZimmer, stored by MouseDown because the Click event carries no
    ''' coordinates.
    ''' </summary>
    Private zPosY As Integer
    ''' <summary>
    ''' True while StarteBelegungsplan is building the form; NeuzeichnenZimmerspiegel and the
    ''' splitter handler skip their redraws while it is set.
    ''' </summary>
    Private mNeuZeichnenInArbeit As Boolean
    ''' <summary>
    ''' Sort direction shared by all three sort buttons, so switching to another sort key also flips
    ''' the direction.
    ''' </summary>
    Private mSortierrichtung As Boolean
    Private mAnzEreinisse As Integer
    Private mAnzRooms As Integer
    ''' <summary>
    ''' Set when no rooms load; StarteBelegungsplan then closes the form instead of showing it.
    ''' </summary>
    Private SofortRaus As Boolean
    Private MerkmalAnzeige As Boolean
    ''' <summary>
    ''' When True, most input handlers and NeuzeichnenZimmerspiegel return at once.
    ''' </summary>
    Private FunktionStop As Boolean
    Private LastMouseButton As MouseButtons
    Private mAktuellMarkierteGastID As Integer

    Private WithEvents GinfoFenster As CFrmBLPGastinfo
    Private GastInfoFensterAktiv As Boolean
    Private ToolboxAktiv As ToolBoxArten

    Private MarkiertesZimmer As String
    Private MarkierteKategorie As String
    ''' <summary>
    ''' One-shot flag: the next PicZimTag click clears it and is otherwise ignored.
    ''' </summary>
    Private KeineGastmarkierung As Boolean
    Private BackImage0 As Image
    Private BackImage1 As Image

    Private dtZim As List(Of clsZimmer)
    Private dtGast As List(Of ClsGäste)


    ''' <summary>
    ''' rubbertimer is set when a left press arms TimerRubberBox; rubberboxAktiv is checked on left
    ''' release to finish a box and create a reservation marking.
    ''' </summary>
    Private rubbertimer As Boolean
    Private rubberboxAktiv As Boolean
    Private mRoomsMerkmale As clsRoomsMerkmale
    ''' <summary>
    ''' Set on right or middle press and cleared on release; PicZimTag_Click reads them to pick
    ''' which window opens for a guest cell.
    ''' </summary>
    Private RechteMausTaste As Boolean
    Private MittlereMausTaste As Boolean
    Private RettAnzZimmerImRaster As Integer

    ''' <summary>
    ''' Set by the week buttons and the splitter; FormClosed saves the layout only when it is True.
    ''' </summary>
    Private mLayoutChange As Boolean

    ''' <summary>
    ''' Grid cells indexed (row, column), matching mFocusPosY and mFocusPosX; a GastID of 0 means no
    ''' guest in that cell.
    ''' </summary>
    Private arMatrix(,) As MxCell
    ''' <summary>
    ''' Room numbers by visible row; an empty string means the row holds no room.
    ''' </summary>
    Private arZimmerImRaster() As String
    Private MRahmen As ArrayList
    Private MelTxt() As String

    Friend WithEvents btmPrint As System.Windows.Forms.Button
    Friend WithEvents btmSuchGast As System.Windows.Forms.Button
    Friend WithEvents btmClose As System.Windows.Forms.Button
    Friend WithEvents btmWarteliste As System.Windows.Forms.Button
    Friend WithEvents btmWochekleiner As System.Windows.Forms.Button
    Friend WithEvents btmWochemehr As System.Windows.Forms.Button
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents picZimmer As System.Windows.Forms.PictureBox
    Friend WithEvents Splitter As System.Windows.Forms.Splitter
    Friend WithEvents PicZimTag As System.Windows.Forms.PictureBox
    Friend WithEvents btmSortzimmer As System.Windows.Forms.Button
    Friend WithEvents btmSortkategorie As System.Windows.Forms.Button
    Friend WithEvents btmSortmerkmal As System.Windows.Forms.Button
    Friend WithEvents btmUmschaltNameMekmal As System.Windows.Forms.Button
    Friend WithEvents TimerRubberBox As System.Windows.Forms.Timer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents CalendarNavigate1 As Kalender.CalendarNavigate
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
#End Region

#Region "Start"
    ''' <summary>
    ''' The Static flag drops a second call while this one is still running. The order matters:
    ''' mNeuZeichnenInArbeit is raised before the configuration and sizing calls so redraw requests
    ''' they trigger are skipped, the start date is set before LadeAlleDaten, and drawing happens
    ''' only after the room count is known. An empty load shows message 45 and closes the form.
    ''' </summary>
    Friend Sub StarteBelegungsplan(Optional ByVal PlanName As String = "")
        Static noreentry As Boolean
        If noreentry = True Then Exit Sub
        noreentry = True

        Me.SuspendLayout()
        PicEreignis.BackColor = lay.BackColor2Tool

        ' The help target joins HelpBase, the fixed "id=63" part and the language reference.
        HelpProvider1.HelpNamespace = Cnf.HelpBase & "id=63" & Cnf.HelpSprachverweis
        HelpProvider1.SetShowHelp(Me, True)

        MRahmen = New ArrayList ' Rahmenfläche
        mNeuZeichnenInArbeit = True
        Me.FirstRoomInRaster = 0

        ' Runs before the texts and sizes are set, because cfgTagVor, cfgBreite and the other cfg
        ' fields read below are used right after it.
        ConfigurationSetzen()
        With Mu
            Dim xsp As Integer = Cnf.UserSprache
            ' Indexes 0 and 1 label the calendar's year buttons; 22 to 28 become the button
            ' tooltips; 37 and 38 label the name/feature toggle.
            MelTxt(0) = .GetText(696, xsp) 'next
            MelTxt(1) = .GetText(950, xsp) 'prior
            MelTxt(2) = .GetText(1113, xsp) 'OutOfOrder Start 2
            MelTxt(3) = .GetText(698, xsp) 'OutOfOrder End
            MelTxt(4) = .GetText(683, xsp) 'Arrival 4 ZeichenereignisZimmer(
            MelTxt(5) = .GetText(1114, xsp) 'Sleeper Start 5
            MelTxt(6) = .GetText(3108, xsp) 'Leistung
            MelTxt(7) = .GetText(575, xsp) 'Guests ==> Zimmer 6
            MelTxt(8) = .GetText(1524, xsp) 'Nicht Buchbar
            MelTxt(9) = .GetText(1068, xsp) 'Eingecheckt 8
            MelTxt(10) = .GetText(1175, xsp) 'Von Anreise bis Abreise 9
            MelTxt(11) = .GetText(1110, xsp) 'Confirmed 10
            MelTxt(12) = .GetText(1111, xsp) 'Gesicherte Reservierung 11
            MelTxt(13) = .GetText(1380, xsp) 'out of 12
            MelTxt(14) = .GetText(1381, xsp) 'Sleeper 13
            MelTxt(15) = .GetText(1382, xsp) 'WakeUpCall  14
            MelTxt(16) = .GetText(2368, xsp) 'gelöscht 15
            MelTxt(17) = .GetText(3091, xsp) 'Vorabanreise 16
            MelTxt(18) = .GetText(125, xsp) 'Buchen 17
            MelTxt(19) = .GetText(684, xsp) 'Abreise 18
            MelTxt(20) = .GetText(685, xsp) 'In House 19
            MelTxt(21) = .GetText(88, xsp) 'Aufrücken 20
            MelTxt(22) = .GetText(1375, xsp) 'Warteliste   21
            MelTxt(23) = .GetText(1376, xsp) 'Zoom + 22
            MelTxt(24) = .GetText(1377, xsp) 'zoom - 23
            MelTxt(25) = .GetText(1378, xsp) 'context info   24
            MelTxt(26) = .GetText(2359, xsp) 'Druck    25
            MelTxt(27) = ""
            MelTxt(28) = .GetText(2791, xsp) 'Searchguest          27
            MelTxt(29) = ""
            MelTxt(30) = Mu.TransText("Gruppenaktion")
            MelTxt(31) = .GetText(1162, xsp) 'Alle Zimmer anzeigen 30
            MelTxt(32) = .GetText(727, xsp) 'Nach Raumnummer sortieren
            MelTxt(33) = .GetText(1163, xsp) 'Nach Raumkategorie sortieren 32
            MelTxt(34) = .GetText(1164, xsp) 'Nach Raumstatus sortieren 33
            MelTxt(35) = .GetText(1587, xsp) 'Nach Anreiseland sortieren 34
            MelTxt(36) = .GetText(17, xsp) ' Speichern 35
            MelTxt(37) = .GetText(3026, xsp) ' Vorname Nachname 36
            MelTxt(38) = .GetText(223, xsp) ' 37 Raummerkmal
            MelTxt(39) = .GetText(3027, xsp)  ' 38: Namensanzeige
            MelTxt(40) = .GetText(3103, xsp) ' Legende Muster zum Ausdrucken' 39
            MelTxt(41) = .GetText(3044, xsp) ' Confirmed 40
            MelTxt(42) = .GetText(3062, xsp) ' Optionale Reservierung 41
            MelTxt(43) = ""  ' Sleeper 42
            MelTxt(44) = .GetText(3089, xsp) '36 gesichert
            MelTxt(45) = .GetText(3092, xsp) ' 37 Muster : 40
            MelTxt(46) = .GetText(3109, xsp) ' 38: Reserv Unsure 43
            MelTxt(47) = .GetText(3110, xsp) ' 39: Turkis
            MelTxt(48) = .GetText(3111, xsp) ' 40: Inhouse
            MelTxt(49) = .GetText(3112, xsp) ' 41: Sleeper
            MelTxt(50) = .GetText(3113, xsp) ' 42: Vorabanreise
            MelTxt(51) = .GetText(3114, xsp) ' 43: Stornierte Reservierung
            MelTxt(52) = .GetText(3115, xsp) ' 44: OutOfOrder
            MelTxt(53) = .GetText(3116, xsp) ' 45: Bu der selben Zimmerkategorie aufrücken
            MelTxt(54) = .GetText(3117, xsp) ' 46: Grundtarife
            MelTxt(55) = .GetText(3118, xsp) ' 47: Reservierungstypen
            MelTxt(56) = .GetText(3119, xsp) ' 48: Aufrückhistory
            MelTxt(57) = .GetText(3120, xsp) ' 49:  Gästehistory
            MelTxt(58) = .GetText(3121, xsp) ' 50:  Reservierungen
            MelTxt(59) = .GetText(3122, xsp) ' 51: Mehrfachbuchung
            MelTxt(60) = .GetText(3123, xsp) ' 52:  Convert im Archiv
            MelTxt(61) = .GetText(3124, xsp) ' 53:  Trashs
            MelTxt(62) = .GetText(3125, xsp) ' 54:  C/O
            MelTxt(63) = .GetText(3126, xsp) ' 55:  C/O  X
            MelTxt(64) = .GetText(3127, xsp) ' 56:  C/O X XXXXX
            MelTxt(65) = .GetText(3128, xsp) ' 57:  Bu Besetzung
            MelTxt(66) = .GetText(3129, xsp) ' 58:  Bu Pool
            MelTxt(67) = .GetText(3130, xsp) ' 59:  Bu allgemein, 
            MelTxt(68) = .GetText(3131, xsp) ' 60:  Bu Pool  > Setting
            MelTxt(69) = .GetText(3132, xsp) ' 61:  Bu allgemein >Setting
            MelTxt(70) = .GetText(3133, xsp) ' 62:  Bu Besetzung
            MelTxt(71) = .GetText(3138, xsp) ' 63:  Availability colors
            MelTxt(72) = .GetText(3139, xsp) ' 64:  Occupancy colors
            MelTxt(73) = .GetText(3183, xsp) ' 65:  Availability colors total rooms
            MelTxt(74) = .GetText(2818, xsp) ' Confirmed- to be confirmed
        End With

        ToolTip1.SetToolTip(btmWarteliste, MelTxt(22))
        ToolTip1.SetToolTip(btmWochemehr, MelTxt(23))
        ToolTip1.SetToolTip(btmWochekleiner, MelTxt(24))
        ToolTip1.SetToolTip(btmClose, MelTxt(25))
        ToolTip1.SetToolTip(btmPrint, MelTxt(26))
        ToolTip1.SetToolTip(btmSuchGast, MelTxt(28))

        Platzierung()
        ' The grid starts cfgTagVor days before Arbeitsdatum; for example cfgTagVor 3 makes it
        ' start three days earlier.
        mStartDatum = DateAdd(DateInterval.Day, (cfgTagVor * -1), Cnf.Arbeitsdatum)

        CalendarNavigate1.JahrPlusText = MelTxt(0)
        CalendarNavigate1.JahrMinusText = MelTxt(1)
        CalendarNavigate1.CurrentDate = mStartDatum

        LadeAlleDaten()
        ' Fahnen aufstellen
        If mAnzZimmerImRaster > 0 Then
            Me.Splitter.Width = 5
            ' Guarding cfgBreite at 1 keeps the integer division below from dividing by zero.
            If cfgBreite < 1 Then cfgBreite = 1

            ' The room column gets the form width divided by cfgBreite, at least 220 pixels: a
            ' 1000-wide form with cfgBreite 4 gives 250, and with 6 gives 166, which is raised to
            ' 220.
            Me.picZimmer.Width = Me.Width \ cfgBreite
            If Me.picZimmer.Width < 220 Then Me.picZimmer.Width = 220
            SortButtonsAnpassen()
        Else
            Mel.Message(45)
            SofortRaus = True
        End If

        ' Cleared only after the sizes are set, so later splitter moves redraw again.
        mNeuZeichnenInArbeit = False

        btmUmschaltNameMekmal.Text = MelTxt(38)

        Panel2.Dock = DockStyle.Bottom
        Panel2.Location = Me.Panel1.Location
        Panel2.Size = Panel1.Size

        ' noreentry is reset before Close so a later call can start the form again;
        ' ZeichneRasterUndDatum can also set SofortRaus, so it is checked a second time before
        ' Show.
        If SofortRaus = True Then
            noreentry = False
            Fensterverwaltung(Me, False)
            Me.Close()
        Else
            Call Mu.TrasWindow(Me)
            lblInfo.Text = ""
            Me.ResumeLayout()
            Call ZeichneRasterUndDatum()
            If SofortRaus = False Then
                Me.Show()
            Else
                noreentry = False
                Fensterverwaltung(Me, False)
                Me.Close()
            End If
        End If
        noreentry = False
    End Sub
#End Region

#Region "NeuzeichnenZimmerspiegel"
    ''' <summary>
    ''' Reloads and redraws at the current start date and day count; it returns without effect while
    ''' FunktionStop is set, while the form is being built, or while a previous redraw is running.
    ''' </summary>
    Friend Sub NeuzeichnenZimmerspiegel()
        If FunktionStop Or mNeuZeichnenInArbeit = True Then Exit Sub
        Static noreentry As Boolean
        If noreentry = True Then Exit Sub
        noreentry = True

        Platzierung()
        Me.SuspendLayout()

        LadeAlleDaten()
        ZeichneRasterUndDatum()


        Me.ResumeLayout()
        noreentry = False
    End Sub

    ''' <summary>
    ''' Rebuilds the feature list and clamps mStartDatum so the visible days stay inside MinDatum
    ''' and MaxDatum, then fills the room, guest and event lists for that start. With 28 visible
    ''' days, a start whose end would reach MaxDatum moves to MaxDatum minus 27 days, keeping the
    ''' last day in range.
    ''' </summary>
    Private Sub LadeAlleDaten()
        Static noreentry As Boolean
        If noreentry = True Then Exit Sub
        noreentry = True
        mRoomsMerkmale = New clsRoomsMerkmale
        mAnzZimmerImRaster = RettAnzZimmerImRaster
        If mStartDatum <= MinDatum Then mStartDatum = DateAdd(DateInterval.Day, 1, MinDatum)
        If DateAdd(DateInterval.Day, mAnzTageImRaster, mStartDatum) >= MaxDatum Then mStartDatum = DateAdd(DateInterval.Day, (mAnzTageImRaster * -1) + 1, MaxDatum)
        Dim meldung As Integer = 0
        Dim meldungstext As String = ""
        With DQ
            ' mAnzRooms is compared right after this call to cap the number of rows shown.
            dtZim = .GetBPLZimmer(mAnzRooms, mStartDatum, cfgWartezimmer, mSortierrichtung, cfgZimSort)
            If mAnzRooms < mAnzZimmerImRaster Then mAnzZimmerImRaster = mAnzRooms
            dtGast = .GetBPLGuests(mAnzTageImRaster, mStartDatum)
            dtEvents = .getBPLEreignisse(mAnzEreinisse, mAnzTageImRaster, mStartDatum)
        End With
        noreentry = False
    End Sub


    ''' <summary>
    ''' Adds a week to the visible days, capped at 100 (98 becomes 105 and is cut to 100), then
    ''' reloads, because the guest and event lists depend on the day count.
    ''' </summary>
    Private Sub btmWochemehr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btmWochemehr.Click
        Static noreentry As Boolean
        If noreentry = True Then Exit Sub
        noreentry = True
        mAnzTageImRaster = mAnzTageImRaster + 7
        If mAnzTageImRaster > 100 Then mAnzTageImRaster = 100

        NeuzeichnenZimmerspiegel()
        mLayoutChange = True
        noreentry = False
    End Sub

    ''' <summary>
    ''' Removes a week, keeping at least 7 (10 becomes 3 and is raised to 7), then reloads.
    ''' </summary>
    Private Sub btmWochekleiner_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btmWochekleiner.Click
        Static noreentry As Boolean
        If noreentry = True Then Exit Sub
        noreentry = True
        mAnzTageImRaster = mAnzTageImRaster - 7
        If mAnzTageImRaster < 7 Then mAnzTageImRaster = 7

        NeuzeichnenZimmerspiegel()
        mLayoutChange = True
        noreentry = False
    End Sub
#End Region

#Region "picZimmer"

    Private Sub picZimmer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picZimmer.MouseDown
        If Me.RH > 0 Then
            ' Integer division turns the pixel Y into a row index; e.Y 47 with RH 20 gives row 2.
            zPosY = e.Y \ Me.RH
        Else
            zPosY = 0
        End If
    End Sub

    ''' <summary>
    ''' Returns while a toolbox is open (ToolboxAktiv above -1). Otherwise it clears the previous
    ''' room marking, finds the clicked row's room by a linear search of dtZim, and opens the room
    ''' toolbox only when both the room number and its category are non-empty; a row past the last
    ''' room leaves nothing marked.
    ''' </summary>
    Private Sub picZimmer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picZimmer.Click
        If FunktionStop = True Or ToolboxAktiv > -1 Then Exit Sub
        Static noreentry As Boolean
        If noreentry = True Then Exit Sub
        noreentry = True
        Dim ZimNr As String = ""
        Dim ZimKat As String = ""

        KillToolBox()
        MarkiertesZimmer = ""
        MarkierteKategorie = ""

        If zPosY <= arZimmerImRaster.GetUpperBound(0) Then
            ZimNr = arZimmerImRaster(zPosY)
            If ZimNr <> "" Then

                Dim zz As clsZimmer = Nothing
                Dim found As Boolean = False
                For Each zz In dtZim
                    ' arZimmerImRaster holds numbers as strings, so each entry is converted with
                    ' CInt before it is compared.
                    If zz.ZimmerNr = CInt(ZimNr) Then
                        found = True
                        Exit For
                    End If
                Next

                If found = True Then
                    If zz.Kategorie <> "" Then ZimKat = zz.Kategorie Else ZimKat = ""
                End If
            End If
        End If
        If ZimNr <> "" And ZimKat <> "" Then
            MarkiertesZimmer = ZimNr
            MarkierteKategorie = ZimKat
            ZeigToolbox(ToolBoxArten.Zimmer)
        End If
        noreentry = False
    End Sub

    ''' <summary>
    ''' Flips cfgDoppelAnzeigen and only redraws; the loaded lists are reused.
    ''' </summary>
    Private Sub picZimmer_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles picZimmer.DoubleClick
        Call KillToolBox()
        If FunktionStop = True Then Exit Sub
        Static noreentry As Boolean
        If noreentry = True Then Exit Sub
        noreentry = True

        If cfgDoppelAnzeigen = True Then
            cfgDoppelAnzeigen = False
        Else
            cfgDoppelAnzeigen = True
        End If
        ZeichneRasterUndDatum()
        noreentry = False
    End Sub

#End Region

#Region "SORTIEREN"

    ''' <summary>
    ''' Selects sort key 0, blanks the other two buttons, flips the shared direction and shows "K"
    ''' or "J" for it, then reloads because the order comes from GetBPLZimmer.
    ''' </summary>
    Private Sub sort1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btmSortzimmer.Click
        If FunktionStop = True Then Exit Sub
        Static noreentry As Boolean
        If noreentry = True Then Exit Sub
        noreentry = True

        btmSortkategorie.Text = ""
        btmSortmerkmal.Text = ""
        cfgZimSort = 0

        If mSortierrichtung = True Then
            mSortierrichtung = False
            btmSortzimmer.Text = "K"
        Else
            btmSortzimmer.Text = "J"
            mSortierrichtung = True
        End If
        Me.SuspendLayout()
        LadeAlleDaten()
        ZeichneRasterUndDatum()
        Me.ResumeLayout()
        noreentry = False
    End Sub

    ''' <summary>
    ''' Same pattern as the room-number sort, with sort key 1.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btmSortkategorie.Click
        If FunktionStop = True Then Exit Sub
        Static noreentry As Boolean
        If noreentry = True Then Exit Sub
        noreentry = True
        btmSortzimmer.Text = ""
        btmSortmerkmal.Text = ""
        cfgZimSort = 1

        If mSortierrichtung = True Then
            mSortierrichtung = False
            btmSortkategorie.Text = "K"
        Else
            mSortierrichtung = True
            btmSortkategorie.Text = "J"
        End If
        Me.SuspendLayout()
        LadeAlleDaten()
        ZeichneRasterUndDatum()
        Me.ResumeLayout()
        noreentry = False
    End Sub

    ''' <summary>
    ''' Sort key 3 when MerkmalAnzeige is on, 2 when it is off, so the toggle state at click time
    ''' decides which key is sent.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btmSortmerkmal.Click
        If FunktionStop = True Then Exit Sub
        Static noreentry As Boolean
        If noreentry = True Then Exit Sub
        noreentry = True

        btmSortkategorie.Text = ""
        btmSortzimmer.Text = ""
        If MerkmalAnzeige = True Then
            cfgZimSort = 3
        Else

            cfgZimSort = 2
        End If
        If mSortierrichtung = True Then
            mSortierrichtung = False
            btmSortmerkmal.Text = "K"
        Else
            mSortierrichtung = True
            btmSortmerkmal.Text = "J"

        End If
        Me.SuspendLayout()
        LadeAlleDaten()
        ZeichneRasterUndDatum()
        Me.ResumeLayout()
        noreentry = False
    End Sub


#End Region

    ''' <summary>
    ''' Flips MerkmalAnzeige and relabels the button (text 38 when on, 37 when off); it only
    ''' redraws, but it changes the key the next feature-sort click sends.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmUmschaltNameMekmal.Click
        If FunktionStop = True Then Exit Sub
        Static noreentry As Boolean
        If noreentry = True Then Exit Sub
        noreentry = True
        If MerkmalAnzeige = False Then
            MerkmalAnzeige = True
            btmUmschaltNameMekmal.Text = MelTxt(38)
        Else
            MerkmalAnzeige = False
            btmUmschaltNameMekmal.Text = MelTxt(37)
        End If
        ZeichneRasterUndDatum()
        noreentry = False
    End Sub

    Private Sub Splitter_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter.SplitterMoved
        If FunktionStop = True Then Exit Sub
        Static noreentry As Boolean
        If noreentry = True Then Exit Sub
        noreentry = True

        If mNeuZeichnenInArbeit = False Then ' da Splitter auch von funktion in anderen funktionen gesetzt wird
            ZeichneRasterUndDatum()
            SortButtonsAnpassen()
        End If
        ' Set even when the redraw was skipped, so a splitter move during setup still counts as a
        ' layout change.
        mLayoutChange = True
        noreentry = False
    End Sub
#Region "PicZimTag"

    ''' <summary>
    ''' A left press records the cell and starts TimerRubberBox for a possible drag box; middle and
    ''' right presses only set their flag and the column. The row is stored for every button at the
    ''' end. For example, e.X 130 with RW 25 gives column 5.
    ''' </summary>
    Private Sub PicZimTag_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicZimTag.MouseDown
        If Me.RW <= 0 Or Me.RH <= 0 Then Exit Sub

        LastMouseButton = e.Button  ' Welche maustaste

        If LastMouseButton = MouseButtons.Left Then
            If FunktionStop = False Then
                If Me.RW > 0 Then
                    mFocusPosX = e.X \ Me.RW
                Else
                    mFocusPosX = 0
                End If
                If Me.RH > 0 Then
                    mFocusPosY = e.Y \ Me.RH
                Else
                    mFocusPosY = 0
                End If
                rubbertimer = True
                TimerRubberBox.Enabled = True
            End If
        ElseIf LastMouseButton = MouseButtons.Middle Then

            MittlereMausTaste = True
            If Me.RW > 0 Then
                mFocusPosX = e.X \ Me.RW
            Else
                mFocusPosX = 0
            End If
        ElseIf LastMouseButton = MouseButtons.Right Then
            RechteMausTaste = True
            If Me.RW > 0 Then
                mFocusPosX = e.X \ Me.RW
            Else
                mFocusPosX = 0
            End If
        End If
        If Me.RH > 0 Then
            mFocusPosY = e.Y \ Me.RH
        Else
            mFocusPosY = 0
        End If
    End Sub

    ''' <summary>
    ''' On a left release with an active rubber box, the timer stops before the box is removed and
    ''' the reservation marking is built from it; right and middle releases clear the flags that
    ''' PicZimTag_Click reads.
    ''' </summary>
    Private Sub PicZimTag_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicZimTag.MouseUp
        LastMouseButton = e.Button
        If LastMouseButton = MouseButtons.Left Then
            If rubberboxAktiv = True Then
                rubberboxAktiv = False
                rubbertimer = False
                TimerRubberBox.Enabled = False
                RemoveRubberBox()
                CreateResMarkierung()
            End If
        ElseIf LastMouseButton = MouseButtons.Right Then
            RechteMausTaste = False
        ElseIf LastMouseButton = MouseButtons.Middle Then
            MittlereMausTaste = False
        End If
    End Sub

    ''' <summary>
    ''' Each early exit resets noreentryclick, otherwise later clicks would be dropped for good. A
    ''' cell outside arMatrix raises an exception that is caught and ends the click. For a guest
    ''' cell, CreateGastMarkierung must succeed first; then a right press opens FrmReservKomplex, a
    ''' middle press opens FrmBuchen, and a plain click shows the guest toolbox.
    ''' </summary>
    Private Sub PicZimTag_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicZimTag.Click
        Static noreentryclick As Boolean
        If noreentryclick = True Then Exit Sub
        noreentryclick = True

        If Me.KeineGastmarkierung = True Then Me.KeineGastmarkierung = False : noreentryclick = False : Exit Sub 'So kann man das Request fromt heraushalten
        If mFocusPosY < 0 Or mFocusPosX < 0 Then noreentryclick = False : Exit Sub
        If FunktionStop = True Then noreentryclick = False : Exit Sub

        Dim ResId As Integer
        Try
            ResId = arMatrix(mFocusPosY, mFocusPosX).GastID
        Catch
            gbl_ErrorBehandelt = True
            noreentryclick = False
            Exit Sub
        End Try
        If GastInfoFensterAktiv = True Then GastinfoFensterClose()

        If ResId = 0 Then
            mAktuellMarkierteGastID = 0
        Else
            If CreateGastMarkierung(arMatrix(mFocusPosY, mFocusPosX).GastID, mFocusPosY) Then
                If Me.RechteMausTaste = True And ResId > 0 Then
                    mAktuellMarkierteGastID = ResId
                    Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    KillToolBox()
                    KillMarkierungen()
                    Dim frmres As New FrmReservKomplex
                    Call frmres.StarteReservierung(ResId)
                    Windows.Forms.Cursor.Current = Cursors.Default
                ElseIf Me.MittlereMausTaste = True And ResId > 0 Then
                    mAktuellMarkierteGastID = ResId
                    Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    KillToolBox()
                    KillMarkierungen()
                    Dim frmbuch As New FrmBuchen
                    Call frmbuch.StarteBuchen(ResId, False)
                    Windows.Forms.Cursor.Current = Cursors.Default
                Else
                    mAktuellMarkierteGastID = ResId
                    ZeigToolbox(ToolBoxArten.Gastmarkierung)
                End If
            End If
        End If
        noreentryclick = False
    End Sub


    ''' <summary>
    ''' Scrolls rooms by the wheel delta divided by RH: delta -120 with RH 20 moves 6 rooms forward,
    ''' +120 moves 6 back. When RH exceeds the delta, the division gives 0 and nothing moves.
    ''' </summary>
    Private Sub PicZimTag_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicZimTag.MouseWheel
        If FunktionStop = True Then Exit Sub
        If Me.RH > 0 Then
            If e.Delta < 0 Then
                Call Navigationen(Nav.Zimmer, Abs(e.Delta \ Me.RH), 0)
            Else
                Call Navigationen(Nav.Zimmer, (e.Delta \ Me.RH) * -1, 0)

            End If
        End If
    End Sub
#End Region

    Private Sub frmBelegungsplan_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        PicZimTag.Focus()
    End Sub

    Private Sub frmBelegungsplan_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        VernichteRubberbox()
    End Sub

    ''' <summary>
    ''' Any key first removes the rubber box. Ctrl+Alt+L, Ctrl+Alt+P and Ctrl+T are checked before
    ''' the plain keys; arrows move one day or one room, and the page keys move by one less than the
    ''' visible room count (20 visible rooms move 19), so one row stays on screen.
    ''' </summary>
    Private Sub frmBelegungsplan_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Static noreentry As Boolean
        If FunktionStop = True Or noreentry Then Exit Sub

        noreentry = True
        Call VernichteRubberbox()
        If e.Alt = True And e.Control = True And e.KeyCode = Keys.L Then
            Call Mu.ViewFormControl(Me, Windows.Forms.Control.MousePosition.X, Windows.Forms.Control.MousePosition.Y)
        ElseIf e.Alt = True And e.Control = True And e.KeyCode = Keys.P Then
            ' printout
            DruckeZimmerspiegel()

        ElseIf e.Control = True And e.KeyCode = Keys.T Then
            ZeigeTelefonFenster(0)

        Else
            Select Case e.KeyCode
                Case Keys.Left
                    Call Navigationen(Nav.Tag, -1, 0)
                Case Keys.Right
                    Call Navigationen(Nav.Tag, 1, 0)
                Case Keys.Up
                    Call Navigationen(Nav.Zimmer, -1, 0)
                Case Keys.Down
                    Call Navigationen(Nav.Zimmer, 1, 0)
                Case Keys.Escape
                    Call KillMarkierungen()
                Case Keys.PageDown
                    Call Navigationen(Nav.Zimmer, mAnzZimmerImRaster - 1, 0)
                Case Keys.PageUp
                    Call Navigationen(Nav.Zimmer, (mAnzZimmerImRaster - 1) * -1, 0)
            End Select
        End If
        noreentry = False
    End Sub

    ''' <summary>
    ''' Stops blinking and removes markings before the data references are dropped, and disposes
    ''' both background images; the guest info window is closed and released so it does not outlive
    ''' this form.
    ''' </summary>
    Private Sub frmBLP_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        BlinkStop()
        KillMarkierungen()
        DQ = Nothing
        If Not IsNothing(GinfoFenster) Then
            GinfoFenster.Close()
            GinfoFenster = Nothing
        End If
        If BackImage0 IsNot Nothing Then BackImage0.Dispose()
        If BackImage1 IsNot Nothing Then BackImage1.Dispose()
        FTag = Nothing

        KillToolBox()
        Call Fensterverwaltung(Me, False)
    End Sub

#Region "Warteliste"
    ''' <summary>
    ''' Turning the wait-room display off also resets the grid to the first room and clears the wait
    ''' rooms before reloading; turning it on only reloads, since cfgWartezimmer is passed to
    ''' GetBPLZimmer.
    ''' </summary>
    Private Sub BtmWarteliste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btmWarteliste.Click
        If FunktionStop = True Then Exit Sub
        Static noreentry As Boolean
        If noreentry = True Then Exit Sub
        noreentry = True
        If cfgWartezimmer = True Then
            cfgWartezimmer = False
            FirstRoomInRaster = 0
            Blog.Zimmer.ClearWaitRoom()
            Me.SuspendLayout()
            LadeAlleDaten()
            ZeichneRasterUndDatum()
            Me.ResumeLayout()
        Else
            cfgWartezimmer = True
            Me.SuspendLayout()
            LadeAlleDaten()
            ZeichneRasterUndDatum()
            Me.ResumeLayout()
        End If
        noreentry = False
    End Sub
#End Region

    Private Sub frmBLP_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If mLayoutChange Then
                ' Stores form width divided by room column width, the same ratio
                ' StarteBelegungsplan divides by when it sizes the column; a 1200-wide form with a
                ' 300-wide column stores 4.
                lay.BreiteZimmerspalteProzent = Me.Width \ picZimmer.Width
                Dim save_layout As String = lay.ZimmerspiegelName
                lay.AnzahlSichtbareTage = mAnzTageImRaster
                lay.Save(save_layout)
                mLayoutChange = False
            End If
        Catch
            ' Any failure while saving is caught, so closing the form is never blocked; only
            ' gbl_ErrorBehandelt records it.
            gbl_ErrorBehandelt = True
        End Try
    End Sub

#Region "NonUsed"
    ''' <summary>
    ''' Without a call to the base method, the form never paints its own background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
    End Sub
#End Region

End Class
End Namespace
