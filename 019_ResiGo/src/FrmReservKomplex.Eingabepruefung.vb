' Validation handlers for the reservation form. Postal code or place entries are looked up through
' Plz and fill place, nation, state and their short labels. The option checkbox, option date and
' option days are kept in step, with the date always derived as arrival minus days. Birth dates
' are checked against the working date, and customer short names are resolved. Plausi_All compares
' edited controls with the Ftest snapshot, sets ptest flags, then runs Plausibilitaet.
' PlzBearbeitung is raised while a lookup writes the combos, so their change handlers do not
' refill lists or overwrite labels.
Imports System.ComponentModel

Partial Friend Class FrmReservKomplex
    Inherits System.Windows.Forms.Form

    'gebdat
    Private WithEvents udOptionsDatumX As clsInputDate
    'Zahlen
    Private WithEvents unOptionBisTageX As clsInputNum

    ''' <summary>
    ''' Runs only for a change the user made. While a lookup holds PlzBearbeitung, the nation is set
    ''' by the lookup itself. Otherwise the state list is refilled for the chosen nation, and the
    ''' short labels and state text are taken from Plz.
    ''' </summary>
    Private Sub cbNationGast_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbNationGast.SelectedIndexChanged
        If Not PlzBearbeitung Then
            Plz.SetComboBundesland(cbNationGast.Text, cbLandGast)
            lblNationKurz.Text = Plz.NationKurz
            cbLandGast.Text = Plz.Bundesland
            lblLandKurz.Text = Plz.BundeslandKurz
        End If
    End Sub

    'Kundeninformation holen
    Private Sub tbPlzGast_Validating(sender As Object, e As CancelEventArgs) Handles tbPLZGast.Validating
        ' The flag stays True until the end of the method. Assigning combo texts below can raise
        ' SelectedIndexChanged, and the flag stops those handlers from refilling the state list or
        ' replacing the labels with other values.
        PlzBearbeitung = True
        If Plz IsNot Nothing AndAlso Not Vorbereitung Then
            With Plz
                If .StartPlzOrt(tbPLZGast.Text) Then
                    tbOrtGast.Text = .Ort
                    cbNationGast.Text = .Nation
                    cbLandGast.Text = .Bundesland
                    lblNationKurz.Text = Plz.NationKurz
                    lblLandKurz.Text = Plz.BundeslandKurz

                    ' If the nation combo did not end up showing the looked-up nation after the
                    ' plain assignment, the state list is first rebuilt for that nation. Then
                    ' nation, state and both short labels are assigned again.
                    If cbNationGast.Text <> .Nation Then
                        .SetComboBundesland(.Nation, cbLandGast)
                        cbNationGast.Text = .Nation
                        cbLandGast.Text = .Bundesland
                        lblNationKurz.Text = Plz.NationKurz
                        lblLandKurz.Text = Plz.BundeslandKurz
                    End If  ' nation anders als kunden

                End If      ' starplz ort

            End With ' plzpruefen

        End If         ' pzoremptx nothing
        PlzBearbeitung = False
    End Sub

    Private Sub tbOrtGast_Validating(sender As Object, e As CancelEventArgs) Handles tbOrtGast.Validating
        PlzBearbeitung = True
        If Plz IsNot Nothing AndAlso Not Vorbereitung Then
            ' The reverse lookup from place to postal code runs only when the postal code is
            ' empty. An entered code keeps priority and is never overwritten by a match on the
            ' place name. With an empty code, StartPlzOrt receives "" plus the place, and on
            ' success it also fills tbPLZGast.
            If Fl.IsLeerStr(tbPLZGast.Text) Then
                With Plz
                    If .StartPlzOrt("", tbOrtGast.Text) Then
                        tbPLZGast.Text = .Plz
                        tbOrtGast.Text = .Ort
                        cbNationGast.Text = .Nation
                        cbLandGast.Text = .Bundesland
                        lblNationKurz.Text = Plz.NationKurz
                        lblLandKurz.Text = Plz.BundeslandKurz

                        If cbNationGast.Text <> .Nation Then
                            .SetComboBundesland(.Nation, cbLandGast)
                            cbNationGast.Text = .Nation
                            cbLandGast.Text = .Bundesland
                            lblNationKurz.Text = Plz.NationKurz
                            lblLandKurz.Text = Plz.BundeslandKurz
                        End If  ' nation anders als kunden
                    End If      ' starplz ort

                End With ' plzpruefen
            End If      '  tbplz leer
        End If              ' nothing

        PlzBearbeitung = False
    End Sub


    ''' <summary>
    ''' Keeps the state short label in step with a state the user picked by hand. During a lookup
    ''' the label is set directly from Plz instead.
    ''' </summary>
    Private Sub cbLandGast_SelectedIndexChanged(M_sender As Object, M_e As EventArgs) Handles cbLandGast.SelectedIndexChanged
        If Not (PlzBearbeitung) Then
            lblLandKurz.Text = Plz.GetBundeslandKurz(cbLandGast.Text)
        End If

    End Sub

    ' 'Optionsgedöns
    Private Sub chkOption_CheckedChanged(M_sender As Object, M_e As EventArgs) Handles chkOption.CheckedChanged
        ' Checking defaults the days to 1 when none are set. The option date is then arrival minus
        ' days. Example: arrival the 10th, working date the 5th, days 0 become 1, giving the 9th.
        ' With arrival the 6th, the arrival is not later than working date plus one, so the box is
        ' unchecked again.
        If (DirectCast(M_sender, CheckBox)).Checked Then
            If unOptionBisTageX.Value = 0 Then
                unOptionBisTageX.Value = 1
            End If
            If dtpAnreise.Value > DateAdd(DateInterval.Day, 1, Cnf.Arbeitsdatum) Then
                udOptionsDatumX.Value = DateAdd(DateInterval.Day, CDbl(unOptionBisTageX.Value * -1), dtpAnreise.Value)
                gbOption.Visible = True
                ErrorProvider1.SetError(chkOption, "")
            Else
                ' Unchecking here re-enters this handler in its unchecked branch, which hides the
                ' group, resets the values and clears the error. That is why the error is set only
                ' on the next line, after the reset.
                chkOption.Checked = False
                ErrorProvider1.SetError(chkOption, Texte(10)) ' '"Eine Option ist nur möglich, wenn das zu optierende Datum vor dem Arbeitsdatum liegt und das Anreisedatum später als das zu optionierende Datum liegt!")
            End If

        Else                ' ausgeklickt
            ' MinDatum marks an unset option date, and OptionsDatumFalsch treats that as valid.
            ' Resetting days to 0 lets the next check start again from the default of 1.
            gbOption.Visible = False
            udOptionsDatumX.Value = MinDatum
            unOptionBisTageX.Value = 0
            chkOptionDelete.Checked = False
            ErrorProvider1.SetError(chkOption, "")
        End If

    End Sub

    ' Kann nach Dem Betätigen des radiobutton aufgerufen werden
    ' Gibt true zurück, wenn Datum nicht valide
    ' und errorshow=true, Error in Errorprovider ausgeben
    Private Function OptionsDatumFalsch(Optional ErrorShow As Boolean = True) As Boolean
        ' Returns True when the option date is invalid, and the result rests only on the date. An
        ' unset date (MinDatum or less) is valid. A date on or before the working date is invalid.
        ' Otherwise the date must lie before the arrival. ErrorShow False only suppresses setting
        ' the error text, and valid cases still clear it.
        Dim Ergebnis As Boolean = False
        If udOptionsDatumX.Value <= MinDatum Then              ' ist nicht belegt, kann alle Werte haben, da egal
            ErrorProvider1.SetError(udOptionsDatum, "")
        Else                                                 ' hier kann datum nur < anreise sein, da oben festgelegt
            If udOptionsDatumX.Value <= Cnf.Arbeitsdatum Then  ' vergangenheit, egal was Funkzsettings
                If ErrorShow Then
                    ErrorProvider1.SetError(udOptionsDatum, Texte(10)) ' "Eine Option ist immer nur auf der Basis des Arbeitsdatums möglich, d.h. das Optionsdatum muss größer als das Arbeitsdatum sein")
                End If
                Ergebnis = True
            Else      'arbeitsdatum>optionsdatum
                If (udOptionsDatumX.Value > MinDatum) And (udOptionsDatumX.Value < dtpAnreise.Value) Then
                    ErrorProvider1.SetError(udOptionsDatum, "")
                Else
                    If ErrorShow Then
                        ErrorProvider1.SetError(udOptionsDatum, Texte(10)) '"Option bis Datum muss zwischen Arbeits und  Anreisedatum liegen")
                    End If
                    Ergebnis = True
                End If
            End If  ' > arbeitsdatum
            ' The days are recomputed from the date even when the date is invalid, so both fields
            ' stay consistent. Example: option date the 12th, arrival the 15th gives 3 days.
            unOptionBisTageX.Value = DateDiff(DateInterval.Day, udOptionsDatumX.Value, dtpAnreise.Value)
        End If  'nothing
        Return Ergebnis
    End Function

    Private Sub udOptionsDatum_Validating(ByVal Sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles udOptionsDatum.Validating
        ' An invalid date empties the field but does not cancel validation, so focus can still
        ' move on.
        If OptionsDatumFalsch() Then
            udOptionsDatum.Text = ""
        End If

    End Sub

    Private Sub unOptionBisTage_Validating(ByVal Sender As System.Object, ByVal e As CancelEventArgs) Handles unOptionBisTage.Validating
        ' Days drive the date here. Example: arrival the 20th with 3 days gives the 17th. The
        ' check then runs on the derived date, and it also writes the day count back.
        udOptionsDatumX.Value = DateAdd(DateInterval.Day, CDbl(unOptionBisTageX.Value * -1), dtpAnreise.Value)
        If OptionsDatumFalsch() Then
            unOptionBisTage.Text = ""           ' optionbistage raus nehmen, sonst wird sie als wert in plausy genommen, auch wenn das datum falsch
            udOptionsDatum.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Re-derives the option date after the arrival or the days changed. The check only runs when
    ''' the option is on and a date is set.
    ''' </summary>
    Private Sub OptionsDatumTestGegenAnreise()
        'testen ob Confdatum<Abreisedatum 
        If Me.chkOption.Checked And udOptionsDatumX.Value > MinDatum Then
            Dim xABD As Date = DateAdd(DateInterval.Day, CDbl(unOptionBisTageX.Value * -1), dtpAnreise.Value)
            ' A derived date on or before the working date is moved to the day after it. Example:
            ' arrival 20th, 5 days gives the 15th; with working date 18th DiffDays is 4 and the
            ' date becomes the 19th.
            If xABD <= Cnf.Arbeitsdatum Then
                Dim DiffDays As Long = DateDiff(DateInterval.Day, xABD.Date, Cnf.Arbeitsdatum) + 1
                If DiffDays >= 1 Then xABD = DateAdd(DateInterval.Day, DiffDays, xABD)
            End If
            udOptionsDatumX.Value = xABD
            ' Checked silently. Example: arrival the 19th, working date the 18th, 5 days gives the
            ' 14th, moved to the 19th. That is not before arrival, so the option is unchecked, and
            ' the checkbox handler then resets the group.
            If OptionsDatumFalsch(False) Then chkOption.Checked = False ' richtig optionieren in tools
        End If
    End Sub


    'das Datum darf nicht in der Zukunfft liegen
    Private Sub TestGebDat_Validating(ByVal Sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        ' Only TextBox senders are handled, and the four birth date fields are told apart by
        ' control name. A date later than the working date prompts message 13. A NO answer empties
        ' the text, sets the value to MinDatum and cancels, so focus stays. Any other answer keeps
        ' the future date.
        If TypeOf (Sender) Is TextBox Then
            Dim T As TextBox = DirectCast(Sender, TextBox)
            If T.Name = "udGebdatGast" Then
                If udGebdatGastX.Value > Cnf.Arbeitsdatum Then
                    If Mel.Message(13) = MessageReturn.NO Then
                        udGebdatGast.Text = ""
                        udGebdatGastX.Value = MinDatum
                        e.Cancel = True
                    End If
                End If
            End If

            If T.Name = "udGebDatPartnerGast" Then
                If udGebDatPartnerGastX.Value > Cnf.Arbeitsdatum Then
                    If Mel.Message(13) = MessageReturn.NO Then
                        udGebDatPartnerGast.Text = ""
                        udGebDatPartnerGastX.Value = MinDatum
                        e.Cancel = True
                    End If
                End If
            End If

            If T.Name = "udGebdatFirma" Then
                If udGebDatFirmaX.Value > Cnf.Arbeitsdatum Then
                    If Mel.Message(13) = MessageReturn.NO Then
                        udGebDatFirma.Text = ""
                        udGebDatFirmaX.Value = MinDatum
                        e.Cancel = True
                    End If
                End If
            End If

            If T.Name = "udGebDatPartnerFirma" Then
                If udGebDatPartnerFirmaX.Value > Cnf.Arbeitsdatum Then
                    If Mel.Message(13) = MessageReturn.NO Then
                        udGebDatPartnerFirma.Text = ""
                        udGebDatPartnerFirmaX.Value = MinDatum
                        e.Cancel = True
                    End If
                End If
            End If

        End If
    End Sub

    Private Sub tbKurznameFirma_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbKurznameFirma.Validating

        ' Both short names are trimmed. The company error clears once either name is filled, since
        ' one of them is enough. A lookup runs only when the text differs from the name cRS
        ' already holds, so leaving the field unchanged does not reload the address.
        If Not cRS Is Nothing Then
            tbKurznameGast.Text = tbKurznameGast.Text.Trim
            tbKurznameFirma.Text = tbKurznameFirma.Text.Trim
            If Not Fl.IsLeerStr(tbKurznameFirma.Text) Or Not Fl.IsLeerStr(tbKurznameGast.Text) Then
                ErrorProvider1.SetError(tbKurznameFirma, "")
            End If
            If Not Fl.IsLeerStr(tbKurznameFirma.Text) Then
                If tbKurznameFirma.Text <> cRS.Kurzname Then
                    ' On success the company address is loaded from cRS and the info label turns
                    ' green. Otherwise it shows the not-in-master-data text on red. The address
                    ' fields are left as they were in that case.
                    If cRS.GetKunde(tbKurznameFirma.Text) Then          ' no ist root
                        LadeAdresseFirmaAusKlasse()
                        lblKurznameFirmaInfo.Text = Texte(1)   '"Der Firma konnte zugeordnet werden.  "
                        lblKurznameFirmaInfo.BackColor = Color.Green

                    Else
                        lblKurznameFirmaInfo.Text = Texte(3) '"Die Firma ist noch nicht im Kundenstamm vorhanden. Bitte zuerst im Kundenstamm erfassen !"
                        lblKurznameFirmaInfo.BackColor = Color.Red
                    End If
                End If

            End If
        End If
    End Sub

    Private Sub tbKurznameGast_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbKurznameGast.Validating

        ' Mirrors the company handler for the guest through cGS. It also clears the guest field's
        ' own error, and it colours the label text (ForeColor) rather than its background.
        If Not cGS Is Nothing Then
            tbKurznameFirma.Text = tbKurznameFirma.Text.Trim
            tbKurznameGast.Text = tbKurznameGast.Text.Trim
            If Not Fl.IsLeerStr(tbKurznameFirma.Text) Or Not Fl.IsLeerStr(tbKurznameGast.Text) Then
                ErrorProvider1.SetError(tbKurznameFirma, "")
            End If
            If Not Fl.IsLeerStr(tbKurznameGast.Text) Then
                ErrorProvider1.SetError(tbKurznameGast, "")
                If tbKurznameGast.Text <> cGS.Kurzname Then               ' gegen sich selbst test
                    If cGS.GetKunde(tbKurznameGast.Text) Then             'no ist root
                        LadeAdresseGastAusKlasse()
                        lblKurznameGastInfo.ForeColor = Color.Green
                        lblKurznameGastInfo.Text = Texte(0)     '"Der Gast konnte zugeordnet werden.  "
                    Else
                        lblKurznameGastInfo.ForeColor = Color.Red
                        lblKurznameGastInfo.Text = Texte(2) '" Der Kunde ist noch nicht im Kundenstamm vorhanden. Bitte zuerst im Kundenstamm erfassen !"
                    End If
                End If
            End If
        End If
    End Sub

    'Radiobutton Extraszahler g,f,e
    Private Sub rb_ZahlerStatus(M_sender As Object, e As EventArgs)
        ' Both the newly checked and the unchecked radio button raise this event, so only the
        ' checked one sets the status. A button name not listed leaves cGS.ZahlStatus unchanged,
        ' and nothing happens while cGS is Nothing.
        Dim myRB As RadioButton = CType(M_sender, RadioButton)
        If Not IsNothing(cGS) Then
            If myRB.Checked Then
                Select Case myRB.Name
                    Case "rbGast"
                        cGS.ZahlStatus = Zahlerstatus.GastZahlt
                    Case "rbFirma"
                        cGS.ZahlStatus = Zahlerstatus.BestellerZahlt
                    Case "rbExtras"
                        cGS.ZahlStatus = Zahlerstatus.ExtrasSelbst
                End Select
            End If
        End If
    End Sub


    ' seiteneffekte!!!
    ' Plausi für Preise etc ausgelöst durch Control WENN selbst geändert
    ' datümer und Ziffern werden direkt bei validieren beim Kursorverlassen abgetestet

    Private Sub Plausi_All(ByVal Sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Skipped during form preparation and while a plausibility run is already active, which
        ' keeps a run from starting itself again through the controls it changes. Each branch
        ' compares the control with the Ftest snapshot and sets only the ptest flags that tell
        ' Plausibilitaet what to re-check.
        If Not Vorbereitung Then
            If Not mPlausiInArbeit Then
                If TypeOf (Sender) Is DateTimePicker Then
                    Dim T As DateTimePicker = DirectCast(Sender, DateTimePicker)
                    Select Case T.Name
                        Case "dtpAnreise"
                            ' A new arrival also flags the option and deposit dates, since the
                            ' option date is derived from arrival minus days. Rooms, free rooms
                            ' and prices depend on the stay period too.
                            If T.Value <> Ftest.Anreise Then
                                ptest.Anreise = True
                                ptest.OptionsDatum = True
                                ptest.DepositDatum = True
                                ptest.Zimmer = True
                                ptest.FreieZimmer = True
                                ptest.Preise = True
                            End If
                        Case "dtpAbreise"
                            If T.Value <> Ftest.Abreise Then
                                ptest.Abreise = True
                                ptest.Zimmer = True
                                ptest.FreieZimmer = True
                                ptest.Preise = True
                            End If
                    End Select

                ElseIf TypeOf (Sender) Is TextBox Then
                    Dim T As TextBox = DirectCast(Sender, TextBox)
                    Select Case T.Name
                        Case "unAnzPersonen"
                            ' EndTest runs first so that unAnzPersonenX.Value reflects the text
                            ' just typed before it is compared as a Decimal with the snapshot.
                            unAnzPersonenX.EndTest()
                            If CDec(Ftest.Personen) <> unAnzPersonenX.Value Then
                                ptest.Personen = True
                                ptest.Kategorie = True
                                ptest.Preise = True
                            End If
                            If (T.Name = "unAnzahl1") Or (T.Name = "unAnzahl2") Or (T.Name = "unAnzahl3") Or (T.Name = "unAnzahl4") Then
                                'Zimmeranzahl geändert
                                ptest.Preise = True
                            End If
                            If (T.Name = "unEpreis1") Or (T.Name = "unEpreis2") Or (T.Name = "unEpreis3") Or (T.Name = "unEpreis4") Then
                                'EPreis geändert
                                ptest.Preise = True
                            End If

                        Case "unNaechte"
                            If CDec(Ftest.Naechte) <> unNaechtex.Value Then
                                ptest.Naechte = True
                                ptest.Preise = True
                            End If
                        Case "unAnzZimmer"
                            If CDec(Ftest.AnzZimmer) <> unAnzZimmerX.Value Then
                                ptest.ZimmerAnzahl = True
                                ptest.Preise = True ' strenggenimmen nicht von Anzzimmer betroffen, aber hilft halt gegen wankende zahlendarstellung
                            End If

                        Case "tbZimmerNr"
                            ' A changed room number can bring another capacity and price list.
                            ' Persons, price list and prices are therefore always flagged, and the
                            ' category only when the combo no longer matches the snapshot.
                            If (Ftest.Zimmer) <> T.Text Then
                                ptest.Zimmer = True
                                ptest.Personen = True

                                If Ftest.Kategorie <> cbKategorie.Text Then ptest.Kategorie = True
                                ptest.Preisliste = True
                                ptest.Preise = True
                            End If
                    End Select
                End If
                ' The result of Plausibilitaet becomes e.Cancel. When it returns True the focus
                ' stays on the edited control, and when it returns False validation completes.
                e.Cancel = Plausibilitaet()
            End If
        End If            ' Umfeld leer
    End Sub

End Class
