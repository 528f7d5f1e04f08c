' Runs a first-start wizard that empties the database, collects company, user, tax, category and
' room data over a series of tabs, and hands the result to SpeichernErstStart. StarteAssistent
' deletes the table contents, prefills defaults and localized texts, shows the form modally and
' returns the form's OK flag. The Weiter and Zurück buttons move mAktivRegisterIndex, and the
' tab-change handler updates the buttons; tab 4 locks categories already used by rooms, and tab 5
' fills the category combo. Rooms collect in the in-memory table dtZim and are mirrored in
' ListView1; a double-click moves a row back into the input fields. During postal-code and city
' lookups through Plz, the flag PlzBearbeiten keeps the nation and state change handlers from
' reloading the combos.
Partial Class FrmErststart
    Inherits System.Windows.Forms.Form

#Region "Methoden"


    ''' <summary>
    ''' Runs only when tbPlz is blank, so an entered postal code is never overwritten. It then asks
    ''' Plz to resolve the city alone and, on success, writes back postal code, city, nation, state
    ''' and both short labels. PlzBearbeiten stays True for the whole body so that the combo
    ''' SelectedIndexChanged handlers return early while these fields are assigned.
    ''' </summary>
    Private Sub tbOrt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbOrt.Validating
        Dim r As Boolean

        PlzBearbeiten = True

        If Not Plz Is Nothing Then
            If Fl.IsLeerStr(tbPlz.Text) Then
                With Plz
                    r = .StartPlzOrt("", tbOrt.Text)
                    If r Then
                        tbPlz.Text = .Plz
                        tbOrt.Text = .Ort

                        combNation.Text = .Nation
                        combLand.Text = .Bundesland
                        lblNationKurz.Text = Plz.NationKurz
                        lblLandKurz.Text = Plz.BundeslandKurz

                        ' This test right after the assignment is true only when combNation did
                        ' not keep the value just written. In that case the state list is rebuilt
                        ' for that nation and all four fields are set again.
                        If combNation.Text <> .Nation Then 'Neuladen der Bundesländer
                            .SetComboBundesland(.Nation, combLand)
                            combNation.Text = .Nation
                            combLand.Text = .Bundesland
                            lblNationKurz.Text = Plz.NationKurz
                            lblLandKurz.Text = Plz.BundeslandKurz
                        End If
                    End If
                End With
            End If
        End If
        ' Clearing the flag re-enables the user-driven handlers for the nation and state combos.
        PlzBearbeiten = False

    End Sub


    ''' <summary>
    ''' Works like the city handler, but always runs and looks up by postal code with an empty city.
    ''' A successful lookup therefore replaces whatever city the user had typed.
    ''' </summary>
    Private Sub tbPlz_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbPlz.Validating
        Dim r As Boolean
        PlzBearbeiten = True
        If Not Plz Is Nothing Then
            With Plz
                r = .StartPlzOrt(tbPlz.Text, "")
                If r Then
                    tbOrt.Text = .Ort
                    combNation.Text = .Nation
                    combLand.Text = .Bundesland
                    lblNationKurz.Text = Plz.NationKurz
                    lblLandKurz.Text = Plz.BundeslandKurz

                    ' Same recovery as in the city handler: if the nation combo did not take the
                    ' value, the states are reloaded for that nation and the fields are assigned
                    ' again.
                    If combNation.Text <> .Nation Then 'Neuladen der Bundesländer
                        .SetComboBundesland(.Nation, combLand)
                        combNation.Text = .Nation
                        combLand.Text = .Bundesland
                        lblNationKurz.Text = Plz.NationKurz
                        lblLandKurz.Text = Plz.BundeslandKurz
                    End If
                End If
            End With
        End If
        PlzBearbeiten = False

    End Sub


    Private Sub combLand_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles combLand.SelectedIndexChanged
        ' Assignments made during a postal lookup must not trigger a second Plz query, so they are
        ' ignored here.
        If PlzBearbeiten Then Return
        'Finden der kurzbezeichnung
        lblLandKurz.Text = Plz.GetBundeslandKurz(combLand.Text)
    End Sub

    Private Sub CombNation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles combNation.SelectedIndexChanged
        ' A manual nation change reloads the state list through Plz, then shows the nation short
        ' code and the state and state short code that Plz reports after the reload.
        If PlzBearbeiten Then Return
        Plz.SetComboBundesland(combNation.Text, combLand)
        lblNationKurz.Text = Plz.NationKurz
        combLand.Text = Plz.Bundesland
        lblLandKurz.Text = Plz.BundeslandKurz
    End Sub

    ''' <summary>
    ''' Initialisiert LABEL und Texte des Formulars 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Initialisierung()

        ' Prepares the form before use. It sets the currency label, fills the nation and state
        ' combos, defines the dtZim schema that ZimmerTabelleFuellen writes into by column index,
        ' and builds the list view columns. It also fills the language list, presets the tax rates
        ' by nation, hides the additional taxes and attaches the help file.
        Dim s As clsSprache
        Dim col As DataColumn ''Dataspalte

        Label56.Text = Cnf.CurrencySymbol
        'Länder und Bundeländer füllen
        Plz.SetComboNation(combNation, combLand)
        lblNationKurz.Text = Plz.NationKurz

        'Tabelle für die Zimmereingabe definieren
        col = dtZim.Columns.Add("ZimmerNr", Type.GetType("System.Int32"))
        ' ZimmerNr is a non-null, unique Int32 column that also serves as the primary key. Adding
        ' a second room with the same number therefore throws, and ZimmerTabelleFuellen turns that
        ' exception into ErrText(2).
        col.AllowDBNull = False
        col.Unique = True
        With dtZim.Columns
            .Add("Kategorie", Type.GetType("System.String"))
            .Add("Zimmername", Type.GetType("System.String"))
            .Add("Merkmal", Type.GetType("System.String"))
            .Add("Telefon", Type.GetType("System.String"))
            .Add("Betten", Type.GetType("System.Int32"))

            ' PrimaryKey expects an array, so a one-element array holding ZimmerNr makes it the
            ' only key column.
            Dim Constr() As DataColumn = New DataColumn(0) {}
            Constr(0) = dtZim.Columns("ZimmerNr")
            dtZim.PrimaryKey = Constr

        End With
        With ListView1
            'Kopfdatenbereich darstellen
            Dim ir As Integer = CInt(ListView1.Width / 100)

            .Columns.Clear()
            .MultiSelect = False
            .FullRowSelect = True
            .View = View.Details
            .Columns.Add("ZimmerNr", ir * 21, HorizontalAlignment.Right)
            .Columns.Add("Kategorie", ir * 20, HorizontalAlignment.Left)
            .Columns.Add("Zimmername", ir * 25, HorizontalAlignment.Left)
            .Columns.Add("Merkmal", ir * 23, HorizontalAlignment.Left)
            .Columns.Add("Telefon", ir * 12, HorizontalAlignment.Right)
            ' Betten gets width 0, so the bed count is kept as a subitem but is not shown.
            .Columns.Add("Betten", 0, HorizontalAlignment.Right)
        End With


        'Sprachen auflisten
        With cbSprache
            ' The items are added inside BeginUpdate/EndUpdate. Sorted is switched on afterwards,
            ' and then the entry matching the system language's display name is selected.
            .BeginUpdate()
            For Each s In Cnf.Sprachen   ' Schleife über alle Sprachen
                .Items.Add(s.NameDisplay)
            Next
            .Sorted = True
            .SelectedItem = Cnf.SystemSpracheDisplay
            .EndUpdate()
        End With

        'Steuersätze je nach Land vorbelegen -------------
        Select Case Cnf.NationKurzzeichen
            Case "DE"
                unMwSt1.Value = 19
                unMwst2.Value = 7
                tbVatName1.Text = ""
                tbVatName2.Text = ""

            Case "NL"
                unMwSt1.Value = 6
                unMwst2.Value = 21
                tbVatName1.Text = ""
                tbVatName2.Text = ""

            Case "ES"
                unMwSt1.Value = 21
                unMwst2.Value = 10
                tbVatName1.Text = ""
                tbVatName2.Text = ""

            Case "CH"
                unMwSt1.Value = 7.6
                unMwst2.Value = 2.4
                tbVatName1.Text = ""
                tbVatName2.Text = ""

            Case "US"
                unMwSt1.Value = 5
                unMwst2.Value = 3
                tbVatName1.Text = "State Sales Tax"
                tbVatName2.Text = "Local Sales Tax"

            Case "CA"
                unMwSt1.Value = 7
                unMwst2.Value = 7
                tbVatName1.Text = "Generel Sales Tax"
                tbVatName2.Text = "Provincial Sales Tax"

            Case Else
                unMwSt1.Value = 20
                unMwst2.Value = 5
                tbVatName1.Text = ""
                tbVatName2.Text = ""
        End Select
        'Zusatzsteuern entfernen und ausblenden----
        pnlZusatz.Visible = False
        ' All five additional taxes start unchecked with their panel hidden, and names 3 to 5 are
        ' always blanked.
        Zusatz1.Checked = False
        Zusatz2.Checked = False
        Zusatz3.Checked = False
        Zusatz4.Checked = False
        Zusatz5.Checked = False
        ' The first two tax names are cleared only for nations whose case above sets no names.
        If Cnf.NationKurzzeichen <> "US" AndAlso Cnf.NationKurzzeichen <> "CA" Then
            tbVatName1.Text = ""
            tbVatName2.Text = ""
        End If
        tbVatName3.Text = ""
        tbVatName4.Text = ""
        tbVatName5.Text = ""

        'Helpdatei festlegen
        HelpProvider1.HelpNamespace = Helplink
        HelpProvider1.SetShowHelp(Me, True)

    End Sub

    ''' <summary>
    ''' Prepares and shows the wizard, then returns the form's OK flag once ShowDialog comes back.
    ''' The table contents are deleted before the dialog appears, so they stay empty even if the
    ''' user cancels.
    ''' </summary>
    Friend Function StarteAssistent() As Boolean

        'Tabellen löschen
        With Con
            .ExecuteNQ("DELETE  From Companys;")
            .ExecuteNQ("DELETE  From Users;")
            .ExecuteNQ("DELETE  From Users_Companys;")
            .ExecuteNQ("DELETE  From UserBerechtigungen;")
            .ExecuteNQ("DELETE  From UserGroups;")
            .ExecuteNQ("DELETE  From UserGroups_Companys;")
            .ExecuteNQ("DELETE  From Berechtigungen;")
            .ExecuteNQ("DELETE  From Events;")
            .ExecuteNQ("DELETE  From EventGroups;")
            .ExecuteNQ("DELETE  From Reservations;")
            .ExecuteNQ("DELETE  From Rooms;")
            .ExecuteNQ("DELETE  From Categorys;")
            .ExecuteNQ("DELETE  From Artikel;")
            .ExecuteNQ("DELETE  From Preislisten;")
            .ExecuteNQ("DELETE  From Preislisten_Artikel;")
            .ExecuteNQ("DELETE  From Hauptgruppen;")
            .ExecuteNQ("DELETE  From Anrede;")
            .ExecuteNQ("DELETE  From Titel;")
            .ExecuteNQ("DELETE  From Satzsperren;")
            .ExecuteNQ("DELETE  From RoomSperre;")
            .ExecuteNQ("DELETE  From ReservArten;")
            .ExecuteNQ("DELETE  From Status;")
            .ExecuteNQ("DELETE  From Kunden;")
            .ExecuteNQ("DELETE  From Historie;")
            .ExecuteNQ("DELETE  From Zahlarten;")
            .ExecuteNQ("DELETE  From ZahlungsBedingungen;")
            .ExecuteNQ("DELETE  From Selection;")
            .ExecuteNQ("DELETE  From Status;")
            .ExecuteNQ("DELETE  From ArbeitsProtokoll;")
            .ExecuteNQ("DELETE  From Bills;")
            .ExecuteNQ("DELETE  From BillRettNum;")
            .ExecuteNQ("DELETE  From Merkmale;")
            .ExecuteNQ("DELETE  From Rooms_Merkmale;")
            .ExecuteNQ("DELETE  From Selection;")
            .ExecuteNQ("DELETE  From Selection_Kunden;")
            .ExecuteNQ("DELETE  From FussText;")
            .ExecuteNQ("DELETE  From Anfrage;")
            .ExecuteNQ("DELETE  From Telefonate;")
            .ExecuteNQ("DELETE  From TelefonParameter;")
            .ExecuteNQ("DELETE  From KassenbuchPerioden;")
            .ExecuteNQ("DELETE  From KassenbuchTexte;")
            .ExecuteNQ("DELETE  From Sonderpreise;")
            .ExecuteNQ("DELETE  From OPVerwaltung;")
            .ExecuteNQ("DELETE  From TextBlock;")
            .ExecuteNQ("DELETE  From UserMessage;")
            .ExecuteNQ("DELETE  From UserMessageQuittung;")

        End With

        ' The user language is set to the system language before Mu.TransWindow is applied to the
        ' form.
        Cnf.UserSprache = Cnf.SystemSpracheNummer

        Mu.TransWindow(Me)

        ' Company and user fields start with the machine and Windows user names, and the password
        ' field gets a fixed default so FertigTest finds all three filled.
        tbFirma.Text = Environment.MachineName
        tbUser.Text = Environment.UserName
        tbPasswort.Text = "resigo"
        ' Default codes for the first two categories are chosen by the Windows language, and any
        ' other language gets the Else pair.
        If Cnf.SystemSpracheWindows = "DE" Then
            tbKat1.Text = "DZ"
            tbKat2.Text = "EZ"
        ElseIf Cnf.SystemSpracheWindows = "NL" Then
            tbKat1.Text = "TK"
            tbKat2.Text = "EK"
        ElseIf Cnf.SystemSpracheWindows = "ES" Then
            tbKat1.Text = "HD"
            tbKat2.Text = "HU"
        ElseIf Cnf.SystemSpracheWindows = "PT" Then
            tbKat1.Text = "QD"
            tbKat2.Text = "QU"
        ElseIf Cnf.SystemSpracheWindows = "IT" Then
            tbKat1.Text = "CD"
            tbKat2.Text = "CS"
        Else
            tbKat1.Text = "DR"
            tbKat2.Text = "SR"
        End If

        ' The double tax rate option is preset for US, CA and ZA only; for other nations it is
        ' left as it is.
        If Cnf.NationKurzzeichen = "US" Or Cnf.NationKurzzeichen = "CA" Or Cnf.NationKurzzeichen = "ZA" Then ' For USA, Canada and South-Africa
            cbDoppelterSteuersatz.Checked = True
        End If

        ' cbNummernkeis is checked for IT and explicitly unchecked for every other nation.
        If Cnf.NationKurzzeichen = "IT" Then ' Keis for Italy
            cbNummernkeis.Checked = True
        Else
            cbNummernkeis.Checked = False
        End If

        ' Numeric presets for the first two categories' person and bed fields. With 1 bed for the
        ' second category, its second price field is left unset.
        unPers1_1.Value = 60
        unPers2_1.Value = 110
        unPers1_2.Value = 50
        unBett1.Value = 2
        unBett2.Value = 1
        ' The wizard starts on the first tab, where neither finishing nor going back makes sense.
        btmFertig.Enabled = False
        btnZurueck.Enabled = False

        ' Numbered texts come from Mu.GetText in the system language, and the others are German
        ' source strings passed through TransText.
        With Mu
            lblStart1.Text = .GetText(622, Cnf.SystemSpracheNummer)
            lblStart2.Text = .GetText(623, Cnf.SystemSpracheNummer)

            lblFirenText.Text = .TransText("Tragen Sie hier Ihre Adresse ein. Das Kurzzeichen dient zur internen Kennung und sollte so kurz wie möglich sein.")

            lblUserText.Text = .TransText("Geben Sie bitte Ihren Namen ein. Das Kurzzeichen dient zur Internen Kennung und sollte so kurz wie möglich sein. Das Kurzzeichen für Korrespondenz erscheint auf Briefen als (Unser Zeichen) und kann maximal 4 Zeichen betragen.")
            lblKatText1.Text = .GetText(626, Cnf.SystemSpracheNummer)
            lblKattext2.Text = .GetText(627, Cnf.SystemSpracheNummer)
            lblKattext3.Text = .TransText("Tragen Sie die Preise ein für normale Zeiten, je nach Personenzahl. Was kostet z.B. ein Doppelzimmer wenn es mit 2 Personen belegt ist. Und was kostet das gleiche Zimmer wenn es mit einer Person belegt ist.")
            lblKattext4.Text = .TransText("Messepreise, Saisonpreise oder Wochenend-Sonderpreise und die entsprechenden Termine, können Sie später in den Stammdaten nachtragen.")
            lblZimmerText.Text = .GetText(629, Cnf.SystemSpracheNummer)

            LblPasswort.Text = .GetText(630, Cnf.SystemSpracheNummer)
            lblLizenz.Text = .TransText("Die Firmenadresse wird für die Lizenzierung benötigt. Bitte geben Sie die Adresse so exakt wie möglich ein. Eine spätere Änderung macht eine Neulizenzierung notwendig.")
            lblPasswortText2.Text = .TransText("Das Passwort kann bis zu 10 Zeichen lang sein. ACHTUNG!  Gross- und Kleinschreibung werden beachtet.")

            ' FertigTest uses ErrText(0) for empty required fields. ZimmerTabelleFuellen uses 1
            ' for room number zero, 2 for a duplicate number, 3 for a missing category and 4 for a
            ' missing room number.
            ErrText(0) = .GetText(630, Cnf.SystemSpracheNummer)
            ErrText(1) = .GetText(631, Cnf.SystemSpracheNummer)
            ErrText(2) = .TransText("Diese Zimmernummer ist bereits vergeben!")
            ErrText(3) = .GetText(633, Cnf.SystemSpracheNummer)
            ErrText(4) = .GetText(634, Cnf.SystemSpracheNummer)
            ErrText(5) = .GetText(635, Cnf.SystemSpracheNummer)
            ErrText(6) = .TransText("Die Anzahl der Betten muß zwischen 1 und 4 betragen!")
        End With
        ' The tab is reset before Vorbereitung is cleared, so if the flag was still set, the
        ' change handler skips this programmatic switch.
        TabControl1.SelectedIndex = 0
        Vorbereitung = False
        ' ShowDialog blocks until the form is hidden or closed, and only then is OK read.
        ShowDialog()
        Return OK

    End Function

    ''' <summary>
    ''' Fires for both tab clicks and the Weiter/Zurück buttons, which set SelectedIndex. It keeps
    ''' mAktivRegisterIndex in step with the visible tab and updates the navigation buttons.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If Vorbereitung Then Return

        mAktivRegisterIndex = TabControl1.SelectedIndex
        ' Below tab 5, Fertig is always off; from tab 5 on, FertigTest at the end decides.
        If mAktivRegisterIndex < 5 Then
            btmFertig.Enabled = False
        End If

        If mAktivRegisterIndex = (TabControl1.TabCount - 1) Then
            btmWeiter.Enabled = False
        Else
            btmWeiter.Enabled = True
        End If
        If mAktivRegisterIndex = 0 Then
            btnZurueck.Enabled = False
        Else
            btnZurueck.Enabled = True
        End If


        Select Case mAktivRegisterIndex

            ' A category field becomes read-only as soon as dtZim holds at least one room with
            ' that code. AnzZimmerZurKategorie returns 0 for one room and -1 for none, so renaming
            ' a category that rooms refer to is blocked.
            Case 4
                If AnzZimmerZurKategorie(tbKat1.Text) > -1 Then
                    tbKat1.ReadOnly = True
                Else
                    tbKat1.ReadOnly = False
                End If
                If AnzZimmerZurKategorie(tbKat2.Text) > -1 Then
                    tbKat2.ReadOnly = True
                Else
                    tbKat2.ReadOnly = False
                End If
                If AnzZimmerZurKategorie(tbKat3.Text) > -1 Then
                    tbKat3.ReadOnly = True
                Else
                    tbKat3.ReadOnly = False
                End If
                If AnzZimmerZurKategorie(tbKat4.Text) > -1 Then
                    tbKat4.ReadOnly = True
                Else
                    tbKat4.ReadOnly = False
                End If
                If AnzZimmerZurKategorie(tbKat5.Text) > -1 Then
                    tbKat5.ReadOnly = True
                Else
                    tbKat5.ReadOnly = False
                End If
                If AnzZimmerZurKategorie(tbKat6.Text) > -1 Then
                    tbKat6.ReadOnly = True
                Else
                    tbKat6.ReadOnly = False
                End If
                If AnzZimmerZurKategorie(tbKat7.Text) > -1 Then
                    tbKat7.ReadOnly = True
                Else
                    tbKat7.ReadOnly = False
                End If

            ' The room tab's category combo is rebuilt on every visit from the non-empty category
            ' fields, in field order, and the first entry is preselected.
            Case 5
                ComboBox1.Items.Clear()
                If Not Fl.IsLeerStr(tbKat1.Text) Then ComboBox1.Items.Add(tbKat1.Text)
                If Not Fl.IsLeerStr(tbKat2.Text) Then ComboBox1.Items.Add(tbKat2.Text)
                If Not Fl.IsLeerStr(tbKat3.Text) Then ComboBox1.Items.Add(tbKat3.Text)
                If Not Fl.IsLeerStr(tbKat4.Text) Then ComboBox1.Items.Add(tbKat4.Text)
                If Not Fl.IsLeerStr(tbKat5.Text) Then ComboBox1.Items.Add(tbKat5.Text)
                If Not Fl.IsLeerStr(tbKat6.Text) Then ComboBox1.Items.Add(tbKat6.Text)
                If Not Fl.IsLeerStr(tbKat7.Text) Then ComboBox1.Items.Add(tbKat7.Text)
                If ComboBox1.Items.Count > 0 Then ComboBox1.SelectedIndex = 0
        End Select
        ' Rechecks the required fields on every tab change so that the Fertig button and the error
        ' markers stay current.
        FertigTest()

    End Sub

    ''' <summary>
    ''' Company, user and password must all be non-blank; each empty one gets ErrText(0) and each
    ''' filled one has its marker cleared. Fertig is enabled only when all three are filled and tab
    ''' 5 is active. The local OK hides the form's OK, so this check does not change what
    ''' StarteAssistent returns.
    ''' </summary>
    Private Sub FertigTest()
        Dim OK As Boolean = True
        If Fl.IsLeerStr(tbFirma.Text) Then
            ErrorProvider1.SetError(tbFirma, ErrText(0))
            OK = False
        Else
            ErrorProvider1.SetError(tbFirma, "")
        End If
        If Fl.IsLeerStr(tbUser.Text) Then
            ErrorProvider1.SetError(tbUser, ErrText(0))
            OK = False
        Else
            ErrorProvider1.SetError(tbUser, "")
        End If
        If Fl.IsLeerStr(tbPasswort.Text) Then
            ErrorProvider1.SetError(tbPasswort, ErrText(0))
            OK = False
        Else
            ErrorProvider1.SetError(tbPasswort, "")
        End If
        If OK Then
            If mAktivRegisterIndex = 5 Then btmFertig.Enabled = True
        Else
            btmFertig.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Zählt wieviel Zimmer zu einer Kategorie eingegeben wurden
    ''' </summary>
    ''' <param name="such">Kurzzeichen der abgefragten Kategorie</param>
    ''' <returns>Anzahl der Zimmer oder -1 wenn noch keine Vorhanden sind</returns>
    ''' <remarks></remarks>
    Private Function AnzZimmerZurKategorie(ByVal such As String) As Integer
        Dim kat As String
        ' Quotes are doubled so the code can sit inside a DataTable.Select string literal. For
        ' example, O'Neil becomes 'O''Neil'.
        kat = "'" & Replace(such, "'", "''") & "'"
        Dim rows() As DataRow
        rows = dtZim.Select("Kategorie = " & kat)
        ' GetUpperBound(0) of the match array is the number of matches minus one. Three rooms of a
        ' category give 2, and none gives -1, which is why callers test for > -1.
        Return rows.GetUpperBound(0)
    End Function


    Private Sub btmAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmAbbruch.Click
        ' OK is set False and the form is hidden, which ends ShowDialog so that StarteAssistent
        ' returns False.
        OK = False
        Hide()
    End Sub

    ''' <summary>
    ''' With no rooms it asks message 113, and with exactly one room message 114. Any answer other
    ''' than YES cancels saving. With two or more rooms it saves without asking.
    ''' </summary>
    Private Sub btmFertig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmFertig.Click
        Dim S As Boolean = True
        Dim i As Integer
        If dtZim.Rows.Count = 0 Then
            i = Mel.Message(113)
            If i <> MessageReturn.YES Then S = False
        ElseIf dtZim.Rows.Count = 1 Then
            i = Mel.Message(114)
            If i <> MessageReturn.YES Then S = False
        End If
        If S Then
            SpeichernErstStart()

        End If

    End Sub

    Private Sub btnZurueck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZurueck.Click
        ' The index is clamped at 0, and setting SelectedIndex runs the tab-change handler, which
        ' updates the buttons.
        mAktivRegisterIndex -= 1
        If mAktivRegisterIndex < 0 Then mAktivRegisterIndex = 0
        TabControl1.SelectedIndex = mAktivRegisterIndex
    End Sub

    Private Sub btmWeiter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmWeiter.Click
        ' The index is clamped at the last tab before being applied. Example: with 6 tabs, index 5
        ' stays 5.
        mAktivRegisterIndex += 1
        If mAktivRegisterIndex > (TabControl1.TabCount - 1) Then mAktivRegisterIndex = TabControl1.TabCount - 1
        TabControl1.SelectedIndex = mAktivRegisterIndex
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ZimmerTabelleFuellen()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Clears the input fields and ends edit mode so another row can be double-clicked. A row
        ' taken out for editing has already been removed from dtZim, so clearing it discards that
        ' room.
        FelderLeer()
        ZeileInAenderung = False
    End Sub

    ''' <summary>
    ''' Adds one room from the input fields to dtZim. It needs a numeric room number and a category,
    ''' and rejects zero. A duplicate number makes Rows.Add throw, which is reported with ErrText(2)
    ''' and sets OK False. If either input is missing, each field is marked separately.
    ''' </summary>
    Private Sub ZimmerTabelleFuellen()
        Dim dr As DataRow
        Dim Zimmer As Integer
        If IsNumeric(tbZimmer.Text) And Not Fl.IsLeerStr(ComboBox1.Text) Then
            If CInt(tbZimmer.Text) = 0 Then
                ErrorProvider1.SetError(tbZimmer, ErrText(1))
                Return
            End If
            Try

                dr = dtZim.NewRow()
                Zimmer = CInt(tbZimmer.Text)
                ' The values go in by position, matching the column order that Initialisierung
                ' defines: ZimmerNr, Kategorie, Zimmername, Merkmal, Telefon, Betten.
                dr(0) = Zimmer
                dr(1) = ComboBox1.Text
                dr(2) = tbZimmerName.Text
                dr(3) = tbMerkmal.Text
                dr(4) = tbTelefon.Text
                dr(5) = unBetten.Value

                dtZim.Rows.Add(dr)
                ZeigListview()
                FelderLeer()
                ErrorProvider1.SetError(tbZimmer, "")
                ErrorProvider1.SetError(ComboBox1, "")
                ' A successful add ends any edit started by a double-click, so the list accepts
                ' the next double-click.
                ZeileInAenderung = False
                ' The next number is offered as a suggestion. For example, 12 gives 13 and 99997
                ' gives 99998, while 99998 leaves the field empty because 99999 fails the test.
                If Zimmer + 1 < 99999 Then   'eins addieren und als Vorlage anzeigen
                    tbZimmer.Text = (Zimmer + 1).ToString
                Else
                    tbZimmer.Text = ""
                End If
            Catch
                gbl_ErrorBehandelt = True
                ErrorProvider1.SetError(tbZimmer, ErrText(2))
                OK = False

            End Try
        Else
            'Welches Eingabefeld ist falsch
            If Fl.IsLeerStr(ComboBox1.Text) Then
                ErrorProvider1.SetError(ComboBox1, ErrText(3))
                OK = False
            Else
                ErrorProvider1.SetError(ComboBox1, "")
            End If
            If Fl.IsLeerStr(tbZimmer.Text) Then
                ErrorProvider1.SetError(tbZimmer, ErrText(4))
                OK = False
            Else
                ErrorProvider1.SetError(tbZimmer, "")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds ListView1 from dtZim, with ic guarding against re-entry during the rebuild. Each
    ''' item's Tag holds its row index in dtZim at build time, which the double-click handler relies
    ''' on, so the list must be rebuilt after every row change.
    ''' </summary>
    Private Sub ZeigListview()
        Dim dr As DataRow
        Dim ZimmerListe As ListView
        Dim Merker As Integer

        If ic Then Return
        ic = True

        ZimmerListe = ListView1
        ZimmerListe.BeginUpdate()
        ZimmerListe.Items.Clear()

        For Merker = 0 To (dtZim.Rows.Count - 1)
            dr = dtZim.Rows(Merker)

            Dim lvItem As ListViewItem
            ' Add items to ListView.
            lvItem = New ListViewItem()
            ' The room number is left-padded to 8 characters so that ascending text sorting orders
            ' it numerically. For example, "       9" sorts before "      10" because a space
            ' sorts before a digit.
            lvItem = ZimmerListe.Items.Add(Fl.GetInt(0, dr).ToString.PadLeft(8))
            lvItem.SubItems.Add(Fl.GetString(1, dr))
            lvItem.SubItems.Add(Fl.GetString(2, dr))
            lvItem.SubItems.Add(Fl.GetString(3, dr))
            lvItem.SubItems.Add(Fl.GetString(4, dr))
            lvItem.SubItems.Add(Fl.GetInt(5, dr).ToString) 'Ungünstig! aber hier fehlt mir die Zeit für Verschönerung
            lvItem.Tag = Merker.ToString


        Next
        ZimmerListe.Sorting = Windows.Forms.SortOrder.Ascending
        ZimmerListe.EndUpdate()

        ' After sorting, the last item is the highest room number, which is scrolled into view and
        ' selected.
        If ZimmerListe.Items.Count > 0 Then
            ZimmerListe.EnsureVisible(ZimmerListe.Items.Count - 1)
            ZimmerListe.Items(ZimmerListe.Items.Count - 1).Selected = True
        End If
        ListView1.Refresh()
        tbZimmer.Focus()
        ic = False

    End Sub


    ''' <summary>
    ''' Übernimmt die gewählte Zimmerzeile zur Bearbeitung in die Eingabefelder
    ''' </summary>
    ''' <param name="sender">wird weitergegeben</param>
    ''' <param name="e">wird weitergegeben</param>
    ''' <remarks>löscht anschliessend die Zeile aus der Zimmertabelle</remarks>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Dim Merker As Integer
        Dim dr As DataRow

        ' ZeileInAenderung allows only one row to be out for editing at a time, until it is added
        ' again or discarded.
        If ZeileInAenderung Then Return
        ZeileInAenderung = True
        Try
            If ListView1.SelectedItems.Count = 1 Then

                ' The Tag stores the dtZim row index written by ZeigListview, so sorting the list
                ' does not break the lookup.
                Merker = CInt(ListView1.SelectedItems(0).Tag)
                dr = dtZim.Rows(Merker)
                With Fl
                    tbZimmer.Text = .GetInt(0, dr).ToString.Trim
                    ComboBox1.Text = .GetString(1, dr)
                    tbZimmerName.Text = .GetString(2, dr)
                    tbMerkmal.Text = .GetString(3, dr)
                    tbTelefon.Text = .GetString(4, dr)
                    unBetten.Value = .GetInt(5, dr)

                End With

                ' Removing the row shifts later row indices, so ZeigListview rebuilds all Tags
                ' right away. Any exception in this handler is swallowed.
                dtZim.Rows.Remove(dr)
                ZeigListview()

            End If
        Catch
            gbl_ErrorBehandelt = True
            'Nix tun
        End Try

    End Sub


    ''' <summary>
    ''' Only the text fields are cleared. The category combo and the bed count keep their values for
    ''' the next room.
    ''' </summary>
    Private Sub FelderLeer()
        tbZimmer.Text = ""
        tbZimmerName.Text = ""
        tbMerkmal.Text = ""
        tbTelefon.Text = ""
        tbZimmer.Focus()
    End Sub

    Private Sub tbZimmer_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbZimmer.KeyPress
        ' Only the digits 0 to 9 and backspace get through; any other typed character, such as a
        ' minus sign, is swallowed by setting Handled.
        If CStr(e.KeyChar) <> vbBack AndAlso (CStr(e.KeyChar) < "0" Or CStr(e.KeyChar) > "9") Then
            e.Handled = True
        End If
    End Sub


    Private Sub tbTelefon_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbTelefon.KeyPress
        ' Same filter as the room number, so the phone field accepts only digits and backspace,
        ' without spaces, plus signs or hyphens.
        If CStr(e.KeyChar) <> vbBack AndAlso (CStr(e.KeyChar) < "0" Or CStr(e.KeyChar) > "9") Then
            e.Handled = True
        End If
    End Sub

#End Region

End Class
