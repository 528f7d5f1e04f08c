' Sets up the complex reservation form once, before the user works with it. Input controls get
' date, time and number helper objects with their allowed ranges, and their errors all go to two
' shared handlers. Localized texts are loaded into Texte, which later tooltips and labels read by
' index. Validation, salutation, payer and search handlers are attached, the combo boxes are
' filled from Bbl_Stm lists, and three ListViews get columns sized as percentages of their width.
' Everything runs inside one Try, so any exception skips the rest, shows a message and sets
' mStartverbot.
Imports ResiGo.clsResourceManager

Partial Friend Class FrmReservKomplex
	Inherits System.Windows.Forms.Form
#Region "Forms Function and Sub"

    ''' <summary>
    ''' The order matters. Vorbereitung is raised first and lowered only near the end, and
    ''' PlzBearbeitung brackets the nation setup. Texte must be filled before the tooltips and
    ''' lblZimmerNr read from it.
    ''' </summary>
    Private Sub Initialisieren()

        Try
            ' Stays True while lists are filled and selections are set, so code that checks
            ' Vorbereitung can tell setup from user edits. It is reset only after the tab
            ' selections.
            Vorbereitung = True   'für Autocomplete 

            Me.SuspendLayout()

            HelpProvider1.HelpNamespace = Helplink    '"EHB.chm"   vorerst Namen - Link - fest

            ' Each helper is kept in a field named like its control plus an X suffix (unNaechtex
            ' uses a lower-case x). Every date and time helper reports through the same TextError
            ' handler.
            txtZeitX = New clsInputTime(txtZeit)

            AddHandler txtZeitX.TextError, AddressOf TextError

            udOptionsDatumX = New clsInputDate(udOptionsDatum, True)

            AddHandler udOptionsDatumX.TextError, AddressOf TextError

            udDepositDatumX = New clsInputDate(udDepositDatum, True)

            AddHandler udDepositDatumX.TextError, AddressOf TextError

            udWiederVorlageX = New clsInputDate(udWiederVorlage, True)

            AddHandler udWiederVorlageX.TextError, AddressOf TextError

            udGebdatGastX = New clsInputDate(udGebdatGast, True)

            AddHandler udGebdatGastX.TextError, AddressOf TextError

            udGebDatPartnerGastX = New clsInputDate(udGebDatPartnerGast, True)

            AddHandler udGebDatPartnerGastX.TextError, AddressOf TextError

            udGebDatFirmaX = New clsInputDate(udGebDatFirma, True)

            AddHandler udGebDatFirmaX.TextError, AddressOf TextError

            udGebDatPartnerFirmaX = New clsInputDate(udGebDatPartnerFirma, True)

            AddHandler udGebDatPartnerFirmaX.TextError, AddressOf TextError


            ' The four unit prices (unEpreis1 to unEpreis4) use identical settings: "C" format,
            ' range 0 to 9000, ValueTest on. All numeric helpers share the one TextValueError
            ' handler, so a change to a price rule must be repeated in all four blocks.
            unEpreis1X = New clsInputNum(unEpreis1, "C")

            With unEpreis1X
                .MaxValue = 9000
                .MinValue = 0
                .ValueTest = True
                AddHandler .TextValueError, AddressOf TextValueError
            End With

            unEpreis2X = New clsInputNum(unEpreis2, "C")

            With unEpreis2X
                .MaxValue = 9000
                .MinValue = 0
                .ValueTest = True
                AddHandler .TextValueError, AddressOf TextValueError
            End With

            unEpreis3X = New clsInputNum(unEpreis3, "C")

            With unEpreis3X
                .MaxValue = 9000
                .MinValue = 0
                .ValueTest = True
                AddHandler .TextValueError, AddressOf TextValueError
            End With

            unEpreis4X = New clsInputNum(unEpreis4, "C")

            With unEpreis4X
                .MaxValue = 9000
                .MinValue = 0
                .ValueTest = True
                AddHandler .TextValueError, AddressOf TextValueError
            End With

            ' Option days and room count both allow 0 to 900. A room count of 0 passes this range
            ' even though Texte(25) states at least one room is required.
            unOptionBisTageX = New clsInputNum(unOptionBisTage, "G")

            With unOptionBisTageX
                .MaxValue = 900
                .MinValue = 0
                .ValueTest = True
                AddHandler .TextValueError, AddressOf TextValueError
            End With

            unAnzZimmerX = New clsInputNum(unAnzZimmer, "G")

            With unAnzZimmerX
                .MaxValue = 900
                .MinValue = 0
                .ValueTest = True
                AddHandler .TextValueError, AddressOf TextValueError
            End With

            ' Persons and children are capped at 100, nights at 999, and the four quantity fields
            ' at 1000.
            unAnzPersonenX = New clsInputNum(unAnzPersonen, "G")

            With unAnzPersonenX
                .MaxValue = 100
                .MinValue = 0
                .ValueTest = True
                AddHandler .TextValueError, AddressOf TextValueError
            End With

            unAnzKinderX = New clsInputNum(unAnzKinder, "G")

            With unAnzKinderX
                .MaxValue = 100
                .MinValue = 0
                .ValueTest = True
                AddHandler .TextValueError, AddressOf TextValueError
            End With

            unNaechtex = New clsInputNum(unNaechte, "G")

            With unNaechtex
                .MaxValue = 999
                .MinValue = 0
                .ValueTest = True
                AddHandler .TextValueError, AddressOf TextValueError
            End With

            ' The quantity fields pass a lower-case "g" where the count fields above pass "G". The
            ' letter is handed to clsInputNum as written.
            unAnzahl1X = New clsInputNum(unAnzahl1, "g")

            With unAnzahl1X
                .MaxValue = 1000
                .MinValue = 0
                .ValueTest = True
                AddHandler .TextValueError, AddressOf TextValueError
            End With

            unAnzahl2X = New clsInputNum(unAnzahl2, "g")

            With unAnzahl2X
                .MaxValue = 1000
                .MinValue = 0
                .ValueTest = True
                AddHandler .TextValueError, AddressOf TextValueError
            End With

            unAnzahl3X = New clsInputNum(unAnzahl3, "g")

            With unAnzahl3X
                .MaxValue = 1000
                .MinValue = 0
                .ValueTest = True
                AddHandler .TextValueError, AddressOf TextValueError
            End With

            unAnzahl4X = New clsInputNum(unAnzahl4, "g")

            With unAnzahl4X
                .MaxValue = 1000
                .MinValue = 0
                .ValueTest = True
                AddHandler .TextValueError, AddressOf TextValueError
            End With

            ' The deposit percentage uses "F" with range 0 to 100. The deposit amount below uses
            ' "C" with range 0 to 99999.
            unDepositProzentX = New clsInputNum(unDepositProzent, "F")

            With unDepositProzentX
                .MaxValue = 100
                .MinValue = 0
                .ValueTest = True
                AddHandler .TextValueError, AddressOf TextValueError
            End With

            unDepositBetragX = New clsInputNum(unDepositBetrag, "C")

            With unDepositBetragX
                .MaxValue = 99999
                .MinValue = 0
                .ValueTest = True
                AddHandler .TextValueError, AddressOf TextValueError
            End With

            ' The user language is read once, and every GetText call below uses the same value.
            Dim iSprache As Integer = Cnf.UserSprache
            Dim Mu_Resi As clsMultiling = Mu

            ' Later code reads these by index, so an entry must not be moved or dropped without
            ' changing its readers. Indices 21 to 24 feed the tooltips and 15 feeds lblZimmerNr.
            Texte(0) = Mu_Resi.GetText(336, iSprache) 'An
            Texte(1) = Mu_Resi.GetText(337, iSprache) 'Cl
            Texte(2) = Mu_Resi.GetText(338, iSprache)
            Texte(3) = Mu_Resi.GetText(339, iSprache) 'Storno
            Texte(4) = Mu_Resi.GetText(409, iSprache) 'Rechnung 
            Texte(5) = Mu_Resi.GetText(410, iSprache)  'Rückrechnung
            Texte(6) = Mu_Resi.GetText(611, iSprache)  'Kreditkarte fehlt
            Texte(7) = Mu_Resi.GetText(612, iSprache)  'Kreditkarte GültisBis
            Texte(8) = Mu_Resi.GetText(613, iSprache)  'Firma nicht vorhanden
            Texte(9) = Mu_Resi.GetText(614, iSprache)  'Neuer Gast
            Texte(10) = Mu_Resi.GetText(1368, iSprache) 'bitten u.a. etz zu bearbeiten!
            Texte(11) = Mu_Resi.GetText(2514, iSprache)  'Falscher Status
            Texte(12) = Mu_Resi.GetText(3063, iSprache) '!!! Reservierungsart
            Texte(13) = Mu_Resi.GetText(3064, iSprache) '!!!  Preisliste nicht vorhanden
            Texte(14) = Mu_Resi.GetText(2389, iSprache) 'Zimmernummer nicht vorhanden
            Texte(15) = Mu_Resi.GetText(289, iSprache) 'Zimmer Nr.
            Texte(16) = Mu_Resi.GetText(2286, iSprache) 'Zimmer gesperrt
            Texte(17) = Mu_Resi.GetText(271, iSprache) 'Preisliste darf nicht leer sein
            Texte(18) = Mu_Resi.GetText(1266, iSprache) 'Geburtsdatum
            Texte(19) = Mu_Resi.GetText(2318, iSprache) 'Storniert am 
            Texte(20) = Mu_Resi.GetText(1288, iSprache) 'Anreise 
            Texte(21) = Mu_Resi.GetText(549, iSprache) 'Pensionspreis
            Texte(22) = Mu_Resi.GetText(550, iSprache) 'eigener Bett
            Texte(23) = Mu_Resi.GetText(2313, iSprache) 'Tagesleistung
            Texte(24) = Mu_Resi.GetText(2785, iSprache) 'Anreise
            ' The last entry is looked up with a German literal through TransText instead of a
            ' numeric text id like the others.
            Texte(25) = Mu_Resi.TransText("Die Anzahl der Zimmer muß mindestens 1 betragen.")

            ' Only clears the local variable; Mu itself is used again further down.
            Mu_Resi = Nothing

            ' Four price-label rows share one text each; the arrival labels run to five (lblAr0 to
            ' lblAr4).
            ToolTip1.SetToolTip(lblPP0, Texte(21))
            ToolTip1.SetToolTip(lblPP1, Texte(21))
            ToolTip1.SetToolTip(lblPP2, Texte(21))
            ToolTip1.SetToolTip(lblPP3, Texte(21))

            ToolTip1.SetToolTip(lblEB0, Texte(22))
            ToolTip1.SetToolTip(lblEB1, Texte(22))
            ToolTip1.SetToolTip(lblEB2, Texte(22))
            ToolTip1.SetToolTip(lblEB3, Texte(22))

            ToolTip1.SetToolTip(lblt0, Texte(23))
            ToolTip1.SetToolTip(lblt1, Texte(23))
            ToolTip1.SetToolTip(lblT2, Texte(23))
            ToolTip1.SetToolTip(lblT3, Texte(23))

            ToolTip1.SetToolTip(lblAr0, Texte(24))
            ToolTip1.SetToolTip(lblAr1, Texte(24))
            ToolTip1.SetToolTip(lblAr2, Texte(24))
            ToolTip1.SetToolTip(lblAr3, Texte(24))
            ToolTip1.SetToolTip(lblAr4, Texte(24))


            ' These four date controls are checked twice: by their clsInputDate helper and by this
            ' Validating handler.
            AddHandler udGebDatFirma.Validating, AddressOf TestGebDat_Validating
            AddHandler udGebDatPartnerFirma.Validating, AddressOf TestGebDat_Validating
            AddHandler udGebdatGast.Validating, AddressOf TestGebDat_Validating
            AddHandler udGebDatPartnerGast.Validating, AddressOf TestGebDat_Validating

            ' Combos are wired to both SelectedIndexChanged and TextChanged, so choosing an item
            ' can call the handler more than once. Any name part changing rebuilds the salutation.
            AddHandler cbAnredeFirma.SelectedIndexChanged, AddressOf ChangedBriefanrede_Firma
            AddHandler cbAnredeFirma.TextChanged, AddressOf ChangedBriefanrede_Firma
            AddHandler cbTitelFirma.SelectedIndexChanged, AddressOf ChangedBriefanrede_Firma
            AddHandler cbTitelFirma.TextChanged, AddressOf ChangedBriefanrede_Firma
            AddHandler tbVornameFirma.TextChanged, AddressOf ChangedBriefanrede_Firma
            AddHandler tbName1Firma.TextChanged, AddressOf ChangedBriefanrede_Firma
            AddHandler tbName2Firma.TextChanged, AddressOf ChangedBriefanrede_Firma

            AddHandler cbAnredeGast.SelectedIndexChanged, AddressOf ChangedBriefanrede_Gast
            AddHandler cbAnredeGast.TextChanged, AddressOf ChangedBriefanrede_Gast
            AddHandler cbTitelGast.SelectedIndexChanged, AddressOf ChangedBriefanrede_Gast
            AddHandler cbTitelGast.TextChanged, AddressOf ChangedBriefanrede_Gast
            AddHandler tbVornameGast.TextChanged, AddressOf ChangedBriefanrede_Gast
            AddHandler tbName1Gast.TextChanged, AddressOf ChangedBriefanrede_Gast
            AddHandler tbName2Gast.TextChanged, AddressOf ChangedBriefanrede_Gast

            ' When selection moves between radio buttons in one container, CheckedChanged fires on
            ' the one losing and the one gaining the check, so rb_ZahlerStatus runs twice per
            ' switch.
            AddHandler rbGast.CheckedChanged, AddressOf rb_ZahlerStatus
            AddHandler rbFirma.CheckedChanged, AddressOf rb_ZahlerStatus
            AddHandler rbExtras.CheckedChanged, AddressOf rb_ZahlerStatus

            'Plausibilitätsprüfung
            AddHandler dtpAnreise.Validating, AddressOf Plausi_All

            ' Dates, nights, rooms, persons, room number and every daily-service row are all
            ' checked by the one Plausi_All routine when they lose focus.
            AddHandler dtpAbreise.Validating, AddressOf Plausi_All
            AddHandler unNaechte.Validating, AddressOf Plausi_All
            AddHandler unAnzZimmer.Validating, AddressOf Plausi_All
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

            ' tbZimmerNr and the four daily-service boxes also have Plausi_All attached, so they
            ' have both a search on double-click and a check on leaving.
            AddHandler tbKurznameGast.DoubleClick, AddressOf ZurSuche
            AddHandler tbKurznameFirma.DoubleClick, AddressOf ZurSuche
            AddHandler tbTagesleistung1.DoubleClick, AddressOf ZurSuche
            AddHandler tbTagesleistung2.DoubleClick, AddressOf ZurSuche
            AddHandler tbTagesleistung3.DoubleClick, AddressOf ZurSuche
            AddHandler tbTagesleistung4.DoubleClick, AddressOf ZurSuche
            AddHandler tbZimmerNr.DoubleClick, AddressOf ZurSuche

            ' Marks nights and persons in light yellow; both are also checked by Plausi_All.
            unNaechte.BackColor = Color.FromArgb(255, 255, 192)
            unAnzPersonen.BackColor = Color.FromArgb(255, 255, 192)

            ' Both intermediary combos are filled from the same Bbl_Stm.Vermittler list, so they
            ' offer identical choices.
            With cbVermittler
                .Items.Clear()

                For Each linE As String In Bbl_Stm.Vermittler
                    .Items.Add(linE)
                Next
            End With

            With cbVermittler1
                .Items.Clear()

                For Each linE As String In Bbl_Stm.Vermittler
                    .Items.Add(linE)
                Next
            End With

            With cbReservWie
                .Items.Clear()

                For Each linE As String In Bbl_Stm.Reservierungsart
                    .Items.Add(linE)
                Next
            End With

            ' Guest and company salutation and title combos share the Anrede and Titel lists.
            With cbAnredeGast
                .Items.Clear()

                For Each linE As String In Bbl_Stm.Anrede
                    .Items.Add(linE)
                Next
            End With

            With cbTitelGast
                .Items.Clear()

                For Each linE As String In Bbl_Stm.Titel
                    .Items.Add(linE)
                Next
            End With

            With cbAnredeFirma
                .Items.Clear()

                For Each linE As String In Bbl_Stm.Anrede
                    .Items.Add(linE)
                Next
            End With

            With cbTitelFirma
                .Items.Clear()

                For Each linE As String In Bbl_Stm.Titel
                    .Items.Add(linE)
                Next
            End With


            ' PlzBearbeitung stays True across both nation setups and is cleared only after the
            ' guest's region list is built.
            PlzBearbeitung = True
            Plz.SetComboNation(cbNationFirma, cbLandFirma)
            ' This label is overwritten a few lines down with the guest nation's short name, so
            ' the guest value is what remains.
            lblNationKurz.Text = Plz.NationKurz

            With cbNationGast
                .BeginUpdate()

                .Items.Clear()

                ' Each nation whose ShortName equals Cnf.NationKurzzeichen is remembered; with
                ' several matches the last one wins. Without any match SelctNationGast keeps its
                ' earlier value.
                For Each lin As clsNation In Bbl_Stm.Nationen
                    .Items.Add(lin)
                    If lin.ShortName = Cnf.NationKurzzeichen Then
                        SelctNationGast = lin
                    End If
                Next

                .EndUpdate()
            End With

            ' The selection is set after EndUpdate. If SelctNationGast is Nothing, reading
            ' ShortName throws and control goes to the Catch block.
            cbNationGast.SelectedItem = SelctNationGast
            lblNationKurz.Text = SelctNationGast.ShortName
            ' Passes the combo's display text, which reflects the selection made just above, so
            ' the region list matches the guest nation.
            Plz.SetComboBundesland(cbNationGast.Text, cbLandGast)

            PlzBearbeitung = False

            'statusliste aufbauen
            With cbStatusGast
                .Items.Clear()

                For Each lin As String In Bbl_Stm.GastStatus
                    .Items.Add(lin)
                Next
            End With

            'Kategorieliste aufbauen
            With cbKategorie
                .Items.Clear()

                ' The blank first entry sits at index 0, so a category chosen from
                ' Bbl_Stm.Kategorie has an index one higher than in that list.
                .Items.Add("")
                For Each lin As String In Bbl_Stm.Kategorie
                    .Items.Add(lin)
                Next
            End With

            With _2cbPreisliste
                .Items.Clear()
                For Each lin As String In Bbl_Stm.Preisliste
                    .Items.Add(lin)
                Next
                ' The checkbox is hidden only with exactly one price list; with none or several it
                ' stays visible.
                If .Items.Count = 1 Then
                    _2CheckBox1.Visible = False
                End If
            End With

            'Tagesbilanzmaske vorbereiten

            With LvReszeile

                ' CInt rounds half to even before the value reaches Werte, so it is a whole
                ' number. A width of 850 gives 8 and 950 gives 10. At Width 800 the Pos column is
                ' 32 and Kategorie 88, and the visible columns add up to 96 percent.
                Dim Werte As Single = CInt(.Width / 100.0)

                .Columns.Clear()
                .MultiSelect = False
                .FullRowSelect = True
                .View = View.Details
                .Columns.Add("Pos", CInt(Werte * 4), HorizontalAlignment.Right)         '0
                .Columns.Add("Kategorie", CInt(Werte * 11), HorizontalAlignment.Left)  '1
                .Columns.Add("Zimmer", CInt(Werte * 8), HorizontalAlignment.Right)      '2
                .Columns.Add("Pers.", CInt(Werte * 5), HorizontalAlignment.Right)      '3
                .Columns.Add("Kurzname", CInt(Werte * 15), HorizontalAlignment.Left)     '4
                .Columns.Add("Infozeile", CInt(Werte * 20), HorizontalAlignment.Left)    '5
                .Columns.Add("Anreise", CInt(Werte * 9), HorizontalAlignment.Right)       '6
                .Columns.Add("Abreise", CInt(Werte * 9), HorizontalAlignment.Right)     '7
                .Columns.Add("Preisliste", CInt(Werte * 11), HorizontalAlignment.Left)   '8
                .Columns.Add("Zs", CInt(Werte * 4), HorizontalAlignment.Center)    '9
                ' The reservation number sits in column index 10 with width 0, so it is kept on
                ' each row but not shown.
                .Columns.Add("", 0, HorizontalAlignment.Center)        ' Reservierungsnummer

                .Items.Clear()

            End With


            With lvHistorieGast
                ' These shares add up to 153 percent, so the columns are wider than the list. At
                ' Width 600, Werte is 6 and Grund alone is 300 pixels.
                Dim Werte As Integer = CInt(.Width / 100.0)
                .Columns.Clear()
                .FullRowSelect = True
                .View = View.Details

                .Columns.Add("Anreise", Werte * 15, HorizontalAlignment.Left)
                .Columns.Add("Abreise", Werte * 15, HorizontalAlignment.Left)
                .Columns.Add("Zimmer", Werte * 15, HorizontalAlignment.Left)
                .Columns.Add("Reserv. Nr.", Werte * 15, HorizontalAlignment.Left)
                .Columns.Add("Pers.", Werte * 10, HorizontalAlignment.Right)
                .Columns.Add("Schnittpreis", Werte * 18, HorizontalAlignment.Right)
                .Columns.Add("Storniert", Werte * 15, HorizontalAlignment.Left)
                .Columns.Add("Grund", Werte * 50, HorizontalAlignment.Left)
                .Items.Clear()

            End With


            ' Same layout as the guest history, so a column change usually has to be made in both
            ' lists.
            With lvHistorieFirma
                Dim Werte As Integer = CInt(.Width / 100.0)
                .Columns.Clear()
                .FullRowSelect = True
                .View = View.Details

                .Columns.Add("Anreise", Werte * 15, HorizontalAlignment.Left)
                .Columns.Add("Abreise", Werte * 15, HorizontalAlignment.Left)
                .Columns.Add("Zimmer", Werte * 15, HorizontalAlignment.Left)
                .Columns.Add("Reserv. Nr.", Werte * 15, HorizontalAlignment.Left)
                .Columns.Add("Pers.", Werte * 10, HorizontalAlignment.Right)
                .Columns.Add("Schnittpreis", Werte * 18, HorizontalAlignment.Right)
                .Columns.Add("Storniert", Werte * 15, HorizontalAlignment.Left)
                .Columns.Add("Grund", Werte * 50, HorizontalAlignment.Left)
                .Items.Clear()

            End With

            ToolStripInit()

            Mu.TransWindow(Me)  'übersetzung der Standartbeschriftungen
            tcGast.SelectedIndex = 0
            tcFirma.SelectedIndex = 0

            ' Keeps references to the first two pages of tcGastFirma in tpg and tpf. With fewer
            ' than two pages, TabPages(1) throws and the Catch block runs.
            tpg = tcGastFirma.TabPages(0)
            tpf = tcGastFirma.TabPages(1)

            ' Set after Mu.TransWindow, so this text is the last one written to the label.
            lblZimmerNr.Text = Texte(15) 'Raumnummer

            lblStatusText.BackColor = Color.LightGreen

            ' DepositPanel nur sichtbar, wenn das Haus Deposit benutzt, wird in "Kontostatus" geregelt.

            chkDeposit.Checked = False

            ' Reset before Fensterverwaltung, so anything that call triggers is treated as normal
            ' operation.
            Vorbereitung = False

            Fensterverwaltung(Me, True)

        Catch

            ' The bare Catch takes any exception, and every step after the failing one is skipped.
            gbl_ErrorBehandelt = True

            Mel.Message(50)

            ' Records in mStartverbot that initialization did not finish.
            mStartverbot = True
        End Try
    End Sub

#End Region
End Class
