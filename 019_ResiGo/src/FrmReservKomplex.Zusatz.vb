' Builds the reservation window and moves data between the mask and two objects: the reservation
' with its booker (cRS) and the guest being edited (cGs). The Lade... methods fill the fields from
' these objects, and the Trans... methods write the fields back before a save. Plausibilitaet is
' the central check. It runs only the tests whose flag in ptest is set, in the order category,
' room, arrival, nights, departure, persons, prices; it clears each flag and records the tested
' value in Ftest. Its price part fills the service and total labels, which TransGastInKlasse and
' BerechneDepositBetrag later read back. Vorbereitung and NotBriefanredeTest are shared: the first
' keeps the handlers that test it quiet while code fills fields, and the second keeps the
' salutation from being rebuilt field by field.
Partial Friend Class FrmReservKomplex

    ''' <summary>As the designer makes it, then the helpers Initialisieren and the checks use, and Initialisieren itself.</summary>
    Public Sub New()
        ' The handlers joined to the controls stay quiet while the designer sets their values.
        Vorbereitung = True
        ' Twenty-six entries, indexes 0 to 25. This part reads Texte(0) to Texte(3), Texte(10) and
        ' Texte(15), so the array must exist before any handler or loader reaches them.
        ReDim Texte(25)
        InitializeComponent()
        ' Controls named _<n>... belong to version n and up: hidden below the licensed version.
        Call New ClsBusinesLizenz().VersionsTest(Controls)
        ' cbNationFirma_SelectedIndexChanged and cbLandFirma_SelectedIndexChanged use Plz without
        ' a null test, so it is created before anything here can change a nation or state list.
        ' The one instance also holds the state list of the nation set last, for guest and booker
        ' alike.
        Plz = New FrmPlzOrt
        ' MachBriefanredeGast and MachBriefanredeFirma build the salutation through BrAnr. Without
        ' it they only empty the salutation field.
        BrAnr = New ClsBriefAnrede
        ' Plausibilitaet tests cZT and cKAT for Nothing and skips the room or category checks that
        ' need them, so both are set before the first check runs.
        cZT = New ClsReservZimmerTest
        cKAT = New ClsReservKategorieTest
        cSperr = New ClsSatzsperre
        Initialisieren()
    End Sub

    ' Re-entry guards of the handlers (closing, searches, plausibility check, room search ...).
    Private hc, hd, he, hf, hg, hi As Boolean

    ''' <summary>
    ''' Closing the window (WM_CLOSE): Mono validates every field then (.NET only the active one), so
    ''' the checks stay quiet as while the form is filled, and ask no questions about a booking that is
    ''' left.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' &H10 is WM_CLOSE. Every other message goes straight to the base window procedure.
        If m.Msg <> &H10 Then
            MyBase.WndProc(m)
            Exit Sub
        End If
        ' The flag is raised only for the duration of the close message. Afterwards it is set to
        ' False whatever it was before, so a close that does not happen leaves the handlers active
        ' again.
        Vorbereitung = True
        MyBase.WndProc(m)
        Vorbereitung = False
    End Sub

    ''' <summary>The toolbar (ToolStripInit): each button's Tag names its job.</summary>
    Private Sub ToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Every item wired to this handler needs a Tag. A Tag not listed below falls through and
        ' does nothing.
        Select Case CType(sender, ToolStripItem).Tag.ToString
            Case "neu" : NeueReservierung()
            Case "neugast" : NeuerGast()
            Case "such" : Suchen()
            Case "save" : SpeichernReservierung()
            Case "storno" : Storno()
            Case "druck" : Drucken(False)
            Case "ol" : OutLook()
            Case "mschein" : Meldeschein()
            ' Nothing is stored unless a guest object exists and either the name or the short name
            ' holds more than blanks. Or evaluates both sides.
            Case "instamm"
                ' The guest's address goes into the customer master data, as CFrmBLPGastinfo.GastInStammSpeichern does.
                If Not IsNothing(cGS) AndAlso (tbName1Gast.Text.Trim.Length > 0 Or tbKurznameGast.Text.Trim.Length > 0) Then
                    ' With True, only the address fields go into cGS, so the booking values it was
                    ' loaded with stay untouched for this save.
                    TransGastInKlasse(True)
                    cGS.SaveKunden(tbKurznameGast.Text)
                    ' The field is filled again from cGS, so it shows whatever short name the save
                    ' left in the object and not only what was typed.
                    tbKurznameGast.Text = cGS.Kurzname
                    lblKurznameGastInfo.ForeColor = Color.Green
                    lblKurznameGastInfo.Text = Texte(0)
                End If
            Case "zumkonto"
                ' Saves the reservation, then the guest's account in its place (as CFrmBLPGastinfo.KontenBearbeiten).
                ' A new guest is the last one saved, with the highest GastID.
                Dim GId As Integer = If(IsNothing(cGS), 0, cGS.GastID)
                ' The reservation is saved only when no saved guest is loaded. The guest ID is
                ' then the highest one in cRS.Guests: with IDs 12, 15 and 0 it is 15. When the
                ' save returns False, GId stays 0 and the account is not opened.
                If GId = 0 AndAlso SpeichernReservierung() Then
                    For Each g As ClsGast In cRS.Guests
                        GId = Math.Max(GId, g.GastID)
                    Next
                End If
                If GId > 0 Then
                    ' The order is SatzFreigeben, then Close, then the booking window for that
                    ' guest. It happens only for a real guest ID.
                    SatzFreigeben()
                    Close()
                    Dim f As New FrmBuchen
                    f.StarteBuchen(GId, False)
                End If
            Case "ende" : Close()
        End Select
    End Sub

    ''' <summary>A value that does not fit its field's format (message 59 with the format), as in FrmStmCompany.</summary>
    Private Sub TextError(ByVal ErrTextBox As System.Windows.Forms.TextBox, ByVal FormatString As String)
        ' The format string is placed in Mel.Variablele_1 before message 59 is shown, so the
        ' message can carry it. The order of these two calls matters.
        Mel.Variablele_1 = FormatString
        Mel.Message(59)
    End Sub

    ''' <summary>A number outside its field's range (clsInputNum.EndTest empties the field): said as TextError says a wrong format.</summary>
    Private Sub TextValueError(ByVal ErrTextBox As System.Windows.Forms.TextBox)
        ' This call passes a translated text instead of a message number.
        Mel.Message(Mu.TransText("Der Wert liegt außerhalb des erlaubten Bereichs."))
    End Sub

    ''' <summary>A line of the reservation's guest list: that guest is loaded for editing (cancelling, printing ...).</summary>
    Private Sub LvReszeile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LvReszeile.Click
        ' Without a reservation or a selected line there is no guest to load.
        If IsNothing(cRS) OrElse LvReszeile.SelectedItems.Count = 0 Then Exit Sub
        ' Index 10 is the last column filled by FuelleListView, the GastID. CInt turns its text
        ' back into the number that cRS.Guests.GetGast looks up.
        Dim GastID As Integer = CInt(LvReszeile.SelectedItems(0).SubItems(10).Text)
        ' No price of the guest shown before is kept for this one.
        TagesleistungenLeeren()
        ' The loaded values would otherwise set off the change handlers field by field.
        ' LadeGastdatenAusKlasse ends by calling Plausibilitaet itself with the price flag set, so
        ' prices are still worked out once.
        Vorbereitung = True
        cGS = cRS.Guests.GetGast(GastID)
        LadeGastdatenAusKlasse()
        Vorbereitung = False
    End Sub

    ''' <summary>
    ''' Room or category reservation: the room number (Texte(15)), or the number of rooms of the
    ''' category (the designer's "Anzahl Zimmer"), in the same place.
    ''' </summary>
    Private Sub rbZimRes_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbZimRes.CheckedChanged
        ' Only one of the two inputs is visible at a time. The label in front of them is
        ' relabelled to match.
        tbZimmerNr.Visible = rbZimRes.Checked
        unAnzZimmer.Visible = Not rbZimRes.Checked
        lblZimmerNr.Text = If(rbZimRes.Checked, Texte(15), Mu.TransText("Anzahl Zimmer"))
    End Sub

    ''' <summary>The booker's nation: its states and short forms, as cbNationGast_SelectedIndexChanged does for the guest.</summary>
    Private Sub cbNationFirma_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbNationFirma.SelectedIndexChanged
        ' The block is skipped while PlzBearbeitung is True, so fields filled by the postal code
        ' look-up are not reset here.
        If Not PlzBearbeitung Then
            ' SetComboBundesland finds the nation's short form by name and resets Plz.Bundesland
            ' and Plz.BundeslandKurz to "". The next three lines therefore show the short form, an
            ' empty state and an empty state short form: changing the nation clears the state.
            Plz.SetComboBundesland(cbNationFirma.Text, cbLandFirma)
            ' An empty string appears when the typed name matches no nation in Bbl_Stm.Nationen.
            lblNationKurzFirma.Text = Plz.NationKurz
            cbLandFirma.Text = Plz.Bundesland
            lblLandKurzFirma.Text = Plz.BundeslandKurz
        End If
    End Sub

    ''' <summary>The booker's state: its short form, as cbLandGast_SelectedIndexChanged does for the guest.</summary>
    Private Sub cbLandFirma_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbLandFirma.SelectedIndexChanged
        ' GetBundeslandKurz searches only the states of the nation last passed to
        ' Plz.SetComboBundesland. If the guest's nation was changed last, the booker's state is
        ' looked up in the guest nation's list, and an unknown name gives "".
        If Not PlzBearbeitung Then lblLandKurzFirma.Text = Plz.GetBundeslandKurz(cbLandFirma.Text)
    End Sub

    ''' <summary>The guest or the booker page: the focus goes to its name.</summary>
    Private Sub tcGastFirma_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tcGastFirma.SelectedIndexChanged
        ' The focus goes to the first name field of the page just shown. Any other page leaves the
        ' focus alone.
        If tcGastFirma.SelectedTab Is tpg Then tbName1Gast.Focus()
        If tcGastFirma.SelectedTab Is tpf Then tbName1Firma.Focus()
    End Sub

    ''' <summary>A deposit asked for takes the house's percentage and days before arrival (Cnf) where none is entered yet.</summary>
    Private Sub chkDeposit_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDeposit.CheckedChanged
        ' Unticking, or ticking while the form is being filled, changes no values.
        If Vorbereitung OrElse Not chkDeposit.Checked Then Exit Sub
        ' Only an empty percentage (0) takes the default from Cnf. A percentage entered earlier is
        ' kept.
        If unDepositProzentX.Value = 0 Then unDepositProzentX.Value = Cnf.DepositProzent
        ' MinDatum stands for an empty date. The default is the arrival minus
        ' Cnf.DepositVorAnreise days: arrival on day 20 with 14 days gives day 6.
        If udDepositDatumX.Value <= MinDatum Then udDepositDatumX.Value = DateAdd(DateInterval.Day, -Cnf.DepositVorAnreise, dtpAnreise.Value)
        ' The amount is recomputed at once from the percentage just set. BerechneDepositBetrag
        ' does nothing when percentage computing is off.
        BerechneDepositBetrag()
    End Sub

    Private Sub chkDepositProzentBerechnen_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDepositProzentBerechnen.CheckedChanged
        ' Switching percentage computing on recomputes the amount. Switching it off leaves the
        ' amount as it is, since BerechneDepositBetrag exits then.
        If Not Vorbereitung Then BerechneDepositBetrag()
    End Sub

    Private Sub unDepositProzent_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles unDepositProzent.Validating
        ' This handler has no Vorbereitung guard. BerechneDepositBetrag keeps the amount when
        ' computing is off or no reservation is loaded.
        BerechneDepositBetrag()
    End Sub

    ''' <summary>A resubmission date before the working date is refused, as an option date is (udOptionsDatum_Validating).</summary>
    Private Sub udWiederVorlage_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles udWiederVorlage.Validating
        ' Only a set date (after MinDatum) that lies before the working date is refused. The
        ' working date itself is accepted.
        If udWiederVorlageX.Value > MinDatum AndAlso udWiederVorlageX.Value < Cnf.Arbeitsdatum Then
            ErrorProvider1.SetError(udWiederVorlage, Texte(10))
            ' The refused date is emptied instead of cancelling the event, so the focus can still
            ' leave the field.
            udWiederVorlage.Text = ""
        Else
            ' A valid or empty date removes an error shown earlier.
            ErrorProvider1.SetError(udWiederVorlage, "")
        End If
    End Sub

    ''' <summary>A double click on a short name, daily service or room field opens its search (Suchen works on the focused field).</summary>
    Private Sub ZurSuche(ByVal sender As Object, ByVal e As EventArgs)
        ' The control is focused first because Suchen decides what to search by the focused field.
        CType(sender, Control).Focus()
        Suchen()
    End Sub


    Private Sub ChangedBriefanrede_Gast(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        ' Both flags are evaluated because Or does not short-circuit. Either flag stops the
        ' rebuild while fields are filled by code.
        If Vorbereitung Or NotBriefanredeTest Then Exit Sub
        MachBriefanredeGast()
    End Sub

    Private Sub MachBriefanredeGast()
        ' The same guard is repeated because this method is also called directly, not only from
        ' the change handler.
        If Vorbereitung Or NotBriefanredeTest Then Exit Sub
        If Not IsNothing(BrAnr) Then
            ' The salutation is made from salutation, title, first name and both name lines, so a
            ' change to any of these fields can alter it.
            tbBriefanredeGast.Text = BrAnr.GetBriefanrede(cbAnredeGast.Text, cbTitelGast.Text, tbVornameGast.Text, tbName1Gast.Text, tbName2Gast.Text)
        Else
            tbBriefanredeGast.Text = ""
        End If


    End Sub

    Private Sub LadeAdresseGastAusKlasse()
        ' Raised so that filling the name fields does not rebuild the salutation. The stored
        ' salutation is kept as loaded.
        NotBriefanredeTest = True
        ' Without a guest object, only the flag is set and reset.
        If Not IsNothing(cGs) Then
            With cGs
                tbKurznameGast.Text = .Kurzname
                cbAnredeGast.Text = .Anrede
                cbTitelGast.Text = .Titel
                tbVornameGast.Text = .Vorname
                tbName1Gast.Text = .Name1
                tbName2Gast.Text = .Name2
                tbStrasseGast.Text = .Strasse
                cbNationGast.Text = .Nation
                cbLandGast.Text = .Land
                tbPLZGast.Text = .PLZ
                tbOrtGast.Text = .Ort
                tbBemerkungGast.Text = .Bemerkung
                tbTelefonGast.Text = .Telefon
                tbTelefaxGast.Text = .TeleFax
                TbMobileGast.Text = .Mobile
                tbEmailGast.Text = .EMail
                tbUrlGast.Text = .URL
                cbStatusGast.Text = .Status
                tbBriefanredeGast.Text = .Briefanrede
                udGebdatGastX.Value = .GeburtsDatum
                udGebDatPartnerGastX.Value = .BeglPersGebDat
                tbPartnerVornameGast.Text = .BeglPersVorName
                tbPartnernameGast.Text = .BeglPersName
                unRabattGast.Value = .Rabatt
                tbSteuerNrGast.Text = .SteuerNr
                tbSteuerIDGast.Text = .UmsatzSteuerID
                ' The short forms are taken from the stored guest, not looked up again from the
                ' nation and state names.
                lblNationKurz.Text = .NationKurz
                lblLandKurz.Text = .LandKurz

                ' Green with Texte(0) is the same state that the "instamm" toolbar job shows after
                ' storing the guest.
                If .IstKundeInStamm Then
                    lblKurznameGastInfo.ForeColor = Color.Green
                    lblKurznameGastInfo.Text = Texte(0)
                Else
                    lblKurznameGastInfo.ForeColor = Color.Red
                    lblKurznameGastInfo.Text = Texte(2)
                End If

                ' The customer's own price list overrides the booking's and ticks _2CheckBox1. An
                ' empty one keeps the current list.
                If .KundenPreisliste <> "" Then
                    _2cbPreisliste.Text = .KundenPreisliste
                    _2CheckBox1.Checked = True
                End If

            End With
            If Fl.IsLeerStr(tbBriefanredeGast.Text) Then
                Call MachBriefanredeGast()
            End If
        End If
        NotBriefanredeTest = False
    End Sub

    Private Sub LadeGastdatenAusKlasse()
        Dim i As Integer
        Dim InKonto As Boolean
        If Not IsNothing(cGs) Then

            ' The address comes first. It may set the customer's price list, which the booking's
            ' own list below replaces.
            Call LadeAdresseGastAusKlasse()
            'Status testen ob in Rechnung 
            InKonto = False
            ' One billed account (Berechnet) is enough for message 189, shown once. The guest is
            ' loaded anyway.
            For i = 0 To cGs.Konten.Count - 1
                If cGs.Konten.Item(i).Berechnet Then
                    InKonto = True
                    Exit For
                End If

            Next i
            If InKonto Then
                Mel.Message(189)
            End If


            With cGs
                ' A ZahlStatus outside the three cases leaves the payer buttons as they were.
                Select Case .ZahlStatus
                    Case Zahlerstatus.GastZahlt
                        rbGast.Checked = True
                    Case Zahlerstatus.BestellerZahlt
                        rbFirma.Checked = True
                    Case Zahlerstatus.ExtrasSelbst
                        rbExtras.Checked = True
                End Select
                unAnzPersonenX.Value = .PersonenZahl
                UnAnzKinderX.Value = .Kinder
                dtpAnreise.Value = .Anreise
                dtpAbreise.Value = .Abreise

                ' Nights are worked out from the two dates, not taken from storage: arrival on day
                ' 3 and departure on day 7 give 4.
                unNaechteX.Value = DateDiff(DateInterval.Day, dtpAnreise.Value, dtpAbreise.Value)

                chkOption.Checked = .OptionGesetzt
                udOptionsDatumX.Value = .OptionsDatum
                chkOptionDelete.Checked = .OptionLoeschen


                chkVerankert.Checked = .Verankert

                txtZeit.Text = .AnkunftZeit
                tbZimmerNr.Text = .AktuellesZimmer
                cbKategorie.Text = .AktuelleKategorie
                ' This runs after LadeAdresseGastAusKlasse, so the booking's stored price list
                ' replaces a customer price list set there.
                _2cbPreisliste.Text = .Preisliste

                tbTagesleistung1.Text = .FixArtikel1
                tbTagesleistung2.Text = .FixArtikel2
                tbTagesleistung3.Text = .FixArtikel3
                tbTagesleistung4.Text = .FixArtikel4
                unAnzahl1X.Value = .FixAnzahl1
                unAnzahl2X.Value = .FixAnzahl2
                unAnzahl3X.Value = .FixAnzahl3
                unAnzahl4X.Value = .FixAnzahl4
                ' Only prices marked as deviating are loaded into the own price fields. Otherwise
                ' each field keeps its content, which LvReszeile_Click empties beforehand through
                ' TagesleistungenLeeren.
                If .FixAbwPr1 Then
                    unEpreis1X.Value = .FixEpreis1
                End If
                If .FixAbwPr2 Then
                    unEpreis2X.Value = .FixEpreis2
                End If
                If .FixAbwPr3 Then
                    unEpreis3X.Value = .FixEpreis3
                End If
                If .FixAbwPr4 Then
                    unEpreis4X.Value = .FixEpreis4
                End If
                ' Ftest now holds the values just loaded, and the Plausibilitaet tests compare
                ' against it later.
                Call FuelleTestfelder()
                lblLetztesZimmer.Text = cGs.LetztesZimmer
                lblLetzterPreis.Text = FormatCurrency(cGs.LetzterSchnittpreis)
                ' MinDatum means no earlier stay, and the field is left blank.
                If cGs.LetzteAbreise > MinDatum Then
                    lblLetzteAbreise.Text = cGs.LetzteAbreise.ToShortDateString
                Else
                    lblLetzteAbreise.Text = ""
                End If



                ' Sperren
                dtpAnreise.Enabled = True
                dtpAbreise.Enabled = True


                If .Checkin Then
                    dtpAnreise.Enabled = False
                End If

                If .Checkout Then
                    dtpAbreise.Enabled = False
                End If

                If .OptionGesetzt Then
                    ' Days between option date and arrival: option on day 10 and arrival on day 17
                    ' give 7.
                    unOptionBisTageX.value = DateDiff(DateInterval.Day, .OptionsDatum, .Anreise)
                End If

                cbVermittler.Text = .Vermittler
            End With
            ' The weekday names follow the arrival and departure just set.
            Call SetzeWochentagname()
            ' The guest's own prices and totals, which the save takes, as the guest window works them out after loading (FuelleMaske).
            ptest.Preise = True
            ' Plausibilitaet sets mPlausiInArbeit for its whole run, so a load started while a
            ' check is running does not start a second one.
            If Not mPlausiInArbeit Then Plausibilitaet()

        End If

    End Sub

    Private Sub FuelleTestfelder()
        With Ftest
            ' Each Ftest field is set from the mask. Plausibilitaet updates the matching field
            ' after each test it runs.
            .Anreise = dtpAnreise.Value
            .Abreise = dtpAbreise.Value
            .Naechte = unNaechteX.Value
            .Personen = unAnzPersonenX.Value
            .Zimmer = tbZimmerNr.Text
            .Preisliste = _2cbPreisliste.Text
            .Kategorie = cbKategorie.Text
        End With

    End Sub

    Private Sub TransGastInKlasse(Optional ByVal NurAdresse As Boolean = False)
        With cGs
            .Kurzname = tbKurznameGast.Text
            .Anrede = cbAnredeGast.Text
            .Titel = cbTitelGast.Text
            .Vorname = tbVornameGast.Text
            .Name1 = tbName1Gast.Text
            .Name2 = tbName2Gast.Text
            .Strasse = tbStrasseGast.Text
            .Nation = cbNationGast.Text
            .Land = cbLandGast.Text
            .PLZ = tbPLZGast.Text
            .Ort = tbOrtGast.Text
            .Telefon = tbTelefonGast.Text
            .TeleFax = tbTelefaxGast.Text
            .Mobile = TbMobileGast.Text
            .EMail = tbEmailGast.Text
            .URL = tbUrlGast.Text
            .Bemerkung = tbBemerkungGast.Text
            .GeburtsDatum = udGebdatGastX.Value
            .BeglPersGebDat = udGebDatPartnerGastX.Value
            .BeglPersVorName = tbPartnerVornameGast.Text
            .BeglPersName = tbPartnernameGast.Text
            ' An empty salutation is generated before storing, so the object does not get "" when
            ' names exist. The Vorbereitung and NotBriefanredeTest guards still apply.
            If Fl.IsLeerStr(tbBriefanredeGast.Text) Then
                Call MachBriefanredeGast()
            End If
            .Briefanrede = tbBriefanredeGast.Text
            ' Every guest written here becomes a guest entry. FuelleListView lists only entries of
            ' this kind.
            .GastArt = Gastarten.Gast
            .Status = cbStatusGast.Text
            .Rabatt = unRabattGast.Value
            .SteuerNr = tbSteuerNrGast.Text
            .UmsatzSteuerID = tbSteuerIDGast.Text
            ' The short forms come from the labels, which the nation and state handlers or the
            ' address copy keep up to date.
            .NationKurz = lblNationKurz.Text
            .LandKurz = lblLandKurz.Text

            ' With NurAdresse only the address above is taken over. Booking data, prices and
            ' totals stay as they are in cGs.
            If Not NurAdresse Then
                ' The guest belongs to the reservation in the mask (saved before its guests).
                .ReservierungsNr = cRS.ReservierungsNr
                ' Neu ab 19.01.2015
                .OptionGesetzt = chkOption.Checked
                .OptionsDatum = udOptionsDatumX.Value
                .OptionLoeschen = chkOptionDelete.Checked
                ' bis hier
                .Anreise = dtpAnreise.Value
                .Abreise = dtpAbreise.Value
                .Verankert = chkVerankert.Checked
                .AnkunftZeit = txtZeit.Text
                .AktuelleKategorie = cbKategorie.Text
                .AktuellesZimmer = tbZimmerNr.Text
                .AufWarteliste = mWartezimmer
                .Preisliste = _2cbPreisliste.Text
                .PersonenZahl = unAnzPersonenX.Value
                .Kinder = UnAnzKinderX.Value

                .FixArtikel1 = tbTagesleistung1.Text
                .FixArtikel2 = tbTagesleistung2.Text
                .FixArtikel3 = tbTagesleistung3.Text
                .FixArtikel4 = tbTagesleistung4.Text
                .FixAnzahl1 = unAnzahl1X.Value
                .FixAnzahl2 = unAnzahl2X.Value
                .FixAnzahl3 = unAnzahl3X.Value
                .FixAnzahl4 = unAnzahl4X.Value

                ' A non-zero own price counts as a deviating price. With 0 the average price label
                ' is stored if it is numeric and the flag is False. A blank label keeps the
                ' previous FixEpreis1.
                If unEpreis1X.Value <> 0 Then
                    .FixEpreis1 = unEpreis1X.Value
                    .FixAbwPr1 = True
                Else
                    If IsNumeric(lblSchnittPreis1.Text) Then
                        .FixEpreis1 = lblSchnittPreis1.Text
                    End If
                    .FixAbwPr1 = False
                End If
                If unEpreis2X.Value <> 0 Then
                    .FixEpreis2 = unEpreis2X.Value
                    .FixAbwPr2 = True
                Else
                    If IsNumeric(lblSchnittPreis2.Text) Then
                        .FixEpreis2 = lblSchnittPreis2.Text
                    End If
                    .FixAbwPr2 = False
                End If
                If unEpreis3X.Value <> 0 Then
                    .FixEpreis3 = unEpreis3X.Value
                    .FixAbwPr3 = True
                Else
                    If IsNumeric(lblSchnittPreis3.Text) Then
                        .FixEpreis3 = lblSchnittPreis3.Text
                    End If
                    .FixAbwPr3 = False
                End If
                If unEpreis4X.Value <> 0 Then
                    .FixEpreis4 = unEpreis4X.Value
                    .FixAbwPr4 = True
                Else
                    If IsNumeric(lblSchnittPreis4.Text) Then
                        .FixEpreis4 = lblSchnittPreis4.Text
                    End If
                    .FixAbwPr4 = False
                End If


                Dim Schnittpreis_Sonder As Decimal
                Dim Gesamtpreis_Sonder As Decimal

                Dim Gesamtpreis_incl_Sonder As Decimal
                Dim Schnittpreis_incl_Sonder As Decimal

                ' Labels left blank by Plausibilitaet count as 0 here, so a guest with no prices
                ' found is stored with totals of 0.
                If IsNumeric(lblGesamtTotalSonder.Text) Then
                    Gesamtpreis_Sonder = lblGesamtTotalSonder.Text
                Else
                    Gesamtpreis_Sonder = 0
                End If

                If IsNumeric(lblGesamtTotal.Text) Then
                    Gesamtpreis_incl_Sonder = lblGesamtTotal.Text
                Else
                    Gesamtpreis_incl_Sonder = 0
                End If

                If IsNumeric(lblSchnittpreisSonder.Text) Then
                    Schnittpreis_Sonder = lblSchnittpreisSonder.Text
                Else
                    Schnittpreis_Sonder = 0
                End If

                If IsNumeric(lblSchnittpreis.Text) Then
                    Schnittpreis_incl_Sonder = lblSchnittpreis.Text
                Else
                    Schnittpreis_incl_Sonder = 0
                End If


                ' Plausibilitaet fills the special labels only when an own price was entered and
                ' blanks them otherwise. A non-zero special total therefore means special prices
                ' and wins. Special blank and normal 300 gives Gesamtpreis 300.
                If Gesamtpreis_Sonder <> 0 Then
                    .Gesamtpreis = Gesamtpreis_Sonder
                Else
                    .Gesamtpreis = Gesamtpreis_incl_Sonder
                End If

                ' The same choice as for the total, applied to the per-night price.
                If Schnittpreis_Sonder <> 0 Then
                    .Schnittpreis = Schnittpreis_Sonder
                Else
                    .Schnittpreis = Schnittpreis_incl_Sonder
                End If


                .Vermittler = cbVermittler.Text
            End If

        End With
    End Sub

    Private Sub ChangedBriefanrede_Firma(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        ' The same guards and rule as for the guest, applied to the booker's fields on the company
        ' tab.
        If Vorbereitung Or NotBriefanredeTest Then Exit Sub
        MachBriefanredeFirma()
    End Sub

    Private Sub MachBriefanredeFirma()
        If Vorbereitung Or NotBriefanredeTest Then Exit Sub
        If Not IsNothing(BrAnr) Then
            tbBriefanredeFirma.Text = BrAnr.GetBriefanrede(cbAnredeFirma.Text, cbTitelFirma.Text, tbVornameFirma.Text, tbName1Firma.Text, tbName2Firma.Text)
        Else
            tbBriefanredeFirma.Text = ""
        End If


    End Sub

    Private Sub LadeAdresseFirmaAusKlasse()
        ' Keeps ChangedBriefanrede_Firma from rebuilding the salutation while each name field is
        ' filled. It must be reset at the end or the salutation stays frozen.
        NotBriefanredeTest = True
        ' Without a reservation object, only the flag is set and reset.
        If Not IsNothing(cRS) Then
            With cRS
                tbKurznameFirma.Text = .Kurzname
                cbAnredeFirma.Text = .Anrede
                cbTitelFirma.Text = .Titel
                tbVornameFirma.Text = .Vorname
                tbName1Firma.Text = .Name1
                tbName2Firma.Text = .Name2
                tbStrasseFirma.Text = .Strasse
                cbNationFirma.Text = .Nation
                cbLandFirma.Text = .Land
                tbPLZFirma.Text = .PLZ
                tbOrtFirma.Text = .Ort
                tbBemerkungFirma.Text = .Bemerkung
                tbTelefonFirma.Text = .Telefon
                tbTelefaxFirma.Text = .TeleFax
                TbMobileFirma.Text = .Mobile
                tbEmailFirma.Text = .EMail
                tbUrlFirma.Text = .URL
                cbStatusFirma.Text = .Status
                tbBriefanredeFirma.Text = .Briefanrede
                udGebdatFirmaX.Value = .GeburtsDatum
                ' The reservation keeps the partner data under its own names (GeburtsDatumPartner,
                ' PartnerVorName, PartnerName), while the guest uses BeglPers....
                udGebDatPartnerFirmaX.Value = .GeburtsDatumPartner
                tbPartnerVornameFirma.Text = .PartnerVorName
                tbPartnernameFirma.Text = .PartnerName
                unRabattFirma.Value = .Rabatt
                tbSteuerNrFirma.Text = .SteuerNr
                tbSteuerIDFirma.Text = .UmsatzSteuerID
                lblNationKurzFirma.Text = .NationKurz
                lblLandKurzFirma.Text = .LandKurz

                ' The same green and red marking as for the guest, with the booker's texts 1 and
                ' 3.
                If .IstKundeInStamm Then
                    lblKurznameFirmaInfo.ForeColor = Color.Green
                    lblKurznameFirmaInfo.Text = Texte(1)
                Else
                    lblKurznameFirmaInfo.ForeColor = Color.Red
                    lblKurznameFirmaInfo.Text = Texte(3)
                End If

                ' The customer's own price list overrides the booking's and ticks _2CheckBox1. An
                ' empty one keeps the current list.
                If .KundenPreisliste <> "" Then
                    _2cbPreisliste.Text = .KundenPreisliste
                    _2CheckBox1.Checked = True
                End If

            End With
            ' A stored booker without a salutation gets one built from the name fields just
            ' loaded.
            If Fl.IsLeerStr(tbBriefanredeFirma.Text) Then
                Call MachBriefanredeFirma()
            End If
        End If
        NotBriefanredeTest = False
    End Sub

    Private Function Plausibilitaet() As Boolean
        ' cGs must be set, since it is used here without a test. For a checked-out guest nothing
        ' is checked and False comes back.
        If cGs.Checkout = True Then Return False
        ' The return value is True when a room choice was refused, the room could not be used, or
        ' more than 100 nights were declined.
        mPlausiInArbeit = True
        Dim Abbrechen As Boolean = False

        'WERTEBEREICHE WERDEN NICHT NOCH EINMAL GETESTET
        'SIE SIND SCHON IM VORFELD UND BEI DER EINGABE GETESTET


        If Not IsNothing(ptest) Then 'ABBRUCH WENN PTEST NICHT EXISTIERT
            ' The category test empties all service and total fields every time it runs. A
            ' category change therefore always rebuilds the services from the category.
            If ptest.Kategorie = True Then
                'KATEGORIE TESTEN
                If Fl.IsLeerStr(cbKategorie.Text) = False Then
                    If Fl.IsLeerStr(tbZimmerNr.Text) = False Then
                        Dim Zk As String = ""
                        ' A room that does not belong to the chosen category is emptied, and
                        ' ptest.Zimmer is cleared, so the room test below is skipped in this run.
                        If Not IsNothing(cKAT) Then Zk = cKAT.GetKategorieZumZimmer(tbZimmerNr.Text)
                        If cbKategorie.Text.Trim <> Zk.Trim Then
                            tbZimmerNr.Text = ""
                            ptest.Zimmer = False
                        End If
                    End If
                    Dim ff As New clsKatRessourcen
                    ' Free rooms are counted from arrival to the day before departure, the nights
                    ' actually used: arrival on day 1 and departure on day 4 check days 1 to 3.
                    ff.GetFreieRessourcen(dtpAnreise.Value, DateAdd(DateInterval.Day, -1, dtpAbreise.Value), cbKategorie.Text)
                    ' With no free room only message 36 appears. The category stays and the check
                    ' goes on.
                    If ff.FreieZimmer < 1 Then Call Mel.Message(36)
                End If
                tbTagesleistung1.Text = ""
                tbTagesleistung2.Text = ""
                tbTagesleistung3.Text = ""
                tbTagesleistung4.Text = ""
                unAnzahl1.Text = ""
                unAnzahl2.Text = ""
                unAnzahl3.Text = ""
                unAnzahl4.Text = ""
                lblSchnittPreis1.Text = ""
                lblSchnittPreis2.Text = ""
                lblSchnittPreis3.Text = ""
                lblSchnittPreis4.Text = ""
                unEpreis1.Text = ""
                unEpreis2.Text = ""
                unEpreis3.Text = ""
                unEpreis4.Text = ""
                lblPP1.Text = ""
                lblPP2.Text = ""
                lblPP3.Text = ""
                lblPP4.Text = ""
                lblEB1.Text = ""
                lblEB2.Text = ""
                lblEB3.Text = ""
                lblEB4.Text = ""
                lblt1.Text = ""
                lblT2.Text = ""
                lblT3.Text = ""
                lblT4.Text = ""
                lblAr1.Text = ""
                lblAr2.Text = ""
                lblAr3.Text = ""
                lblAr4.Text = ""
                lblGesamtTotal.Text = ""
                lblSchnittpreis.Text = ""
                lblGesamtTotalSonder.Text = ""
                lblSchnittpreisSonder.Text = ""

                If Not IsNothing(cKAT) Then
                    If Fl.IsLeerStr(cbKategorie.Text) = False Then
                        ' The category supplies services 1 to 3. The fourth service stays empty
                        ' after this test.
                        cKAT.GetKategorieLeistungen(cbKategorie.Text, unAnzPersonenX.Value)
                        tbTagesleistung1.Text = cKAT.Leistung1
                        tbTagesleistung2.Text = cKAT.Leistung2
                        tbTagesleistung3.Text = cKAT.Leistung3
                    End If
                    ' Persons are compared with the category's occupancy, Belegung 2 for example:
                    ' 0 becomes 2, 1 gives message 35 and stays 1, 3 is cut to 2.
                    If unAnzPersonenX.Value = 0 Then
                        unAnzPersonenX.Value = cKAT.Belegung
                    ElseIf unAnzPersonenX.Value < cKAT.Belegung Then
                        Call Mel.Message(35)
                    Else
                        unAnzPersonenX.Value = cKAT.Belegung
                    End If
                End If

                ' The flag is cleared and the tested category recorded, so the same category is
                ' not tested again until something sets the flag.
                ptest.Kategorie = False
                Ftest.Kategorie = cbKategorie.Text
            End If

            If ptest.Zimmer = True Then
                'ZIMMER TESTEN
                If Fl.IsLeerStr(cbKategorie.Text) = False Or Fl.IsLeerStr(tbZimmerNr.Text) = False Then
                    ' A category error mark is removed as soon as either room or category is set.
                    ErrorProvider1.SetError(cbKategorie, "")
                End If

                If Fl.IsLeerStr(tbZimmerNr.Text) = False Then
                    If Not IsNothing(cZT) Then
                        ' The room is tested for the guest's own dates, and the guest's ID is
                        ' passed along.
                        Dim test As Integer = cZT.IstZimmerFrei(tbZimmerNr.Text, dtpAnreise.Value, dtpAbreise.Value, cGs.GastID)
                        ' Partly or fully booked rooms ask (messages 28 and 29). Yes keeps the
                        ' room and takes its category, No empties it and aborts. An error or a
                        ' room full for the whole stay empties it and aborts. A free room sets the
                        ' category.
                        Select Case test
                            Case ClsReservZimmerTest.Zimmerstatus.Teilbelegt
                                If Mel.Message(28) <> MessageReturn.YES Then
                                    tbZimmerNr.Text = ""
                                    Abbrechen = True
                                Else
                                    cbKategorie.Text = cZT.Kategorie
                                End If
                            Case ClsReservZimmerTest.Zimmerstatus.Belegt
                                If Mel.Message(29) <> MessageReturn.YES Then
                                    tbZimmerNr.Text = ""
                                    Abbrechen = True
                                Else
                                    cbKategorie.Text = cZT.Kategorie
                                End If
                            Case ClsReservZimmerTest.Zimmerstatus.Fehler
                                Call Mel.Message(90)
                                tbZimmerNr.Text = ""
                                Abbrechen = True
                            Case ClsReservZimmerTest.Zimmerstatus.VollBelegt
                                Call Mel.Message(89)
                                tbZimmerNr.Text = ""
                                Abbrechen = True
                            Case ClsReservZimmerTest.Zimmerstatus.Frei
                                cbKategorie.Text = cZT.Kategorie
                        End Select
                        ' The room's beds limit persons by the same rule as the category occupancy
                        ' above. A room with 0 beds leaves the person count alone.
                        If cZT.Betten > 0 Then
                            If unAnzPersonenX.Value = 0 Then
                                unAnzPersonenX.Value = cZT.Betten
                            ElseIf unAnzPersonenX.Value < cZT.Betten Then
                                Call Mel.Message(35)
                            Else
                                unAnzPersonenX.Value = cZT.Betten
                            End If
                        End If
                    End If
                End If
                ptest.Zimmer = False
                Ftest.Zimmer = tbZimmerNr.Text
            End If

            ' The arrival test keeps the nights and moves the departure: arrival on day 5 with 3
            ' nights gives departure on day 8. Fewer than one night becomes one.
            If ptest.Anreise = True Then

                'Ankunfstag
                If unNaechteX.Value < 1 Then
                    unNaechteX.Value = 1
                End If
                dtpAbreise.Value = DateAdd(DateInterval.Day, unNaechteX.Value, dtpAnreise.Value)
                SetzeWochentagname()

                'ANREISE TESTEN

                If dtpAnreise.Value < cnf.Arbeitsdatum Then
                    Mel.Variablele_1 = dtpAnreise.Value.ToLongDateString
                    Call Mel.Message(15)
                End If

                ' The option date is checked after the arrival is settled, so it is tested against
                ' the new arrival.
                Call OptionsDatumTestGegenAnreise()

                ptest.Anreise = False
                Ftest.Anreise = dtpAnreise.Value
            End If

            ' More than 100 nights asks for confirmation (message 17 with the number). Declining
            ' aborts, but the departure is still moved to match the nights below.
            If ptest.Naechte = True Then
                'NÄCHTE TESTEN
                If unNaechteX.Value > 100 Then
                    'Zahl zu hoch?
                    Mel.Variablele_1 = unNaechteX.Value.ToString
                    If Mel.Message(17) = MessageReturn.YES Then
                    Else
                        Abbrechen = True
                    End If
                End If
                dtpAbreise.Value = DateAdd(DateInterval.Day, unNaechteX.Value, dtpAnreise.Value)
                SetzeWochentagname()
                ptest.Naechte = False
                Ftest.Naechte = unNaechteX.Value
            End If

            ' The departure test keeps the dates and derives the nights. Arrival and departure on
            ' day 9 give 0, which becomes 1 with message 16, and the departure moves to day 10.
            If ptest.Abreise = True Then
                'AbreiseTesten
                unNaechteX.Value = DateDiff(DateInterval.Day, dtpAnreise.Value, dtpAbreise.Value)
                If unNaechteX.Value < 1 Then
                    unNaechteX.Value = 1
                    Mel.Message(16)
                    dtpAbreise.Value = DateAdd(DateInterval.Day, unNaechteX.Value, dtpAnreise.Value)
                End If
                SetzeWochentagname()
                ptest.Abreise = False
                Ftest.Abreise = dtpAbreise.Value
            End If

            ' With a room or a category the count is raised to at least 1. Without both, and with
            ' persons entered, a room free for the whole stay is searched. With neither and no
            ' persons the count stays 0.
            If ptest.Personen = True Then
                ''PERSONENZAHL TESTEN
                If Fl.IsLeerStr(tbZimmerNr.Text) = False Or Fl.IsLeerStr(cbKategorie.Text) = False Then
                    If unAnzPersonenX.Value < 1 Then
                        unAnzPersonenX.Value = 1
                    End If
                    ptest.Personen = False
                    Ftest.Personen = unAnzPersonenX.Value
                ElseIf Fl.IsLeerStr(tbZimmerNr.Text) = True And Fl.IsLeerStr(cbKategorie.Text) = True And unAnzPersonenX.Value > 0 Then
                    'Zimmersuche starten
                    'Hiernach: sowohl Kategorie als auch Zimmer-Nr. frei!!!!!
                    Dim zm As New ClsAutoZimmer
                    zm.NurDurchgehendFrei = True
                    Dim nzm As String = zm.GetAutozimmer(dtpAnreise.Value, dtpAbreise.Value, cGs.GastID, CInt(unAnzPersonenX.Value))
                    If nzm <> "" Then
                        ' The room found here is not room-tested in this run, because the room
                        ' test comes earlier. Only the category of the found room is taken.
                        tbZimmerNr.Text = nzm
                        cbKategorie.Text = zm.GefundeneKategorie
                    Else
                        Mel.Variablele_1 = unAnzPersonenX.Value.ToString
                        Mel.Message(37)
                    End If

                    zm = Nothing
                Else
                    unAnzPersonenX.Value = 0
                End If

                'PERSONENZAHL TESTEN ENDE
                ptest.Personen = False
                Ftest.Personen = unAnzPersonenX.Value
            End If

            ' Prices are worked out when a category or a price list is set. Without both, the
            ' service and total labels keep their content.
            If ptest.Preise = True Then
                ''PREISE FINDEN

                If Fl.IsLeerStr(cbKategorie.Text) = False Or Fl.IsLeerStr(_2cbPreisliste.Text) = False Then

                    Dim Sonderpreissatz As Boolean = False
                    Dim Gesamt_Schnittpreis As Decimal = 0
                    Dim Gesamt_Schnittpreis_Sonder As Decimal = 0
                    Dim PreissatzGefunden As Boolean = False

                    ' Per-person prices multiply by persons, so 0 would zero the sums. At least
                    ' one person is assumed.
                    If unAnzPersonenX.Value = 0 Then
                        unAnzPersonenX.Value = 1
                    End If

                    Dim Schnittpreis1 As Decimal
                    Dim Schnittpreis2 As Decimal
                    Dim Schnittpreis3 As Decimal
                    Dim Schnittpreis4 As Decimal

                    Dim Summe1 As Decimal
                    Dim Summe2 As Decimal
                    Dim Summe3 As Decimal
                    Dim Summe4 As Decimal

                    Dim SummeSonder1 As Decimal
                    Dim SummeSonder2 As Decimal
                    Dim SummeSonder3 As Decimal
                    Dim SummeSonder4 As Decimal

                    '1.LEISTUNG VORBEREITEN

                    If tbTagesleistung1.Text.Length > 0 Then
                        If unAnzahl1X.Value = 0 Then
                            unAnzahl1X.Value = 1
                        End If

                        Dim cPL As New clsPreisFindung(dtpAnreise.Value, dtpAbreise.Value, tbTagesleistung1.Text, _2cbPreisliste.Text, cbKategorie.Text, unAnzPersonenX.Value)
                        ' Status 0 means a price was found. Any other status goes to
                        ' FehlermeldungenAusPreisfindung, and the row is emptied afterwards.
                        If cPL.Status = 0 Then
                            PreissatzGefunden = True
                            'PREIS VORHANDEN HIER WEITER MACHEN
                            If cPL.IsSonderPreis = True Then
                                unRabattGast.Value = 0
                                RabattText()
                                unEpreis1.BackColor = Color.Yellow
                                lblSonderpreis.ForeColor = Color.Red
                            Else
                                lblSonderpreis.ForeColor = Color.Black
                                unEpreis1.BackColor = System.Drawing.SystemColors.Window
                            End If
                            ' With no own price entered, the special average goes into the own
                            ' price field. The sums below then count this service as a special
                            ' price.
                            If unEpreis1X.Value = 0 Then
                                If cPL.IsSonderPreis = True Then
                                    unEpreis1X.Value = cPL.SchnittpreisSonder
                                End If
                            End If

                            Schnittpreis1 = cPL.Schnittpreis + cPL.SchnittpreisArrangement

                            'SCHNITTPREIS UM RABATT VERÄNDERN!
                            If unRabattGast.Value > 0 And cPL.RabattErlaubt = True Then
                                Dim dc As Decimal = Schnittpreis1 * unRabattGast.Value / 100
                                Schnittpreis1 = Schnittpreis1 - dc
                                lblSchnittPreis1.Text = FormatCurrency(Schnittpreis1)
                            Else
                                lblSchnittPreis1.Text = FormatCurrency(Schnittpreis1)
                            End If

                            If cPL.ArrangementGesamtPreis <> 0 Then
                                lblAr1.Text = "X"
                            Else
                                lblAr1.Text = ""
                            End If
                            ' A fixed price empties and locks the own price field and colours the
                            ' average orange. Otherwise the field is unlocked only when IsRabatt
                            ' is False.
                            If cPL.FixPreis = True Then
                                unEpreis1.Enabled = False
                                unEpreis1.Text = ""
                                lblSchnittPreis1.BackColor = Color.Orange
                            Else
                                If IsRabatt = False Then
                                    unEpreis1.Enabled = True
                                End If
                                lblSchnittPreis1.BackColor = lblt1.BackColor
                            End If

                            ' Per person: count × average × persons, for example 1 × 90 × 2 = 180.
                            ' An own price of 70 gives a special sum of 1 × 70 × 2 = 140 and marks
                            ' the special set. Without an own price the special sum equals the
                            ' normal one.
                            If cPL.ProPerson = True Then
                                lblPP1.Text = "X"
                                If cPL.EinalBuchen = True Then
                                    lblEB1.Text = "X"
                                    lblt1.Text = ""
                                Else
                                    lblEB1.Text = ""
                                    lblt1.Text = "X"
                                End If
                                Summe1 = unAnzahl1X.Value * Schnittpreis1 * unAnzPersonenX.Value
                                If unEpreis1X.Value > 0 Then
                                    SummeSonder1 = unAnzahl1X.Value * unEpreis1X.Value * unAnzPersonenX.Value
                                    Sonderpreissatz = True
                                Else
                                    SummeSonder1 = Summe1
                                End If
                            Else
                                ' Not per person: count × average, and the own price is multiplied
                                ' by the count only.
                                Summe1 = unAnzahl1X.Value * Schnittpreis1
                                lblPP1.Text = ""
                                If cPL.EinalBuchen = True Then
                                    lblEB1.Text = "X"
                                    lblt1.Text = ""
                                Else
                                    lblEB1.Text = ""
                                    lblt1.Text = "X"
                                End If
                                If unEpreis1X.Value > 0 Then
                                    SummeSonder1 = unAnzahl1X.Value * unEpreis1X.Value
                                    Sonderpreissatz = True
                                Else
                                    SummeSonder1 = Summe1
                                End If
                            End If

                        Else
                            Call FehlermeldungenAusPreisfindung(cPL.Status, tbTagesleistung1.Text)
                        End If
                    End If
                    ' An empty or unpriced service is emptied in the mask, so TransGastInKlasse
                    ' stores nothing for it.
                    If PreissatzGefunden = False Then
                        tbTagesleistung1.Text = ""
                        unAnzahl1.Text = ""
                        lblSchnittPreis1.Text = ""
                        unEpreis1.Text = ""
                        lblPP1.Text = ""
                        lblEB1.Text = ""
                        lblt1.Text = ""
                    End If
                    ' The flag is reset before each further service, so one found price does not
                    ' count for the next row.
                    PreissatzGefunden = False
                    '2.LEISTUNG VORBEREITEN

                    If tbTagesleistung2.Text.Length > 0 Then
                        If unAnzahl2X.Value = 0 Then
                            unAnzahl2X.Value = 1
                        End If

                        ' Services 2 to 4 follow service 1 except for the special price check. A
                        ' special price here neither clears the discount nor fills the own price
                        ' field.
                        Dim cPL As New clsPreisFindung(dtpAnreise.Value, dtpAbreise.Value, tbTagesleistung2.Text, _2cbPreisliste.Text, cbKategorie.Text, unAnzPersonenX.Value)

                        If cPL.Status = 0 Then
                            PreissatzGefunden = True
                            'PREIS VORHANDEN HIER WEITER MACHEN
                            Schnittpreis2 = cPL.Schnittpreis + cPL.SchnittpreisArrangement

                            'SCHNITTPREIS UM RABATT VERÄNDERN!
                            If unRabattGast.Value > 0 And cPL.RabattErlaubt = True Then
                                Dim dc As Decimal = Schnittpreis2 * unRabattGast.Value / 100
                                Schnittpreis2 = Schnittpreis2 - dc
                                lblSchnittPreis2.Text = FormatCurrency(Schnittpreis2)
                            Else
                                lblSchnittPreis2.Text = FormatCurrency(Schnittpreis2)
                            End If


                            If cPL.ArrangementGesamtPreis <> 0 Then
                                lblAr2.Text = "X"
                            Else
                                lblAr2.Text = ""
                            End If

                            If cPL.FixPreis = True Then
                                unEpreis2.Enabled = False
                                unEpreis2.Text = ""
                                lblSchnittPreis2.BackColor = Color.Orange
                            Else
                                If IsRabatt = False Then
                                    unEpreis2.Enabled = True
                                End If
                                lblSchnittPreis2.BackColor = lblT2.BackColor
                            End If

                            If cPL.ProPerson = True Then
                                lblPP2.Text = "X"
                                If cPL.EinalBuchen = True Then
                                    lblEB2.Text = "X"
                                    lblT2.Text = ""
                                Else
                                    lblEB2.Text = ""
                                    lblT2.Text = "X"
                                End If
                                Summe2 = unAnzahl2X.Value * Schnittpreis2 * unAnzPersonenX.Value
                                If unEpreis2X.Value > 0 Then
                                    SummeSonder2 = unAnzahl2X.Value * unEpreis2X.Value * unAnzPersonenX.Value
                                    Sonderpreissatz = True
                                Else
                                    SummeSonder2 = Summe2
                                End If
                            Else
                                Summe2 = unAnzahl2X.Value * Schnittpreis2
                                lblPP2.Text = ""
                                If cPL.EinalBuchen = True Then
                                    lblEB2.Text = "X"
                                    lblT2.Text = ""
                                Else
                                    lblEB2.Text = ""
                                    lblT2.Text = "X"
                                End If
                                If unEpreis2X.Value > 0 Then
                                    SummeSonder2 = unAnzahl2X.Value * unEpreis2X.Value
                                    Sonderpreissatz = True
                                Else
                                    SummeSonder2 = Summe2
                                End If
                            End If

                        Else
                            Call FehlermeldungenAusPreisfindung(cPL.Status, tbTagesleistung2.Text)
                        End If
                    End If

                    ' An unpriced second service is emptied the same way as the first.
                    If PreissatzGefunden = False Then
                        tbTagesleistung2.Text = ""
                        unAnzahl2.Text = ""
                        lblSchnittPreis2.Text = ""
                        unEpreis2.Text = ""
                        lblPP2.Text = ""
                        lblEB2.Text = ""
                        lblT2.Text = ""
                    End If
                    PreissatzGefunden = False

                    '3.LEISTUNG VORBEREITEN

                    If tbTagesleistung3.Text.Length > 0 Then
                        If unAnzahl3X.Value = 0 Then
                            unAnzahl3X.Value = 1
                        End If

                        Dim cPL As New clsPreisFindung(dtpAnreise.Value, dtpAbreise.Value, tbTagesleistung3.Text, _2cbPreisliste.Text, cbKategorie.Text, unAnzPersonenX.Value)
                        If cPL.Status = 0 Then
                            PreissatzGefunden = True
                            'PREIS VORHANDEN HIER WEITER MACHEN
                            Schnittpreis3 = cPL.Schnittpreis + cPL.SchnittpreisArrangement

                            'SCHNITTPREIS UM RABATT VERÄNDERN!
                            If unRabattGast.Value > 0 And cPL.RabattErlaubt = True Then
                                Dim dc As Decimal = Schnittpreis3 * unRabattGast.Value / 100
                                Schnittpreis3 = Schnittpreis3 - dc
                                lblSchnittPreis3.Text = FormatCurrency(Schnittpreis3)
                            Else
                                lblSchnittPreis3.Text = FormatCurrency(Schnittpreis3)
                            End If

                            If cPL.ArrangementGesamtPreis <> 0 Then
                                lblAr3.Text = "X"
                            Else
                                lblAr3.Text = ""
                            End If

                            If cPL.FixPreis = True Then
                                unEpreis3.Enabled = False
                                unEpreis3.Text = ""
                                lblSchnittPreis3.BackColor = Color.Orange
                            Else
                                If IsRabatt = False Then
                                    unEpreis3.Enabled = True
                                End If
                                lblSchnittPreis3.BackColor = lblT3.BackColor
                            End If

                            If cPL.ProPerson = True Then
                                lblPP3.Text = "X"
                                If cPL.EinalBuchen = True Then
                                    lblEB3.Text = "X"
                                    lblT3.Text = ""
                                Else
                                    lblEB3.Text = ""
                                    lblT3.Text = "X"
                                End If
                                Summe3 = unAnzahl3X.Value * Schnittpreis3 * unAnzPersonenX.Value
                                If unEpreis3X.Value > 0 Then
                                    SummeSonder3 = unAnzahl3X.Value * unEpreis3X.Value * unAnzPersonenX.Value
                                    Sonderpreissatz = True
                                Else
                                    SummeSonder3 = Summe3
                                End If
                            Else
                                Summe3 = unAnzahl3X.Value * Schnittpreis3
                                lblPP3.Text = ""
                                If cPL.EinalBuchen = True Then
                                    lblEB3.Text = "X"
                                    lblT3.Text = ""
                                Else
                                    lblEB3.Text = ""
                                    lblT3.Text = "X"
                                End If
                                If unEpreis3X.Value > 0 Then
                                    SummeSonder3 = unAnzahl3X.Value * unEpreis3X.Value
                                    Sonderpreissatz = True
                                Else
                                    SummeSonder3 = Summe3
                                End If
                            End If

                        Else
                            Call FehlermeldungenAusPreisfindung(cPL.Status, tbTagesleistung3.Text)

                        End If
                    End If
                    ' An unpriced third service is emptied the same way.
                    If PreissatzGefunden = False Then
                        tbTagesleistung3.Text = ""
                        unAnzahl3.Text = ""
                        lblSchnittPreis3.Text = ""
                        unEpreis3.Text = ""
                        lblPP3.Text = ""
                        lblEB3.Text = ""
                        lblT3.Text = ""
                    End If
                    PreissatzGefunden = False
                    '4.LEISTUNG VORBEREITEN

                    If tbTagesleistung4.Text.Length > 0 Then
                        If unAnzahl4X.Value = 0 Then
                            unAnzahl4X.Value = 1
                        End If

                        Dim cPL As New clsPreisFindung(dtpAnreise.Value, dtpAbreise.Value, tbTagesleistung4.Text, _2cbPreisliste.Text, cbKategorie.Text, unAnzPersonenX.Value)
                        If cPL.Status = 0 Then
                            PreissatzGefunden = True
                            'PREIS VORHANDEN HIER WEITER MACHEN
                            Schnittpreis4 = cPL.Schnittpreis + cPL.SchnittpreisArrangement

                            'SCHNITTPREIS UM RABATT VERÄNDERN!
                            If unRabattGast.Value > 0 And cPL.RabattErlaubt = True Then
                                Dim dc As Decimal = Schnittpreis4 * unRabattGast.Value / 100
                                Schnittpreis4 = Schnittpreis4 - dc
                                lblSchnittPreis4.Text = FormatCurrency(Schnittpreis4)
                            Else
                                lblSchnittPreis4.Text = FormatCurrency(Schnittpreis4)
                            End If

                            If cPL.ArrangementGesamtPreis <> 0 Then
                                lblAr4.Text = "X"
                            Else
                                lblAr4.Text = ""
                            End If

                            If cPL.FixPreis = True Then
                                unEpreis4.Enabled = False
                                unEpreis4.Text = ""
                                lblSchnittPreis4.BackColor = Color.Orange
                            Else
                                If IsRabatt = False Then
                                    unEpreis4.Enabled = True
                                End If
                                lblSchnittPreis4.BackColor = lblT4.BackColor
                            End If

                            If cPL.ProPerson = True Then
                                lblPP4.Text = "X"
                                If cPL.EinalBuchen = True Then
                                    lblEB4.Text = "X"
                                    lblT4.Text = ""
                                Else
                                    lblEB4.Text = ""
                                    lblT4.Text = "X"
                                End If
                                Summe4 = unAnzahl4X.Value * Schnittpreis4 * unAnzPersonenX.Value
                                If unEpreis4X.Value > 0 Then
                                    SummeSonder4 = unAnzahl4X.Value * unEpreis4X.Value * unAnzPersonenX.Value
                                    Sonderpreissatz = True
                                Else
                                    SummeSonder4 = Summe4
                                End If
                            Else

                                Summe4 = unAnzahl4X.Value * Schnittpreis4
                                lblPP4.Text = ""
                                If cPL.EinalBuchen = True Then
                                    lblEB4.Text = "X"
                                    lblT4.Text = ""
                                Else
                                    lblEB4.Text = ""
                                    lblT4.Text = "X"
                                End If
                                If unEpreis4X.Value > 0 Then
                                    SummeSonder4 = unAnzahl4X.Value * unEpreis4X.Value
                                    Sonderpreissatz = True
                                Else
                                    SummeSonder4 = Summe4
                                End If
                            End If

                        Else
                            Call FehlermeldungenAusPreisfindung(cPL.Status, tbTagesleistung4.Text)
                        End If
                    End If
                    If PreissatzGefunden = False Then
                        tbTagesleistung4.Text = ""
                        unAnzahl4.Text = ""
                        lblSchnittPreis4.Text = ""
                        ' Only the fourth row also resets its orange fixed-price colour when it is
                        ' emptied.
                        lblSchnittPreis4.BackColor = lblT4.BackColor
                        unEpreis4.Text = ""
                        lblPP4.Text = ""
                        lblEB4.Text = ""
                        lblT4.Text = ""
                    End If

                    ' One own price anywhere moves the result to the special labels. Sums of 180
                    ' and 20 over 3 nights give 200 per night and 600 in all. The normal labels
                    ' are then left as they were. Without own prices the normal labels are filled
                    ' and the special labels are blanked.
                    If Sonderpreissatz = True Then
                        Gesamt_Schnittpreis_Sonder = SummeSonder1 + SummeSonder2 + SummeSonder3 + SummeSonder4
                        lblSchnittpreisSonder.Text = FormatCurrency(Gesamt_Schnittpreis_Sonder)
                        lblGesamtTotalSonder.Text = FormatCurrency(Gesamt_Schnittpreis_Sonder * unNaechteX.Value)
                    Else
                        Gesamt_Schnittpreis = Summe1 + Summe2 + Summe3 + Summe4
                        lblSchnittpreis.Text = FormatCurrency(Gesamt_Schnittpreis)
                        lblGesamtTotal.Text = FormatCurrency(Gesamt_Schnittpreis * unNaechteX.Value)
                        lblSchnittpreisSonder.Text = ""
                        lblGesamtTotalSonder.Text = ""
                    End If
                End If

            End If
        End If

        'ENDE
        mPlausiInArbeit = False
        ' Callers read True as a refused room or declined nights.
        Return Abbrechen

    End Function


    ''' <summary>Shows the reservation's own fields (booker data are loaded by LadeAdresseFirmaAusKlasse); the callers hold Vorbereitung until the guest is loaded too.</summary>
    Private Sub LadeReservierungAusKlasse()
        If IsNothing(cRS) Then Exit Sub
        ' The booker's address is loaded first. The reservation fields follow from the same
        ' object.
        LadeAdresseFirmaAusKlasse()
        With cRS
            ' An opened reservation is edited guest by guest; the UPDATE keeps its stored ReservArt.
            rbZimRes.Checked = True
            tbReservDurch.Text = .ReservDurch
            cbReservWie.Text = .ReservWie
            ' A date stored as MinDatum shows an empty resubmission field.
            udWiederVorlageX.Value = .Wiedervorlage
            chkDeposit.Checked = .Deposit
            chkDepositProzentBerechnen.Checked = .DepositInProzent
            unDepositProzentX.Value = .DepositProzent
            unDepositBetragX.Value = .DepositBetrag
            udDepositDatumX.Value = .DepositDatum
            ' The reservation's agent is shown here. LadeGastdatenAusKlasse shows the guest's
            ' agent, and whichever runs later is what the field keeps.
            cbVermittler.Text = .Vermittler
        End With
    End Sub

    ''' <summary>Takes the reservation's own fields and the booker (company tab) into cRS before it is saved.</summary>
    Private Sub TransReservierungInKlasse()
        With cRS
            ' A category reservation is stored as a group, and any other kind as normal.
            .ReservArt = If(rbKatRes.Checked, ResArten.Gruppe, ResArten.Normal)
            .ReservDurch = tbReservDurch.Text
            .ReservWie = cbReservWie.Text
            .Wiedervorlage = udWiederVorlageX.Value
            .Deposit = chkDeposit.Checked
            .DepositInProzent = chkDepositProzentBerechnen.Checked
            ' The number fields are converted to the types the reservation object holds, Single
            ' for the percentage and Decimal for the amount.
            .DepositProzent = CSng(unDepositProzentX.Value)
            .DepositBetrag = CDec(unDepositBetragX.Value)
            .DepositDatum = udDepositDatumX.Value
            .Vermittler = cbVermittler.Text
            .Kurzname = tbKurznameFirma.Text
            .Anrede = cbAnredeFirma.Text
            .Titel = cbTitelFirma.Text
            .Vorname = tbVornameFirma.Text
            .Name1 = tbName1Firma.Text
            .Name2 = tbName2Firma.Text
            .Strasse = tbStrasseFirma.Text
            ' Only the address, salutation and contact fields go to cRS. Remarks, partner, tax and
            ' mobile fields on the company tab are not taken here.
            .PLZ = tbPlzFirma.Text
            .Ort = tbOrtFirma.Text
            .Nation = cbNationFirma.Text
            .Land = cbLandFirma.Text
            .NationKurz = lblNationKurzFirma.Text
            .LandKurz = lblLandKurzFirma.Text
            .Briefanrede = TbBriefanredeFirma.Text
            .EMail = tbEMailFirma.Text
            .Telefon = tbTelefonFirma.Text
            .TeleFax = tbTelefaxFirma.Text
        End With
    End Sub

    ''' <summary>
    ''' The deposit from the percentage of the reservation's total price, when it is to be computed
    ''' (chkDepositProzentBerechnen): the saved guests' totals, and the total of a guest with services in
    ''' the mask (the special total where there is one, as TransGastInKlasse takes it).
    ''' </summary>
    Private Sub BerechneDepositBetrag()
        ' Nothing is computed when percentage computing is off or no reservation is loaded, and
        ' the entered amount stays.
        If Not chkDepositProzentBerechnen.Checked OrElse IsNothing(cRS) Then Exit Sub
        Dim Gesamt As Decimal = 0
        ' The guest in the mask is skipped among the saved guests, compared by reference, so his
        ' total is not counted twice. His current total comes from the labels below.
        For Each g As ClsGast In cRS.Guests
            If g IsNot cGS Then Gesamt += g.Gesamtpreis
        Next
        ' The mask guest counts only when the first service is filled. The special total is
        ' preferred, as TransGastInKlasse prefers it.
        If tbTagesleistung1.Text <> "" Then
            If IsNumeric(lblGesamtTotalSonder.Text) Then
                Gesamt += CDec(lblGesamtTotalSonder.Text)
            ElseIf IsNumeric(lblGesamtTotal.Text) Then
                Gesamt += CDec(lblGesamtTotal.Text)
            End If
        End If
        ' Saved totals of 600 and 400 with 30 % give 1000 × 30 / 100 = 300. The product goes
        ' through Fl.CommercialRound with 2 before it is shown.
        unDepositBetragX.Value = Fl.CommercialRound(Gesamt * CDec(unDepositProzentX.Value) / 100D, 2)
    End Sub

    ''' <summary>The guests of the reservation, one line each (columns as Initialisieren sets them up); the last column holds the GastID.</summary>
    Private Sub FuelleListView()
        ' The list is rebuilt in one update, so it does not redraw once for each guest.
        LvReszeile.BeginUpdate()
        LvReszeile.Items.Clear()
        Dim Pos As Integer = 0
        For Each g As ClsGast In cRS.Guests
            ' Unsaved guests (ID 0) and entries of another kind are skipped. They cannot be
            ' reloaded through the GastID column.
            If g.GastID = 0 OrElse g.GastArt <> Gastarten.Gast Then Continue For
            ' Positions count only the listed guests, so they run 1, 2, 3 without gaps where
            ' entries were skipped.
            Pos += 1
            ' The column order must match the headers set up by Initialisieren. Index 9 holds the
            ' payer status as a number, and index 10 holds the GastID that LvReszeile_Click reads.
            LvReszeile.Items.Add(New ListViewItem(New String() {Pos.ToString, g.AktuelleKategorie, g.AktuellesZimmer, g.PersonenZahl.ToString,
                                 g.Kurzname, g.Infozeile, g.Anreise.ToShortDateString, g.Abreise.ToShortDateString, g.Preisliste,
                                 CInt(g.ZahlStatus).ToString, g.GastID.ToString}))
        Next
        LvReszeile.EndUpdate()
    End Sub

    ''' <summary>Empties the guest fields for the next guest (nation and state stay, with their short forms); MitZimmer also empties room and category.</summary>
    Private Sub FelderLeerGast(ByVal MitZimmer As Boolean)
        ' Both flags are raised so that emptying the fields sets off neither the checks nor a
        ' salutation rebuild. They end False, not at their earlier values.
        Vorbereitung = True
        NotBriefanredeTest = True
        For Each c As Control In New Control() {tbKurznameGast, cbAnredeGast, cbTitelGast, tbVornameGast, tbName1Gast, tbName2Gast, tbStrasseGast,
                                                tbPLZGast, tbOrtGast, tbBemerkungGast, tbTelefonGast, tbTelefaxGast, TbMobileGast, tbEmailGast, tbUrlGast,
                                                tbBriefanredeGast, tbPartnerVornameGast, tbPartnernameGast, tbSteuerNrGast, tbSteuerIDGast}
            c.Text = ""
        Next
        ' MinDatum is the empty value of the date fields.
        udGebdatGastX.Value = MinDatum
        udGebDatPartnerGastX.Value = MinDatum
        unRabattGast.Value = 0
        ' Without MitZimmer the room and category stay, so the next guest can share them.
        If MitZimmer Then
            tbZimmerNr.Text = ""
            cbKategorie.Text = ""
            ' The next guest's room and category are checked as new (Plausi_All, cbKategorie_SelectedIndexChanged).
            Ftest.Zimmer = ""
            Ftest.Kategorie = ""
        End If
        NotBriefanredeTest = False
        Vorbereitung = False
    End Sub

    ''' <summary>Empties the booker (company) fields; nation and state stay, with their short forms.</summary>
    Private Sub FelderLeerFirma(ByVal MitZimmer As Boolean)
        ' The same flags as FelderLeerGast, for the booker's fields.
        Vorbereitung = True
        NotBriefanredeTest = True
        For Each c As Control In New Control() {tbKurznameFirma, cbAnredeFirma, cbTitelFirma, tbVornameFirma, tbName1Firma, tbName2Firma, tbStrasseFirma,
                                                tbPlzFirma, tbOrtFirma, tbBemerkungFirma, tbTelefonFirma, tbTelefaxFirma, tbMobileFirma, tbEMailFirma, tbUrlFirma,
                                                TbBriefanredeFirma, tbPartnerVornameFirma, tbPartnerNameFirma, tbSteuerNrFirma, tbSteuerIDFirma}
            c.Text = ""
        Next
        udGebDatFirmaX.Value = MinDatum
        udGebDatPartnerFirmaX.Value = MinDatum
        unRabattFirma.Value = 0
        NotBriefanredeTest = False
        Vorbereitung = False
    End Sub

    ''' <summary>A guest booking for himself is also the booker: his address goes into the company fields.</summary>
    Private Sub UebertrageGastAdresseInFirma()
        tbKurznameFirma.Text = tbKurznameGast.Text
        cbAnredeFirma.Text = cbAnredeGast.Text
        cbTitelFirma.Text = cbTitelGast.Text
        tbVornameFirma.Text = tbVornameGast.Text
        tbName1Firma.Text = tbName1Gast.Text
        tbName2Firma.Text = tbName2Gast.Text
        tbStrasseFirma.Text = tbStrasseGast.Text
        tbPlzFirma.Text = tbPLZGast.Text
        tbOrtFirma.Text = tbOrtGast.Text
        ' Setting the nation text can raise cbNationFirma_SelectedIndexChanged, which empties the
        ' state. The state and both short forms are therefore copied after the nation.
        cbNationFirma.Text = cbNationGast.Text
        cbLandFirma.Text = cbLandGast.Text
        lblNationKurzFirma.Text = lblNationKurz.Text
        lblLandKurzFirma.Text = lblLandKurz.Text
        ' Only address, salutation, e-mail, phone and fax are copied. Mobile, remarks, partner and
        ' tax fields stay as they are.
        TbBriefanredeFirma.Text = tbBriefanredeGast.Text
        tbEMailFirma.Text = tbEmailGast.Text
        tbTelefonFirma.Text = tbTelefonGast.Text
        tbTelefaxFirma.Text = tbTelefaxGast.Text
    End Sub

    ''' <summary>The booker is also the guest (message 19, answer 1): the company address goes into the guest fields.</summary>
    Private Sub UebertrageFirmenAdresseInGast()
        tbKurznameGast.Text = tbKurznameFirma.Text
        cbAnredeGast.Text = cbAnredeFirma.Text
        cbTitelGast.Text = cbTitelFirma.Text
        tbVornameGast.Text = tbVornameFirma.Text
        tbName1Gast.Text = tbName1Firma.Text
        tbName2Gast.Text = tbName2Firma.Text
        tbStrasseGast.Text = tbStrasseFirma.Text
        tbPLZGast.Text = tbPlzFirma.Text
        tbOrtGast.Text = tbOrtFirma.Text
        ' The guest nation is set before the state and the short forms for the same reason as in
        ' UebertrageGastAdresseInFirma. The guest's nation handler would otherwise overwrite them.
        cbNationGast.Text = cbNationFirma.Text
        cbLandGast.Text = cbLandFirma.Text
        lblNationKurz.Text = lblNationKurzFirma.Text
        lblLandKurz.Text = lblLandKurzFirma.Text
        tbBriefanredeGast.Text = TbBriefanredeFirma.Text
        tbEmailGast.Text = tbEMailFirma.Text
        tbTelefonGast.Text = tbTelefonFirma.Text
        tbTelefaxGast.Text = tbTelefaxFirma.Text
    End Sub

End Class
