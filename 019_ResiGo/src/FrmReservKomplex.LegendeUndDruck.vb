' Holds the parts of the complex reservation form that show price-finding errors, weekday labels,
' the guest and company history tabs, the registration-form, e-mail and print actions, record
' locking, discount syncing, e-mail checks and intermediary syncing. Meldeschein, OutLook and
' Drucken all start the same way: an unsaved reservation is saved first through
' SpeichernReservierung, and the action goes on only if that succeeds. The lock key taken by
' SatztSperren is kept in mSperrReservierung until SatzFreigeben releases it. Static flags keep
' mirrored controls from re-entering their own handlers, and Vorbereitung silences the discount
' handlers while the form is being refilled.
Partial Class FrmReservKomplex
    Inherits System.Windows.Forms.Form
#Region "Private Deklarationen"
#End Region

    ''' <summary>
    ''' Turns a price-finding status into a user message with the service name as first variable. A
    ''' positive status also becomes the second variable and shows message 46, so status 3 sets
    ''' Variablele_2 to "3". Statuses -1, -2 and -3 show messages 47, 48 and 49. Zero or anything
    ''' below -3 shows nothing, though Variablele_1 is still set.
    ''' </summary>
    Private Sub FehlermeldungenAusPreisfindung(Status As Integer, Leistung As String)
        With Mel
            .Variablele_1 = Leistung
            Select Case Status
                Case Is > 0
                    .Variablele_2 = Status.ToString
                    .Message(46)
                Case -1
                    .Message(47)
                Case -2
                    .Message(48)
                Case -3
                    .Message(49)
            End Select
        End With
    End Sub
    Private Sub SetzeWochentagname()
        ' Weekday and WeekdayName must use the same first day (Sunday) so the 1..7 index maps back
        ' to the right name; True asks for the abbreviated form.
        lblWotagAb.Text = WeekdayName(Weekday(dtpAbreise.Value, FirstDayOfWeek.Sunday), True, FirstDayOfWeek.Sunday)
        lblWoTagAn.Text = WeekdayName(Weekday(dtpAnreise.Value, FirstDayOfWeek.Sunday), True, FirstDayOfWeek.Sunday)

    End Sub
#Region "Reiter Historie/Legende"
    ''' <summary>
    ''' Fills the guest legend tab from a ClsGastLegende built from the guest's Kurzname: arrivals,
    ''' nights and revenue, each as total, current year and previous year. Without a loaded guest
    ''' (cGS is Nothing), the tab keeps whatever it showed before.
    ''' </summary>
    Private Sub LegendeGast()
        If cGS IsNot Nothing Then
            Dim Leg As New ClsGastLegende(cGS.Kurzname)
            With Leg
                lblAnreisenTotal.Text = .AnzahlAnreisen.ToString
                lblAnreisenLfd.Text = .AnzahlAnreisenLfdJahr.ToString
                lblAnreisenLast.Text = .AnzahlAnreisenVorJahr.ToString

                AnzOverTotal.Text = .AnzahlTageTotal.ToString
                AnzOverLast.Text = .AnzahlTageVorJahr.ToString
                AnzOverLfd.Text = .AnzahlTageLfdJahr.ToString

                lblUmsatzTotal.Text = FormatCurrency(.UmsatzTotal)
                lblUmsatzTotalLfd.Text = FormatCurrency(.UmsatzLfdJahr)
                lblUmsatzTotalLast.Text = FormatCurrency(.UmsatzVorJahr)
            End With
            ' When the history has no entries, the list view is cleared but not refilled.
            lvHistorieGast.Items.Clear()
            If Leg.Legende.Count > 0 Then
                With lvHistorieGast
                    ' BeginUpdate stops the list view repainting for each added row until
                    ' EndUpdate.
                    .BeginUpdate()
                    .Items.Clear()
                    For Each hist As ClsHistorie In Leg.Legende
                        ' Each history entry becomes one row whose sub-items must match the column
                        ' order: arrival, departure, room, reservation number, persons, average
                        ' price, cancellation text, cancellation reason.
                        With .Items.Add(hist.Anreise.ToShortDateString)
                            ' Cancelled stays are drawn in red so they stand out from real visits.
                            If hist.Storniert = True Then
                                .ForeColor = Drawing.Color.Red
                            End If
                            .SubItems.Add(hist.Abreise.ToShortDateString)
                            .SubItems.Add(hist.AbreiseZimmer)
                            .SubItems.Add(hist.ReservierungsNr)
                            .SubItems.Add(hist.AnzahlPersonen.ToString)
                            .SubItems.Add(FormatCurrency(hist.Schnittpreis))
                            .SubItems.Add(hist.StorniertAmString)
                            .SubItems.Add(hist.StornoGrund)

                        End With
                    Next
                    .EndUpdate()
                End With
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same as LegendeGast, but for the Kurzname of cRS and the company controls and list view;
    ''' with cRS Nothing nothing is refreshed.
    ''' </summary>
    Private Sub LegendeFirma()
        If cRS IsNot Nothing Then
            Dim Leg As New ClsGastLegende(cRS.Kurzname)
            With Leg
                lblAnreisenTotalFirma.Text = .AnzahlAnreisen.ToString
                lblAnreisenLfdFirma.Text = .AnzahlAnreisenLfdJahr.ToString
                lblAnreisenLastFirma.Text = .AnzahlAnreisenVorJahr.ToString

                AnzOverTotalFirma.Text = .AnzahlTageTotal.ToString
                AnzOverLastFirma.Text = .AnzahlTageVorJahr.ToString
                AnzOverLfdFirma.Text = .AnzahlTageLfdJahr.ToString

                lblUmsatzTotalFirma.Text = FormatCurrency(.UmsatzTotal)
                lblUmsatzTotalLfdFirma.Text = FormatCurrency(.UmsatzLfdJahr)
                lblUmsatzTotalLastFirma.Text = FormatCurrency(.UmsatzVorJahr)
            End With
            lvHistorieFirma.Items.Clear()
            If Leg.Legende.Count > 0 Then
                lvHistorieFirma.BeginUpdate()
                lvHistorieFirma.Items.Clear()
                For Each hist As ClsHistorie In Leg.Legende
                    With lvHistorieFirma.Items.Add(hist.Anreise.ToShortDateString)
                        If hist.Storniert = True Then
                            .ForeColor = Drawing.Color.Red
                        End If
                        .SubItems.Add(hist.Abreise.ToShortDateString)
                        .SubItems.Add(hist.AbreiseZimmer)
                        .SubItems.Add(hist.ReservierungsNr)
                        .SubItems.Add(hist.AnzahlPersonen.ToString)
                        .SubItems.Add(FormatCurrency(hist.Schnittpreis))
                        .SubItems.Add(hist.StorniertAmString)
                        .SubItems.Add(hist.StornoGrund)

                    End With
                Next
                lvHistorieFirma.EndUpdate()
            End If
        End If
    End Sub
#End Region
#Region "Buttons Outlook/Drucken/Meldeschein"
    ''' <summary>
    ''' Opens the registration form for the current guest and afterwards reloads the reservation if
    ''' it was saved during this call.
    ''' </summary>
    Private Sub Meldeschein()
        Dim Inorder As Boolean = True
        ' The guest is captured before saving so its GastID can still be used after cGS is
        ' replaced below.
        Dim gS As ClsGast = cGS
        Dim ResiNr As String = ""
        ' Only a save made here fills ResiNr; a reservation that was already saved goes straight
        ' to the form, and the later reload is skipped because ResiNr stays empty.
        If Not IsGepeichert Then
            If SpeichernReservierung() = True Then
                If cRS.ReservierungsNr <> "" Then
                    ResiNr = cRS.ReservierungsNr
                    Inorder = True
                Else
                    Inorder = False
                End If
            Else
                Inorder = False
            End If
        End If
        If Inorder = True Then
            ' Only a guest that already has a database ID (GastID > 0) can get a registration
            ' form.
            If gS.GastID > 0 Then
                If New FrmMeldeschein().StarteMeldeschein(gS) = True Then
                    If ResiNr <> "" Then
                        ' Vorbereitung stays True while the controls are refilled, so handlers
                        ' such as the discount TextChanged events do not react to the loading.
                        Vorbereitung = True
                        cRS = New ClsReservierung(ResiNr, True, False)
                        Me.Text = String.Concat(Texte(7), " ", cRS.ReservierungsNr)
                        LadeReservierungAusKlasse()
                        FuelleListView()
                        ' Picks the guest again by ID out of the freshly loaded reservation so cGS
                        ' points at the new object, not the one from before the reload.
                        cGS = cRS.Guests.GetGast(gS.GastID)
                        LadeGastdatenAusKlasse()
                        Vorbereitung = False
                    End If
                End If
            End If
        End If
        gS = Nothing
    End Sub
    ''' <summary>
    ''' Sends the confirmation by mail after saving, then releases the lock and closes the form.
    ''' </summary>
    Private Sub OutLook()
        Dim Inorder As Boolean = True
        ' Moving focus away from the active control lets its Validating handlers, such as the
        ' e-mail checks, run before saving.
        Me.ToolStrip1.Focus()
        If Not IsGepeichert Then
            If SpeichernReservierung() = True Then
                Inorder = True
            Else
                Inorder = False
            End If
        End If
        If Inorder = True Then
            If cRS.ReservierungsNr <> "" Then
                Dim frmO As New FrmOutLook
                ' A True result means the dialog was confirmed; the company address fields are
                ' then refreshed from cRS.
                If frmO.StarteBestaetigung(cRS.ReservierungsNr) = True Then
                    If cRS IsNot Nothing Then
                        With cRS
                            cbAnredeFirma.Text = .Anrede
                            cbTitelFirma.Text = .Titel
                            cbNationFirma.Text = .Nation
                            cbLandFirma.Text = .Land
                            tbVornameFirma.Text = .Vorname
                            tbName1Firma.Text = .Name1
                            tbName2Firma.Text = .Name2
                            tbStrasseFirma.Text = .Strasse
                            tbPlzFirma.Text = .PLZ
                            tbOrtFirma.Text = .Ort
                            lblNationKurzFirma.Text = .NationKurz
                            lblLandKurzFirma.Text = .LandKurz
                            TbBriefanredeFirma.Text = .Briefanrede
                            tbEMailFirma.Text = .EMail
                        End With
                    End If
                    ' Send mode is 0 by default, 1 when OutLookSofort is set and 2 when smtp is
                    ' set; smtp wins, so both set gives 2.
                    Dim outlook As Integer
                    If frmO.OutLookSofort Then
                        outlook = 1
                    Else
                        outlook = 0
                    End If
                    If frmO.smtp Then
                        outlook = 2
                    End If
                    ' The dialog's choices are read into locals before it is closed.
                    Dim Einleitung As String = frmO.Einleitung
                    Dim Schluss As String = frmO.SchlussText
                    Dim einzel As Boolean = frmO.Einzelleistung
                    Dim papier As Boolean = frmO.smtp
                    frmO.Close()
                    ' The lock is released before the form hides and SendMail runs, and the form
                    ' closes after SendMail returns, whatever the mail step did.
                    SatzFreigeben()
                    Me.Hide()
                    ' DoEvents lets the hide be processed before SendMail runs.
                    Application.DoEvents()
                    With New clsOutLook
                        .SendMail(cRS.ReservierungsNr, outlook, Einleitung, Schluss, einzel)
                    End With
                    Me.Close()
                Else
                    frmO.Close()

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves if needed, opens the confirmation dialog for the reservation number, then refreshes
    ''' the company address fields from cRS and closes the dialog.
    ''' </summary>
    Private Sub Drucken(vorschau As Boolean)
        Dim Inorder As Boolean = True
        Me.ToolStrip1.Focus()
        If Not IsGepeichert Then
            If SpeichernReservierung() = True Then
                Inorder = True
            Else
                Inorder = False
            End If
        End If
        If Inorder = True Then
            If cRS.ReservierungsNr <> "" Then
                Dim frmB As New FrmBestaetigung
                frmB.StarteBestaetigung(cRS.ReservierungsNr)
                If cRS IsNot Nothing Then
                    With cRS
                        cbAnredeFirma.Text = .Anrede
                        cbTitelFirma.Text = .Titel
                        cbNationFirma.Text = .Nation
                        cbLandFirma.Text = .Land
                        tbVornameFirma.Text = .Vorname
                        tbName1Firma.Text = .Name1
                        tbName2Firma.Text = .Name2
                        tbStrasseFirma.Text = .Strasse
                        tbPlzFirma.Text = .PLZ
                        tbOrtFirma.Text = .Ort
                        lblNationKurzFirma.Text = .NationKurz
                        lblLandKurzFirma.Text = .LandKurz
                        TbBriefanredeFirma.Text = .Briefanrede
                        tbEMailFirma.Text = .EMail
                    End With
                End If
                frmB.Close()
            End If
        End If
    End Sub
    Private Sub tcGast_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles tcGast.SelectedIndexChanged
        ' The guest legend is rebuilt each time its tab is selected, with tab layout suspended
        ' during the fill.
        If Me.tcGast.SelectedTab.Tag Is "legende" Then
            Me.tcGast.SuspendLayout()
            LegendeGast()
            Me.tcGast.ResumeLayout()
        End If
    End Sub
    Private Sub tcFirma_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles tcFirma.SelectedIndexChanged
        ' Same as the guest tab, for the company legend.
        If Me.tcFirma.SelectedTab.Tag Is "legende" Then
            Me.tcFirma.SuspendLayout()
            LegendeFirma()
            Me.tcFirma.ResumeLayout()
        End If
    End Sub
#End Region
#Region "Reservierung sperren/freigeben"
    ''' <summary>
    ''' Locks the whole reservation under a key made of Cnf.CID followed by the reservation number,
    ''' so CID "01" and number "4711" give "014711". Only on success is the key kept in
    ''' mSperrReservierung for SatzFreigeben.
    ''' </summary>
    Private Function SatztSperren() As Boolean
        Dim ssatz As String = Cnf.CID + cRS.ReservierungsNr
        If cSperr.DarfIch("RESERV", "TOTAL", ssatz, True) = True Then
            mSperrReservierung = ssatz
            Return True
        Else
            Return False
        End If

    End Function
    Private Sub SatzFreigeben()
        ' The static flag blocks a nested call while a release is running, and clearing
        ' mSperrReservierung makes any later call do nothing until a new lock is taken.
        Static locked As Boolean
        If Not locked Then
            locked = True
            If mSperrReservierung <> "" Then
                cSperr.Freigeben("RESERV", "TOTAL", mSperrReservierung)
                mSperrReservierung = ""
            End If
            locked = False
        End If
    End Sub
#End Region
#Region "Rabatt Gast/Firma"
    ''' <summary>
    ''' A company discount outside 0–100 is reset to 0. It is copied to the guest discount only when
    ''' that is still 0, so a guest discount entered by hand is kept. The static flag stops this
    ''' handler re-entering itself when it changes the value.
    ''' </summary>
    Private Sub unRabattFirma_TextChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles unRabattFirma.TextChanged
        Static IsRabattFlag As Boolean
        If Not Vorbereitung AndAlso Not IsRabattFlag Then
            IsRabattFlag = True
            If unRabattFirma.Value > 100 Or unRabattFirma.Value < 0 Then
                unRabattFirma.Value = 0
            End If
            If unRabattGast.Value = 0 Then
                unRabattGast.Value = unRabattFirma.Value
                RabattText()
                Plausibilitaet()
            End If
            IsRabattFlag = False
        End If
    End Sub
    Private Sub unRabattGast_TextChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles unRabattGast.TextChanged
        Static IsGastFlag As Boolean
        ' A guest discount outside 0–100 is reset to 0, after which the label and the plausibility
        ' check are refreshed; the static flag blocks re-entry from that reset.
        If Not Vorbereitung AndAlso Not IsGastFlag Then
            IsGastFlag = True
            If unRabattGast.Value > 100 Or unRabattGast.Value < 0 Then
                unRabattGast.Value = 0
            End If
            RabattText()
            Plausibilitaet()
            IsGastFlag = False
        End If
    End Sub
    ''' <summary>
    ''' With no guest discount the label is green, IsRabatt is False and the four unit-price fields
    ''' can be edited. Any other value sets IsRabatt, shows text 12 in red with XXX replaced by the
    ''' discount field's text, and locks those four price fields.
    ''' </summary>
    Private Sub RabattText()
        If unRabattGast.Value = 0.0 Then
            IsRabatt = False
            lblRabatt.ForeColor = Drawing.Color.Green
            lblRabatt.Text = Texte(13)
            unEpreis1.Enabled = True
            unEpreis2.Enabled = True
            unEpreis3.Enabled = True
            unEpreis4.Enabled = True
        Else
            IsRabatt = True
            lblRabatt.ForeColor = Drawing.Color.Red
            lblRabatt.Text = Texte(12).Replace("XXX", unRabattGast.Text)
            unEpreis1.Enabled = False
            unEpreis2.Enabled = False
            unEpreis3.Enabled = False
            unEpreis4.Enabled = False
        End If
    End Sub
#End Region
    Private Sub tbEmailGast_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbEmailGast.Validating
        ' An empty address is accepted. An invalid one shows text 14 and is cleared, while
        ' e.Cancel is left unset, so focus can still leave the field.
        If Not Fl.IsLeerStr(tbEmailGast.Text) Then
            If Fl.IsValidEmail(tbEmailGast.Text) Then
                ErrorProvider1.SetError(tbEmailGast, "")
            Else
                ErrorProvider1.SetError(tbEmailGast, Texte(14))
                tbEmailGast.Text = ""
            End If
        End If
    End Sub
    Private Sub tbEMailFirma_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbEMailFirma.Validating
        ' Same check as for the guest address, for the company address.
        If Not Fl.IsLeerStr(tbEMailFirma.Text) Then
            If Fl.IsValidEmail(tbEMailFirma.Text) Then
                ErrorProvider1.SetError(tbEMailFirma, "")
            Else
                ErrorProvider1.SetError(tbEMailFirma, Texte(14))
                tbEMailFirma.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the intermediary into the second combo box and looks up its price list; the static
    ''' flag stops this handler re-entering itself while that copy raises events.
    ''' </summary>
    Private Sub cbVermittler_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbVermittler.SelectedIndexChanged
        Static IsVermittler As Boolean
        If Not IsVermittler Then
            IsVermittler = True
            cbVermittler1.Text = cbVermittler.Text
            TestPreisliste(cbVermittler.Text)
            IsVermittler = False
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the handler above, copying the other way.
    ''' </summary>
    Private Sub cbVermittler1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbVermittler1.SelectedIndexChanged
        Static IsVermittler As Boolean
        If Not IsVermittler Then
            IsVermittler = True
            cbVermittler.Text = cbVermittler1.Text
            TestPreisliste(cbVermittler1.Text)
            IsVermittler = False
        End If
    End Sub

    ''' <summary>
    ''' If the intermediary has a price list assigned, that list is selected and the checkbox
    ''' ticked; an empty result leaves both as they were.
    ''' </summary>
    Private Sub TestPreisliste(Vermittler As String)
        Dim Preisliste As String = ""
        Preisliste = cKAT.TestPreislisteVermittler(Vermittler)
        If Preisliste <> "" Then
            _2cbPreisliste.Text = Preisliste
            _2CheckBox1.Checked = True
        End If
    End Sub

    Private Sub ToolStrip1_MouseHover(sender As System.Object, e As System.EventArgs) Handles ToolStrip1.MouseHover
        ' Keeps the control that was active before hovering, since focusing the tool strip takes
        ' focus from it.
        RettControll = Me.ActiveControl
        ToolStrip1.Focus()
    End Sub

    Private Sub tcReservierung_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles tcReservierung.SelectedIndexChanged
        ' The deposit amount is recalculated whenever the tab at index 1 is shown.
        If tcReservierung.SelectedIndex = 1 Then
            BerechneDepositBetrag()
        End If
    End Sub

    Private Sub FrmReservKomplex_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        ' The visibility check comes first because focusing a hidden control does nothing.
        If tbName1Gast.Visible Then
            tbName1Gast.Focus()
        End If
    End Sub

    Private Sub tbTagesleistung1_TextChanged(sender As System.Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Groups the stay values (dates, nights, room, category, price list, persons, number of rooms)
    ''' into a single value type, so assigning it copies all fields.
    ''' </summary>
    Friend Structure PlauFields
        Dim Anreise As Date
        Dim Abreise As Date
        Dim Naechte As Integer
        Dim Zimmer As String
        Dim Kategorie As String
        Dim Preisliste As String
        Dim Personen As Integer
        Dim AnzZimmer As Integer
    End Structure
    ''' <summary>
    ''' One Boolean per checked item of a stay, from option and deposit dates through to prices.
    ''' </summary>
    Friend Structure PlauFlags
        Dim OptionsDatum As Boolean
        Dim DepositDatum As Boolean
        Dim Naechte As Boolean
        Dim Abreise As Boolean
        Dim Anreise As Boolean
        Dim Zimmer As Boolean
        Dim ZimmerAnzahl As Boolean
        Dim FreieZimmer As Boolean
        Dim Preisliste As Boolean
        Dim Kategorie As Boolean
        Dim Personen As Boolean
        Dim Preise As Boolean
    End Structure

End Class
