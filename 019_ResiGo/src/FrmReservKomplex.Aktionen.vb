' Builds the reservation form's toolbar and carries out its actions: starting a reservation,
' address, room and service search, saving, cancelling, room assignment and closing. cRS holds the
' reservation being edited and cGS the guest being edited; after every save or guest cancellation
' the guests are reloaded from storage and a fresh blank guest is appended as cGS. Each action
' routine is guarded by its own flag (hc, hd, he, hf, hg, hi) against running twice at once.
' Vorbereitung is set while code fills fields, so the list-change handlers skip their checks.
' ptest flags tell Plausibilitaet which parts to recheck.
Imports System.ComponentModel
Imports ResiGo.modResiStart

Partial Friend Class FrmReservKomplex
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds the buttons in display order, grouped by separators. Every button gets the same click
    ''' handler, so its Tag string is the only value that tells the actions apart. ImageIndex points
    ''' into Gbl_Li, so reordering that list changes the icons. A second call would add every button
    ''' a second time.
    ''' </summary>
    Private Sub ToolStripInit()
        Dim t As ToolStrip = Me.ToolStrip1
        With t
            .BackColor = lay.BackColor2Tool
            .ForeColor = lay.ForeColorTool
            ' Images from the shared list are drawn at 40 by 35 pixels, with the text placed below
            ' them.
            .ImageScalingSize = New Size(40, 35)
            .LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow
            .GripStyle = ToolStripGripStyle.Hidden
            .ImageList = Gbl_Li
        End With

        ' Every button is built the same way: the image above the text, a Tag naming the action,
        ' and ToolStripButton_Click as the handler. The reference tsb is reused for each new
        ' button once the previous one has been added.
        Dim tsb As New System.Windows.Forms.ToolStripButton
        With tsb

            .TextImageRelation = TextImageRelation.ImageAboveText
            .Tag = "neu"
            .Text = "Neue Reservierung"
            .ToolTipText = "Neue Reservierung anlegen."
            .ImageIndex = 0
            AddHandler .Click, AddressOf ToolStripButton_Click

        End With
        'zur ToolStrip hinzufügen
        ToolStrip1.Items.Add(tsb)

        tsb = New System.Windows.Forms.ToolStripButton
        With tsb
            .TextImageRelation = TextImageRelation.ImageAboveText
            .Tag = "neugast"
            .Text = "Neuer Gast"
            .ToolTipText = "Neuer Gast der Reservierung hinzufügen."
            .ImageIndex = 16
            AddHandler .Click, AddressOf ToolStripButton_Click
        End With
        'zur ToolStrip hinzufügen
        ToolStrip1.Items.Add(tsb)


        ' The separators only group the buttons visually: new items, then the working actions,
        ' then output and transfer, then closing.
        Dim tSep As New System.Windows.Forms.ToolStripSeparator
        'zur ToolStrip hinzufügen
        ToolStrip1.Items.Add(tSep)

        tsb = New System.Windows.Forms.ToolStripButton
        With tsb
            .TextImageRelation = TextImageRelation.ImageAboveText
            .Tag = "such"
            .Text = "Suchen"
            ' Of the shortcut keys named in the tool tips, F2, F4 and F9 are handled in
            ' FrmReservierung_KeyDown below.
            .ToolTipText = "Suche Adresse, Zimmer oder Leistung [F2]."
            .ImageIndex = 2
            AddHandler .Click, AddressOf ToolStripButton_Click
        End With
        'zur ToolStrip hinzufügen
        ToolStrip1.Items.Add(tsb)

        tsb = New System.Windows.Forms.ToolStripButton
        With tsb
            .TextImageRelation = TextImageRelation.ImageAboveText
            .Tag = "save"
            .Text = "Speichern"
            .ToolTipText = "Reservierung Speichern. [F9]"
            .ImageIndex = 9
            AddHandler .Click, AddressOf ToolStripButton_Click
        End With
        'zur ToolStrip hinzufügen
        ToolStrip1.Items.Add(tsb)

        tsb = New System.Windows.Forms.ToolStripButton
        With tsb
            .TextImageRelation = TextImageRelation.ImageAboveText
            .Tag = "storno"
            .Text = "Stornieren"
            .ToolTipText = "Reservierung Stornieren. [F7]"
            .ImageIndex = 7
            AddHandler .Click, AddressOf ToolStripButton_Click
        End With
        'zur ToolStrip hinzufügen
        ToolStrip1.Items.Add(tsb)

        tSep = New System.Windows.Forms.ToolStripSeparator
        'zur ToolStrip hinzufügen
        ToolStrip1.Items.Add(tSep)

        tsb = New System.Windows.Forms.ToolStripButton
        With tsb
            .TextImageRelation = TextImageRelation.ImageAboveText
            .Tag = "druck"
            .Text = "Drucken"
            .ToolTipText = "Bestätigung drucken."
            .ImageIndex = 14
            AddHandler .Click, AddressOf ToolStripButton_Click
        End With
        'zur ToolStrip hinzufügen
        ToolStrip1.Items.Add(tsb)

        tsb = New System.Windows.Forms.ToolStripButton
        With tsb
            .TextImageRelation = TextImageRelation.ImageAboveText
            .Tag = "ol"
            .Text = "E-Mail"
            .ToolTipText = "Bestätigung als E-Mail oder mit Outlook versenden."
            .ImageIndex = 23
            AddHandler .Click, AddressOf ToolStripButton_Click
        End With
        'zur ToolStrip hinzufügen
        ToolStrip1.Items.Add(tsb)

        tsb = New System.Windows.Forms.ToolStripButton
        With tsb
            .TextImageRelation = TextImageRelation.ImageAboveText
            .Tag = "mschein"
            .Text = "Meldeschein"
            .ToolTipText = "Daten für Meldeschein ergänzen und drucken."
            .ImageIndex = 17
            AddHandler .Click, AddressOf ToolStripButton_Click
        End With
        'zur ToolStrip hinzufügen
        ToolStrip1.Items.Add(tsb)

        tsb = New System.Windows.Forms.ToolStripButton
        With tsb
            .TextImageRelation = TextImageRelation.ImageAboveText
            .Tag = "instamm"
            .Text = "In Stamm"
            .ToolTipText = "Die Gastadresse in die Stammdaten übernehmen."
            .ImageIndex = 1
            AddHandler .Click, AddressOf ToolStripButton_Click
        End With
        'zur ToolStrip hinzufügen
        ToolStrip1.Items.Add(tsb)

        tsb = New System.Windows.Forms.ToolStripButton
        With tsb
            .TextImageRelation = TextImageRelation.ImageAboveText
            .Tag = "zumkonto"
            .Text = "Konto"
            .ToolTipText = "Reservierung speichern und zum Gastkonto wechseln."
            .ImageIndex = 24
            AddHandler .Click, AddressOf ToolStripButton_Click
        End With
        'zur ToolStrip hinzufügen
        ToolStrip1.Items.Add(tsb)


        tSep = New System.Windows.Forms.ToolStripSeparator
        'zur ToolStrip hinzufügen
        ToolStrip1.Items.Add(tSep)

        ' The end button comes last, after the third separator.
        tsb = New System.Windows.Forms.ToolStripButton
        With tsb
            .TextImageRelation = TextImageRelation.ImageAboveText
            .Tag = "ende"
            .Text = "Beenden"
            .ToolTipText = "Beendet die Arbeit mit der Reservierung und schliesst das Fenster. [F4]"
            .ImageIndex = 4
            AddHandler .Click, AddressOf ToolStripButton_Click
        End With
        'zur ToolStrip hinzufügen
        ToolStrip1.Items.Add(tsb)

    End Sub

    ''' <summary>
    ''' While a plausibility check runs, closing is refused, so the check is not cut off halfway.
    ''' </summary>
    Private Sub FrmReservierung_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If mPlausiInArbeit Then
            e.Cancel = True
            Exit Sub
        End If
        ' Mono validates every field on closing (.NET only the active one) and refuses to close when
        ' one of them fails; the window closes as it does under .NET.
        e.Cancel = False

        ' hc keeps the cleanup from running a second time if Closing is raised again before it has
        ' finished. It is reset at the end, so a later close runs the full cleanup.
        If hc Then Exit Sub
        hc = True

        ' The record is released before the window is taken out of the window list. Only after
        ' that are the references to the reservation, guest and helper objects dropped.
        SatzFreigeben()
        Fensterverwaltung(Me, False)
        Plz.Close()
        cKAT = Nothing
        cZT = Nothing
        cGS = Nothing
        cRS = Nothing
        BrAnr = Nothing
        hc = False
    End Sub

    ''' <summary>
    ''' Starts an empty reservation and makes its first guest, created by Guests.AddNew, the guest
    ''' being edited. Both field groups are cleared, and the title shows the new reservation number.
    ''' </summary>
    Private Sub NeueReservierung()
        If Not IsNothing(cRS) Then cRS = Nothing
        cRS = New ClsReservierung
        'Einzelgaste
        cGS = cRS.Guests.AddNew
        Text = Texte(7) & " " & cRS.ReservierungsNr
        LvReszeile.Items.Clear()
        FelderLeerFirma(False)
        FelderLeerGast(False)
        lblStatusText.BackColor = System.Drawing.Color.LightGreen
        lblStatusText.Text = Texte(6)
        tbName1Gast.Focus()
    End Sub

    ''' <summary>
    ''' Opens the search that fits the focused control. The choice depends on whether its name
    ''' contains "Firma", "Gast", "Zimmer" or "Tagesleistung", checked in that order. Any other name
    ''' does nothing. hd blocks a second search while one is open.
    ''' </summary>
    Private Sub Suchen()
        If hd Then Exit Sub
        hd = True
        If Me.ActiveControl Is Nothing Then
            hd = False
            Exit Sub
        End If
        Dim erg As String
        Dim name0 As String = Me.ActiveControl.Name
        ' IndexOf must be greater than 0, so the word has to follow a prefix. For example,
        ' tbPlzFirma gives 5 and starts the company search, but a name starting with "Firma" would
        ' give 0 and be skipped.
        If name0.IndexOf("Firma") > 0 Then
            'wenn im Firmenfeld
            Dim f As New FrmAdressSuche
            With f
                .Kurzname = tbKurznameFirma.Text
                .Vorname = tbVornameFirma.Text
                .Name1 = tbName1Firma.Text
                .Name2 = tbName2Firma.Text
                .Strasse = tbStrasseFirma.Text
                .PLZ = tbPlzFirma.Text
                .Ort = tbOrtFirma.Text
                ' StartAdressSuche gets the current field values as a filter and returns a key; an
                ' empty string means nothing was chosen. The dialog is closed only after the
                ' result has been read.
                erg = .StartAdressSuche
            End With
            f.Close()
            f = Nothing
            If erg.Length > 0 Then
                ' The company fields are reloaded from the reservation object only when GetKunde
                ' accepts the key. Then the short-name error is cleared.
                If cRS.GetKunde(erg) Then
                    LadeAdresseFirmaAusKlasse()
                    ErrorProvider1.SetError(tbKurznameFirma, "")
                    Vorbereitung = False
                End If
            End If
        ElseIf name0.IndexOf("Gast") > 0 Then
            Dim f As New FrmAdressSuche
            With f
                .Kurzname = tbKurznameGast.Text
                .Vorname = tbVornameGast.Text
                .Name1 = tbName1Gast.Text
                .Name2 = tbName2Gast.Text
                .Strasse = tbStrasseGast.Text
                .PLZ = tbPLZGast.Text
                .Ort = tbOrtGast.Text
                erg = .StartAdressSuche
            End With
            f.Close()
            f = Nothing
            If erg.Length > 0 Then
                If cGS.GetKunde(erg) Then
                    LadeAdresseGastAusKlasse()
                    ErrorProvider1.SetError(tbKurznameGast, "")
                    Vorbereitung = False
                End If
                ' The letter salutation is built only when it is still empty. This happens
                ' whenever a key came back, even if GetKunde did not accept it.
                If Fl.IsLeerStr(tbBriefanredeGast.Text) Then MachBriefanredeGast()
            End If
        ElseIf name0.IndexOf("Zimmer") > 0 Then
            Zimmersuche()
        ElseIf name0.IndexOf("Tagesleistung") > 0 Then
            ' The service search starts with no filter. The chosen service goes into whichever
            ' Tagesleistung field has focus, and focus then moves to the next control in tab
            ' order.
            Dim f As New FrmLeistungSuche
            With f
                .Leistung = ""
                erg = .StartLeistungSuche(False)
            End With
            f.Close()
            f = Nothing
            If erg.Length > 0 Then
                Me.ActiveControl.Text = erg
                Try
                    Me.GetNextControl(Me.ActiveControl, True).Focus()
                Catch
                    gbl_ErrorBehandelt = True
                End Try
            End If
        End If
        hd = False
    End Sub

    ''' <summary>
    ''' Returns True only when the reservation and its guests have been saved. A second call while
    ''' he is set returns the default False. Every early exit resets he and the wait cursor, so a
    ''' rejected save can be retried.
    ''' </summary>
    Private Function SpeichernReservierung() As Boolean
        If IsNothing(cRS) Then Return False
        If he Then Exit Function

        ' Saving needs the signature process; without it nothing is validated or written.
        If Not Fl.SignaturBistDuDa(True) Then
            Mel.Message("Sigantur.exe ist nich am laufen. Starten Sie diese um Arbeiten zu können.")
            he = False
            Return False
        End If

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        he = True
        ' Moving focus to the toolbar ends editing in the current field, so its leave and
        ' validation handling runs before the values are read.
        ToolStrip1.Focus()
        If Fl.IsLeerStr(tbKurznameFirma.Text) Then tbKurznameFirma.Text = Blog.Reservierung.Autokurzname(tbName1Firma.Text, tbName2Firma.Text, tbVornameFirma.Text)
        If Fl.IsLeerStr(tbKurznameGast.Text) Then tbKurznameGast.Text = Blog.Reservierung.Autokurzname(tbName1Gast.Text, tbName2Gast.Text, tbVornameGast.Text)
        ' The four service rows are checked the same way. A row with a service but quantity 0
        ' stops the save. The value is read from unAnzahlNX, but the error is shown on unAnzahlN.
        ' For example, with a text in tbTagesleistung2 and unAnzahl2X at 0, row 1's error has
        ' already been cleared, row 2 is marked and False is returned.
        If tbTagesleistung1.Text.Length > 0 Then
            If unAnzahl1X.Value = 0 Then
                ErrorProvider1.SetError(unAnzahl1, "Anzahl darf nicht 0 sein")
                he = False
                Cursor.Current = System.Windows.Forms.Cursors.Default
                Return False
            Else
                ErrorProvider1.SetError(unAnzahl1, "")
            End If
        Else
            ErrorProvider1.SetError(unAnzahl1, "")
        End If

        If tbTagesleistung2.Text.Length > 0 Then
            If unAnzahl2X.Value = 0 Then
                ErrorProvider1.SetError(unAnzahl2, "Anzahl darf nicht 0 sein")
                he = False
                Cursor.Current = System.Windows.Forms.Cursors.Default
                Return False
            Else
                ErrorProvider1.SetError(unAnzahl2, "")
            End If
        Else
            ErrorProvider1.SetError(unAnzahl2, "")
        End If

        If tbTagesleistung3.Text.Length > 0 Then
            If unAnzahl3X.Value = 0 Then
                ErrorProvider1.SetError(unAnzahl3, "Anzahl darf nicht 0 sein")
                he = False
                Cursor.Current = System.Windows.Forms.Cursors.Default
                Return False
            Else
                ErrorProvider1.SetError(unAnzahl3, "")
            End If
        Else
            ErrorProvider1.SetError(unAnzahl3, "")
        End If

        If tbTagesleistung4.Text.Length > 0 Then
            If unAnzahl4X.Value = 0 Then
                ErrorProvider1.SetError(unAnzahl4, "Anzahl darf nicht 0 sein")
                he = False
                Cursor.Current = System.Windows.Forms.Cursors.Default
                Return False
            Else
                ErrorProvider1.SetError(unAnzahl4, "")
            End If
        Else
            ErrorProvider1.SetError(unAnzahl4, "")
        End If

        ' At least one short name is required, and both have already been auto-filled from the
        ' name fields if possible. The error goes on the guest field for a room reservation and on
        ' the company field otherwise.
        If Fl.IsLeerStr(tbKurznameFirma.Text) And Fl.IsLeerStr(tbKurznameGast.Text) Then
            If rbZimRes.Checked Then
                ErrorProvider1.SetError(tbKurznameGast, Texte(4))
            Else
                ErrorProvider1.SetError(tbKurznameFirma, Texte(4))
            End If
            he = False
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Return False
        Else
            ErrorProvider1.SetError(tbKurznameGast, "")
            ErrorProvider1.SetError(tbKurznameFirma, "")
            ' A room number or a category is required.
            If Fl.IsLeerStr(tbZimmerNr.Text) And Fl.IsLeerStr(cbKategorie.Text) Then
                ErrorProvider1.SetError(cbKategorie, Texte(5))
                he = False
                Cursor.Current = System.Windows.Forms.Cursors.Default
                Return False
            Else

                ErrorProvider1.SetError(cbKategorie, "")
                ' When only a guest is given, the guest address is copied into the company, so the
                ' reservation always has a company address.
                If Fl.IsLeerStr(tbKurznameFirma.Text) And Not Fl.IsLeerStr(tbKurznameGast.Text) Then UebertrageGastAdresseInFirma()

                ' When only a company is given and this is not a category reservation, a guest
                ' short name is built from the guest name if there is one. If it is still empty,
                ' answer 1 copies the company into the guest and answer 3 cancels. Any other
                ' answer saves without a guest short name.
                If Not Fl.IsLeerStr(tbKurznameFirma.Text) And Fl.IsLeerStr(tbKurznameGast.Text) Then
                    If Not rbKatRes.Checked Then
                        If Not Fl.IsLeerStr(tbName1Gast.Text) Then tbKurznameGast.Text = Blog.Reservierung.Autokurzname(tbName1Gast.Text, tbName2Gast.Text, tbVornameGast.Text)
                        If Fl.IsLeerStr(tbKurznameGast.Text) Then
                            Cursor.Current = System.Windows.Forms.Cursors.Default
                            Select Case Mel.Message(19)
                                Case 1
                                    UebertrageFirmenAdresseInGast()
                                Case 3
                                    Cursor.Current = System.Windows.Forms.Cursors.Default
                                    he = False
                                    Return False
                            End Select
                        End If
                    End If
                End If
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                ' The reservation is written before any guest. At each later exit in this method,
                ' the reservation data therefore already stays saved, even if no guest is saved.
                TransReservierungInKlasse()
                cRS.SaveReservierung()
                'erst den Hauptgast also denjenigen wo der Zimmerpreis drin ist abspeichern. Sonst geht die Gesamtzimmerpreissuche nicht
                'da noch nicht alle Gäste drin sind

                If Not rbKatRes.Checked Then
                    ' Single-room path: a checked-out guest is not saved again.
                    If cGS.Checkout Then
                        he = False
                        Cursor.Current = System.Windows.Forms.Cursors.Default
                        Return False
                    End If
                    ' GetZimmer may pick a room on its own or ask about a waiting room. An empty
                    ' result stops the save before the guest is written.
                    If GetZimmer() <> "" Then
                        TransGastInKlasse(False)
                        cGS.SaveGast(False)
                        FelderLeerGast(False)
                        mWartezimmer = False
                        Fl.SchreibArbeitsProtokoll(Texte(16), cGS.GastID, cRS.ReservierungsNr, 0)
                        ' cGS is dropped here and recreated after the guest list has been reloaded
                        ' below.
                        cGS = Nothing
                    Else
                        he = False
                        Cursor.Current = System.Windows.Forms.Cursors.Default
                        Return False
                    End If
                    MachRahmenfarbe()
                    MachVermittler()
                Else
                    ' Category reservation: one guest is created per requested room. Clearing
                    ' tbZimmerNr after each guest makes GetZimmer pick a new room on the next
                    ' pass. For example, with 3 rooms and only 2 free, the pass without a room
                    ' adds no guest, unless a waiting room is accepted. Because the short-name
                    ' field is also cleared, only the first guest is transferred with it filled.
                    For i As Integer = 1 To unAnzZimmerX.Value
                        If GetZimmer() <> "" Then
                            cGS = cRS.Guests.AddNew
                            TransGastInKlasse(False)
                            cGS.SaveGast(False)
                            tbZimmerNr.Text = ""
                            tbKurznameGast.Text = ""
                            mWartezimmer = False
                            Fl.SchreibArbeitsProtokoll(Texte(16), cGS.GastID, cRS.ReservierungsNr, 0)
                        End If
                    Next
                    FelderLeerGast(True)
                    MachVermittler()
                    MachRahmenfarbe()
                    cGS = Nothing
                End If

                DatenGeaendert()

                ' The guest list is reloaded from storage and shown again. A new blank guest is
                ' then appended for the next entry, so cGS is never left as Nothing after a save.
                cRS.Guests.Restore(cRS.ReservierungsNr)
                FuelleListView()
                cGS = cRS.Guests.AddNew
                Me.Text = Texte(7) & " " & cRS.ReservierungsNr
                lblStatusText.Text = Texte(7) & " " & cRS.ReservierungsNr & " " & Texte(8)
                Cursor.Current = System.Windows.Forms.Cursors.Default
                Dim f As Boolean = True
                he = False
                Cursor.Current = System.Windows.Forms.Cursors.Default
                ' Marks the form as saved; True is always returned on this path.
                IsGepeichert = True
                Return f
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the chosen agent into the reservation. It is called only after the guests have been
    ''' saved.
    ''' </summary>
    Private Sub MachVermittler()
        cRS.SchreibVermittler(cbVermittler1.Text)
    End Sub


    ''' <summary>
    ''' Writes the current frame colour mFrameColor into the reservation. It is called after the
    ''' guests have been saved.
    ''' </summary>
    Private Sub MachRahmenfarbe()
        cRS.SchreibRahmenfarbe(mFrameColor)
    End Sub

    ''' <summary>
    ''' Clears the four service rows and every price and total label. Vorbereitung holds the change
    ''' handlers off while the values are reset. It is set to False at the end, not back to its
    ''' earlier value, so a caller that had set it finds it cleared.
    ''' </summary>
    Private Sub TagesleistungenLeeren()
        Vorbereitung = True
        tbTagesleistung1.Text = ""
        tbTagesleistung2.Text = ""
        tbTagesleistung3.Text = ""
        tbTagesleistung4.Text = ""
        unAnzahl1X.Value = 0
        unAnzahl2X.Value = 0
        unAnzahl3X.Value = 0
        unAnzahl4X.Value = 0
        unEpreis1X.Value = 0
        unEpreis2X.Value = 0
        unEpreis3X.Value = 0
        unEpreis4X.Value = 0

        lblSchnittPreis1.Text = ""
        lblSchnittPreis2.Text = ""
        lblSchnittPreis3.Text = ""
        lblSchnittPreis4.Text = ""

        ' Each average-price label takes the back colour of the matching lblT label, removing any
        ' highlight.
        lblSchnittPreis1.BackColor = lblt1.BackColor
        lblSchnittPreis2.BackColor = lblT2.BackColor
        lblSchnittPreis3.BackColor = lblT3.BackColor
        lblSchnittPreis4.BackColor = lblT4.BackColor

        lblGesamtTotal.Text = ""
        lblSchnittpreis.Text = ""

        lblGesamtTotalSonder.Text = ""
        lblSchnittpreisSonder.Text = ""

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
        lblSonderpreis.ForeColor = Color.Black
        unEpreis1.BackColor = System.Drawing.SystemColors.Window
        Vorbereitung = False
    End Sub

    ''' <summary>
    ''' Prepares entry of another guest in the same reservation: the guest fields and services are
    ''' cleared, and the company discount becomes the guest's default. The list is reloaded and a
    ''' new blank guest added. Layout is suspended so the many field changes redraw only once.
    ''' IsGepeichert is set even though nothing is written.
    ''' </summary>
    Private Sub NeuerGast()
        Me.SuspendLayout()
        FelderLeerGast(True)
        unRabattGast.Value = unRabattFirma.Value
        TagesleistungenLeeren()
        cGS = Nothing
        cRS.Guests.Restore(cRS.ReservierungsNr)
        FuelleListView()
        cGS = cRS.Guests.AddNew
        lblStatusText.Text = Texte(9) & " " & Texte(7) & " " & cRS.ReservierungsNr & " " & Texte(8)
        Cursor.Current = System.Windows.Forms.Cursors.Default
        Me.ResumeLayout()
        tbName1Gast.Focus()
        IsGepeichert = True
    End Sub

    ''' <summary>
    ''' Returns the room for the guest, or "" when there is none. Without a category it returns ""
    ''' even if a room number was typed. A typed room number is taken as it is. Otherwise searches
    ''' run in this order: the chosen category, then by person count, then the date-first search
    ''' with the person count. Finally a waiting room is offered. The category of the room found is
    ''' written back to cbKategorie.
    ''' </summary>
    Private Function GetZimmer() As String
        If Fl.IsLeerStr(cbKategorie.Text) Then Return ""
        Dim nr As String = ""
        Dim mKat As String = ""
        If Fl.IsLeerStr(tbZimmerNr.Text) Then
            mWartezimmer = False
            Dim ZiClass As New ClsAutoZimmer
            With ZiClass
                ' The continuous-availability flag is set once and applies to all the searches
                ' below.
                .NurDurchgehendFrei = True
                nr = .GetAutozimmer(cbKategorie.Text, dtpAnreise.Value, dtpAbreise.Value, 0)
                mKat = cbKategorie.Text
                If nr.Length = 0 Then
                    ' For example, with no free room in the chosen category, a room found by
                    ' person count may be in another category. GefundeneKategorie then replaces
                    ' the category.
                    nr = .GetAutozimmer(CType(unAnzPersonenX.Value, Integer), dtpAnreise.Value, dtpAbreise.Value, 0)
                    mKat = .GefundeneKategorie
                End If
                If nr.Length = 0 Then
                    nr = .GetAutozimmer(dtpAnreise.Value, dtpAbreise.Value, 0, CType(unAnzPersonenX.Value, Integer))
                    mKat = .GefundeneKategorie
                End If
                If nr.Length = 0 Then
                    ' Only when the user agrees is a waiting room reserved in the chosen category,
                    ' with mWartezimmer set to True. Otherwise tbZimmerNr is set to "".
                    If Mel.Message(34) = MessageReturn.YES Then
                        nr = .GetAutoWartezimmer(cbKategorie.Text, dtpAnreise.Value, dtpAbreise.Value)
                        mWartezimmer = True
                        mKat = cbKategorie.Text
                    Else
                        nr = ""
                    End If
                End If
                tbZimmerNr.Text = nr
            End With
            ZiClass = Nothing
        Else
            nr = tbZimmerNr.Text
            mKat = cbKategorie.Text
        End If
        cbKategorie.Text = mKat
        Return nr
    End Function

    ''' <summary>
    ''' Opens the room search only for an arrival date strictly between MinDatum and MaxDatum and
    ''' not after departure; the same day is allowed. hf blocks a second dialog.
    ''' </summary>
    Private Sub Zimmersuche()
        If dtpAnreise.Value <= MinDatum Or dtpAnreise.Value >= MaxDatum Then Exit Sub
        If dtpAnreise.Value > dtpAbreise.Value Then Exit Sub
        If hf Then Exit Sub
        hf = True
        Dim neueZiNr As String
        Dim ziSu As New FrmZimmerSuche
        ' The returned number is only tested for being non-empty; the fields are filled from the
        ' dialog's own properties.
        neueZiNr = ziSu.StarteZimmersuche(dtpAnreise.Value, dtpAbreise.Value, cbKategorie.Text)
        If neueZiNr <> "" Then
            ' Vorbereitung is held while room, category, dates and nights are set, so their change
            ' handlers do not check each intermediate state.
            Vorbereitung = True
            tbZimmerNr.Text = ziSu.Zimmer
            cbKategorie.Text = ziSu.Kategorie
            dtpAnreise.Value = ziSu.Anreise
            dtpAbreise.Value = ziSu.Abreise
            unNaechtex.Value = ziSu.Naechte
            Vorbereitung = False
            ' Category is marked for recheck only if the dialog changed it; prices are always
            ' rechecked.
            If Ftest.Kategorie <> cbKategorie.Text Then ptest.Kategorie = True
            ptest.Preise = True
            If Not mPlausiInArbeit Then Plausibilitaet()
        End If
        ziSu.Close()
        ziSu = Nothing
        hf = False
    End Sub

    ''' <summary>
    ''' With a saved guest (GastID &gt; 0), only that guest is cancelled. Otherwise the whole
    ''' reservation is cancelled, provided it has a number. Both need a Yes to the confirmation
    ''' message. hg blocks a second run.
    ''' </summary>
    Private Sub Storno()
        If hg Then Exit Sub
        hg = True
        If IsNothing(cGS) Then
            hg = False
            Exit Sub
        End If
        If cGS.GastID > 0 Then
            Mel.Variablele_1 = cGS.Kurzname
            Select Case Mel.Message(31)
                Case MessageReturn.YES
                    Dim erg As Integer = 0
                    ' Storno returns 0 on success. Codes 2, 1 and 3 each show their own message
                    ' and leave the form unchanged.
                    erg = cGS.Storno("")
                    If erg = 0 Then
                        FelderLeerGast(False)
                        mWartezimmer = False
                        cGS = Nothing
                        cRS.Guests.Restore(cRS.ReservierungsNr)
                        FuelleListView()
                        ' After the reload, a count of 1 means the only entry is the blank guest
                        ' just added, so no saved guest is left.
                        cGS = cRS.Guests.AddNew
                        lblStatusText.Text = Texte(7) & " " & cRS.ReservierungsNr & " " & Texte(9)
                        ' With its last guest the reservation is cancelled too (StornoGast): the form starts a new
                        ' one, as after cancelling the reservation, so that no guest is added to a cancelled one.
                        If cRS.Guests.Count = 1 Then NeueReservierung()
                        Cursor.Current = System.Windows.Forms.Cursors.Default
                    ElseIf erg = 2 Then
                        Mel.Message(112)
                    ElseIf erg = 1 Then
                        Mel.Message(32)
                    ElseIf erg = 3 Then
                        Mel.Message(206)
                    End If
            End Select
        Else
            If Fl.IsLeerStr(cRS.ReservierungsNr) Then
                hg = False
                Exit Sub
            End If
            Mel.Variablele_1 = cRS.ReservierungsNr
            Mel.Variablele_2 = cRS.Kurzname
            Select Case Mel.Message(33)
                Case MessageReturn.YES
                    ' On success the form starts a fresh reservation; any other result shows
                    ' message 32.
                    If cRS.Storno("") = 0 Then
                        NeueReservierung()
                        tbName1Gast.Focus()
                    Else
                        Mel.Message(32)
                    End If
            End Select
        End If
        hg = False
    End Sub

    ''' <summary>
    ''' The price list box is shown only while the box is checked. Unchecking also clears its text,
    ''' so the old list no longer applies. Price list and prices are marked for recheck either way.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _2CheckBox1.CheckedChanged
        If _2CheckBox1.Checked Then
            _2cbPreisliste.Visible = True
        Else
            _2cbPreisliste.Visible = False
            _2cbPreisliste.Text = ""
        End If
        ptest.Preisliste = True
        ptest.Preise = True
        If Not mPlausiInArbeit Then Plausibilitaet()
    End Sub

    ''' <summary>
    ''' Changes made by code while Vorbereitung is set are ignored; only user choices mark price
    ''' list and prices for recheck.
    ''' </summary>
    Private Sub cbPreisliste_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _2cbPreisliste.SelectedIndexChanged
        If Vorbereitung Then Exit Sub
        ptest.Preisliste = True
        ptest.Preise = True
        If Not mPlausiInArbeit Then Plausibilitaet()
    End Sub

    ''' <summary>
    ''' The category error is cleared once a category or room is present. The full recheck (persons,
    ''' category, room, price list, prices) runs only when the text differs from Ftest.Kategorie.
    ''' </summary>
    Private Sub cbKategorie_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbKategorie.SelectedIndexChanged
        If Vorbereitung Then Exit Sub
        If Not Fl.IsLeerStr(cbKategorie.Text) Or Not Fl.IsLeerStr(tbZimmerNr.Text) Then ErrorProvider1.SetError(cbKategorie, "")
        If Ftest.Kategorie <> cbKategorie.Text Then
            With ptest
                .Personen = True
                .Kategorie = True
                .Zimmer = True
                .Preisliste = True
                .Preise = True
                If Not mPlausiInArbeit Then Plausibilitaet()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Closing the departure calendar moves on to the category, the next field to fill.
    ''' </summary>
    Private Sub dtpAbreise_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpAbreise.CloseUp
        cbKategorie.Focus()
    End Sub

    ''' <summary>
    ''' Closing the arrival calendar moves on to the number of nights.
    ''' </summary>
    Private Sub dtpAnreise_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpAnreise.CloseUp
        unNaechte.Focus()
    End Sub

    ''' <summary>
    ''' Form-level shortcuts, guarded by hi against re-entry. Escape and F4 both release the record
    ''' and close the window; the Closing handler then runs its own cleanup. F9's save result is not
    ''' used here.
    ''' </summary>
    Private Sub FrmReservierung_KeyDown(ByVal sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If hi Then Exit Sub
        hi = True
        If e.Alt And e.Control And e.KeyCode = Keys.L Then
            ' Ctrl+Alt+L shows control information for this form at the mouse position.
            Mu.ViewFormControl(Me, Control.MousePosition.X, Control.MousePosition.Y)
        ElseIf e.KeyCode = Keys.Escape Then
            SatzFreigeben()
            Me.Close()
        ElseIf e.KeyCode = Keys.F2 Then
            Suchen()
        ElseIf e.KeyCode = Keys.F4 Then
            SatzFreigeben()
            Me.Close()
        ElseIf e.KeyCode = Keys.F9 Then
            SpeichernReservierung()
        End If
        hi = False 'loesen
    End Sub

End Class
