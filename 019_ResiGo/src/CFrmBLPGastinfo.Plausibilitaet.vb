' Checks and completes the booking fields of a guest-info form. A set of ptest flags decides which
' sections of Plausibilitaet run: category, room, arrival, nights, departure, persons and prices.
' Each section that runs clears its flag and stores the value it checked in Ftest. The sections
' run in a fixed order, so later ones see what earlier ones changed, for example a category taken
' over from a room before prices are looked up. The result is True when a room is rejected or the
' user declines a warning, and mPlausibilitaetInArbeit marks a run in progress so Zimmersuche does
' not start a second run and the form will not close meanwhile. Prices come from one
' clsPreisFindung per service slot, and the four slots are summed into a per-night total and a
' stay total, with a double-click on the room number opening a search whose result feeds back into
' the same check.
Partial Friend Class CFrmBLPGastinfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True to tell the caller to abort, False otherwise; when ptest is Nothing no section
    ''' runs and the result is False.
    ''' </summary>
    Private Function Plausibilitaet() As Boolean
        ' This exit happens before the in-progress flag is set, so a checked-out guest leaves
        ' mPlausibilitaetInArbeit unchanged.
        If cGs.Checkout = True Then Return False
        ' Set for the whole run and reset just before the return; Zimmersuche and the Closing
        ' handler read it so no second run starts and the form stays open during a run.
        mPlausibilitaetInArbeit = True
        Dim Abbrechen As Boolean = False

        'WERTEBEREICHE WERDEN NICHT NOCH EINMAL GETESTET
        'SIE SIND SCHON IM VORFELD UND BEI DER EINGABE GETESTET


        If Not IsNothing(ptest) Then 'ABBRUCH WENN PTEST NICHT EXISTIERT
            ' Category section: checks the room against the category, reports availability, clears
            ' all price displays and reloads the default services and person count for the
            ' category.
            If ptest.Kategorie = True Then
                'KATEGORIE TESTEN
                If Fl.IsLeerStr(cbKategorie.Text) = False Then
                    ' A room that belongs to another category is dropped, and its check is
                    ' switched off so the room section below does not test an empty number.
                    If Fl.IsLeerStr(tbZimmerNr.Text) = False Then
                        Dim Zk As String = ""
                        ' Zk stays empty when cKAT is Nothing, so any non-blank category then
                        ' differs and the room number is cleared.
                        If Not IsNothing(cKAT) Then Zk = cKAT.GetKategorieZumZimmer(tbZimmerNr.Text)
                        If cbKategorie.Text.Trim <> Zk.Trim Then
                            tbZimmerNr.Text = ""
                            ptest.Zimmer = False
                        End If
                    End If
                    Dim ff As New clsKatRessourcen
                    ' The range ends one day before departure, which covers the nights actually
                    ' stayed; for arrival on the 10th and departure on the 13th it checks the 10th
                    ' to the 12th.
                    ff.GetFreieRessourcen(dtpAnreise.Value, DateAdd(DateInterval.Day, -1, dtpAbreise.Value), cbKategorie.Text)
                    ' Only a notice; the run is not aborted when the count of free rooms is below
                    ' one.
                    If ff.FreieZimmer < 1 Then Call Mel.Message(36)
                End If
                ' Every service slot and total is blanked here, because a new category can change
                ' prices; the price section fills them again if its flag is set.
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
                        ' Loads the category's data for the current person count; only the first
                        ' three service slots are filled from it, so the fourth stays empty.
                        cKAT.GetKategorieLeistungen(cbKategorie.Text, unAnzPersonen.Value)
                        tbTagesleistung1.Text = cKAT.Leistung1
                        tbTagesleistung2.Text = cKAT.Leistung2
                        tbTagesleistung3.Text = cKAT.Leistung3
                    End If
                    ' Person count against the category's Belegung: 0 takes Belegung, a lower
                    ' count only shows message 35 and is kept, a higher or equal count is cut to
                    ' Belegung. With Belegung 2, a count of 3 becomes 2 and a count of 1 stays 1.
                    If unAnzPersonen.Value = 0 Then
                        unAnzPersonen.Value = cKAT.Belegung
                    ElseIf unAnzPersonen.Value < cKAT.Belegung Then
                        Call Mel.Message(35)
                    Else
                        unAnzPersonen.Value = cKAT.Belegung
                    End If
                End If

                ptest.Kategorie = False
                ' Ftest keeps the last checked category; Zimmersuche compares against it to decide
                ' whether the category must be checked again.
                Ftest.Kategorie = cbKategorie.Text
            End If

            ' Room section: asks cZT whether the room is free for the stay, takes over the room's
            ' category and matches the person count to its beds.
            If ptest.Zimmer = True Then
                'ZIMMER TESTEN
                If Fl.IsLeerStr(cbKategorie.Text) = False Or Fl.IsLeerStr(tbZimmerNr.Text) = False Then
                    ErrorProvider1.SetError(cbKategorie, "")
                End If

                If Fl.IsLeerStr(tbZimmerNr.Text) = False Then
                    If Not IsNothing(cZT) Then
                        ' The guest's own id is passed along, so the check can leave out this
                        ' guest's booking.
                        Dim test As Integer = cZT.IstZimmerFrei(tbZimmerNr.Text, dtpAnreise.Value, dtpAbreise.Value, cGs.GastID)
                        Select Case test
                            ' Partly or fully booked rooms can still be accepted: on YES the room
                            ' stays and its category is copied, on any other answer the room is
                            ' cleared and the run reports an abort.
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
                            ' Error and fully-booked states allow no override; the room is always
                            ' cleared and the abort flag set.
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
                        ' Applied after the Select for every status, with the same rule as for
                        ' Belegung above: 0 takes the bed count, a lower count warns with message
                        ' 35, a higher or equal count is cut to it. Example: 3 beds and 4 persons
                        ' gives 3.
                        If cZT.Betten > 0 Then
                            If unAnzPersonen.Value = 0 Then
                                unAnzPersonen.Value = cZT.Betten
                            ElseIf unAnzPersonen.Value < cZT.Betten Then
                                Call Mel.Message(35)
                            Else
                                unAnzPersonen.Value = cZT.Betten
                            End If
                        End If
                    End If
                End If
                ptest.Zimmer = False
                Ftest.Zimmer = tbZimmerNr.Text
            End If

            ' Arrival section: the number of nights stays fixed and departure moves with arrival.
            ' Arrival on the 10th with 3 nights gives departure on the 13th.
            If ptest.Anreise = True Then

                'Ankunfstag
                If unNaechte.Value < 1 Then
                    unNaechte.Value = 1
                End If
                dtpAbreise.Value = DateAdd(DateInterval.Day, unNaechte.Value, dtpAnreise.Value)
                SetzeWochentagname()

                'ANREISE TESTEN

                If dtpAnreise.Value < cnf.Arbeitsdatum Then
                    Mel.Variablele_1 = dtpAnreise.Value.ToLongDateString
                    Call Mel.Message(15)
                End If

                ' Runs after departure has been recomputed, so it sees the new arrival and
                ' departure together.
                Call OptionsDatumTestGegenAnreise()

                ptest.Anreise = False
                Ftest.Anreise = dtpAnreise.Value
            End If

            ' Nights section: a count above 100 needs a YES to message 17, with the count passed
            ' in Variablele_1.
            If ptest.Naechte = True Then
                'NÄCHTE TESTEN
                If unNaechte.Value > 100 Then
                    'Zahl zu hoch?
                    Mel.Variablele_1 = unNaechte.Value.ToString
                    If Mel.Message(17) = MessageReturn.YES Then
                    Else
                        ' The abort flag is set, but departure below is still recomputed from the
                        ' large count; the caller decides what the abort means.
                        Abbrechen = True
                    End If
                End If
                ' Departure is arrival plus nights, e.g. arrival on the 1st with 5 nights gives
                ' the 6th.
                dtpAbreise.Value = DateAdd(DateInterval.Day, unNaechte.Value, dtpAnreise.Value)
                SetzeWochentagname()
                ptest.Naechte = False
                Ftest.Naechte = unNaechte.Value
            End If

            ' Departure section: the nights are recomputed from the two dates, the reverse of the
            ' arrival and nights sections.
            If ptest.Abreise = True Then
                'AbreiseTesten
                unNaechte.Value = DateDiff(DateInterval.Day, dtpAnreise.Value, dtpAbreise.Value)
                ' A departure on or before arrival gives 0 or fewer nights; it is raised to 1 and
                ' departure is moved to the day after arrival. Arrival and departure both on the
                ' 10th end as 1 night with departure on the 11th.
                If unNaechte.Value < 1 Then
                    unNaechte.Value = 1
                    Mel.Message(16)
                    dtpAbreise.Value = DateAdd(DateInterval.Day, unNaechte.Value, dtpAnreise.Value)
                End If
                SetzeWochentagname()
                ptest.Abreise = False
                Ftest.Abreise = dtpAbreise.Value
            End If

            ' Persons section: with a room or category the count is kept at least 1; with neither
            ' and a positive count an automatic room search runs; otherwise the count is set to 0.
            If ptest.Personen = True Then
                ''PERSONENZAHL TESTEN
                If Fl.IsLeerStr(tbZimmerNr.Text) = False Or Fl.IsLeerStr(cbKategorie.Text) = False Then
                    If unAnzPersonen.Value < 1 Then
                        unAnzPersonen.Value = 1
                    End If
                    ' Both lines only matter on this branch; the later assignment of
                    ' Ftest.Personen overwrites this value on every branch.
                    ptest.Personen = False
                    Ftest.Personen = unAnzPersonen.Value
                ElseIf Fl.IsLeerStr(tbZimmerNr.Text) = True And Fl.IsLeerStr(cbKategorie.Text) = True And unAnzPersonen.Value > 0 Then
                    'Zimmersuche starten
                    'Hiernach: sowohl Kategorie als auch Zimmer-Nr. frei!!!!!
                    Dim zm As New ClsAutoZimmer
                    ' Passed to ClsAutoZimmer so the search looks for a free room for the whole
                    ' stay, from arrival to departure.
                    zm.NurDurchgehendFrei = True
                    Dim nzm As String = zm.GetAutozimmer(dtpAnreise.Value, dtpAbreise.Value, cGs.GastID, CInt(unAnzPersonen.Value))
                    ' An empty string means no room was found; message 37 then receives the person
                    ' count and room and category stay blank.
                    If nzm <> "" Then
                        tbZimmerNr.Text = nzm
                        cbKategorie.Text = zm.GefundeneKategorie
                    Else
                        Mel.Variablele_1 = unAnzPersonen.Value.ToString
                        Mel.Message(37)
                    End If

                    zm = Nothing
                Else
                    unAnzPersonen.Value = 0
                End If

                'PERSONENZAHL TESTEN ENDE
                ptest.Personen = False
                ' Records the final count, including a count changed by the room search or set to
                ' 0.
                Ftest.Personen = unAnzPersonen.Value
            End If

            ' Price section: runs when a category or a price list is given; each of the four
            ' service slots is priced separately and the slots are summed into the totals.
            If ptest.Preise = True Then
                ''PREISE FINDEN

                If Fl.IsLeerStr(cbKategorie.Text) = False Or Fl.IsLeerStr(cbPreisliste.Text) = False Then

                    ' Sonderpreissatz becomes True as soon as any slot has a manually entered unit
                    ' price, and then decides which pair of total labels gets filled.
                    Dim Sonderpreissatz As Boolean = False
                    Dim Gesamt_Schnittpreis As Decimal = 0
                    Dim Gesamt_Schnittpreis_Sonder As Decimal = 0
                    ' Reset after each slot; a slot whose service is empty or whose price lookup
                    ' failed leaves it False, and all that slot's fields are cleared.
                    Dim PreissatzGefunden As Boolean = False

                    ' Prices are asked for at least one person, because the person count is passed
                    ' to every price lookup.
                    If unAnzPersonen.Value = 0 Then
                        unAnzPersonen.Value = 1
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
                        ' A slot with a service but no quantity is priced for quantity 1.
                        If unAnzahl1.Value = 0 Then
                            unAnzahl1.Value = 1
                        End If

                        Dim cPL As New clsPreisFindung(dtpAnreise.Value, dtpAbreise.Value, tbTagesleistung1.Text, cbPreisliste.Text, cbKategorie.Text, unAnzPersonen.Value)
                        ' Status 0 means a price was found; any other value goes to
                        ' FehlermeldungenAusPreisfindung and the slot is cleared below.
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
                            ' A special price is copied into the manual unit price only when that
                            ' field is still 0, so a price typed in by the user is kept.
                            If unEpreis1.Value = 0 Then
                                If cPL.IsSonderPreis = True Then
                                    unEpreis1.Value = cPL.SchnittpreisSonder
                                End If
                            End If

                            ' The average price per night includes the average of the arrangement,
                            ' e.g. 80 plus 20 gives 100.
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
                            ' Fixed prices cannot be overridden: the manual field is disabled and
                            ' emptied, so its value no longer adds to the special sum. Otherwise
                            ' it is enabled only when IsRabatt is False.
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

                            ' Per-person prices multiply by the person count as well. Quantity 2,
                            ' price 90 and 3 persons give 540, and the same values without per
                            ' person give 180.
                            If cPL.ProPerson = True Then
                                lblPP1.Text = "X"
                                ' The EB and T markers exclude each other: one of them is always X
                                ' for a priced slot.
                                If cPL.EinalBuchen = True Then
                                    lblEB1.Text = "X"
                                    lblt1.Text = ""
                                Else
                                    lblEB1.Text = ""
                                    lblt1.Text = "X"
                                End If
                                Summe1 = unAnzahl1.Value * Schnittpreis1 * unAnzPersonen.Value
                                ' A manual unit price replaces the average price in the special
                                ' sum only; without one the special sum equals the normal sum, so
                                ' slots can be mixed in the special total.
                                If unEpreis1.Value > 0 Then
                                    SummeSonder1 = unAnzahl1.Value * unEpreis1.Value * unAnzPersonen.Value
                                    Sonderpreissatz = True
                                Else
                                    SummeSonder1 = Summe1
                                End If
                            Else
                                Summe1 = unAnzahl1.Value * Schnittpreis1
                                lblPP1.Text = ""
                                If cPL.EinalBuchen = True Then
                                    lblEB1.Text = "X"
                                    lblt1.Text = ""
                                Else
                                    lblEB1.Text = ""
                                    lblt1.Text = "X"
                                End If
                                If unEpreis1.Value > 0 Then
                                    SummeSonder1 = unAnzahl1.Value * unEpreis1.Value
                                    Sonderpreissatz = True
                                Else
                                    SummeSonder1 = Summe1
                                End If
                            End If

                        Else
                            Call FehlermeldungenAusPreisfindung(cPL.Status, tbTagesleistung1.Text)
                        End If
                    End If
                    ' Also reached when the slot's service was empty, which blanks the slot's
                    ' fields again.
                    If PreissatzGefunden = False Then
                        tbTagesleistung1.Text = ""
                        unAnzahl1.Text = ""
                        lblSchnittPreis1.Text = ""
                        unEpreis1.Text = ""
                        lblPP1.Text = ""
                        lblEB1.Text = ""
                        lblt1.Text = ""
                    End If
                    PreissatzGefunden = False
                    '2.LEISTUNG VORBEREITEN

                    If tbTagesleistung2.Text.Length > 0 Then
                        If unAnzahl2.Value = 0 Then
                            unAnzahl2.Value = 1
                        End If

                        ' Same steps as the first slot, except that special prices are not checked
                        ' here and the manual price is never filled in automatically.
                        Dim cPL As New clsPreisFindung(dtpAnreise.Value, dtpAbreise.Value, tbTagesleistung2.Text, cbPreisliste.Text, cbKategorie.Text, unAnzPersonen.Value)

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
                                Summe2 = unAnzahl2.Value * Schnittpreis2 * unAnzPersonen.Value
                                If unEpreis2.Value > 0 Then
                                    SummeSonder2 = unAnzahl2.Value * unEpreis2.Value * unAnzPersonen.Value
                                    Sonderpreissatz = True
                                Else
                                    SummeSonder2 = Summe2
                                End If
                            Else
                                Summe2 = unAnzahl2.Value * Schnittpreis2
                                lblPP2.Text = ""
                                If cPL.EinalBuchen = True Then
                                    lblEB2.Text = "X"
                                    lblT2.Text = ""
                                Else
                                    lblEB2.Text = ""
                                    lblT2.Text = "X"
                                End If
                                If unEpreis2.Value > 0 Then
                                    SummeSonder2 = unAnzahl2.Value * unEpreis2.Value
                                    Sonderpreissatz = True
                                Else
                                    SummeSonder2 = Summe2
                                End If
                            End If

                        Else
                            Call FehlermeldungenAusPreisfindung(cPL.Status, tbTagesleistung2.Text)
                        End If
                    End If

                    ' Clears the second slot when its service was empty or its lookup failed.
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
                        If unAnzahl3.Value = 0 Then
                            unAnzahl3.Value = 1
                        End If

                        ' Third slot, priced in the same way as the second.
                        Dim cPL As New clsPreisFindung(dtpAnreise.Value, dtpAbreise.Value, tbTagesleistung3.Text, cbPreisliste.Text, cbKategorie.Text, unAnzPersonen.Value)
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
                                Summe3 = unAnzahl3.Value * Schnittpreis3 * unAnzPersonen.Value
                                If unEpreis3.Value > 0 Then
                                    SummeSonder3 = unAnzahl3.Value * unEpreis3.Value * unAnzPersonen.Value
                                    Sonderpreissatz = True
                                Else
                                    SummeSonder3 = Summe3
                                End If
                            Else
                                Summe3 = unAnzahl3.Value * Schnittpreis3
                                lblPP3.Text = ""
                                If cPL.EinalBuchen = True Then
                                    lblEB3.Text = "X"
                                    lblT3.Text = ""
                                Else
                                    lblEB3.Text = ""
                                    lblT3.Text = "X"
                                End If
                                If unEpreis3.Value > 0 Then
                                    SummeSonder3 = unAnzahl3.Value * unEpreis3.Value
                                    Sonderpreissatz = True
                                Else
                                    SummeSonder3 = Summe3
                                End If
                            End If

                        Else
                            Call FehlermeldungenAusPreisfindung(cPL.Status, tbTagesleistung3.Text)

                        End If
                    End If
                    ' Clears the third slot when its service was empty or its lookup failed.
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
                        If unAnzahl4.Value = 0 Then
                            unAnzahl4.Value = 1
                        End If

                        ' Fourth slot, priced in the same way as the second.
                        Dim cPL As New clsPreisFindung(dtpAnreise.Value, dtpAbreise.Value, tbTagesleistung4.Text, cbPreisliste.Text, cbKategorie.Text, unAnzPersonen.Value)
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
                                Summe4 = unAnzahl4.Value * Schnittpreis4 * unAnzPersonen.Value
                                If unEpreis4.Value > 0 Then
                                    SummeSonder4 = unAnzahl4.Value * unEpreis4.Value * unAnzPersonen.Value
                                    Sonderpreissatz = True
                                Else
                                    SummeSonder4 = Summe4
                                End If
                            Else

                                Summe4 = unAnzahl4.Value * Schnittpreis4
                                lblPP4.Text = ""
                                If cPL.EinalBuchen = True Then
                                    lblEB4.Text = "X"
                                    lblT4.Text = ""
                                Else
                                    lblEB4.Text = ""
                                    lblT4.Text = "X"
                                End If
                                If unEpreis4.Value > 0 Then
                                    SummeSonder4 = unAnzahl4.Value * unEpreis4.Value
                                    Sonderpreissatz = True
                                Else
                                    SummeSonder4 = Summe4
                                End If
                            End If

                        Else
                            Call FehlermeldungenAusPreisfindung(cPL.Status, tbTagesleistung4.Text)
                        End If
                    End If
                    ' Unlike the other slots, this one also resets the background of its
                    ' average-price label when it is cleared, so an orange fixed-price color does
                    ' not stay.
                    If PreissatzGefunden = False Then
                        tbTagesleistung4.Text = ""
                        unAnzahl4.Text = ""
                        lblSchnittPreis4.Text = ""
                        lblSchnittPreis4.BackColor = lblT4.BackColor
                        unEpreis4.Text = ""
                        lblPP4.Text = ""
                        lblEB4.Text = ""
                        lblT4.Text = ""
                    End If

                    ' With any manual price only the special totals are written, and the normal
                    ' total labels keep their earlier text. Without one the special labels are
                    ' blanked. Both totals are the per-night sum times the nights: 540 plus 60 is
                    ' 600 per night and 1800 for 3 nights.
                    If Sonderpreissatz = True Then
                        Gesamt_Schnittpreis_Sonder = SummeSonder1 + SummeSonder2 + SummeSonder3 + SummeSonder4
                        lblSchnittpreisSonder.Text = FormatCurrency(Gesamt_Schnittpreis_Sonder)
                        lblGesamtTotalSonder.Text = FormatCurrency(Gesamt_Schnittpreis_Sonder * unNaechte.Value)
                    Else
                        Gesamt_Schnittpreis = Summe1 + Summe2 + Summe3 + Summe4
                        lblSchnittpreis.Text = FormatCurrency(Gesamt_Schnittpreis)
                        lblGesamtTotal.Text = FormatCurrency(Gesamt_Schnittpreis * unNaechte.Value)
                        lblSchnittpreisSonder.Text = ""
                        lblGesamtTotalSonder.Text = ""
                    End If
                End If

            End If
        End If

        'ENDE
        mPlausibilitaetInArbeit = False
        ' True when at least one section above set Abbrechen.
        Return Abbrechen

    End Function


    ''' <summary>
    ''' Turns a failed price lookup into a message: the service name always goes into Variablele_1,
    ''' a positive status also goes into Variablele_2 for message 46, and -1 to -3 select messages
    ''' 47 to 49.
    ''' </summary>
    Private Sub FehlermeldungenAusPreisfindung(ByVal Status As Integer, ByVal Leistung As String)
        With Mel
            .Variablele_1 = Leistung
            ' Other status values, such as below -3, match no case and show nothing.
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

    ''' <summary>
    ''' Opens the room-search form for the current dates and category and copies the chosen room,
    ''' category, dates and nights into this form.
    ''' </summary>
    Private Sub Zimmersuche()


        ' No search for arrival dates at or outside the MinDatum and MaxDatum bounds, or for
        ' arrival after departure; equal dates are allowed.
        If dtpAnreise.Value <= MinDatum Or dtpAnreise.Value >= MaxDatum Then Exit Sub
        If dtpAnreise.Value > dtpAbreise.Value Then Exit Sub

        Dim innerFrmSuche As New FrmZimmerSuche
        ' An empty return means nothing was chosen, and the form fields stay as they were.
        If innerFrmSuche.StarteZimmersuche(dtpAnreise.Value, dtpAbreise.Value, cbKategorie.Text) <> "" Then
            ' Vorbereitung is True while the search results are written into the controls and
            ' False once they are all set.
            Vorbereitung = True
            tbZimmerNr.Text = innerFrmSuche.Zimmer
            cbKategorie.Text = innerFrmSuche.Kategorie
            dtpAnreise.Value = innerFrmSuche.Anreise
            dtpAbreise.Value = innerFrmSuche.Abreise
            unNaechte.Value = innerFrmSuche.Naechte
            Vorbereitung = False
            ' The category is checked again only when it differs from the last checked one, while
            ' prices are always recalculated because dates or room may have changed.
            If Ftest.Kategorie <> cbKategorie.Text Then ptest.Kategorie = True
            ptest.Preise = True
            ' Not called while a check is running, which prevents a nested run; the abort result
            ' is not used here.
            If mPlausibilitaetInArbeit = False Then Call Plausibilitaet()
        End If
        ' Runs whether or not a room was chosen, so the search form is always released.
        innerFrmSuche.Close()
        innerFrmSuche.Dispose()
    End Sub

    Private Sub tbZimmerNr_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbZimmerNr.DoubleClick
        Zimmersuche()
    End Sub

    Private Sub CFrmBLPGastinfo_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Closing is refused while Plausibilitaet is running, so the fields and the objects it
        ' uses are not released in the middle of a check.
        If mPlausibilitaetInArbeit Then
            e.Cancel = True
            Return
        End If
        ' Mono validates every field on closing (.NET only the active one) and refuses to close when
        ' one of them fails; the window closes as it does under .NET.
        e.Cancel = False

        ' Called before the references are set to Nothing below.
        SatzFreigeben()


        ' Drops the form's references to its helper objects; Plausibilitaet and the other code
        ' here must not run after this point.
        cGs = Nothing
        cBs = Nothing
        BrAnr = Nothing
        Plz = Nothing
        cZT = Nothing
        cKAT = Nothing

    End Sub

End Class
