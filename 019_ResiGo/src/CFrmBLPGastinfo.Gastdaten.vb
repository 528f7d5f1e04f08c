' Keeps a guest's reservation form and its guest object cGs in step. The Ausklasse loaders copy
' cGs into the controls, and TransGastInKlasse copies them back, either in full or only the
' address part. Validating handlers look up postcode, customer and dates as the user edits.
' FuelleTestfelder saves a snapshot in Ftest after loading. Plausi_All compares later edits
' against that snapshot and marks in ptest which checks Plausibilitaet must rerun. The
' Vorbereitung and NotBriefanredeTest flags stop these handlers from reacting while the form is
' filled in code.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.OleDb
Imports System.Windows.Forms

Imports ADODB
Imports ResiGo.clsDbfunk
Imports ResiGo.clsTableload

Partial Friend Class CFrmBLPGastinfo
    Inherits System.Windows.Forms.Form
#Region "Controlfelder"

    Private Sub tbOrtGast_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles tbOrtGast.Validating

        ' Stays True while the postcode fields are written here and is reset at the end of the
        ' handler.
        PlzBearbeitung = True

        If Not Plz Is Nothing AndAlso Not Vorbereitung Then
            ' Looks up by place name only when the postcode box is left empty by the check in this
            ' line, so a postcode already entered is never overwritten from the place.
            If Fl.IsLeerStr(tbPLZGast.Text) Then
                With Plz
                    If .StartPlzOrt("", tbOrtGast.Text) Then
                        tbPLZGast.Text = .Plz
                        tbOrtGast.Text = .Ort
                        cbNationGast.Text = .Nation
                        cbLandGast.Text = .Bundesland
                        lblNationKurz.Text = Plz.NationKurz
                        lblLandKurz.Text = Plz.BundeslandKurz
                        ' If the nation combo did not keep the assigned text, its Bundesland list
                        ' is reloaded for that nation through SetComboBundesland and the four
                        ' values are assigned again.
                        If cbNationGast.Text <> .Nation Then
                            .SetComboBundesland(.Nation, cbLandGast)
                            cbNationGast.Text = .Nation
                            cbLandGast.Text = .Bundesland
                            lblNationKurz.Text = Plz.NationKurz
                            lblLandKurz.Text = Plz.BundeslandKurz
                        End If
                    End If
                End With
            End If

        End If
        PlzBearbeitung = False
    End Sub

    ''' <summary>
    ''' Handles a birth date control passed as Sender. A date later than Cnf.Arbeitsdatum asks
    ''' Mel.Message(13). A NO answer clears the date and cancels validation, so focus stays on the
    ''' field.
    ''' </summary>
    Private Sub TestGebDat_Validating(ByVal Sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim r As uniNum.unidate
        Dim Antwort As Short

        r = CType(Sender, uniNum.unidate)

        If r.Value > Cnf.Arbeitsdatum Then
            Antwort = Mel.Message(13)
            If Antwort = MessageReturn.NO Then
                r.Text = ""
                e.Cancel = True
            End If
        End If
    End Sub
    Private Sub tbKurznameGast_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbKurznameGast.Validating

        Dim Ma As Boolean
        If Not cGs Is Nothing Then

            ' Trims before comparing, so trailing spaces alone never trigger a new customer
            ' lookup.
            tbKurznameGast.Text = tbKurznameGast.Text.Trim
            If Not Fl.IsLeerStr(tbKurznameGast.Text) Then


                ' Looks the customer up only when the short name differs from the one cGs already
                ' holds. Leaving the field unchanged therefore does not reload the address and
                ' overwrite edits.
                If tbKurznameGast.Text <> cGs.Kurzname Then
                    Ma = cGs.GetKunde(tbKurznameGast.Text)
                    ' A True result from GetKunde means a stored customer was found: its address
                    ' is copied into the form and the label turns green with Texte(0). Otherwise
                    ' the label turns red with Texte(1) and the typed fields stay.
                    If Ma Then
                        LadeAdresseGastAusKlasse()
                        lblKurznameGastInfo.ForeColor = Color.Green
                        lblKurznameGastInfo.Text = Texte(0)
                    Else
                        lblKurznameGastInfo.ForeColor = Color.Red
                        lblKurznameGastInfo.Text = Texte(1)
                    End If


                End If

            End If

        End If
    End Sub
    ''' <summary>
    ''' Shared handler for the payer radio buttons. It sets cGs.ZahlStatus from the control's Name,
    ''' so renaming rbGast, rbFirma or rbExtras silently stops the update.
    ''' </summary>
    Private Sub rb_ZahlerStatus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim rb As RadioButton

        rb = CType(sender, RadioButton)
        ' Acts only for the button that is now checked, so the button being unchecked in the same
        ' switch cannot overwrite the new status.
        If Not IsNothing(cGs) AndAlso rb.Checked Then
            Select Case rb.Name
                Case "rbGast"
                    cGs.ZahlStatus = Zahlerstatus.GastZahlt
                Case "rbFirma"
                    cGs.ZahlStatus = Zahlerstatus.BestellerZahlt
                Case "rbExtras"
                    cGs.ZahlStatus = Zahlerstatus.ExtrasSelbst
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Fills every reservation control from cGs: address first, then stay, option, fixed daily
    ''' items, history and accounts. It ends with a fresh Ftest snapshot, weekday labels and the
    ''' window title.
    ''' </summary>
    Private Sub LadeGastdatenAusKlasse()
        Dim i As Integer
        Dim InKonto As Boolean
        If Not IsNothing(cGs) Then

            Call LadeAdresseGastAusKlasse()
            'Status testen ob in Rechnung 
            InKonto = False
            ' Stops at the first account marked Berechnet, so Mel.Message(189) is shown at most
            ' once however many accounts are billed.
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
                Select Case .ZahlStatus
                    Case Zahlerstatus.GastZahlt
                        rbGast.Checked = True
                    Case Zahlerstatus.BestellerZahlt
                        rbFirma.Checked = True
                    Case Zahlerstatus.ExtrasSelbst
                        rbExtras.Checked = True
                End Select
                unAnzPersonen.Value = .PersonenZahl
                UnAnzKinder.Value = .Kinder
                dtpAnreise.Value = .Anreise
                dtpAbreise.Value = .Abreise

                ' Nights are the whole days between the two pickers, e.g. arrival on the 3rd and
                ' departure on the 7th give 4.
                unNaechte.Value = DateDiff(DateInterval.Day, dtpAnreise.Value, dtpAbreise.Value)

                chkOption.Checked = .OptionGesetzt
                udOptionsDatum.Value = .OptionsDatum
                chkOptionDelete.Checked = .OptionLoeschen


                chkVerankert.Checked = .Verankert

                txtZeit.Text = .AnkunftZeit
                tbZimmerNr.Text = .AktuellesZimmer
                cbKategorie.Text = .AktuelleKategorie
                cbPreisliste.Text = .Preisliste

                tbTagesleistung1.Text = .FixArtikel1
                tbTagesleistung2.Text = .FixArtikel2
                tbTagesleistung3.Text = .FixArtikel3
                tbTagesleistung4.Text = .FixArtikel4
                unAnzahl1.Value = .FixAnzahl1
                unAnzahl2.Value = .FixAnzahl2
                unAnzahl3.Value = .FixAnzahl3
                unAnzahl4.Value = .FixAnzahl4
                ' A stored unit price is shown only when its deviating-price flag is set.
                ' Otherwise the price box keeps its current value and the average price label
                ' applies.
                If .FixAbwPr1 Then
                    unEpreis1.Value = .FixEpreis1
                End If
                If .FixAbwPr2 Then
                    unEpreis2.Value = .FixEpreis2
                End If
                If .FixAbwPr3 Then
                    unEpreis3.Value = .FixEpreis3
                End If
                If .FixAbwPr4 Then
                    unEpreis4.Value = .FixEpreis4
                End If
                ' Taken after all stay fields are loaded, so Plausi_All treats the loaded values
                ' as unchanged and only real edits mark checks in ptest.
                Call FuelleTestfelder()

                If Not Fl.IsLeerStr(cGs.VonFirma) Then
                    lblResDaten.Text = Texte(3) & " " & cGs.ReservierungsNr & " " & Texte(5) & " " & cGs.VonFirma
                Else
                    lblResDaten.Text = Texte(3) & " " & cGs.ReservierungsNr & " " & Texte(4)
                End If
                lblLetztesZimmer.Text = cGs.LetztesZimmer
                lblLetzterPreis.Text = FormatCurrency(cGs.LetzterSchnittpreis)
                ' MinDatum stands for no previous stay; the label is then left blank instead of
                ' showing that date.
                If cGs.LetzteAbreise > MinDatum Then
                    lblLetzteAbreise.Text = cGs.LetzteAbreise.ToShortDateString
                Else
                    lblLetzteAbreise.Text = ""
                End If

                lblSaldoTotal.Text = FormatCurrency(cGs.Konten.SaldoTotal)
                ' The tab "Konten": the guest's accounts, each opened by a double click (TreeView1_DoubleClick).
                TreeView1.Nodes.Clear()
                For Each k As ClsKonto In cGs.Konten
                    ' Each node stores the account's GastID in Tag, so the double-click handler
                    ' can reach the account without parsing the node text.
                    TreeView1.Nodes.Add(New TreeNode(Mu.TransText("Konto") & " " & k.KontoNr & "   " & FormatCurrency(k.Saldo) & "   " & k.BillNr) With {.Tag = k.GastID})
                Next


                ' Sperren
                dtpAnreise.Enabled = True
                ' Both pickers are re-enabled first, so a guest loaded after a checked-in one is
                ' not left locked.
                dtpAbreise.Enabled = True


                ' After check-in the arrival date can no longer be changed, and after check-out
                ' the departure date; the other picker stays editable.
                If .Checkin Then
                    dtpAnreise.Enabled = False
                End If

                If .Checkout Then
                    dtpAbreise.Enabled = False
                End If

                If .OptionGesetzt Then
                    ' Rebuilds the day count from the stored option date, e.g. option on the 10th
                    ' and arrival on the 14th give 4.
                    unOptionBisTage.value = DateDiff(DateInterval.Day, .OptionsDatum, .Anreise)
                End If

                cbVermittler.Text = .Vermittler
            End With
            Call SetzeWochentagname()
            Me.Text = Texte(6) & " " & tbKurznameGast.Text & " " & Texte(7)

        End If

    End Sub
    ''' <summary>
    ''' The snapshot must be refreshed whenever the stay fields are loaded. Plausi_All only marks a
    ''' check when a control differs from these values.
    ''' </summary>
    Private Sub FuelleTestfelder()
        With Ftest
            .Anreise = dtpAnreise.Value
            .Abreise = dtpAbreise.Value
            .Naechte = unNaechte.Value
            .Personen = unAnzPersonen.Value
            .Zimmer = tbZimmerNr.Text
            .Preisliste = cbPreisliste.Text
            .Kategorie = cbKategorie.Text
        End With

    End Sub
    ''' <summary>
    ''' NotBriefanredeTest is set for the whole copy, so each change to anrede, title or name does
    ''' not make ChangedBriefanrede_Gast rebuild the salutation halfway through loading.
    ''' </summary>
    Private Sub LadeAdresseGastAusKlasse()
        NotBriefanredeTest = True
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
                udGebdatGast.Value = .GeburtsDatum
                udGebDatPartnerGast.Value = .BeglPersGebDat
                tbPartnerVornameGast.Text = .BeglPersVorName
                tbPartnernameGast.Text = .BeglPersName
                unRabattGast.Value = .Rabatt
                tbSteuerNrGast.Text = .SteuerNr
                tbSteuerIDGast.Text = .UmsatzSteuerID
                lblNationKurz.Text = .NationKurz
                lblLandKurz.Text = .LandKurz

                ' Shows whether cGs is an existing customer record, using the same colours and
                ' texts as the short-name lookup.
                If .IstKundeInStamm Then
                    lblKurznameGastInfo.ForeColor = Color.Green
                    lblKurznameGastInfo.Text = Texte(0)
                Else
                    lblKurznameGastInfo.ForeColor = Color.Red
                    lblKurznameGastInfo.Text = Texte(1)
                End If

                ' A customer's own price list replaces the reservation's, and CheckBox1 is ticked
                ' to mark this. An empty one leaves the current price list untouched.
                If .KundenPreisliste <> "" Then
                    cbPreisliste.Text = .KundenPreisliste
                    CheckBox1.Checked = True
                End If

            End With
            If Fl.IsLeerStr(tbBriefanredeGast.Text) Then
                Call MachBriefanredeGast()
            End If
        End If
        NotBriefanredeTest = False
    End Sub

    ''' <summary>
    ''' Change handler for the name fields. It skips while the form is being prepared or
    ''' bulk-loaded, so only user edits rebuild the salutation.
    ''' </summary>
    Private Sub ChangedBriefanrede_Gast(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        If Vorbereitung Or NotBriefanredeTest Then Exit Sub
        MachBriefanredeGast()
    End Sub
    Private Sub MachBriefanredeGast()
        If Vorbereitung Or NotBriefanredeTest Then Exit Sub
        If Not IsNothing(BrAnr) Then
            ' Builds the salutation from anrede, title, first name and both name lines. Without
            ' BrAnr the salutation box is emptied.
            tbBriefanredeGast.Text = BrAnr.GetBriefanrede(cbAnredeGast.Text, cbTitelGast.Text, tbVornameGast.Text, tbName1Gast.Text, tbName2Gast.Text)
        Else
            tbBriefanredeGast.Text = ""
        End If


    End Sub

    ''' <summary>
    ''' Writes the form back into cGs. NurAdresse True stores only personal and address data,
    ''' leaving stay, option, prices and intermediary in cGs as they were. GastArt is always set to
    ''' Gast.
    ''' </summary>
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
            .GeburtsDatum = udGebdatGast.Value
            .BeglPersGebDat = udGebDatPartnerGast.Value
            .BeglPersVorName = tbPartnerVornameGast.Text
            .BeglPersName = tbPartnernameGast.Text
            ' An empty salutation is generated before storing, so cGs.Briefanrede is not saved
            ' blank when a builder is available.
            If Fl.IsLeerStr(tbBriefanredeGast.Text) Then
                Call MachBriefanredeGast()
            End If
            .Briefanrede = tbBriefanredeGast.Text
            .GastArt = Gastarten.Gast
            .Status = cbStatusGast.Text
            .Rabatt = unRabattGast.Value
            .SteuerNr = tbSteuerNrGast.Text
            .UmsatzSteuerID = tbSteuerIDGast.Text
            .NationKurz = lblNationKurz.Text
            .LandKurz = lblLandKurz.Text

            If Not NurAdresse Then
                ' Neu ab 19.01.2015
                .OptionGesetzt = chkOption.Checked
                .OptionsDatum = udOptionsDatum.Value
                .OptionLoeschen = chkOptionDelete.Checked
                ' bis hier
                .Anreise = dtpAnreise.Value
                .Abreise = dtpAbreise.Value
                .Verankert = chkVerankert.Checked
                .AnkunftZeit = txtZeit.Text
                .AktuelleKategorie = cbKategorie.Text
                .AktuellesZimmer = tbZimmerNr.Text
                .AufWarteliste = mWartezimmer
                .Preisliste = cbPreisliste.Text
                .PersonenZahl = unAnzPersonen.Value
                .Kinder = UnAnzKinder.Value

                .FixArtikel1 = tbTagesleistung1.Text
                .FixArtikel2 = tbTagesleistung2.Text
                .FixArtikel3 = tbTagesleistung3.Text
                .FixArtikel4 = tbTagesleistung4.Text
                .FixAnzahl1 = unAnzahl1.Value
                .FixAnzahl2 = unAnzahl2.Value
                .FixAnzahl3 = unAnzahl3.Value
                .FixAnzahl4 = unAnzahl4.Value

                ' A non-zero entered unit price is saved as a deviating price. With 0 the average
                ' from the matching label is saved and the flag cleared. If that label is not
                ' numeric, FixEpreis keeps its previous value in cGs.
                If unEpreis1.Value <> 0 Then
                    .FixEpreis1 = unEpreis1.Value
                    .FixAbwPr1 = True
                Else
                    If IsNumeric(lblSchnittPreis1.Text) Then
                        .FixEpreis1 = lblSchnittPreis1.Text
                    End If
                    .FixAbwPr1 = False
                End If
                If unEpreis2.Value <> 0 Then
                    .FixEpreis2 = unEpreis2.Value
                    .FixAbwPr2 = True
                Else
                    If IsNumeric(lblSchnittPreis2.Text) Then
                        .FixEpreis2 = lblSchnittPreis2.Text
                    End If
                    .FixAbwPr2 = False
                End If
                If unEpreis3.Value <> 0 Then
                    .FixEpreis3 = unEpreis3.Value
                    .FixAbwPr3 = True
                Else
                    If IsNumeric(lblSchnittPreis3.Text) Then
                        .FixEpreis3 = lblSchnittPreis3.Text
                    End If
                    .FixAbwPr3 = False
                End If
                If unEpreis4.Value <> 0 Then
                    .FixEpreis4 = unEpreis4.Value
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

                ' Each label is read as a Decimal only when IsNumeric accepts it; otherwise 0 is
                ' used, so an empty or placeholder label never raises a conversion error.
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


                ' A non-zero special total wins over the regular total, e.g. Sonder "0" and total
                ' "450" store 450, while Sonder "380" stores 380. The average price follows the
                ' same rule.
                If Gesamtpreis_Sonder <> 0 Then
                    .Gesamtpreis = Gesamtpreis_Sonder
                Else
                    .Gesamtpreis = Gesamtpreis_incl_Sonder
                End If

                If Schnittpreis_Sonder <> 0 Then
                    .Schnittpreis = Schnittpreis_Sonder
                Else
                    .Schnittpreis = Schnittpreis_incl_Sonder
                End If


                .Vermittler = cbVermittler.Text
            End If

        End With
    End Sub
#End Region


    ''' <summary>
    ''' Weekday and WeekdayName both use Sunday as first day, so the number from one maps to the
    ''' right name in the other; True selects the abbreviated name.
    ''' </summary>
    Private Sub SetzeWochentagname()
        lblWotagAb.Text = WeekdayName(Weekday(dtpAbreise.Value, FirstDayOfWeek.Sunday), True, FirstDayOfWeek.Sunday)
        lblWoTagAn.Text = WeekdayName(Weekday(dtpAnreise.Value, FirstDayOfWeek.Sunday), True, FirstDayOfWeek.Sunday)
    End Sub
    ''' <summary>
    ''' Opens the search that fits the control focused last: address search for guest fields, room
    ''' search for room fields, service search for daily item fields.
    ''' </summary>
    Private Sub Suchen()
        Dim Ergebnis As String

        ' Returns at once while this method has set the flag and not yet cleared it, so a second
        ' call cannot open a second search dialog.
        If im Then Exit Sub
        If IsNothing(LastActiveControl) Then Exit Sub

        im = True

        Dim CtlName As String = LastActiveControl.Name
        ' IndexOf > 0 requires the word after the control's prefix, as in tbKurznameGast; a name
        ' starting with the word does not match. The checks run in order, so a name holding both
        ' Gast and Zimmer opens the address search.
        If CtlName.IndexOf("Gast") > 0 Then

            Dim AdrS As New FrmAdressSuche
            AdrS.Kurzname = tbKurznameGast.Text
            AdrS.Vorname = tbVornameGast.Text
            AdrS.Name1 = tbName1Gast.Text
            AdrS.Name2 = tbName2Gast.Text
            AdrS.Strasse = tbStrasseGast.Text
            AdrS.PLZ = tbPLZGast.Text
            AdrS.Ort = tbOrtGast.Text
            Ergebnis = AdrS.StartAdressSuche()
            AdrS.Close()
            AdrS = Nothing

            ' An empty result means the search was left without a choice, and the form stays as it
            ' was.
            If Ergebnis.Length > 0 Then
                If cGs.GetKunde(Ergebnis) Then
                    LadeAdresseGastAusKlasse()
                    Vorbereitung = False
                End If
                If Fl.IsLeerStr(tbBriefanredeGast.Text) Then
                    Call MachBriefanredeGast()
                End If
            End If

        ElseIf CtlName.IndexOf("Zimmer") > 0 Then
            Zimmersuche()
        ElseIf CtlName.IndexOf("Tagesleistung") > 0 Then
            Dim Leist As New FrmLeistungSuche


            Leist.Leistung = LastActiveControl.Text

            Ergebnis = Leist.StartLeistungSuche(False)
            Leist.Close()
            Leist = Nothing

            If Ergebnis.Length > 0 Then
                ' The chosen service is written back into the same daily item box that started the
                ' search.
                LastActiveControl.Text = Ergebnis
            End If

        End If
        im = False
    End Sub

    Private Sub chkOption_CheckedChanged(sender As Object, e As EventArgs) Handles chkOption.CheckedChanged
        'Option 
        Dim Chk As CheckBox = CType(sender, CheckBox)
        ' Setting an option needs an arrival later than the day after Cnf.Arbeitsdatum. The option
        ' date is arrival minus the day count, which defaults to 1 when 0, e.g. arrival on the
        ' 20th with 3 days gives the 17th.
        If Chk.Checked Then

            If unOptionBisTage.Value = 0 Then
                unOptionBisTage.Value = 1
            End If
            If dtpAnreise.Value > DateAdd(DateInterval.Day, 1, Cnf.Arbeitsdatum) Then

                udOptionsDatum.Value = DateAdd(DateInterval.Day, unOptionBisTage.Value * -1, dtpAnreise.Value)

                gbOption.Visible = True
                ErrorProvider1.SetError(chkOption, "")
            Else
                ' Unchecking runs this handler again through its else branch, which clears the
                ' error. The error set on the next line is applied afterwards and therefore stays
                ' visible.
                chkOption.Checked = False
                ErrorProvider1.SetError(chkOption, Texte(2))
            End If

        Else
            gbOption.Visible = False
            udOptionsDatum.Text = ""
            unOptionBisTage.Value = 0
            chkOptionDelete.Checked = False
            ErrorProvider1.SetError(chkOption, "")
        End If

    End Sub
    ''' <summary>
    ''' Returns True when the option date is invalid. An empty date (MinDatum or earlier) counts as
    ''' valid and clears the error. A date is valid only when it is after Cnf.Arbeitsdatum and
    ''' before arrival, and the day count is then recomputed from it. ErrorShow False only stops the
    ''' error from being set.
    ''' </summary>
    Private Function OptionsDatumFalsch(Optional ErrorShow As Boolean = True) As Boolean

        If udOptionsDatum.Value <= MinDatum Then
            ErrorProvider1.SetError(udOptionsDatum, "")

        Else

            If udOptionsDatum.value <= Cnf.Arbeitsdatum Then
                If ErrorShow Then ErrorProvider1.SetError(udOptionsDatum, Texte(2))
                Return True
            End If

            If udOptionsDatum.value > MinDatum And udOptionsDatum.value < dtpAnreise.Value Then
                ErrorProvider1.SetError(udOptionsDatum, "")
            Else
                If ErrorShow Then ErrorProvider1.SetError(udOptionsDatum, Texte(2))
                Return True
            End If

            ' With Arbeitsdatum on the 10th, arrival on the 15th and option on the 12th, the date
            ' passes both checks and the count becomes 3.
            unOptionBisTage.Value = DateDiff(DateInterval.Day, udOptionsDatum.Value, dtpAnreise.Value)

        End If
    End Function

    Private Sub udOptionsDatum_Validating(Sender As Object, e As System.ComponentModel.CancelEventArgs) Handles udOptionsDatum.Validating
        If OptionsDatumFalsch() Then
            udOptionsDatum.Text = ""
        End If

    End Sub

    Private Sub unOptionBisTage_Validating(Sender As Object, e As System.ComponentModel.CancelEventArgs) Handles unOptionBisTage.Validating

        ' The day count drives the date: arrival minus days gives the option date, which is then
        ' validated. On failure both fields are cleared.
        udOptionsDatum.Value = DateAdd(DateInterval.Day, unOptionBisTage.Value * -1, dtpAnreise.Value)

        If OptionsDatumFalsch() Then
            unOptionBisTage.Text = ""
            udOptionsDatum.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' After the arrival changes, the option date is recomputed from the day count and moved
    ''' forward if it is no longer after Cnf.Arbeitsdatum. Validation runs without showing an error,
    ''' and if it still fails the option is dropped.
    ''' </summary>
    Private Sub OptionsDatumTestGegenAnreise()
        If chkOption.Checked And udOptionsDatum.Value > MinDatum Then
            Dim OptionsDat As DateTime


            OptionsDat = DateAdd(DateInterval.Day, unOptionBisTage.Value * -1, dtpAnreise.Value)

            If OptionsDat <= Cnf.Arbeitsdatum Then

                ' Moves the date to the day after Cnf.Arbeitsdatum. E.g. working date on the 10th,
                ' arrival on the 12th and 5 days give the 7th; the difference is 3 + 1 = 4, so the
                ' 11th. With arrival on the 11th the shifted 11th is not before arrival, so the
                ' option is unchecked.
                Dim Differenz As Long = DateDiff(DateInterval.Day, OptionsDat.Date, Cnf.Arbeitsdatum) + 1

                If Differenz >= 1 Then
                    OptionsDat = DateAdd(DateInterval.Day, Differenz, OptionsDat)
                End If

            End If
            udOptionsDatum.Value = OptionsDat

            If OptionsDatumFalsch(False) Then
                chkOption.Checked = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Shared Validating handler for the stay controls, identified by type and Name. It compares
    ''' the new value with the Ftest snapshot and marks in ptest only the checks affected by that
    ''' change. Unchanged values mark nothing.
    ''' </summary>
    Private Sub Plausi_All(ByVal Sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)


        If Vorbereitung Then Exit Sub
        Dim dtp As DateTimePicker
        Dim uN As uniNum.UniNum
        Dim Tb As TextBox

        If TypeOf Sender Is DateTimePicker Then
            dtp = Sender

            ' Moving the arrival also affects the option and deposit dates, so these are marked
            ' along with room, free rooms and prices. Moving the departure marks only room, free
            ' rooms and prices.
            If dtp.Name = "dtpAnreise" Then
                If Ftest.Anreise <> dtp.Value Then
                    With ptest
                        .Anreise = True
                        .OptionsDatum = True
                        .DepositDatum = True
                        .Zimmer = True
                        .FreieZimmer = True
                        .Preise = True
                    End With
                End If

            Else
                If dtp.Name = "dtpAbreise" Then
                    If Ftest.Abreise <> dtp.Value Then
                        With ptest
                            .Abreise = True
                            .Zimmer = True
                            .FreieZimmer = True
                            .Preise = True
                        End With
                    End If

                End If
            End If
        Else
            If TypeOf Sender Is uniNum.UniNum Then
                uN = Sender

                If uN.Name = "unAnzPersonen" Then
                    If Ftest.Personen <> uN.Value Then
                        ptest.Personen = True
                        ' A different person count rechecks the category only when the category
                        ' text no longer matches the snapshot.
                        If Ftest.Kategorie <> cbKategorie.Text Then
                            ptest.Kategorie = True
                        End If

                        ptest.Preise = True
                    End If
                Else
                    If uN.Name = "unNaechte" Then
                        If Ftest.Naechte <> uN.Value Then
                            ptest.Naechte = True
                            ptest.Preise = True
                        End If
                    Else
                        If uN.Name = "unAnzZimmer" Then
                            If Ftest.AnzZimmer <> uN.Value Then
                                ptest.ZimmerAnzahl = True
                                ptest.Preise = True
                            End If

                        End If
                    End If
                End If
            Else
                If TypeOf Sender Is TextBox Then
                    Tb = CType(Sender, TextBox)
                    If Tb.Name = "tbZimmerNr" Then
                        If Ftest.Zimmer <> Tb.Text Then
                            With ptest
                                .Zimmer = True
                                .Personen = True
                                If Ftest.Kategorie <> cbKategorie.Text Then
                                    .Kategorie = True
                                End If
                                .Preisliste = True
                                .Preise = True
                            End With
                        End If

                    End If

                End If

            End If
        End If
        ' Plausibilitaet runs on every validation outside preparation. A True result cancels, so
        ' focus cannot leave the control until the data passes.
        e.Cancel = Plausibilitaet()

    End Sub

End Class
