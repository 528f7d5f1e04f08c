Option Explicit On
Partial Public Class FrmBLP
    Inherits System.Windows.Forms.Form

#Region "Vom Windows Form-Designer generierter Code"

    Friend WithEvents btmSortkategorie As System.Windows.Forms.Button
    Friend WithEvents btmSortzimmer As System.Windows.Forms.Button
    Friend WithEvents PicFreieZimmer As System.Windows.Forms.PictureBox
    Friend WithEvents PicEreignis As System.Windows.Forms.PictureBox
    Friend WithEvents PicDatum As System.Windows.Forms.PictureBox
    Friend WithEvents Splitter As System.Windows.Forms.Splitter
    Friend WithEvents PicZimTag As System.Windows.Forms.PictureBox
    Friend WithEvents picZimmer As System.Windows.Forms.PictureBox
    Private WithEvents pdoc As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Declared WithEvents so the form can react to this window's events; frmBLP_Closing closes it
    ''' and sets it to Nothing.
    ''' </summary>
    Private WithEvents GinfoFenster As CFrmBLPGastinfo

    ''' <summary>
    ''' Declared WithEvents so that its abbruch event reaches toolBox_abbruch below.
    ''' </summary>
    Private WithEvents toolBox As CfrmBLPToolBox
#End Region

    ''' <summary>
    ''' The empty body means the base class never erases the background, so the form's own drawing
    ''' has to cover every visible pixel.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
        'nur ein Formular ppedative sonst Flackern
    End Sub

    ''' <summary>
    ''' Set while StarteBelegungsplan runs, so a second call during the start returns at once; every
    ''' path through the method clears it again.
    ''' </summary>
    Private mStartLaeuft As Boolean

    ''' <summary>
    ''' The order matters: texts must exist before the tooltips and calendar use them, Platzierung
    ''' must run before the date and data are used, and data must be loaded before the room column
    ''' is sized and the grid is drawn.
    ''' </summary>
    Friend Sub StarteBelegungsplan(Optional ByVal PlanName As String = "")

        If mStartLaeuft Then Exit Sub
        mStartLaeuft = True
        Me.SuspendLayout()
        LoadImages()
        PicEreignis.BackColor = lay.BackColor2Tool

        HelpProvider1.HelpNamespace = Helplink
        HelpProvider1.SetShowHelp(Me, True)


        ' A fresh, empty marking list; TimerRubberBox_Tick walks this list and only allows a
        ' rubber box while all entries are room markings.
        MRahmen = New ArrayList
        ' Until this is cleared near the end of the start, NeuzeichnenZimmerspiegel and
        ' Splitter_SplitterMoved skip their redraws, so startup layout changes do not trigger
        ' half-initialised drawing.
        mNeuZeichnenInArbeit = True

        FirstRoomInRaster = 0
        'Config Einlesen
        '--------------------------------------------------------------------
        ConfigurationSetzen()

        '--- Lade alle benötigte Meldungen
        With Mu
            ' Every GetText call below uses this one language value, so all texts come from the
            ' same language.
            Dim iMyLanguage As Integer = Cnf.UserSprache

            ' Other code reads these slots by fixed index (0 and 1 for the calendar, 22 to 28 for
            ' tooltips, 37 and 38 for the name/feature button), so entries must keep their
            ' positions; the empty slots 27, 29 and 43 keep the numbering intact.
            MelTxt(0) = .GetText(696, iMyLanguage)	'Monat weiterschalten
            MelTxt(1) = .GetText(950, iMyLanguage)	'Monat zurückschalten
            MelTxt(2) = .GetText(1113, iMyLanguage)	'6 Wochen vorauswählen
            MelTxt(3) = .GetText(698, iMyLanguage)	'Markieren eines Gasts => Neue Ansicht
            MelTxt(4) = .GetText(683, iMyLanguage)	'Monatsübersicht
            MelTxt(5) = .GetText(1114, iMyLanguage)	'6 Wochen Übersicht
            MelTxt(6) = .GetText(3108, iMyLanguage) 'Markierung aufheben
            MelTxt(7) = .GetText(575, iMyLanguage)	'>>Stop
            MelTxt(8) = .GetText(1524, iMyLanguage)	'>>gehe
            MelTxt(9) = .GetText(1068, iMyLanguage)	'Suche nach gast
            MelTxt(10) = .GetText(1175, iMyLanguage)	'Doppelzimmer anzeigen
            MelTxt(11) = .GetText(1110, iMyLanguage) 'eingeschalten
            MelTxt(12) = .GetText(1111, iMyLanguage) 'ausgeschalten
            MelTxt(13) = .GetText(1380, iMyLanguage) 'Zimmernummer
            MelTxt(14) = .GetText(1381, iMyLanguage) 'Zimmerkategorie
            MelTxt(15) = .GetText(1382, iMyLanguage) 'Zimmermerkmal
            MelTxt(16) = .GetText(2368, iMyLanguage) '>> Suchergebnisliste
            MelTxt(17) = .GetText(3091, iMyLanguage) '>> Optimales Zimmer (Vorschlag Geprüft)
            MelTxt(18) = .GetText(125, iMyLanguage) '>> Vorreservierung
            MelTxt(19) = .GetText(684, iMyLanguage) '>> Mo
            MelTxt(20) = .GetText(685, iMyLanguage) '>> Di
            MelTxt(21) = .GetText(88, iMyLanguage) '>> Mi
            MelTxt(22) = .GetText(1375, iMyLanguage) '>> Wartelistenumschalten
            MelTxt(23) = .GetText(1376, iMyLanguage) '>> Zeit +
            MelTxt(24) = .GetText(1377, iMyLanguage) '>> Zeit -
            MelTxt(25) = .GetText(1378, iMyLanguage) '>> Zeitleiste verlassen
            MelTxt(26) = .GetText(2359, iMyLanguage) 'Drucken
            'Frei
            MelTxt(27) = ""
            MelTxt(28) = .GetText(2791, iMyLanguage) 'Such Gast 
            MelTxt(29) = ""
            ' This slot is filled by translating a literal text rather than by a numeric text id.
            MelTxt(30) = .TransText("Gruppenaktion")
            MelTxt(31) = .GetText(1162, iMyLanguage) '+++ An- bzw.abreise
            MelTxt(32) = .GetText(727, iMyLanguage)
            MelTxt(33) = .GetText(1163, iMyLanguage)
            MelTxt(34) = .GetText(1164, iMyLanguage)
            MelTxt(35) = .GetText(1587, iMyLanguage)
            MelTxt(36) = .GetText(17, iMyLanguage)
            MelTxt(37) = .GetText(3026, iMyLanguage) 'Kundennummer
            MelTxt(38) = .GetText(223, iMyLanguage)
            MelTxt(39) = .GetText(3027, iMyLanguage) 'Kennung 
            MelTxt(40) = .GetText(3103, iMyLanguage) 'Schlüssel 
            MelTxt(41) = .GetText(3044, iMyLanguage)  'Meldeschein
            MelTxt(42) = .GetText(3062, iMyLanguage)  'Reservierungseingang:
            MelTxt(43) = ""
            MelTxt(44) = .GetText(3089, iMyLanguage)
            MelTxt(45) = .GetText(3092, iMyLanguage)
            MelTxt(46) = .GetText(3109, iMyLanguage)
            MelTxt(47) = .GetText(3110, iMyLanguage)
            MelTxt(48) = .GetText(3111, iMyLanguage)
            MelTxt(49) = .GetText(3112, iMyLanguage)
            MelTxt(50) = .GetText(3113, iMyLanguage)
            MelTxt(51) = .GetText(3114, iMyLanguage)
            MelTxt(52) = .GetText(3115, iMyLanguage)
            MelTxt(53) = .GetText(3116, iMyLanguage)
            MelTxt(54) = .GetText(3117, iMyLanguage)
            MelTxt(55) = .GetText(3118, iMyLanguage)
            MelTxt(56) = .GetText(3119, iMyLanguage)
            MelTxt(57) = .GetText(3120, iMyLanguage)
            MelTxt(58) = .GetText(3121, iMyLanguage)
            MelTxt(59) = .GetText(3122, iMyLanguage)
            MelTxt(60) = .GetText(3123, iMyLanguage)
            MelTxt(61) = .GetText(3124, iMyLanguage)
            MelTxt(62) = .GetText(3125, iMyLanguage)
            MelTxt(63) = .GetText(3126, iMyLanguage)
            MelTxt(64) = .GetText(3127, iMyLanguage)
            MelTxt(65) = .GetText(3128, iMyLanguage)
            MelTxt(66) = .GetText(3129, iMyLanguage)
            MelTxt(67) = .GetText(3130, iMyLanguage)
            MelTxt(68) = .GetText(3131, iMyLanguage)
            MelTxt(69) = .GetText(3132, iMyLanguage)
            MelTxt(70) = .GetText(3133, iMyLanguage) ' Uhrzeit umschalten
            MelTxt(71) = .GetText(3138, iMyLanguage) ' > Wochenübersicht 21.02.06
            MelTxt(72) = .GetText(3139, iMyLanguage) ' > Wochenübersicht 21.02.06
            MelTxt(73) = .GetText(3183, iMyLanguage) ' > Wochenübersicht 21.02.06

            MelTxt(74) = .GetText(2818, iMyLanguage) ' > Zimmereigenschaften

        End With

        ' Tooltips use only slots 22 to 26 and 28 of the table just filled.
        ToolTip1.SetToolTip(btmWarteliste, MelTxt(22))
        ToolTip1.SetToolTip(btmWochemehr, MelTxt(23))
        ToolTip1.SetToolTip(btmWochekleiner, MelTxt(24))
        ToolTip1.SetToolTip(btmClose, MelTxt(25))
        ToolTip1.SetToolTip(btmPrint, MelTxt(26))
        ToolTip1.SetToolTip(btmSuchGast, MelTxt(28))

        '--- Die Platzierung erst starten da erst dann die resoaktivierung vorher 
        '--- die Größen der Picboxen 0 sind.
        '-- Platzierung ermittelt auch Zimmeranzahl und Gästeanzahl 
        Platzierung()
        ' The window starts cfgTagVor days before the working date; with cfgTagVor = 3 and a
        ' working date of the 10th, mStartDatum becomes the 7th. LadeAlleDaten may still move it
        ' to fit inside MinDatum and MaxDatum.
        mStartDatum = DateAdd(DateInterval.Day, 0 - cfgTagVor, Cnf.Arbeitsdatum)
        CalendarNavigate1.JahrPlusText = MelTxt(0)
        CalendarNavigate1.JahrMinusText = MelTxt(1)
        ' The calendar control shows the same start date as the grid, so both begin in step.
        CalendarNavigate1.CurrentDate = mStartDatum

        '---Daten Zur Aktuellen Zeit KOmplett Neu lesen
        LadeAlleDaten()

        '-- Splitter auf normale Ansicht schalten
        '-- und die Breite des Zimmerfeldes berechnen
        '-- Breite des Zimmerfeldes
        '-- neu berechnen und die Buttons entsprechend umsitzen
        If mAnzZimmerImRaster > 0 Then

            ' Only reached when the grid has at least one room row.
            Splitter.Width = 5

            ' Keeps the divisor at 1 or more for the integer division that follows. With a form
            ' width of 1200 and cfgBreite = 4 the room column is 300 wide; with cfgBreite = 8 it
            ' would be 150, so the next line raises it to 220.
            If cfgBreite < 1 Then cfgBreite = 1
            picZimmer.Width = Me.Width \ cfgBreite
            If picZimmer.Width < 220 Then picZimmer.Width = 220
            SortButtonsAnpassen()
        Else
            ' With no room rows there is nothing to draw, so a message is shown and the form is
            ' flagged to close below.
            Mel.Message(45)
            SofortRaus = True
        End If

        ' From here on redraws from the splitter and NeuzeichnenZimmerspiegel are allowed again.
        mNeuZeichnenInArbeit = False
        ' Starts the button with the same text that Button3_Click shows when MerkmalAnzeige is
        ' True.
        btmUmschaltNameMekmal.Text = MelTxt(38)

        ' Panel2 is docked to the bottom and takes over Panel1's position and size.
        Panel2.Dock = DockStyle.Bottom
        Panel2.Location = Panel1.Location
        Panel2.Size = Panel1.Size


        ' Fensterverwaltung is called with False before every Close in this form and with True
        ' before Show.
        If SofortRaus Then
            '-- wenn keine Belegung zugewiesen wurde 
            '-- oder die Zimmeranzahl gleich 0 ist kein Raster anzeigen
            mStartLaeuft = False
            Fensterverwaltung(Me, False)
            Close()
        Else
            '-- Sprachen umschalten            
            Mu.TransWindow(Me)
            lblInfo.Text = ""
            Me.ResumeLayout()

            '-- Das Bild selbst aufbauen
            ZeichneRasterUndDatum()

            ' SofortRaus is tested a second time after drawing, so the form is only shown if the
            ' flag is still False once the grid has been built.
            If Not SofortRaus Then
                Fensterverwaltung(Me, True)
                Me.Show()
            Else
                mStartLaeuft = False
                Fensterverwaltung(Me, False)
                Close()
            End If
        End If

        mStartLaeuft = False
    End Sub

    Private mNeuzeichnenLaeuft As Boolean
    ''' <summary>
    ''' nach Stornio wieder den layout auf alle Fälle neu zeichnen
    ''' </summary>
    Friend Sub NeuzeichnenZimmerspiegel()
        ' Returns while startup is still running or while FunktionStop is set; the week buttons
        ' rely on this method to apply their new day count.
        If FunktionStop Or mNeuZeichnenInArbeit Then Exit Sub
        If mNeuzeichnenLaeuft Then Exit Sub
        mNeuzeichnenLaeuft = True
        '--- Plazierung
        Platzierung()

        '-- Komplettes neues Laden der Daten
        Me.SuspendLayout()
        ' mStartDatum is not changed here, so the reload covers the same start day with the
        ' current mAnzTageImRaster and sort settings.
        LadeAlleDaten()
        '--- Das Bild selbst aufbauen / Datum ist gleich geblieben
        ZeichneRasterUndDatum()

        Me.ResumeLayout()
        mNeuzeichnenLaeuft = False
    End Sub
    Private mLadenLaeuft As Boolean
    ''' <summary>
    ''' Rebuilds the room, guest and event collections for the current window; callers draw
    ''' afterwards, because this method only loads.
    ''' </summary>
    Private Sub LadeAlleDaten()
        If mLadenLaeuft Then Exit Sub
        mLadenLaeuft = True

        '-- Komplettes neues Laden der Daten
        mRoomsMerkmale = New clsRoomsMerkmale

        mAnzZimmerImRaster = RettAnzZimmerImRaster

        ' Keeps the window inside the allowed range. With 42 days and MaxDatum = M, any start
        ' where start + 42 reaches M is moved to M minus 41 days, so the last shown day is M
        ' itself.
        If mStartDatum <= MinDatum Then mStartDatum = DateAdd(DateInterval.Day, 1, MinDatum)
        If DateAdd(DateInterval.Day, mAnzTageImRaster, mStartDatum) >= MaxDatum Then mStartDatum = DateAdd(DateInterval.Day, mAnzTageImRaster * -1 + 1, MaxDatum)

        With DQ
            '--- Alle Müssen Geladen werden Ereignis und GastinfoFenster
            dtZim = .GetBPLZimmer(mAnzRooms, mStartDatum, cfgWartezimmer, mSortierrichtung, cfgZimSort)
            ' Compares against mAnzRooms as it stands after the room query, so the grid never has
            ' more rows than rooms were returned.
            If mAnzRooms < mAnzZimmerImRaster Then mAnzZimmerImRaster = mAnzRooms

            ' Guests and events are read for the same start date and day count as the rooms, so
            ' all three collections line up with the grid columns.
            dtGast = .GetBPLGuests(mAnzTageImRaster, mStartDatum)
            dtEvents = .getBPLEreignisse(mAnzEreinisse, mAnzTageImRaster, mStartDatum)

        End With

        mLadenLaeuft = False
    End Sub
    Private mWocheMehrLaeuft As Boolean
    Private Sub btmWochemehr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmWochemehr.Click
        If mWocheMehrLaeuft Then Exit Sub
        mWocheMehrLaeuft = True

        ' Adds a week, capped at 100 days: 98 becomes 105, which is then limited to 100.
        mAnzTageImRaster = mAnzTageImRaster + 7

        If mAnzTageImRaster > 100 Then mAnzTageImRaster = 100
        NeuzeichnenZimmerspiegel()
        ' mLayoutChange is set after the redraw, whether or not the redraw ran.
        mLayoutChange = True
        mWocheMehrLaeuft = False
    End Sub
    Private mWocheKleinerLaeuft As Boolean
    Private Sub btmWochekleiner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmWochekleiner.Click
        If mWocheKleinerLaeuft Then Exit Sub
        mWocheKleinerLaeuft = True
        ' Removes a week but never below 7 days: 10 becomes 3, which is raised to 7.
        mAnzTageImRaster = mAnzTageImRaster - 7
        If mAnzTageImRaster < 7 Then mAnzTageImRaster = 7
        NeuzeichnenZimmerspiegel()
        mLayoutChange = True
        mWocheKleinerLaeuft = False
    End Sub
    ''' <summary>
    ''' Click carries no coordinates, so the row under the pointer is stored here for
    ''' picZimmer_Click; with e.Y = 65 and RH = 20 the row is 3.
    ''' </summary>
    Private Sub picZimmer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picZimmer.MouseDown
        If RH > 0 Then
            zPosY = e.Y \ RH
        Else
            zPosY = 0
        End If
    End Sub
    Private mZimmerClickLaeuft As Boolean
    Private Sub picZimmer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picZimmer.Click
        '---- mZimmerClickLaeuft Verhindert das Blinken und Verkleinern des Picture Boxes beim Doppelklick

        If FunktionStop Or ToolboxAktiv > ToolBoxArten.Keine Then Exit Sub
        ' The existing marking is cleared before the lookup, so a click on an empty or unknown row
        ' leaves no room marked.
        If mZimmerClickLaeuft Then Exit Sub
        mZimmerClickLaeuft = True

        Dim MySortcriteria As String = ""
        Dim MyRoomNumber As String = ""
        KillToolBox()

        MarkiertesZimmer = ""
        MarkierteKategorie = ""

        ' Rows past the end of arZimmerImRaster leave both values empty, so no toolbox opens.
        If zPosY <= arZimmerImRaster.GetUpperBound(0) Then
            MyRoomNumber = arZimmerImRaster(zPosY)
            If MyRoomNumber <> "" Then
                ' Zimmer raussuchen und Kategorie ermitteln
                Dim dCurrentRoom As clsZimmer = Nothing
                For Each TempCurr As clsZimmer In dtZim
                    ' The stored room number is text and is compared as an integer, so "012"
                    ' matches room 12.
                    If TempCurr.ZimmerNr = CInt(MyRoomNumber) Then
                        dCurrentRoom = TempCurr
                        Exit For
                    End If
                Next
                If Not (dCurrentRoom Is Nothing) Then
                    If dCurrentRoom.Kategorie <> "" Then
                        MySortcriteria = dCurrentRoom.Kategorie
                    Else
                        MySortcriteria = ""
                    End If
                End If
            End If
        End If

        ' The room toolbox opens only when a room was found and it has a non-empty category.
        If MyRoomNumber <> "" And MySortcriteria <> "" Then
            MarkiertesZimmer = MyRoomNumber
            MarkierteKategorie = MySortcriteria
            ZeigToolbox(ToolBoxArten.Zimmer)
        End If

        mZimmerClickLaeuft = False
    End Sub
    Private mZimmerDoppelClickLaeuft As Boolean
    Private Sub picZimmer_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picZimmer.DoubleClick

        ' In WinForms a double click raises Click first, so the toolbox opened by that Click is
        ' closed here before anything else, even when FunktionStop is set.
        KillToolBox()
        If FunktionStop Then Exit Sub
        If mZimmerDoppelClickLaeuft Then Exit Sub
        mZimmerDoppelClickLaeuft = True
        If cfgDoppelAnzeigen Then
            cfgDoppelAnzeigen = False
            '---- nur komplett neu initialisieren und alles neu Zeichnen
            '-------------------------------------------
        Else
            cfgDoppelAnzeigen = True
        End If
        ' Switching the double-room display only redraws; the data is not reloaded.
        ZeichneRasterUndDatum()
        mZimmerDoppelClickLaeuft = False
    End Sub
    Private mSortZimmerLaeuft As Boolean
    ''' <summary>
    ''' Sorts by room number (cfgZimSort = 0). mSortierrichtung is shared by all three sort buttons,
    ''' so each click flips the direction as it was left by whichever button was used last. "K" or
    ''' "J" is shown only on the button now in use, and the other two are blanked.
    ''' </summary>
    Private Sub sort1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmSortzimmer.Click
        If FunktionStop Then Exit Sub
        If mSortZimmerLaeuft Then Exit Sub
        mSortZimmerLaeuft = True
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
        ' The sort is applied by the room query inside LadeAlleDaten, so a reload is needed before
        ' drawing; layout is suspended around both steps.
        LadeAlleDaten()
        ZeichneRasterUndDatum()
        Me.ResumeLayout()
        mSortZimmerLaeuft = False
    End Sub
    Private mSortKategorieLaeuft As Boolean
    ''' <summary>
    ''' Sorts by category (cfgZimSort = 1), with the same shared direction toggle and button
    ''' labelling as sort1_Click.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmSortkategorie.Click
        If FunktionStop Then Exit Sub
        If mSortKategorieLaeuft Then Exit Sub
        mSortKategorieLaeuft = True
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
        mSortKategorieLaeuft = False
    End Sub
    Private mSortMerkmalLaeuft As Boolean
    ''' <summary>
    ''' Uses sort key 3 while features are displayed and 2 otherwise, so the sort follows what the
    ''' room column currently shows.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmSortmerkmal.Click
        If FunktionStop Then Exit Sub
        If mSortMerkmalLaeuft Then Exit Sub
        mSortMerkmalLaeuft = True
        btmSortkategorie.Text = ""
        btmSortzimmer.Text = ""
        If MerkmalAnzeige Then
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
        mSortMerkmalLaeuft = False
    End Sub
    Private mUmschaltLaeuft As Boolean
    ''' <summary>
    ''' Switches the room column between the two display modes and updates the button text; only a
    ''' redraw is needed because the loaded data does not change.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmUmschaltNameMekmal.Click

        If FunktionStop Then Exit Sub
        If mUmschaltLaeuft Then Exit Sub
        mUmschaltLaeuft = True
        If MerkmalAnzeige = False Then
            MerkmalAnzeige = True
            btmUmschaltNameMekmal.Text = MelTxt(38) 'Zimmernummer anzeigen
        Else
            MerkmalAnzeige = False
            btmUmschaltNameMekmal.Text = MelTxt(37) '"Merkmale anzeigen"
        End If
        ZeichneRasterUndDatum()
        mUmschaltLaeuft = False
    End Sub
    Private mSplitterLaeuft As Boolean
    ''' <summary>
    ''' Redraws and moves the sort buttons to match the new room column width, except during
    ''' startup; mLayoutChange is set in both cases.
    ''' </summary>
    Private Sub Splitter_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter.SplitterMoved
        If FunktionStop Then Exit Sub
        If mSplitterLaeuft Then Exit Sub
        mSplitterLaeuft = True

        If Not mNeuZeichnenInArbeit Then
            ZeichneRasterUndDatum()
            SortButtonsAnpassen()
        End If

        mLayoutChange = True
        mSplitterLaeuft = False
    End Sub
    Private mZimTagClickLaeuft As Boolean
    ''' <summary>
    ''' Checks run in this order: a pending KeineGastmarkierung swallows exactly one click, then an
    ''' invalid focus cell, then FunktionStop. After that the guest in the focused cell is resolved,
    ''' and the mouse button flags set in PicZimTag_MouseDown decide what opens.
    ''' </summary>
    Private Sub PicZimTag_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicZimTag.Click

        If mZimTagClickLaeuft Then Exit Sub
        mZimTagClickLaeuft = True
        ' Set when a rubber box starts or the toolbox is cancelled, so the click that ends that
        ' gesture does not also mark a guest.
        If KeineGastmarkierung Then
            KeineGastmarkierung = False
            mZimTagClickLaeuft = False
            Exit Sub
        End If

        If mFocusPosY < 0 Or mFocusPosX < 0 Then
            mZimTagClickLaeuft = False
            Exit Sub
        End If

        If FunktionStop Then
            mZimTagClickLaeuft = False
            Exit Sub
        End If
        Dim GastID As Integer
        ' An index outside arMatrix lands in the Catch, which marks the error as handled and
        ' returns without doing anything.
        Try
            GastID = arMatrix(mFocusPosY, mFocusPosX).GastID
        Catch
            gbl_ErrorBehandelt = True
            mZimTagClickLaeuft = False
            Exit Sub
        End Try

        'Abfrage auf TG a la carte
        If Con.ExecuteSCInt(Fl.ImplantSQL("SELECT GastArt FROM Guests WHERE GastID={#} AND GInaktiv={!};", {GastID, False})) = 9 Then
            GastID = 0
        End If

        If GastInfoFensterAktiv Then
            GastinfoFensterClose()
        End If

        ' An empty cell also clears the remembered marked guest.
        If GastID = 0 Then
            mAktuellMarkierteGastID = 0
            mZimTagClickLaeuft = False
            Exit Sub
        End If

        '--- Küstom Code 160504 Rubberboxen abbruch 
        If Not CreateGastMarkierung(arMatrix(mFocusPosY, mFocusPosX).GastID, mFocusPosY) Then mZimTagClickLaeuft = False : Exit Sub

        ' In WinForms, MouseDown, Click and MouseUp run in that order, so the button flags set on
        ' MouseDown are still True here and are only cleared on MouseUp.
        If RechteMausTaste And GastID > 0 Then
            mAktuellMarkierteGastID = GastID
            Cursor.Current = Cursors.WaitCursor
            KillToolBox()
            KillMarkierungen()

            ' Markings and the toolbox are removed before the reservation form opens; the middle
            ' button does the same for the booking form.
            Dim objReservKomplex As New FrmReservKomplex
            objReservKomplex.StarteReservierung(GastID)
            Cursor.Current = Cursors.Default
        ElseIf MittlereMausTaste And GastID > 0 Then
            mAktuellMarkierteGastID = GastID
            Cursor.Current = Cursors.WaitCursor
            KillToolBox()
            KillMarkierungen()

            Dim objReservKomplex As New FrmBuchen
            objReservKomplex.StarteBuchen(GastID, False)
            Cursor.Current = Cursors.Default
        Else
            ' With the left button the guest is only remembered and the guest-marking toolbox is
            ' shown.
            mAktuellMarkierteGastID = GastID
            ZeigToolbox(ToolBoxArten.Gastmarkierung)
        End If

        mZimTagClickLaeuft = False
    End Sub
    Private Sub PicZimTag_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicZimTag.MouseDown

        'Abfrage zur Vermeidung von Fehlern 11.07.2014
        If (RW <= 0 Or RH <= 0) Then Exit Sub

        ' A left press stores the focused cell and arms TimerRubberBox; whether the gesture
        ' becomes a rubber box is decided in the timer tick, depending on the button still being
        ' held.
        LastMouseButton = e.Button
        If LastMouseButton = Windows.Forms.MouseButtons.Left Then
            If Not FunktionStop Then

                If RW > 0 Then
                    mFocusPosX = e.X \ RW
                Else
                    mFocusPosX = 0
                End If
                If RH > 0 Then
                    mFocusPosY = e.Y \ RH
                Else
                    mFocusPosY = 0
                End If
                rubbertimer = True
                TimerRubberBox.Enabled = True
            End If

        ElseIf LastMouseButton = Windows.Forms.MouseButtons.Middle Then
            ' The middle and right flags are consumed by PicZimTag_Click and cleared in
            ' PicZimTag_MouseUp.
            MittlereMausTaste = True
            If RW > 0 Then
                mFocusPosX = e.X \ RW
            Else
                mFocusPosX = 0
            End If
        ElseIf LastMouseButton = Windows.Forms.MouseButtons.Right Then
            RechteMausTaste = True
            If RW > 0 Then
                mFocusPosX = e.X \ RW
            Else
                mFocusPosX = 0
            End If
        End If
        ' The row is set here for every button, so middle and right presses also get a valid
        ' mFocusPosY.
        If RH > 0 Then
            mFocusPosY = e.Y \ RH
        Else
            mFocusPosY = 0
        End If
    End Sub
    Private Sub PicZimTag_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicZimTag.MouseUp
        LastMouseButton = e.Button
        If LastMouseButton = Windows.Forms.MouseButtons.Left Then
            ' Ending a drag erases the rubber box, stops the timer and turns the selected area
            ' into a reservation marking through CreateResMarkierung.
            If rubberboxAktiv Then
                rubberboxAktiv = False
                rubbertimer = False
                TimerRubberBox.Enabled = False
                Me.RemoveRubberBox()
                CreateResMarkierung()
            End If
        ElseIf LastMouseButton = Windows.Forms.MouseButtons.Right Then
            RechteMausTaste = False
        ElseIf LastMouseButton = Windows.Forms.MouseButtons.Middle Then
            MittlereMausTaste = False
        End If
    End Sub
    ''' <summary>
    ''' Turns the pointer into a cell and clamps it to the last row and day; with 42 days, a pointer
    ''' past the right edge maps to column 41.
    ''' </summary>
    Private Sub PicZimTag_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicZimTag.MouseMove
        '*** Die Routine wird leider mehrmals hintereinander aufgerufen,
        '*** was zu merkbarer Verzögerungen führt.
        '*** Aus diesem Grund habe ich eine allgemein gültige Statusabfrage eingesetzt
        '
        'Abfrage zur Vermeidung von Fehlern 11.07.2014

        If (RW <= 0 Or RH <= 0 Or FunktionStop) Then Exit Sub


        Dim TempPosX As Integer
        Dim TempPosY As Integer

        If RW > 0 Then
            TempPosX = e.X \ RW
        Else
            TempPosX = 0
        End If

        If RH > 0 Then
            TempPosY = e.Y \ RH
        Else
            TempPosY = 0
        End If

        ' Rows and days are clamped to the last row and day, so a drag past the right or bottom
        ' edge ends on the final cell.
        If TempPosY > (mAnzZimmerImRaster - 1) Then
            TempPosY = mAnzZimmerImRaster - 1
        End If
        If TempPosX > (mAnzTageImRaster - 1) Then
            TempPosX = mAnzTageImRaster - 1
        End If

        '-- wenn der Mausbutton gedrückt wird bzw. eine Zimmer rubberbox aktiv ist
        '-- Frage nach rubbertimer
        '-- damit eine Zimmermarkierung möglich ist.


        If e.Button And rubberboxAktiv And (Not rubbertimer) Then
            RemoveRubberBox()

            TempPosX = TempPosX * RW
            TempPosY = TempPosY * RH

            ' A negative pixel position is replaced by exactly one cell to the left of or above
            ' zero.
            If TempPosX < 0 Then
                TempPosX = RW * -1
            End If
            If TempPosY < 0 Then
                TempPosY = RH * -1
            End If

            ' The box spans from the origin cell to the current cell inclusive: with RW = 30 and
            ' an origin in column 2, orig.X is 61, and moving to column 5 gives 150 - 61 + 30 =
            ' 119.
            rubbersize = New Size(TempPosX - rubberpos_orig.X + RW, TempPosY - rubberpos_orig.Y + RH)

            DrawRubberBox()
            Exit Sub
        End If
        SetzeInfoPanel(TempPosX, TempPosY)
    End Sub
    Private Sub TimerRubberBox_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRubberBox.Tick

        Dim ContinueCheck As Boolean = True

        ' The rubber box is allowed only when FunktionStop is off and every existing marking in
        ' MRahmen is a room marking; otherwise the timer is stopped.
        If FunktionStop Then ContinueCheck = False
        If Not IsNothing(MRahmen) And ContinueCheck Then
            Dim VorhandeneMarkierung As FrmBLP.MarkierungsMerker
            For Each VorhandeneMarkierung In MRahmen
                If VorhandeneMarkierung.Typ <> FrmBLP.MarkierungsTyp.ZimmerMark Then
                    ContinueCheck = False
                    Exit For
                End If
            Next VorhandeneMarkierung
        End If

        '--- Sonst wird nach dem Wochenwechsel die Rubberbox gezeichnet und nicht gelöscht
        If rubbertimer And ContinueCheck Then
            '--- Überprüfen ob die Maustaste auch noch gedrückt ist. 
            If Control.MouseButtons = MouseButtons.Left Then
                Dim myX As Integer
                Dim myY As Integer
                rubbertimer = False
                TimerRubberBox.Enabled = False
                myX = mFocusPosX * RW
                myY = mFocusPosY * RH
                ' Makes the Click that follows this drag skip guest marking.
                KeineGastmarkierung = True
                rubberboxAktiv = True
                ' The origin is moved one pixel into the cell and the size is one pixel less than
                ' a cell: for focus cell (3, 2) with RW = 30 and RH = 20 the origin is (91, 41)
                ' and the size is 29 by 19.
                rubberpos_orig = New Point(myX + 1, myY + 1)
                rubberpos = PicZimTag.PointToScreen(rubberpos_orig)

                rubbersize = New Size(RW - 1, RH - 1)
                DrawRubberBox()
            End If
        Else
            rubbertimer = False
            TimerRubberBox.Enabled = False
        End If
    End Sub
    Private Sub PicZimTag_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicZimTag.MouseWheel
        If FunktionStop Then Return
        If RH > 0 Then
            ' The wheel delta is divided by RH to get a row count, and its sign is reversed: with
            ' RH = 20, a delta of -120 moves 6 rows forward and +120 moves 6 rows back.
            If e.Delta < 0 Then
                Navigationen(Nav.Zimmer, Math.Abs(e.Delta \ RH), 0)
            Else
                Navigationen(Nav.Zimmer, (e.Delta \ RH) * -1, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' After the toolbox is cancelled, the next grid click is swallowed and all markings are
    ''' removed.
    ''' </summary>
    Private Sub toolBox_abbruch() Handles toolBox.abbruch
        KeineGastmarkierung = True
        Me.KillMarkierungen()
    End Sub

    ''' <summary>
    ''' Cleanup order: blinking is stopped and markings are removed first, then the data helper, the
    ''' guest info window, the background images and the toolbox are released, and window management
    ''' is told the form is gone.
    ''' </summary>
    Private Sub frmBLP_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        BlinkStop()

        KillMarkierungen()

        DQ = Nothing

        If Not IsNothing(GinfoFenster) Then
            GinfoFenster.Close()
            GinfoFenster = Nothing
        End If

        If Not (BackImage0 Is Nothing) Then BackImage0.Dispose()
        If Not (BackImage1 Is Nothing) Then BackImage1.Dispose()

        FTag = Nothing

        KillToolBox()
        Fensterverwaltung(Me, False)
    End Sub

End Class
