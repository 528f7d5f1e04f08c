' Drives a guest information window for a reservation. Initialisierung fetches localized texts,
' hooks validation handlers and fills the combo boxes and list views. ZeigGastInfo loads the guest
' and its orderer, fills the mask through FuelleMaske, tries to lock the record and shows the
' form. The toolbar is rebuilt to match the guest's state, and its clicks, like the function keys,
' are dispatched by Tag to save, search, check-in, check-out, cancellation, reservation and
' account editing. The closing paths release the lock, hide the form and raise KillMarkierung.
' Vorbereitung, mPlausibilitaetInArbeit and PlzBearbeitung keep change handlers quiet while fields
' are set by code.
Imports System.ComponentModel
Imports UniNum

Partial Friend Class CFrmBLPGastinfo
    Inherits Form

    ''' <summary>
    ''' Runs whenever the form's active control changes. The event is raised with the previously
    ''' stored control before LastActiveControl is updated, so listeners see the field that was
    ''' active before the switch. ToolStrip1 is never stored, so focusing the toolbar (as the hover
    ''' handler and SpeichernGastInfo do) leaves LastActiveControl on the last input field.
    ''' </summary>
    Protected Overrides Sub UpdateDefaultButton()
        RaiseEvent FocusChanged(Me, New FocusChangedArg(LastActiveControl))
        If Me.ActiveControl.Name <> "ToolStrip1" Then LastActiveControl = Me.ActiveControl
    End Sub
    Private Sub Form1_FocusChanged(ByVal sender As Object, ByVal e As FocusChangedArg)
    End Sub

    ''' <summary>
    ''' Prepares the form: localized texts, field handlers, and the entries and columns of the combo
    ''' boxes and list views. Other methods read the Texte slots filled here by index, for example
    ''' slot 0 in GastInStammSpeichern and slots 15 to 18 as tooltips in ZeigGastInfo. Renumbering
    ''' them means changing those readers too.
    ''' </summary>
    Private Sub Initialisierung()
        HelpProvider1.HelpNamespace = Helplink
        HelpProvider1.SetShowHelp(Me, True)

        ' Each text is looked up by its number for the user's language taken from Cnf.UserSprache.
        Dim Sprache As Integer = Cnf.UserSprache
        With Mu
            Texte(0) = .GetText(336, Sprache)   'Kurzruf
            Texte(1) = .GetText(338, Sprache)   'Klicken Sie hier für eine neue Eingabe
            Texte(2) = .GetText(1368, Sprache)  'Bitte ein Datum eingeben. (00.00.00)
            Texte(3) = .GetText(1123, Sprache)  'Reservierung Nr. 
            Texte(4) = .GetText(1124, Sprache)  'Bitte neue Reservierung wählen.
            Texte(5) = .GetText(1138, Sprache)  'Neue Reservierung?
            Texte(6) = .GetText(1125, Sprache)  'Gast (Fenstertitel)
            Texte(7) = .GetText(1126, Sprache)  'bearbeiten (Fenstertitel)
            Texte(8) = .GetText(249, Sprache)   'Datum außerhalb des Reservierungszeitraums
            Texte(9) = .GetText(1127, Sprache)  'Warnung vor dem Check-in
            Texte(10) = .GetText(782, Sprache)  'Noch kein Bild vorhanden.
            Texte(11) = .GetText(1128, Sprache) 'Datensatz nicht gefunden
            Texte(12) = .GetText(873, Sprache)  'Speicherung beendet.
            Texte(13) = .GetText(3063, Sprache) '"Prüfen..."
            Texte(14) = .GetText(3064, Sprache) '"Geprüft."
            Texte(15) = .GetText(549, Sprache)  'Tagessatz
            Texte(16) = .GetText(550, Sprache)  'Anwendungen
            Texte(17) = .GetText(2313, Sprache) 'Reservierung korrigiert.
            Texte(18) = .GetText(2785, Sprache) 'Bitte Anrede prüfen.
        End With

        '---------------------------------------------------------------
        '   Eigabefelder für Uhrzeiten bestimmen
        '---------------------------------------------------------------
        txtZeitX = New clsInputTime(txtZeit, False)
        ' The time field gets its input handling from the clsInputTime wrapper, and that wrapper's
        ' TextError event is routed to this form's TextError handler.
        AddHandler txtZeitX.TextError, AddressOf TextError

        ' Both birth date fields are checked by the same Validating handler.
        AddHandler udGebdatGast.Validating, AddressOf TestGebDat_Validating
        AddHandler udGebDatPartnerGast.Validating, AddressOf TestGebDat_Validating

        '---------------------------------------------------------------
        '   EventHandler and die Eingabefelder für die Plausibilitätsprüfung binden.
        '---------------------------------------------------------------
        AddHandler cbAnredeGast.SelectedIndexChanged, AddressOf ChangedBriefanrede_Gast
        ' Salutation and title are hooked on both SelectedIndexChanged and TextChanged, so picking
        ' a list entry can call ChangedBriefanrede_Gast twice. The name boxes are hooked only on
        ' TextChanged.
        AddHandler cbAnredeGast.TextChanged, AddressOf ChangedBriefanrede_Gast
        AddHandler cbTitelGast.SelectedIndexChanged, AddressOf ChangedBriefanrede_Gast
        AddHandler cbTitelGast.TextChanged, AddressOf ChangedBriefanrede_Gast
        AddHandler tbVornameGast.TextChanged, AddressOf ChangedBriefanrede_Gast
        AddHandler tbName1Gast.TextChanged, AddressOf ChangedBriefanrede_Gast
        AddHandler tbName2Gast.TextChanged, AddressOf ChangedBriefanrede_Gast

        '---------------------------------------------------------------
        '   EventHandler und Rechnungsempfänger, Plausibilitätsprüfung.
        '---------------------------------------------------------------
        AddHandler rbGast.CheckedChanged, AddressOf rb_ZahlerStatus
        ' CheckedChanged fires on the button being cleared as well as on the one being set, so
        ' switching the bill recipient calls rb_ZahlerStatus for both buttons.
        AddHandler rbFirma.CheckedChanged, AddressOf rb_ZahlerStatus
        AddHandler rbExtras.CheckedChanged, AddressOf rb_ZahlerStatus

        '---------------------------------------------------------------
        '   EventHandler und Reservierungsmaske, Plausibilitätsprüfung.
        '---------------------------------------------------------------
        AddHandler dtpAnreise.Validating, AddressOf Plausi_All
        ' Every reservation field runs the same Plausi_All check when focus leaves it. This is why
        ' moving focus elsewhere, as the CloseUp handlers and SpeichernGastInfo do, triggers the
        ' check.
        AddHandler dtpAbreise.Validating, AddressOf Plausi_All
        AddHandler unNaechte.Validating, AddressOf Plausi_All
        AddHandler unAnzPersonen.Validating, AddressOf Plausi_All
        AddHandler tbZimmerNr.Validating, AddressOf Plausi_All
        AddHandler tbTagesleistung1.Validating, AddressOf Plausi_All
        AddHandler tbTagesleistung2.Validating, AddressOf Plausi_All
        AddHandler tbTagesleistung3.Validating, AddressOf Plausi_All
        AddHandler tbTagesleistung4.Validating, AddressOf Plausi_All
        AddHandler unAnzahl1.Validating, AddressOf Plausi_All
        AddHandler unAnzahl2.Validating, AddressOf Plausi_All
        AddHandler unAnzahl3.Validating, AddressOf Plausi_All
        AddHandler unAnzahl4.Validating, AddressOf Plausi_All
        AddHandler unEpreis1.Validating, AddressOf Plausi_All
        AddHandler unEpreis2.Validating, AddressOf Plausi_All
        AddHandler unEpreis3.Validating, AddressOf Plausi_All
        AddHandler unEpreis4.Validating, AddressOf Plausi_All

        Dim hWert As String
        Dim Eint As Integer

        '--------------------------------------------------------------------
        '   Farben setzen
        '--------------------------------------------------------------------
        unNaechte.BackColor = Color.FromArgb(255, 255, 192)
        ' Nights and persons get a pale yellow background that sets them apart from the other
        ' fields.
        unAnzPersonen.BackColor = Color.FromArgb(255, 255, 192)

        '--------------------------------------------------------------------
        '   ComboBox Vermittler füllen.
        '--------------------------------------------------------------------
        With cbVermittler
            ' Each combo is cleared before it is filled, so a repeated call does not duplicate
            ' entries.
            .Items.Clear()
            For Each hWert In Bbl_Stm.Vermittler
                .Items.Add(hWert)
            Next hWert
        End With

        '--------------------------------------------------------------------
        '   ComboBox Anrede
        '--------------------------------------------------------------------
        With cbAnredeGast
            .Items.Clear()
            For Each hWert In Bbl_Stm.Anrede
                .Items.Add(hWert)
            Next hWert
        End With

        '--------------------------------------------------------------------
        '   ComboBox Titel
        '--------------------------------------------------------------------
        With cbTitelGast
            .Items.Clear()
            For Each hWert In Bbl_Stm.Titel
                .Items.Add(hWert)
            Next hWert
        End With

        '--------------------------------------------------------------------
        '   ComboBox Nationalität
        '--------------------------------------------------------------------
        Plz.SetComboNation(cbNationGast, cbLandGast)
        lblNationKurz.Text = Plz.NationKurz

        '--------------------------------------------------------------------
        '   ComboBox Gaststatus
        '--------------------------------------------------------------------
        With cbStatusGast
            .Items.Clear()
            For Each hWert In Bbl_Stm.GastStatus
                .Items.Add(hWert)
            Next hWert
        End With

        '--------------------------------------------------------------------
        '   ComboBox Kategorie
        '--------------------------------------------------------------------
        With cbKategorie
            .Items.Clear()
            ' Kategorie and Preisliste begin with an empty entry, so "no category" or "no price
            ' list" can be chosen. Vermittler, Anrede, Titel and GastStatus get no such entry.
            .Items.Add("")
            For Each hWert In Bbl_Stm.Kategorie
                .Items.Add(hWert)
            Next hWert
        End With

        '--------------------------------------------------------------------
        '   ComboBox Preisliste
        '--------------------------------------------------------------------
        With cbPreisliste
            .Items.Clear()
            .Items.Add("")
            For Each hWert In Bbl_Stm.Preisliste
                .Items.Add(hWert)
            Next hWert
            ' A count of 1 means only the empty entry was added because Bbl_Stm.Preisliste
            ' supplied nothing. The check box that reveals the price list is then hidden.
            If .Items.Count = 1 Then '--- wenn es nur einen Eintrag gibt, sind Preislisten aus.
                CheckBox1.Visible = False
            End If
        End With

        '--------------------------------------------------------------------
        '   ListView Reservierungshistorie
        '--------------------------------------------------------------------
        With lvHistorieGast
            ' Column widths are given in hundredths of the list width. A width of 850 gives 8.5,
            ' which CInt rounds to 8, so each 15-unit column is 120 pixels. The units here add up
            ' to 153, so the columns together are wider than the list.
            Eint = CInt(.Width / 100)
            .Columns.Clear()
            .FullRowSelect = True
            .View = View.Details
            .Columns.Add("Anreise", Eint * 15, HorizontalAlignment.Left)
            .Columns.Add("Abreise", Eint * 15, HorizontalAlignment.Left)
            .Columns.Add("Zimmer", Eint * 15, HorizontalAlignment.Left)
            .Columns.Add("Reserv. Nr.", Eint * 15, HorizontalAlignment.Left)
            .Columns.Add("Pers.", Eint * 10, HorizontalAlignment.Right)
            .Columns.Add("Schnittpreis", Eint * 18, HorizontalAlignment.Right)
            .Columns.Add("Storniert", Eint * 15, HorizontalAlignment.Left)
            .Columns.Add("Grund", Eint * 50, HorizontalAlignment.Left)
        End With

        '-------------------------------------------------------------------------------
        '   ListView Konto
        '-------------------------------------------------------------------------------
        With ListView1
            .MultiSelect = False                                          'Nur eine Zeile anklickbar.
            .CheckBoxes = False                                           'Keine Checkboxen anzeigen.
            .View = View.Details                                          'Tabellenansicht
            .LabelEdit = False                                            'Editieren der Überschriften nicht erlaubt.
            .Columns.Clear()
            ' Here the units add up to 98, so the columns nearly fill the list. With a width of
            ' 600, Eint is 6 and the Leistung column is 126 pixels wide.
            Eint = CInt(.Width / 100)                                     'Eine Prozenteinheit berechnen.

            .Columns.Add("Datum", Eint * 15, HorizontalAlignment.Left)
            .Columns.Add("Pers.", Eint * 8, HorizontalAlignment.Right)
            .Columns.Add("Leistung", Eint * 21, HorizontalAlignment.Left)
            .Columns.Add("Anzahl", Eint * 10, HorizontalAlignment.Left)
            .Columns.Add("Einzelpreis", Eint * 18, HorizontalAlignment.Right)
            .Columns.Add("Rabatt", Eint * 10, HorizontalAlignment.Right)
            .Columns.Add("Event", Eint * 16, HorizontalAlignment.Left)
        End With

    End Sub

    ''' <summary>
    ''' Shows the form for one guest. A GastID of 0 instead hides the form and clears the marking
    ''' without loading anything. The tooltips set below read Texte, so Initialisierung must already
    ''' have filled it.
    ''' </summary>
    Friend Overloads Sub ZeigGastInfo(ByVal GastID As Integer)
        '----------------------------------------------------------------------------------
        '   Anzeige der Informationen zum Gast auf der Instanzform
        '----------------------------------------------------------------------------------
        If GastID = 0 Then
            Me.Visible = False
            RaiseEvent KillMarkierung(Me)
            Exit Sub
        End If

        ' Each group of labels shares one tooltip text: slot 15 for the daily rate labels, 16 for
        ' applications, 17 for corrected reservations and 18 for the salutation check.
        ToolTip1.SetToolTip(lblPP0, Texte(15))
        ToolTip1.SetToolTip(lblPP1, Texte(15))
        ToolTip1.SetToolTip(lblPP2, Texte(15))
        ToolTip1.SetToolTip(lblPP3, Texte(15))

        ToolTip1.SetToolTip(lblEB0, Texte(16))
        ToolTip1.SetToolTip(lblEB1, Texte(16))
        ToolTip1.SetToolTip(lblEB2, Texte(16))
        ToolTip1.SetToolTip(lblEB3, Texte(16))

        ToolTip1.SetToolTip(lblT0, Texte(17))
        ToolTip1.SetToolTip(lblT1, Texte(17))
        ToolTip1.SetToolTip(lblT2, Texte(17))
        ToolTip1.SetToolTip(lblT3, Texte(17))

        ToolTip1.SetToolTip(lblAr0, Texte(18))
        ToolTip1.SetToolTip(lblAr1, Texte(18))
        ToolTip1.SetToolTip(lblAr2, Texte(18))
        ToolTip1.SetToolTip(lblAr3, Texte(18))
        ToolTip1.SetToolTip(lblAr4, Texte(18))

        ' The guest must be loaded first, because the orderer object is built from the guest's
        ' reservation number.
        cGs = New ClsGast(GastID)                'Übernahme des Gastes aus Reservierung Sql in Klasse Gast_Sql.
        cBs = New ClsBesteller(cGs.ReservierungsNr) 'Übernahme des Bestellers in Klasse Besteller_Sql.
        ' Passing True makes FuelleMaske also try to lock the record. The tab control is reset to
        ' its first page on every display.
        FuelleMaske(True)
        tcGast.SelectedIndex = 0
        RabattText()

        Mu.TransWindow(Me)                       'Multiling bearbeiten.
        Cursor.Current = Cursors.Default
        Me.Show()                                'Infoform anzeigen
    End Sub

    ''' <summary>
    ''' Loads the guest into the controls, rebuilds the toolbar and runs the plausibility check.
    ''' While Vorbereitung is True, the handlers that test it (price list, category, postcode)
    ''' ignore the changes made by loading.
    ''' </summary>
    Private Sub FuelleMaske(ByVal MitNetzsperre As Boolean)
        '--------------------------------------------------------------------------------------
        '   Füllen der Gast-Informationen
        '--------------------------------------------------------------------------------------

        Me.SuspendLayout()
        Vorbereitung = True

        LadeGastdatenAusKlasse()
        ToolStripInit()

        ' Sets the price flag in ptest before Plausibilitaet runs, just as the change handlers
        ' below set their flags before calling it.
        ptest.Preise = True

        ' mPlausibilitaetInArbeit is tested here and in each handler below, so Plausibilitaet is
        ' not started a second time while it is already running.
        If Not mPlausibilitaetInArbeit Then
            Plausibilitaet()
        End If


        tbKurznameGast.Focus()
        Vorbereitung = False
        Me.ResumeLayout()

        ' If the lock cannot be taken, the form still shows the data, but the tabs and every
        ' toolbar button except the last are disabled. ToolStripInit adds Beenden last, so the
        ' user can still close the form.
        If MitNetzsperre Then
            If SatztSperren() = False Then
                TabControl1.Enabled = False
                For index = 0 To ToolStrip1.Items.Count - 2
                    ToolStrip1.Items(index).Enabled = False
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Moving focus to the toolbar on hover lets the field being edited run its Validating handler
    ''' before a button is clicked.
    ''' </summary>
    Private Sub ToolStrip1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStrip1.MouseHover
        ToolStrip1.Focus()
    End Sub

    ''' <summary>
    ''' Rebuilds the toolbar from scratch on each call, so the buttons match the guest's current
    ''' state. Buttons are added in a fixed order (search, save, state buttons, account,
    ''' registration form, close), and close must stay last for the lock handling in FuelleMaske.
    ''' Each Tag is the key ToolStripButton_Click dispatches on, so a changed Tag needs the matching
    ''' Case there.
    ''' </summary>
    Private Sub ToolStripInit()

        With ToolStrip1
            .Items.Clear()
            .BackColor = lay.BackColor2Tool
            .ForeColor = lay.ForeColorTool
            .ImageScalingSize = New Size(40, 35)
            .LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow
            .GripStyle = ToolStripGripStyle.Hidden
            ' The ImageIndex values below select images from Gbl_Li.
            .ImageList = Gbl_Li

            '------------------------------------------------------------------------------
            '                       Reservierung Suchen
            '------------------------------------------------------------------------------
            Dim Einbutton As New ToolStripButton
            Einbutton.Tag = "such"
            Einbutton.Text = "Suchen"
            Einbutton.ToolTipText = "Suche Adresse [F2]."
            Einbutton.ImageIndex = 2
            Einbutton.TextImageRelation = TextImageRelation.ImageAboveText
            AddHandler Einbutton.Click, AddressOf ToolStripButton_Click
            ToolStrip1.Items.Add(Einbutton)

            '------------------------------------------------------------------------------
            '                       Speichern
            '------------------------------------------------------------------------------
            Einbutton = New ToolStripButton
            Einbutton.Tag = "save"
            Einbutton.Text = "Speichern"
            Einbutton.ToolTipText = "Änderungen Speichern. [F9]"
            Einbutton.ImageIndex = 9
            Einbutton.TextImageRelation = TextImageRelation.ImageAboveText
            AddHandler Einbutton.Click, AddressOf ToolStripButton_Click
            ToolStrip1.Items.Add(Einbutton)

            '------------------------------------------------------------------------------
            '                       Checkin - Storno - Reserv. 
            '------------------------------------------------------------------------------
            If cGs.Checkout = False Then
                '------------------------------------------------------------------------------
                '                       Checkin
                '------------------------------------------------------------------------------
                If cGs.CheckIn = False Then
                    ' A guest not yet checked in is offered check-in, cancellation and reservation
                    ' editing. A guest checked in but not out gets only check-out, and a guest
                    ' already checked out gets none of these state buttons.
                    Einbutton = New ToolStripButton
                    Einbutton.Tag = "chin"
                    Einbutton.Text = "Check in"
                    Einbutton.ToolTipText = "Gast einchecken."
                    Einbutton.ImageIndex = 5
                    Einbutton.TextImageRelation = TextImageRelation.ImageAboveText
                    AddHandler Einbutton.Click, AddressOf ToolStripButton_Click
                    ToolStrip1.Items.Add(Einbutton)

                    '------------------------------------------------------------------------------
                    '                       Storno
                    '------------------------------------------------------------------------------
                    Einbutton = New ToolStripButton
                    Einbutton.Tag = "storno"
                    Einbutton.Text = "Storno"
                    Einbutton.ToolTipText = "Reservierung Stornieren. [F7]"
                    Einbutton.ImageIndex = 7
                    Einbutton.TextImageRelation = TextImageRelation.ImageAboveText
                    AddHandler Einbutton.Click, AddressOf ToolStripButton_Click
                    ToolStrip1.Items.Add(Einbutton)

                    '------------------------------------------------------------------------------
                    '                       Reserv.
                    '------------------------------------------------------------------------------
                    Einbutton = New ToolStripButton
                    Einbutton.Tag = "res"
                    Einbutton.Text = "Reserv."
                    Einbutton.ToolTipText = "Reservierung bearbeiten [F3]"
                    Einbutton.ImageIndex = 29
                    Einbutton.TextImageRelation = TextImageRelation.ImageAboveText
                    AddHandler Einbutton.Click, AddressOf ToolStripButton_Click
                    ToolStrip1.Items.Add(Einbutton)
                Else
                    '------------------------------------------------------------------------------
                    '                       Checkout
                    '------------------------------------------------------------------------------
                    Einbutton = New ToolStripButton
                    Einbutton.Tag = "chout"
                    Einbutton.Text = "Check out"
                    Einbutton.ToolTipText = "Gast auschecken [F6]"
                    Einbutton.ImageIndex = 6
                    Einbutton.TextImageRelation = TextImageRelation.ImageAboveText
                    AddHandler Einbutton.Click, AddressOf ToolStripButton_Click
                    ToolStrip1.Items.Add(Einbutton)
                End If
            End If

            '------------------------------------------------------------------------------
            '                       Konto
            '------------------------------------------------------------------------------
            Einbutton = New ToolStripButton
            Einbutton.Tag = "konto"
            Einbutton.Text = "Konto"
            Einbutton.ToolTipText = "Leistungen im Konto bearbeiten [F10]"
            Einbutton.ImageIndex = 10
            Einbutton.TextImageRelation = TextImageRelation.ImageAboveText
            AddHandler Einbutton.Click, AddressOf ToolStripButton_Click
            ToolStrip1.Items.Add(Einbutton)

            '------------------------------------------------------------------------------
            '                       Meldeschein
            '------------------------------------------------------------------------------
            Einbutton = New ToolStripButton
            Einbutton.Tag = "mschein"
            Einbutton.Text = "Meldeschein"
            Einbutton.ToolTipText = "Daten für Meldeschein ergänzen und drucken."
            Einbutton.ImageIndex = 17
            Einbutton.TextImageRelation = TextImageRelation.ImageAboveText
            AddHandler Einbutton.Click, AddressOf ToolStripButton_Click
            ToolStrip1.Items.Add(Einbutton)

            '------------------------------------------------------------------------------
            '                       Beenden
            '------------------------------------------------------------------------------
            Einbutton = New ToolStripButton
            Einbutton.Tag = "ende"
            Einbutton.Text = "Beenden"
            Einbutton.ToolTipText = "Beendet die Arbeit und schliesst das Fenster. [F4]"
            Einbutton.ImageIndex = 4
            Einbutton.TextImageRelation = TextImageRelation.ImageAboveText
            AddHandler Einbutton.Click, AddressOf ToolStripButton_Click
            ToolStrip1.Items.Add(Einbutton)
        End With
    End Sub

    ''' <summary>
    ''' Dispatches a toolbar click by the button's Tag. ij is tested on entry and set for the
    ''' duration of the dispatch, so a click arriving while an earlier one is still being handled
    ''' returns at once.
    ''' </summary>
    Private Sub ToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If ij Then Exit Sub

        ij = True
        Dim Ein As ToolStripButton = CType(sender, ToolStripButton)

        Select Case Ein.Tag.ToString
            ' Saving and closing both release the lock, hide the form and raise KillMarkierung;
            ' saving runs SpeichernGastInfo first.
            Case "save"
                SpeichernGastInfo()
                SatzFreigeben()
                Me.Visible = False
                RaiseEvent KillMarkierung(Me)

            Case "such"
                Suchen()

            Case "ende"
                SatzFreigeben()
                Me.Visible = False
                RaiseEvent KillMarkierung(Me)

            Case "chin"
                Anreise()

            Case "chout"
                Abreise()

            Case "storno"
                Storno()

            Case "res"
                ReservierungBearbeiten(cGs.GastID)

            Case "konto"
                KontenBearbeiten(cGs.GastID)

            Case "mschein"
                Meldeschein()
        End Select
        ij = False
    End Sub

    Private Sub Meldeschein()
        If cGs.GastID > 0 Then
            Dim newForm As New FrmMeldeschein
            newForm.StarteMeldeschein(cGs)
        End If
    End Sub

    ''' <summary>
    ''' The lock is released and cGs is dropped before the booking form starts, which is why the ID
    ''' arrives as a parameter instead of being read from cGs. ik is tested on entry and set for the
    ''' duration, so a second call while one is running returns at once.
    ''' </summary>
    Private Sub KontenBearbeiten(ByVal GastID As Integer)
        If ik Then Exit Sub
        ik = True

        Cursor.Current = Cursors.WaitCursor
        RaiseEvent KillMarkierung(Me)

        SatzFreigeben()
        Me.Visible = False
        cGs = Nothing

        Dim BuchForm As New FrmBuchen
        BuchForm.StarteBuchen(GastID, False)
        Cursor.Current = Cursors.Default
        ik = False
    End Sub

    ''' <summary>
    ''' Follows the same sequence as KontenBearbeiten but opens the reservation form, with il
    ''' guarding re-entry the way ik does there.
    ''' </summary>
    Private Sub ReservierungBearbeiten(ByVal GastID As Integer)
        If il Then Exit Sub
        il = True

        Cursor.Current = Cursors.WaitCursor
        RaiseEvent KillMarkierung(Me)

        SatzFreigeben()
        Me.Visible = False
        cGs = Nothing

        Dim ReservForm As New FrmReservKomplex
        ReservForm.StarteReservierung(GastID)
        Cursor.Current = Cursors.Default
        il = False
    End Sub

    ''' <summary>
    ''' A checked-out guest is left unchanged. The ID is copied before cGs is cleared, and
    ''' DatenGeaendert runs only after the form is hidden and the lock released.
    ''' </summary>
    Private Sub Anreise()
        If cGs.Checkout Then Exit Sub
        Dim GId As Integer = cGs.GastID         'Gast-ID sichern.
        Blog.Reservierung.CheckIn(GId, False)   'Checkin ausführen.
        RaiseEvent KillMarkierung(Me)
        SatzFreigeben()
        Me.Visible = False
        DatenGeaendert()
        cGs = Nothing
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Abreise()
        If cGs.Checkout Then Exit Sub
        Dim GId As Integer = cGs.GastID     'Gast-ID sichern.
        ' A nonzero result from CheckOut ends the method early, leaving the form visible and the
        ' record locked. Only a result of 0 continues with closing.
        If Blog.Reservierung.CheckOut(GId, False) <> 0 Then Exit Sub
        RaiseEvent KillMarkierung(Me)

        SatzFreigeben()
        Me.Visible = False
        DatenGeaendert()
        cGs = Nothing
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes the mask into cGs and saves it; a checked-out guest is not saved. The form stays
    ''' open, unlike the toolbar save, which also releases the lock and hides the form.
    ''' </summary>
    Private Sub SpeichernGastInfo()
        '---------------------------------------------------------------------------------
        '   Gastinformationen aus Maske in Klasse transferieren und sichern  
        '---------------------------------------------------------------------------------
        If cGs.Checkout Then Exit Sub
        ToolStrip1.Focus()              ' Es prüft auch den Inhalt des Tagessatz.
        Cursor.Current = Cursors.WaitCursor
        TransGastInKlasse(False)        'Eingabefelder verproberen.
        ' Here SaveGast gets False after TransGastInKlasse(False). GastInStammSpeichern instead
        ' uses TransGastInKlasse(True) followed by SaveKunden.
        cGs.SaveGast(False)
        DatenGeaendert()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Hiding the price list also clears its text, so no list stays selected while it is invisible.
    ''' Unlike the price list handler, this one does not test Vorbereitung, so a change during
    ''' loading also sets the flags and runs the check.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            cbPreisliste.Visible = True
        Else
            cbPreisliste.Visible = False
            cbPreisliste.Text = ""
        End If
        ptest.Preisliste = True
        ptest.Preise = True
        If Not mPlausibilitaetInArbeit Then
            Plausibilitaet()
        End If
    End Sub

    Private Sub cbPreisliste_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPreisliste.SelectedIndexChanged
        If Vorbereitung Then Exit Sub
        ptest.Preisliste = True
        ptest.Preise = True
        If Not mPlausibilitaetInArbeit Then
            Plausibilitaet()
        End If
    End Sub

    ''' <summary>
    ''' Clears the category error as soon as either a category or a room number is filled in.
    ''' Plausibilitaet runs only when the text differs from Ftest.Kategorie, so reselecting the same
    ''' category triggers nothing. A real change flags persons, category, room, price list and
    ''' prices together.
    ''' </summary>
    Private Sub cbKategorie_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbKategorie.SelectedIndexChanged

        If Vorbereitung Then Exit Sub
        If Not Fl.IsLeerStr(cbKategorie.Text) Or Not Fl.IsLeerStr(tbZimmerNr.Text) Then
            ErrorProvider1.SetError(cbKategorie, "")
        End If

        If Ftest.Kategorie <> cbKategorie.Text Then
            ptest.Personen = True
            ptest.Kategorie = True
            ptest.Zimmer = True
            ptest.Preisliste = True
            ptest.Preise = True
            If Not mPlausibilitaetInArbeit Then
                Plausibilitaet()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Closing a date picker's calendar moves focus onward: departure to category, arrival to
    ''' nights. Leaving the picker raises its Validating event, so Plausi_All runs right after a
    ''' date is picked.
    ''' </summary>
    Private Sub dtpAbreise_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpAbreise.CloseUp
        cbKategorie.Focus()
    End Sub

    Private Sub dtpAnreise_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpAnreise.CloseUp
        unNaechte.Focus()
    End Sub

    ''' <summary>
    ''' Ctrl+Alt+L passes the form and the mouse position to Mu.ViewFormControl. Escape and F4 close
    ''' the form the same way as the Beenden button, and F2 searches. F9 saves but, unlike the
    ''' toolbar save, leaves the form open and the lock held.
    ''' </summary>
    Private Sub CFrmBLPGastinfo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Alt And e.Control And e.KeyCode = Keys.L Then Mu.ViewFormControl(Me, MousePosition.X, MousePosition.Y) : Exit Sub
        If e.KeyCode = Keys.Escape Then
            SatzFreigeben()
            Me.Visible = False
            RaiseEvent KillMarkierung(Me)
            Exit Sub
        End If
        If e.KeyCode = Keys.F2 Then Suchen() : Exit Sub
        If e.KeyCode = Keys.F4 Then
            SatzFreigeben()
            Me.Visible = False
            RaiseEvent KillMarkierung(Me)
            Exit Sub
        End If
        If e.KeyCode = Keys.F9 Then SpeichernGastInfo()
    End Sub
    ''' <summary>
    ''' Saves the mask as a customer master record, but only when a surname or a short name is
    ''' filled in. The typed short name is passed to SaveKunden, and the box then shows
    ''' cGs.Kurzname, which may differ after the save. The label goes back to the Texte(0) text.
    ''' </summary>
    Private Sub GastInStammSpeichern()

        'Transfer der Daten aus der Maske in die Klasse
        If tbName1Gast.Text.Trim.Length > 0 Or tbKurznameGast.Text.Trim.Length > 0 Then
            TransGastInKlasse(True)
            cGs.SaveKunden(tbKurznameGast.Text)
            tbKurznameGast.Text = cGs.Kurzname
            lblKurznameGastInfo.Text = Texte(0)
            Mel.Message(MessageID.messageGastGespeichert)
        End If

    End Sub

    ''' <summary>
    ''' Skipped while PlzBearbeitung is set, so the postcode lookup's own assignment to cbNationGast
    ''' does not reload the state list and overwrite the state it has just set. On a manual change,
    ''' the state list is refilled for the new nation and the short codes are updated.
    ''' </summary>
    Private Sub cbNationGast_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbNationGast.SelectedIndexChanged
        If Not PlzBearbeitung Then
            Plz.SetComboBundesland(cbNationGast.Text, cbLandGast)
            lblNationKurz.Text = Plz.NationKurz
            cbLandGast.Text = Plz.Bundesland
            lblLandKurz.Text = Plz.BundeslandKurz
        End If
    End Sub

    ''' <summary>
    ''' Looks up the place for the entered postcode and fills in place, nation and state.
    ''' PlzBearbeitung stays True throughout, so cbNationGast_SelectedIndexChanged stays out.
    ''' Nothing is looked up while the form is loading or Plz is Nothing. e.Cancel is never set, so
    ''' focus always leaves the field.
    ''' </summary>
    Private Sub tbPlzGast_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbPLZGast.Validating
        'Ort suchen
        PlzBearbeitung = True
        If Plz Is Nothing = False AndAlso Not Vorbereitung Then
            With Plz
                If .StartPlzOrt(tbPLZGast.Text, "") Then

                    tbOrtGast.Text = .Ort
                    cbNationGast.Text = .Nation
                    cbLandGast.Text = .Bundesland
                    lblNationKurz.Text = .NationKurz
                    lblLandKurz.Text = .BundeslandKurz

                    ' If the nation combo did not end up showing the looked-up nation, the state
                    ' list is rebuilt for that nation and all values are assigned again.
                    If cbNationGast.Text <> .Nation Then
                        Plz.SetComboBundesland(.Nation, cbLandGast)
                        cbNationGast.Text = .Nation
                        cbLandGast.Text = .Bundesland
                        lblNationKurz.Text = .NationKurz
                        lblLandKurz.Text = .BundeslandKurz
                    End If

                End If
            End With
        End If
        PlzBearbeitung = False
    End Sub
End Class
