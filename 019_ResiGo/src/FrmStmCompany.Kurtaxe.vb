' Manages the tourist-tax (Kurtaxe) part of the company settings form, along with the Tripadvisor
' settings and the VAT-key fields for tips and prepayments. The radio buttons store a
' calculation-type code in unBettenStrTyp and show only the controls that type uses. FülleKurtaxe
' loads a new ClsKurtaxe into KT and then into the controls. SaveKurtaxe writes the controls back
' and persists them. Seasons are edited through AktivKS: the list-click, New, add and delete
' handlers move one ClsKurtaxeSaison between the editor and KT.KurtaxeSaisonZeiten. The
' Tripadvisor values are read from and written to an INI file only when both required files exist.
Imports System.IO

Partial Class FrmStmCompany
    Inherits System.Windows.Forms.Form

#Region "Properties"
    ''' <summary>
    ''' Reentry guard for TxbMwstTip_TextChanged: a bad key makes that handler set TxbMwstTip.Value
    ''' = 0, which can raise TextChanged again, and while ew is True the nested call returns at
    ''' once.
    ''' </summary>
    Private ew As Boolean
    ''' <summary>
    ''' Same reentry guard as ew, but for TxbMwstVorauszahlung_TextChanged.
    ''' </summary>
    Private ex As Boolean
#End Region

    ''' <summary>
    ''' Each type handler acts only when its button becomes checked; the CheckedChanged raised by
    ''' the button being unchecked falls through the If. This one stores code 1, shows the
    ''' percentage group and resets NupAnz to 0 so no night count is left behind.
    ''' </summary>
    Private Sub rbProzentVomNetto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbProzentVomNetto.CheckedChanged
        If rbProzentVomNetto.Checked = True Then
            unBettenStrTyp.Value = 1

            gbFestbetrag.Visible = False
            gbProzent.Visible = True
            lblAnzahlNächte.Visible = False
            NupAnz.Visible = False
            NupAnz.Value = 0
            pnlStaffel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Code 2: same layout as code 1, percentage group shown and night count reset to 0.
    ''' </summary>
    Private Sub rbProzentVomBrutto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbProzentVomBrutto.CheckedChanged
        If rbProzentVomBrutto.Checked = True Then
            unBettenStrTyp.Value = 2

            gbFestbetrag.Visible = False
            gbProzent.Visible = True
            lblAnzahlNächte.Visible = False
            NupAnz.Visible = False
            NupAnz.Value = 0
            pnlStaffel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Code 3 shows the fixed-amount group and the night count; NupAnz is not reset, so its value
    ''' carries over when switching between codes 3 and 4.
    ''' </summary>
    Private Sub rbFixZimmer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFixZimmer.CheckedChanged
        If rbFixZimmer.Checked = True Then
            unBettenStrTyp.Value = 3

            gbFestbetrag.Visible = True
            gbProzent.Visible = False
            lblAnzahlNächte.Visible = True
            NupAnz.Visible = True
            pnlStaffel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Code 4, with the same layout as code 3.
    ''' </summary>
    Private Sub rbFixPerson_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFixPerson.CheckedChanged
        If rbFixPerson.Checked = True Then
            unBettenStrTyp.Value = 4

            gbFestbetrag.Visible = True
            gbProzent.Visible = False
            lblAnzahlNächte.Visible = True
            NupAnz.Visible = True
            pnlStaffel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Code 5 shows only the scale panel pnlStaffel and resets the night count.
    ''' </summary>
    Private Sub rbUmsatzStaffel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUmsatzStaffel.CheckedChanged
        If rbUmsatzStaffel.Checked = True Then
            unBettenStrTyp.Value = 5

            gbFestbetrag.Visible = False
            gbProzent.Visible = False
            lblAnzahlNächte.Visible = False
            NupAnz.Visible = False
            NupAnz.Value = 0
            pnlStaffel.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Code 9 hides every detail group and resets the night count to 0.
    ''' </summary>
    Private Sub rbManual_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbManual.CheckedChanged
        If rbManual.Checked = True Then
            unBettenStrTyp.Value = 9

            gbFestbetrag.Visible = False
            gbProzent.Visible = False
            lblAnzahlNächte.Visible = False
            NupAnz.Visible = False
            NupAnz.Value = 0
            pnlStaffel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' KT is replaced with a new ClsKurtaxe on every call, even when Cnf.Kurtaxe is off; in that
    ''' case the controls keep their previous contents.
    ''' </summary>
    Private Sub FülleKurtaxe()
        KT = New ClsKurtaxe
        If Cnf.Kurtaxe Then 'Kurtaxe benutzen
            cbxReferenzArtikelKurtaxe.Text = KT.ReferenzArtikelID
            unAnz.Value = KT.KurtaxeMaxAnz
            tbxBez1.Text = KT.Satz1Text
            tbxBez2.Text = KT.Satz2Text
            tbxBez3.Text = KT.Satz3Text
            tbxBez4.Text = KT.Satz4Text
            unSatz1.Value = KT.Satz1Betrag
            unSatz2.Value = KT.Satz2Betrag
            unSatz3.Value = KT.Satz3Betrag
            unSatz4.Value = KT.Satz4Betrag
            cbxSaison.Checked = KT.Saison
            If KT.Saison Then
                ZeigeListview()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds lvSaison from KT.KurtaxeSaisonZeiten, one row per season in list order: from, to
    ''' and four rates formatted as currency.
    ''' </summary>
    Private Sub ZeigeListview()
        With lvSaison
            .Items.Clear()
            .BeginUpdate()
            Dim Lw As ListViewItem
            For Each Ks As ClsKurtaxeSaison In KT.KurtaxeSaisonZeiten
                Lw = .Items.Add(Ks.Von.ToShortDateString) 'Von
                With Lw.SubItems
                    .Add(Ks.Bis.ToShortDateString) 'Bis
                    .Add(FormatCurrency(Ks.Satz1Betrag)) 'Satz 1
                    .Add(FormatCurrency(Ks.Satz2Betrag)) 'Satz 2
                    .Add(FormatCurrency(Ks.Satz3Betrag)) 'Satz 3
                    .Add(FormatCurrency(Ks.Satz4Betrag)) 'Satz 4
                End With
                ' lvSaison_Click reads this Tag and removes that same object from KT's list, so
                ' the Tag must be the instance held in the list.
                Lw.Tag = Ks 'Referenz
            Next
            .EndUpdate()
        End With

    End Sub

    ''' <summary>
    ''' KT must already be set by FülleKurtaxe. Seasons are not copied here because the editor
    ''' handlers change KT.KurtaxeSaisonZeiten directly.
    ''' </summary>
    Private Sub SaveKurtaxe()
        KT.ReferenzArtikelID = cbxReferenzArtikelKurtaxe.Text
        KT.KurtaxeMaxAnz = unAnz.Value
        KT.Satz1Text = tbxBez1.Text
        KT.Satz2Text = tbxBez2.Text
        KT.Satz3Text = tbxBez3.Text
        KT.Satz4Text = tbxBez4.Text
        KT.Satz1Betrag = unSatz1.Value
        KT.Satz2Betrag = unSatz2.Value
        KT.Satz3Betrag = unSatz3.Value
        KT.Satz4Betrag = unSatz4.Value
        KT.Saison = cbxSaison.Checked


        KT.SaveKurtaxe()

    End Sub

    ''' <summary>
    ''' Only visibility changes; the hidden panel keeps its values.
    ''' </summary>
    Private Sub cbxNoKurtaxe_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxNoKurtaxe.CheckedChanged
        If cbxNoKurtaxe.Checked Then
            pnlKurtaxe.Visible = False
        Else
            pnlKurtaxe.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' With seasons on, the flat rate fields are hidden because the rates come from the season
    ''' list; the rate names in tbxBez1..4 stay visible in both modes.
    ''' </summary>
    Private Sub cbxSaison_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSaison.CheckedChanged
        If cbxSaison.Checked Then
            pnlSaison.Visible = True
            lblPersonNacht.Visible = False
            unSatz1.Visible = False
            unSatz2.Visible = False
            unSatz3.Visible = False
            unSatz4.Visible = False
        Else
            pnlSaison.Visible = False
            lblPersonNacht.Visible = True
            unSatz1.Visible = True
            unSatz2.Visible = True
            unSatz3.Visible = True
            unSatz4.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' A new season exists only in the editor until btnInListe appends it. btnDelete stays hidden,
    ''' so a list click does not push this unsaved season into KT's list.
    ''' </summary>
    Private Sub btnNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNeu.Click
        AktivKS = New ClsKurtaxeSaison
        UniDateVon.Focus()
    End Sub

    ''' <summary>
    ''' Does nothing unless New or a list click has set AktivKS. No sorting happens here, so seasons
    ''' stay in insertion order.
    ''' </summary>
    Private Sub btnInListe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInListe.Click
        If IsNothing(AktivKS) Then
            Exit Sub
        End If

        If Not EingabeOK() Then
            Exit Sub
        End If

        btnDelete.Visible = False
        AktivKS.Von = UniDateVon.Value
        AktivKS.Bis = UniDateBis.Value
        AktivKS.Satz1Betrag = unSatzEdit1.Value
        AktivKS.Satz2Betrag = unSatzEdit2.Value
        AktivKS.Satz3Betrag = unSatzEdit3.Value
        AktivKS.Satz4Betrag = unSatzEdit4.Value
        ' A season picked from the list was removed at click time, so re-adding it here moves it
        ' to the end of the list.
        KT.KurtaxeSaisonZeiten.Add(AktivKS)
        EditorLeeren()
        AktivKS = Nothing

        ZeigeListview()
        btnNeu.Visible = True

    End Sub

    Private Function EingabeOK() As Boolean

        Return True
    End Function

    ''' <summary>
    ''' A season picked from the list is already out of KT's list, so dropping AktivKS deletes it
    ''' for good.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        EditorLeeren()
        AktivKS = Nothing
        btnDelete.Visible = False
        btnNeu.Visible = True
    End Sub

    ''' <summary>
    ''' Clears the editor through Text rather than Value.
    ''' </summary>
    Private Sub EditorLeeren()
        UniDateVon.Text = ""
        UniDateBis.Text = ""
        unSatzEdit1.Text = ""
        unSatzEdit2.Text = ""
        unSatzEdit3.Text = ""
        unSatzEdit4.Text = ""
    End Sub

    Private Sub lvSaison_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvSaison.Click
        If IsNothing(lvSaison.SelectedItems) Then
            Exit Sub
        End If
        If lvSaison.SelectedItems.Count <= 0 Then
            Exit Sub
        End If
        ' A season taken from the list earlier and still in the editor goes back into KT's list
        ' before the new selection replaces it.
        If Not IsNothing(AktivKS) AndAlso btnDelete.Visible Then
            KT.KurtaxeSaisonZeiten.Add(AktivKS)
        End If
        ' The Tag is the ClsKurtaxeSaison stored by ZeigeListview.
        AktivKS = lvSaison.SelectedItems(0).Tag

        UniDateVon.Value = AktivKS.Von
        UniDateBis.Value = AktivKS.Bis
        unSatzEdit1.Value = AktivKS.Satz1Betrag
        unSatzEdit2.Value = AktivKS.Satz2Betrag
        unSatzEdit3.Value = AktivKS.Satz3Betrag
        unSatzEdit4.Value = AktivKS.Satz4Betrag
        ' While the season is in the editor it is missing from KT's list. Only btnInListe or
        ' another list click puts it back, and a visible btnDelete marks this state.
        KT.KurtaxeSaisonZeiten.Remove(AktivKS)
        ZeigeListview()
        btnDelete.Visible = True
        btnNeu.Visible = False
    End Sub

#Region "Tripadvisor"
    ''' <summary>
    ''' Returns True only when both the settings file and Tripadvisor.exe in gbl_AppPfad exist; And
    ''' evaluates both File.Exists calls.
    ''' </summary>
    Private Function tripadvisorconfig() As Boolean

        Return File.Exists(iTripadvisorDatei) And File.Exists(gbl_AppPfad & "Tripadvisor.exe")

    End Function

    ''' <summary>
    ''' Reads the location and partner values from the INI section named by selection; when the
    ''' files are missing, the text boxes stay unchanged.
    ''' </summary>
    Private Sub tripadDatenladen()
        If tripadvisorconfig() Then
            txttripadLocation.Text = ini.INIGetValue(iTripadvisorDatei, selection, "location")
            txttripadPartner.Text = ini.INIGetValue(iTripadvisorDatei, selection, "partner")
        End If
    End Sub
    ''' <summary>
    ''' Writes both values back to the same section, and only under the same file check as
    ''' tripadDatenladen.
    ''' </summary>
    Private Sub tripadSpeichern()
        If tripadvisorconfig() Then
            ini.INISetValue(iTripadvisorDatei, selection, "location", txttripadLocation.Text)
            ini.INISetValue(iTripadvisorDatei, selection, "partner", txttripadPartner.Text)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Shows the tip panel only while the box is checked; its values are kept.
    ''' </summary>
    Private Sub cbxSonderTip_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSonderTip.CheckedChanged
        If cbxSonderTip.Checked Then
            pnlTip.Visible = True
        Else
            pnlTip.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Same for the prepayment panel.
    ''' </summary>
    Private Sub cbxSonderVorauszahlung_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSonderVorauszahlung.CheckedChanged
        If cbxSonderVorauszahlung.Checked Then
            pnlVorauszahlung.Visible = True
        Else
            pnlVorauszahlung.Visible = False
        End If
    End Sub


#Region "Events"
    ''' <summary>
    ''' Keys 0 to 5 show the matching Cnf.Mwst percentage. Any other number, for example 7, sets an
    ''' error, shows ERR and resets the value to 0; the TextChanged this raises is swallowed by ew,
    ''' so ERR stays. Non-numeric text changes nothing.
    ''' </summary>
    Private Sub TxbMwstTip_TextChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles TxbMwstTip.TextChanged

        If ew Then
            Exit Sub
        End If
        ew = True

        Dim MwstSchluessel As Integer
        If IsNumeric(TxbMwstTip.Text) Then
            MwstSchluessel = CInt(TxbMwstTip.Text)
            If MwstSchluessel > -1 And MwstSchluessel < 6 Then
                ErrorProvider1.SetError(TxbMwstTip, "")
                LblMwstTip.Text = Cnf.Mwst(MwstSchluessel).Prozent.ToString
            Else
                ErrorProvider1.SetError(TxbMwstTip, Mu.TransText("Der MwSt-Schlüssel muß zwischen 0 und 5 liegen."))
                LblMwstTip.Text = "ERR"
                TxbMwstTip.Value = 0
            End If
        End If
        ew = False
    End Sub
    ''' <summary>
    ''' Same validation for the prepayment VAT key, guarded by ex.
    ''' </summary>
    Private Sub TxbMwstVorauszahlung_TextChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles TxbMwstVorauszahlung.TextChanged

        If ex Then
            Exit Sub
        End If
        ex = True

        Dim MwstSchluessel As Integer
        If IsNumeric(TxbMwstVorauszahlung.Text) Then
            MwstSchluessel = CInt(TxbMwstVorauszahlung.Text)
            If MwstSchluessel > -1 And MwstSchluessel < 6 Then
                ErrorProvider1.SetError(TxbMwstVorauszahlung, "")
                LblMwstVorauszahlung.Text = Cnf.Mwst(MwstSchluessel).Prozent.ToString
            Else
                ErrorProvider1.SetError(TxbMwstVorauszahlung, Mu.TransText("Der MwSt-Schlüssel muß zwischen 0 und 5 liegen."))
                LblMwstVorauszahlung.Text = "ERR"
                TxbMwstVorauszahlung.Value = 0
            End If
        End If
        ex = False
    End Sub
#End Region
End Class
