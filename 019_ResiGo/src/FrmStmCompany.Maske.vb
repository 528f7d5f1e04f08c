' Configures the company settings mask and moves values between stored fields and the controls
' shown to the user. Initialisierung builds the lists, wires shared handlers, hides or shows
' controls and tabs by country code, calls MC.Init, and loads six extra Companys columns with its
' own query. Fields such as DummySZ, unBettenStrTyp and UniNum7 hold numeric codes that handlers
' map to and from radio buttons and combo indexes. KeinAktion, Vorbereitung, eu and ev stop those
' mappings from writing back while code is pushing values into controls. MC_SaveTest can cancel a
' save, and MC_Saved writes the extra columns back and copies them into Cnf.
Partial Friend Class FrmStmCompany
    Inherits System.Windows.Forms.Form

#Region "INITIALISIERUNG"
    ''' <summary>
    ''' Vorbereitung stays True until the last line, so CombNation, CombLand, cbIntervall and
    ''' cbIntervallGlobal change handlers return at once while their lists are filled and index 0 is
    ''' selected. ShowDialog is passed unchanged to MC.Init.
    ''' </summary>
    Friend Sub Initialisierung(Optional ByVal ShowDialog As Boolean = False)

        'Vorbereitung für ein Neuladen aus dns Hauptmenue
        Vorbereitung = True

        Dim f_1 As Single
        With lvSaison
            .MultiSelect = False
            .HideSelection = True
            .FullRowSelect = True
            .View = Windows.Forms.View.Details
            .LabelEdit = False
            .Columns.Clear()
            ' f_1 is one percent of the list width. The six columns take 20+20+14×4 = 96 percent
            ' of it, so a width of 500 gives f_1 = 5 and column widths 100, 100, 70, 70, 70, 70.
            f_1 = CSng(.Width / 100)
            .Columns.Add("Von", CInt(f_1 * 20), HorizontalAlignment.Left)
            .Columns.Add("Bis", CInt(f_1 * 20), HorizontalAlignment.Left)
            .Columns.Add("Satz 1", CInt(f_1 * 14), HorizontalAlignment.Left)
            .Columns.Add("Satz 2", CInt(f_1 * 14), HorizontalAlignment.Left)
            .Columns.Add("Satz 3", CInt(f_1 * 14), HorizontalAlignment.Left)
            .Columns.Add("Satz 4", CInt(f_1 * 14), HorizontalAlignment.Left)

            .BeginUpdate()
            .Sorting = SortOrder.None
            .Items.Clear()
            'AutoUpdate Interval
            Intervalle(0) = Mu.TransText("Nie (manuel)")
            Intervalle(1) = Mu.TransText("Bei jedem Neustart")
            Intervalle(2) = Mu.TransText("Täglich nach Tagesabschluss")
            Intervalle(3) = Mu.TransText("Jede Stunde")
            Intervalle(4) = Mu.TransText("Alle 2 Stunden")
            Intervalle(5) = Mu.TransText("Alle 4 Stunden")
            Intervalle(6) = Mu.TransText("Alle 6 Stunden")
            Intervalle(7) = Mu.TransText("Alle 8 Stunden")
            Intervalle(8) = Mu.TransText("Bei jeder Veränderung")

            'CbIntervall füllen
            With cbIntervall
                .BeginUpdate()
                .Items.Clear()
                .Items.Add(Intervalle(0))
                .Items.Add(Intervalle(1))
                .Items.Add(Intervalle(2))
                .Items.Add(Intervalle(3))
                .Items.Add(Intervalle(4))
                .Items.Add(Intervalle(5))
                .Items.Add(Intervalle(6))
                .Items.Add(Intervalle(7))
                .Items.Add(Intervalle(8))
                .EndUpdate()
                ' This selection happens while Vorbereitung is True, so it does not overwrite
                ' UniNum7.
                If .Items.Count > 0 Then .SelectedIndex = 0
            End With

            'CbIntervallGlobal füllen
            With cbIntervallGlobal
                .BeginUpdate()
                .Items.Clear()
                ' Uses the same nine texts in the same order, but the selected index is stored in
                ' UniNum15 instead.
                .Items.Add(Intervalle(0))
                .Items.Add(Intervalle(1))
                .Items.Add(Intervalle(2))
                .Items.Add(Intervalle(3))
                .Items.Add(Intervalle(4))
                .Items.Add(Intervalle(5))
                .Items.Add(Intervalle(6))
                .Items.Add(Intervalle(7))
                .Items.Add(Intervalle(8))
                .EndUpdate()
                If .Items.Count > 0 Then .SelectedIndex = 0
            End With

            'Delegenten für die Zahlerstatus, MwstSät
            AddHandler Me.rbGast.Click, AddressOf Zahlerstatus_Klick
            ' All three buttons share one Click handler, which maps the button name to the code
            ' kept in DummySZ.
            AddHandler Me.rbFirma.Click, AddressOf Zahlerstatus_Klick
            AddHandler Me.rbExtras.Click, AddressOf Zahlerstatus_Klick

            'Prüfung der MwstSätze
            AddHandler unMwSt0.Validating, AddressOf MaxSummValidating
            ' All five tax fields share MaxSummValidating, which rejects any value outside 0 to
            ' 100.
            AddHandler unMwSt1.Validating, AddressOf MaxSummValidating
            AddHandler unMwSt2.Validating, AddressOf MaxSummValidating
            AddHandler unMwSt3.Validating, AddressOf MaxSummValidating
            AddHandler unMwSt4.Validating, AddressOf MaxSummValidating

        End With

        ' SingleMask is always the inverse of Cnf.MultiCompanys.
        If Cnf.MultiCompanys = False Then
            MC.SingleMask = True
        Else
            MC.SingleMask = False
        End If

        'Zeiteingabe formatieren
        txtZeitX = New clsInputTime(txtZeit, False)
        ' txtZeitX wraps txtZeit, and its TextError event is routed to TextError so that input
        ' errors reach Mel.Message(59).
        AddHandler txtZeitX.TextError, New clsInputTime.TextErrorEventHandler(AddressOf TextError)

        ' The nation combos are filled before MC.Init. Vorbereitung is still True here, so
        ' CombNation_SelectedIndexChanged does not rebuild the Bundesland list.
        Plz.SetComboNation(CombNation, CombLand)
        MC.HilfeDatei = Helplink
        'Hauptmaske initialisieren
        MC.Init("Companys", Cnf.Companys_ID, ShowDialog)

        'Istat-Register nur für Italien
        If Cnf.NationKurzzeichen <> "IT" And Cnf.Users_ID <> " " Then
            ' The tab is removed only when the nation is not IT and Users_ID is not a single
            ' space. For example, nation DE with Users_ID " " keeps the Istat tab.
            TabControl.TabPages.Remove(tpIstat)
            TabControl.SelectedIndex = 0
        End If
        'Rappenrundung für die Schweiz einblenden
        If Cnf.NationKurzzeichen = "CH" Then cbRappenrundung.Visible = True

        If Cnf.NationKurzzeichen = "CH" Or Cnf.NationKurzzeichen = "DE" Or Cnf.NationKurzzeichen = "AT" Then
            Me.cbStornoNachAbschluss.Visible = False
        Else
            Me.cbStornoNachAbschluss.Visible = True
        End If

        ' For AT the box is hidden only if it is unchecked at this point. A checked value stays
        ' visible so it can still be turned off.
        If Cnf.NationKurzzeichen = "AT" And Not cbDoppelterSteuersatz.Checked Then
            Me.cbDoppelterSteuersatz.Visible = False
        End If

        ' Any one of the three conditions removes the tab: system nation AT, company nation AT, or
        ' the signature check returning True.
        If Cnf.NationKurzzeichen = "AT" Or Cnf.CompanyNationKurz = "AT" Or Fl.Signatur_SignierungAktiviert(True) = True Then
            TabControl.TabPages.Remove(tbSonder)
        End If

        'Doppeltes Rechnungssystem nur in bestimmten Ländern---------------------------------
        If Cnf.NationKurzzeichen = "IT" Or Cnf.CompanyNationKurz = "IT" Or cbDoppelKreis.Checked Then
            ' Outside Italy the box stays visible if it is already checked, so an active double
            ' numbering can be switched off.
            cbDoppelKreis.Visible = True
        Else
            cbDoppelKreis.Visible = False
        End If


        If Cnf.NationKurzzeichen = "DE" AndAlso Cnf.IsDatev Then
            Me.Label37.Visible = False
            Me.TextBox28.Visible = False
            Me.TextBox29.Visible = False
            Me.TextBox30.Visible = False
            Me.TextBox31.Visible = False
            Me.TextBox32.Visible = False
        End If

        'Referenzartikle Bettensteuer and Kurtaxe einsetzen + Anzeigen  ----
        lblWarn.Visible = True

        If Cnf.Webres Then
            Me.gbWebres.Visible = True
        Else
            Me.gbWebres.Visible = False
        End If

        ' Both reference article lists are rebuilt from Bbl_Stm on each initialisation.
        Me.cbxReferenzArtikelBettensteuer.BeginUpdate()
        Me.cbxReferenzArtikelBettensteuer.Items.Clear()
        For Each vglArtikel As String In Bbl_Stm.BettensteuerArtikel()
            Me.cbxReferenzArtikelBettensteuer.Items.Add(vglArtikel)
        Next
        Me.cbxReferenzArtikelBettensteuer.EndUpdate()

        Me.cbxReferenzArtikelKurtaxe.BeginUpdate()
        Me.cbxReferenzArtikelKurtaxe.Items.Clear()


        For Each vglArtikel As String In Bbl_Stm.KurtaxeArtikel()
            Me.cbxReferenzArtikelKurtaxe.Items.Add(vglArtikel)
        Next

        Me.cbxReferenzArtikelKurtaxe.EndUpdate()

        If cbxReferenzArtikelKurtaxe.Items.Count = 0 Then
            ' With no tourist tax articles to choose from, NoKurtaxe is checked. MC_SaveTest then
            ' does not demand a Kurtaxe reference article that cannot be selected.
            cbxNoKurtaxe.Checked = True
        End If

        'Bei Erstinstallation (Firmenrechnung ausgeblendet)
        gbProzent.Top = gbFestbetrag.Top

        ' The same tripadvisorconfig check decides in MC_IsShow and MC_Saved whether the tab's
        ' data is loaded and saved.
        If tripadvisorconfig() = False Then TabControl.TabPages.Remove(tbtripadvisor)

        'Funktion nur bei Mehrfachlizenzen
        If Cnf.Users_ID = " " Then cbxAutoUpdate.Visible = True Else cbxAutoUpdate.Visible = False

        Dim SMTPPort As Integer = 0
        Dim SMTPSSL As Boolean = False
        Dim SonderTip As Boolean = False
        Dim SonderVorauszahlung As Boolean = False

        Dim MwstTip As Integer = 0
        Dim MwstVorauszahlung As Integer = 0

        ' These six columns are read here rather than through MC.Init. Only the first row the
        ' reader returns is used, and with no row the defaults of 0 and False stay in the
        ' controls.
        Dim SQL As String = "SELECT SMTPPort, SMTPSSL, SonderTip, SonderVorauszahlung, TipMwSt, VorauszahlungMwSt FROM Companys"

        Dim myReader As OleDb.OleDbDataReader = Con.ReaderRead(SQL)

        If myReader.Read Then
            SMTPPort = Fl.GetInt(0, myReader)
            SMTPSSL = Fl.GetBool(1, myReader)
            SonderTip = Fl.GetBool(2, myReader)
            SonderVorauszahlung = Fl.GetBool(3, myReader)
            MwstTip = Fl.GetInt(4, myReader)
            MwstVorauszahlung = Fl.GetInt(5, myReader)
        End If
        ' The reader is closed before the values go to the controls. This holds whether or not a
        ' row was read.
        Con.ReaderClos(myReader)

        Me.CTextBoxNum3.ValueInt = SMTPPort
        Me.CheckBox9.Checked = SMTPSSL

        cbxSonderTip.Checked = SonderTip
        cbxSonderVorauszahlung.Checked = SonderVorauszahlung

        TxbMwstTip.Value = MwstTip
        TxbMwstVorauszahlung.Value = MwstVorauszahlung

        Vorbereitung = False
    End Sub
    Private Sub TextError(ByVal ErrTextBox As System.Windows.Forms.TextBox, ByVal FormatString As String)
        Mel.Variablele_1 = FormatString
        Mel.Message(59)
    End Sub

    Private Sub MC_IsShow() Handles MC.IsShow
        '--------------------------------------------------------------------------------------------
        'Access your Data and show it to the Screen
        '
        'This Event is generated each time a new Dataset is shown
        '--------------------------------------------------------------------------------------------
        KeinAktion = True
        ' "1" selects Firma and "2" selects Extras. Any other text, including an empty one,
        ' selects Gast. KeinAktion makes Zahlerstatus_Klick ignore these changes so the loaded
        ' code is not written back.
        Select Case DummySZ.Text
            Case "1"
                rbFirma.Checked = True
            Case "2"
                rbExtras.Checked = True
            Case Else
                rbGast.Checked = True
        End Select

        ' Expects CombNation to have a selected item, because SelectedItem.ToString is called on
        ' it directly.
        Plz.SetComboBundesland(CombNation.SelectedItem.ToString, CombLand)
        Me.lblNationKurz.Text = Plz.NationKurz
        Me.txtNationKurz.Text = Plz.NationKurz
        ' The Bundesland fields are overwritten only when a short code comes back, so a record
        ' whose region is unknown keeps the values it loaded.
        If Not Plz.BundeslandKurz = "" Then
            Me.txtBundeslandKurz.Text = Plz.BundeslandKurz
            Me.CombLand.Text = Plz.Bundesland
            Me.lblLandKurz.Text = Plz.BundeslandKurz
        End If

        'Doppelter Steuersatz dauerhaft Checked?
        If cbDoppelterSteuersatz.Checked = True Then
            PnlZusatz.Visible = True
            lblZusatz.Visible = True
        Else
            PnlZusatz.Visible = False
            lblZusatz.Visible = False
        End If

        'Optionsbutton checken
        Select Case unBettenStrTyp.Value
            Case 0
                rbKeine.Checked = True
            Case 1
                rbProzentVomNetto.Checked = True
            Case 2
                rbProzentVomBrutto.Checked = True
            Case 3
                rbFixZimmer.Checked = True
            Case 4
                rbFixPerson.Checked = True
            Case 5
                rbUmsatzStaffel.Checked = True
            Case 9
                rbManual.Checked = True
        End Select
        Me.lblsmtpMail.Text = txtEmail.Text
        KeinAktion = False

        'Kurtaxe holen ----------------------------------------
        FülleKurtaxe()

        ' Loads tripadvisor data only under the same condition that keeps its tab in
        ' Initialisierung.
        If tripadvisorconfig() Then tripadDatenladen()

        If cbxSonderTip.Checked Then pnlTip.Visible = True Else pnlTip.Visible = False
        If cbxSonderVorauszahlung.Checked Then
            pnlVorauszahlung.Visible = True
        Else
            pnlVorauszahlung.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Writes the inverse of the mapping in MC_IsShow: Gast is "0", Firma is "1", Extras is "2".
    ''' Only a button that is checked after the click writes its code.
    ''' </summary>
    Private Sub Zahlerstatus_Klick(ByVal sender As Object, ByVal e As System.EventArgs)
        'Zahlerstatus in das Dummyfeld schreiben
        If Not KeinAktion AndAlso TypeOf sender Is RadioButton Then
            Dim rbStatus As RadioButton = DirectCast(sender, RadioButton)
            If rbStatus.Checked Then
                Select Case rbStatus.Name
                    Case "rbGast"
                        DummySZ.Text = "0"
                    Case "rbFirma"
                        DummySZ.Text = "1"
                    Case "rbExtras"
                        DummySZ.Text = "2"
                End Select
            End If
        End If
    End Sub

    Private Sub MC_Neu() Handles MC.Neu
        ' The port and SSL flag are reset here because Initialisierung fills them from its own
        ' query, not from the record.
        TextBox1.Text = MC.ExCls.GetNextCID()
        Plz.SetComboNation(CombNation, CombLand)
        CTextBoxNum3.ValueInt = 0
        CheckBox9.Checked = False
    End Sub

    Private Sub txtZeit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtZeit.KeyPress
        'Zahlen, Zeittrenner und Backspace erlauben
        If e.KeyChar = ChrW(Keys.Back) Or e.KeyChar = Cnf.TimeSeparator Or e.KeyChar >= "0" And e.KeyChar <= "9" Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub FrmStmCompany_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Not Plz Is Nothing Then
            Plz = Nothing
        End If
    End Sub
#End Region

    '-----------------------------ComboBox Interaktion---------------------------------------
#Region "Combo - Box Aktionenen"
    ''' <summary>
    ''' Only user changes rebuild the Bundesland list and short codes. Loading, initialisation and
    ''' the Plz lookups in txtOrt and txtPlz set MC.DisplayInAktion or Vorbereitung to suppress
    ''' this.
    ''' </summary>
    Private Sub CombNation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CombNation.SelectedIndexChanged
        'Bei der Anzeige keine Aktion ausführen.
        If MC.DisplayInAktion = False And Vorbereitung = False Then
            Plz.SetComboBundesland(CombNation.SelectedItem.ToString, CombLand)
            Me.lblNationKurz.Text = Plz.NationKurz
            Me.CombLand.Text = Plz.Bundesland
            Me.lblLandKurz.Text = Plz.BundeslandKurz
            Me.txtNationKurz.Text = Plz.NationKurz
            Me.txtBundeslandKurz.Text = Plz.BundeslandKurz
        End If
    End Sub
    Private Sub CombLand_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CombLand.SelectedIndexChanged
        'Land Kurz Anzeigen
        If MC.DisplayInAktion = False And Vorbereitung = False Then
            ' Updates only the label. txtBundeslandKurz keeps its previous value.
            Me.lblLandKurz.Text = Plz.GetBundeslandKurz(Me.CombLand.Text)
        End If
    End Sub
    Private Sub txtOrt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtOrt.Validating
        'sucht die Plz zum eingegebenen Ort wenn Plz Leer
        If Cnf.Version = 0 Then Exit Sub
        'Wenn es die Maske beim laden Completmente neu geladen wird true in das bool Vorbereitung setzen---
        Vorbereitung = True

        ' The postal code is looked up from the place name only when the postal code field is
        ' empty. A code already entered is never overwritten.
        If Fl.IsLeerStr(txtPlz.Text) Then
            If Plz.StartPlzOrt("", txtOrt.Text) Then
                txtPlz.Text = Plz.Plz
                txtOrt.Text = Plz.Ort
                Me.CombNation.Text = Plz.Nation
                Me.CombLand.Text = Plz.Bundesland
                lblNationKurz.Text = Plz.NationKurz
                lblLandKurz.Text = Plz.BundeslandKurz
                txtNationKurz.Text = Plz.NationKurz
                txtBundeslandKurz.Text = Plz.BundeslandKurz
                ' Runs when CombNation does not read back Plz.Nation after the assignment. The
                ' Bundesland list is then rebuilt for that nation and every field is written
                ' again.
                If Me.CombNation.Text <> Plz.Nation Then
                    Plz.SetComboBundesland(Plz.Nation, CombLand)
                    Me.CombNation.Text = Plz.Nation
                    Me.CombLand.Text = Plz.Bundesland
                    lblNationKurz.Text = Plz.NationKurz
                    lblLandKurz.Text = Plz.BundeslandKurz
                    txtNationKurz.Text = Plz.NationKurz
                    txtBundeslandKurz.Text = Plz.BundeslandKurz
                End If
            End If
        End If
        Vorbereitung = False 'False auf das bool setzen.
    End Sub
    Private Sub txtPlz_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPlz.Validating
        'sucht den Ort zu eingegebenen Plz
        If Cnf.Version = 0 Then Exit Sub
        'Wenn es die Maske beim laden komplet neu geladen wird true in das bool Vorbereitung setzen---
        Vorbereitung = True

        ' Unlike txtOrt_Validating, this looks up on every validation and overwrites txtOrt with
        ' the place found.
        If Plz.StartPlzOrt(txtPlz.Text, "") Then
            txtOrt.Text = Plz.Ort
            CombNation.Text = Plz.Nation
            CombLand.Text = Plz.Bundesland
            lblNationKurz.Text = Plz.NationKurz
            lblLandKurz.Text = Plz.BundeslandKurz
            txtNationKurz.Text = Plz.NationKurz
            txtBundeslandKurz.Text = Plz.BundeslandKurz
            If Me.CombNation.Text <> Plz.Nation Then
                Plz.SetComboBundesland(Plz.Nation, CombLand)
                Me.CombNation.Text = Plz.Nation
                Me.CombLand.Text = Plz.Bundesland
                lblNationKurz.Text = Plz.NationKurz
                lblLandKurz.Text = Plz.BundeslandKurz
                txtNationKurz.Text = Plz.NationKurz
                txtBundeslandKurz.Text = Plz.BundeslandKurz
            End If
        End If
        Vorbereitung = False 'False auf das bool setzen.
    End Sub
    Private Sub txtZeit_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtZeit.Validating
        'Gültigkeit der Zeitangabe prüfen
        Dim TimeVor As String = ""
        'Wenn nur Stun
        If txtZeit.Text.Length = 2 Then
            TimeVor = " " & txtZeit.Text & ":00"
        Else
            TimeVor = " " & txtZeit.Text
        End If

        If Not IsDate(CStr(Date.Today) & TimeVor) Then
            ' An invalid time shows the tested text in the error, clears the field, and keeps
            ' focus with e.Cancel.
            ErrorProvider1.SetError(txtZeit, "(" & TimeVor & ") " & Mu.TransText("Diese Zeitangabe ist ungültig."))
            txtZeit.Text = ""
            e.Cancel = True
        Else
            ErrorProvider1.SetError(txtZeit, "")
        End If
    End Sub
    Private Sub txtEmail_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtEmail.Validating
        ' An empty address is accepted. lblsmtpMail always ends up with the valid address or with
        ' an empty text.
        If Me.txtEmail.Text.Length > 0 Then
            If Fl.IsValidEmail(txtEmail.Text) = False Then
                ErrorProvider1.SetError(Me.txtEmail, Mu.TransText("Die Eingabe ist keine gültige Email Adresse!"))
                lblsmtpMail.Text = ""
                e.Cancel = True
            Else
                ErrorProvider1.SetError(Me.txtEmail, "")
                lblsmtpMail.Text = txtEmail.Text
            End If
        Else
            ErrorProvider1.SetError(Me.txtEmail, "")
            lblsmtpMail.Text = ""
        End If
    End Sub
    Private Sub MaxSummValidating(ByVal Sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Assumes Sender is a UniNum.UniNum, which holds for the five tax fields wired to this
        ' handler in Initialisierung.
        Dim MaxUniNum As UniNum.UniNum = DirectCast(Sender, UniNum.UniNum)
        ' The bounds are inclusive: 0 and 100 pass, while 101 or -1 clear the field and keep
        ' focus.
        If MaxUniNum.Value > 100 Or MaxUniNum.Value < 0 Then
            ErrorProvider1.SetError(MaxUniNum, Mu.TransText("MwSt über 100% oder unter 0% sind nicht gültig."))
            MaxUniNum.Text = ""
            e.Cancel = True
        Else
            ErrorProvider1.SetError(MaxUniNum, "")
        End If
    End Sub
#End Region

#Region "CheckBox Checked"

    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        'Proxy Gruppe aus und Einblenden
        If CheckBox3.Checked = True Then
            gbProxy.Visible = False
        Else
            gbProxy.Visible = True
        End If
    End Sub


#End Region

#Region "Restliche Steuerelemente"
    Private Sub txtProxyPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtProxyPort.KeyPress
        'Zahlen und Backspace erlauben !!!
        If Not ((e.KeyChar >= "0" And e.KeyChar <= "9") Or (e.KeyChar = ChrW(Keys.Back))) Then e.Handled = True
    End Sub
    Private Sub MC_KeyChange(ByVal OldKey As String, ByVal NewKey As String) Handles MC.KeyChange
        MC.ExCls.CompanyGeaendertTest(OldKey, NewKey)
    End Sub

    Private Sub tbFirmenNr_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbFirmenNr.KeyPress
        'Zahlen und Backspace erlauben !!!
        If Not ((e.KeyChar >= "0" And e.KeyChar <= "9") Or (e.KeyChar = ChrW(Keys.Back))) Then e.Handled = True
    End Sub

    Private Sub tbPrivatNr_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbPrivatNr.KeyPress
        'Zahlen und Backspace erlauben !!!
        If Not ((e.KeyChar >= "0" And e.KeyChar <= "9") Or (e.KeyChar = ChrW(Keys.Back))) Then e.Handled = True
    End Sub


#End Region

#Region ""
    Private Sub cbDoppelKreis_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDoppelKreis.CheckedChanged
        'Doppeltes Rechnungssystem nur in bestimmten Ländern---------------------------------
        If cbDoppelKreis.Checked Then
            tbPrivatNr.Visible = True
            lblPrivatNr.Visible = True
            lblFirmenrechnung.Text = Mu.TransText("Firmenrechnung")
        Else
            tbPrivatNr.Visible = False
            lblPrivatNr.Visible = False
            lblFirmenrechnung.Text = Mu.TransText("Rechnung")
        End If
    End Sub

    Private Sub cbDoppelterSteuersatz_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDoppelterSteuersatz.CheckedChanged
        ' Uses the same visibility rule as MC_IsShow, applied when the box changes.
        If cbDoppelterSteuersatz.Checked = True Then
            PnlZusatz.Visible = True
            lblZusatz.Visible = True
        Else
            PnlZusatz.Visible = False
            lblZusatz.Visible = False
        End If
    End Sub

    Private Sub MC_SaveTest(ByRef Cancel As Boolean) Handles MC.SaveTest
        ' A bed tax type other than 0 needs a reference article. Cancel is only ever set to True
        ' here and is never reset to False.
        If unBettenStrTyp.Value <> 0 And cbxReferenzArtikelBettensteuer.Text = "" Then
            Cancel = True
            ErrorProvider1.SetError(Me.cbxReferenzArtikelBettensteuer, Mu.TransText("Referenzartikel fehlt!"))
            Me.TabControl.SelectedTab = tpBettensteuer
        Else
            ErrorProvider1.SetError(Me.cbxReferenzArtikelBettensteuer, "")
        End If

        ' If both checks fail, both errors are set and the Kurtaxe tab is selected, because it is
        ' selected last.
        If cbxNoKurtaxe.Checked = False And cbxReferenzArtikelKurtaxe.Text = "" Then
            Cancel = True
            ErrorProvider1.SetError(Me.cbxReferenzArtikelKurtaxe, Mu.TransText("Referenzartikel fehlt!"))
            Me.TabControl.SelectedTab = tpKurtaxe
            Exit Sub
        Else
            ErrorProvider1.SetError(Me.cbxReferenzArtikelKurtaxe, "")
        End If
    End Sub
    Private Sub MC_Saved() Handles MC.Saved
        'Bestimmen ob Kurtaxe und Bettensteuer erhoben wird, oder nicht. 
        'Das braucht man sonst für die Bettensteuer und Kurtaxe posten

        Cnf.Companys_ID = TXTIndex.Text

        ' Cnf.Bettensteuer follows unBettenStrTyp: 0 means False, and any other code, for example
        ' 9, means True.
        If unBettenStrTyp.Value = 0 Then
            Cnf.Bettensteuer = False
        Else
            Cnf.Bettensteuer = True
        End If

        If cbxNoKurtaxe.Checked Then
            Cnf.Kurtaxe = False
        Else
            Cnf.Kurtaxe = True
        End If

        If tripadvisorconfig() Then tripadSpeichern()
        ' SaveKurtaxe depends on Cnf.Kurtaxe having just been set from cbxNoKurtaxe a few lines
        ' above.
        If Cnf.Kurtaxe Then SaveKurtaxe()

        ' The six columns and their order match the SELECT in Initialisierung. Each value is
        ' passed in the order of its placeholder.
        Dim sql As String = Fl.ImplantSQL("UPDATE Companys SET SMTPPort={#},SMTPSSL={!},SonderTip={!}, SonderVorauszahlung={!}, TipMwSt={#}, VorauszahlungMwSt={#}", CTextBoxNum3.ValueInt, CheckBox9.Checked, cbxSonderTip.Checked, cbxSonderVorauszahlung.Checked, TxbMwstTip.Value, TxbMwstVorauszahlung.Value)
        Con.ExecuteNQ(sql)

        ' Änderungen auch im configFile set müssen
        Cnf.SmtpPort = CTextBoxNum3.ValueInt
        Cnf.SmtpSSL = CheckBox9.Checked
        Cnf.SonderTip = cbxSonderTip.Checked
        Cnf.SonderVorauszahlung = cbxSonderVorauszahlung.Checked
        Cnf.TipMwSt = CInt(TxbMwstTip.Value)
        Cnf.VorauszahlungMwSt = CInt(TxbMwstVorauszahlung.Value)

    End Sub
    Private Sub UniNum7_TextChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles UniNum7.TextChanged
        Try
            ' Maps the stored interval code to the combo index. A code outside 0 to 8, such as 9,
            ' makes SelectedIndex throw; that is caught and only gbl_ErrorBehandelt is set.
            If Me.cbIntervall.Items.Count > 0 Then Me.cbIntervall.SelectedIndex = CInt(UniNum7.Value)
        Catch ex As Exception
            gbl_ErrorBehandelt = True
        End Try
    End Sub
    Private Sub cbIntervall_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIntervall.SelectedIndexChanged
        ' Setting UniNum7.Value raises UniNum7_TextChanged, which sets SelectedIndex again. While
        ' eu is True this handler returns at once, which ends that round trip.
        If Vorbereitung Or eu Then Exit Sub
        eu = True
        UniNum7.Value = Me.cbIntervall.SelectedIndex
        eu = False
    End Sub
    Private Sub cbIntervallGlobal_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIntervallGlobal.SelectedIndexChanged
        ' Works the same way as cbIntervall_SelectedIndexChanged, storing the index in UniNum15
        ' and guarding with ev.
        If Vorbereitung Or ev Then Exit Sub
        ev = True
        UniNum15.Value = Me.cbIntervallGlobal.SelectedIndex
        ev = False
    End Sub
#End Region

#Region "Hotel ID"

    Private Sub UniNum6_Validating(ByVal Sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles UniNum6.Validating
        'Hotel ID 
        If UniNum6.Value > 0 Then
            If UniNum6.Text.Length <> 4 Then
                ErrorProvider1.SetError(Me.UniNum6, Mu.TransText("Die Hotel ID muss immer vierstellig sein."))
                e.Cancel = True
            Else
                ErrorProvider1.SetError(Me.UniNum6, "")
            End If
        End If
    End Sub

#End Region

#Region "Begrenzungsfrist"
    Private Sub UniNum5_Validating(ByVal Sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles UniNum5.Validating
        ' Values above 24 are set back to 24, yet e.Cancel still keeps focus so the error stays
        ' visible. For example, 30 becomes 24.
        If UniNum5.Value > 24 Then
            ErrorProvider1.SetError(Me.UniNum5, Mu.TransText("24 Monate können nicht überschritten werden."))
            UniNum5.Value = 24
            e.Cancel = True
        Else
            ErrorProvider1.SetError(Me.UniNum5, "")
        End If
    End Sub
#End Region

#Region "Einleitungtext und Schlusstext"
    Private Sub cbEinleitung_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbEinleitung.CheckedChanged
        ' When checked, the free text box is replaced by a text block name and the button used to
        ' pick it.
        If cbEinleitung.Checked Then
            tbxEinleitung.Visible = False
            tbxBloxkEinleitung.Visible = True
            btnTextblocEinleitung.Visible = True
        Else
            tbxEinleitung.Visible = True
            tbxBloxkEinleitung.Visible = False
            btnTextblocEinleitung.Visible = False
        End If
    End Sub
    Private Sub cbSchluss_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSchluss.CheckedChanged
        If cbSchluss.Checked Then
            tbxSchluss.Visible = False
            tbxBlockSchluss.Visible = True
            btnTextblockschluss.Visible = True
        Else
            tbxSchluss.Visible = True
            tbxBlockSchluss.Visible = False
            btnTextblockschluss.Visible = False
        End If
    End Sub

    Private Sub btnTextblocEinleitung_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTextblocEinleitung.Click
        Dim frmTextB As New FrmTextBlock
        ' The name is copied only when StartTextblock returns True. The form is closed in both
        ' cases.
        Dim ret As Boolean = frmTextB.StartTextblock(True)
        If ret = True Then tbxBloxkEinleitung.Text = frmTextB.TextBlockName
        frmTextB.Close()
    End Sub
    Private Sub btnTextblockschluss_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTextblockschluss.Click
        Dim frmTextB As New FrmTextBlock
        Dim ret As Boolean = frmTextB.StartTextblock(True)
        If ret = True Then tbxBlockSchluss.Text = frmTextB.TextBlockName
        frmTextB.Close()
    End Sub

#End Region

#Region "RadioButtons Methoden Bettensteurer"

    ''' <summary>
    ''' Writes code 0, which MC_SaveTest treats as needing no reference article and MC_Saved turns
    ''' into Cnf.Bettensteuer False. NupAnz is also reset to 0.
    ''' </summary>
    Private Sub rbKeine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbKeine.CheckedChanged
        If rbKeine.Checked Then
            unBettenStrTyp.Value = 0 'Keine Erhebung der Bettenstteuer
            gbFestbetrag.Visible = False
            gbProzent.Visible = False
            lblAnzahlNächte.Visible = False
            NupAnz.Visible = False
            NupAnz.Value = 0
            pnlStaffel.Visible = False
        End If
    End Sub

#End Region

End Class
