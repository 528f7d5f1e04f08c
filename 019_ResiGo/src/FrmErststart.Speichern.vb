Option Explicit On
Imports System.Security
Imports System.Security.Permissions
Imports System.Security.Cryptography
Imports System
Imports Microsoft.VisualBasic
Imports System.Convert
Imports ADODB
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlTypes

Partial Friend Class FrmErststart
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes the whole first-start setup from this form's controls into the database in one pass:
    ''' company, first user with manager group, main groups, breakfast and room-price articles, room
    ''' categories, rooms, payment types, salutations, reservation types and room features. Nothing
    ''' is written unless btmFertig is enabled after FertigTest runs, and when the room table dtZim
    ''' is empty the user must also confirm. Room-price articles are first collected in ArtikelListe
    ''' from seven category name boxes, each with four per-person price boxes, then inserted and
    ''' handed to SpeicherKategorie. Locals such as key, sCode, cText and i are reused from one
    ''' stage to the next, so the order of the stages matters. OK is set and the form hidden only
    ''' after the last insert.
    ''' </summary>
    Private Sub SpeichernErstStart()
        ' FertigTest runs before btmFertig.Enabled is read below, so the button state it leaves
        ' behind decides whether anything is saved at all.
        FertigTest()
        Dim lStr, sSql, sCode As String
        Dim i As Integer
        ' Holds the boxed Artikels values built from the category and price controls; it is filled
        ' before any article insert and read twice: once for the Artikel rows and once by each
        ' SpeicherKategorie call.
        Dim ArtikelListe As ArrayList
        Dim Anrede_alt As String
        Dim sprach As Integer
        Dim Umbuchung As Boolean
        Dim Rappenrundung As Boolean
        Dim FruehstueckPreis As Decimal
        Dim MWstKey As Integer


        ' Loop variable for ArtikelListe; each element is unboxed into it when the For Each reads
        ' the list.
        Dim xA As Artikels
        Dim Zrow As DataRow

        Dim roomnr As Integer
        Dim cText, key As String

        ' One local per category and person count (seven categories times four counts), each
        ' filled at most once, so no element added to ArtikelListe is changed later.
        Dim FS As Artikels
        Dim FPP As Artikels
        Dim f3 As Artikels
        Dim f4 As Artikels

        Dim st1 As Artikels
        Dim st2 As Artikels
        Dim st3 As Artikels
        Dim st4 As Artikels

        Dim bz1 As Artikels
        Dim bz2 As Artikels
        Dim bz3 As Artikels
        Dim bz4 As Artikels

        Dim sf As Artikels
        Dim sf2 As Artikels
        Dim sf3 As Artikels
        Dim sf4 As Artikels

        Dim az As Artikels
        Dim az2 As Artikels
        Dim az3 As Artikels
        Dim az4 As Artikels

        Dim sg As Artikels
        Dim sg2 As Artikels
        Dim sg3 As Artikels
        Dim sg4 As Artikels

        Dim wo As Artikels
        Dim wo2 As Artikels
        Dim wo3 As Artikels
        Dim wo4 As Artikels

        Dim strFilePath As String


        ' The whole save is skipped when the button is disabled; nothing is written and OK is left
        ' as it was.
        If btmFertig.Enabled Then
            ' lStr is fetched up front and used later as the Bemerkung of the manager user group.
            lStr = Mu.TransText("Alle Rechte")
            ' OrElse short-circuits, so the confirmation appears only when dtZim has no rows; on
            ' any answer other than YES the method ends without writing anything.
            If dtZim.Rows.Count <> 0 OrElse Mel.Message(mld.ERRORBESTAETIGEN) = MessageReturn.YES Then
                With Cnf
                    ' Arbeitsdatum is set to today here, so the de-DE tax check further down
                    ' compares today's date with the end of 2009.
                    .Arbeitsdatum = DateTime.Today
                    .Companys_ID = tbFirma.Text
                    ' CID is fixed to "01" and is the prefix of every generated key below, for
                    ' example main group "01LOGIS", article "01DZ2" or room "01101".
                    .CID = "01"
                    .Users_ID = tbUser.Text
                    .UserName = tbUserName.Text
                    .Passwort = tbPasswort.Text
                End With
                ' The same group name is written as a literal "MANAGER" in the UserBerechtigungen
                ' insert below; the two must stay equal or the permission row points at a
                ' different group.
                Cnf.Usergroups_ID = "MANAGER"
                ' With fewer than 15 rooms Vollbildmodus is set to False in BLPConfig; with 15 or
                ' more it is left untouched. An empty dtZim (0 rows) counts as fewer than 15.
                If dtZim.Rows.Count < 15 Then
                    sSql = Fl.ImplantSQL("UPDATE BLPConfig SET Vollbildmodus={!};", False)
                    Con.ExecuteNQ(sSql)
                End If

                ' Artikel 
                '--------------------------------------------------------------------------------------------------------
                ArtikelListe = New ArrayList
                ' A category is used only when its name box is not blank; its four price boxes are
                ' then checked one by one, so a category can produce zero to four articles.
                If Not Fl.IsLeerStr(tbKat1.Text) Then
                    ' Only prices above zero create an article; a price of 0 means that occupancy
                    ' is not offered for this category.
                    If unPers1_1.Value > 0 Then
                        ' Assigning Nothing and then setting fields works only because Artikels is
                        ' a value type here, where Nothing resets every field to its default; with
                        ' a reference type the next line would throw.
                        FS = Nothing
                        ' The article name is the category name with the person count appended,
                        ' for example category "DZ" with a price of 80 in unPers2_1 gives Artikel
                        ' "DZ2", Preis 80, Personen 2, Kategorie "DZ".
                        FS.Artikel = tbKat1.Text & "1"
                        FS.Preis = unPers1_1.Value
                        FS.Personen = 1
                        FS.Kategorie = tbKat1.Text
                        ArtikelListe.Add(FS)
                    End If
                    If unPers2_1.Value > 0 Then
                        FPP = Nothing
                        FPP.Artikel = tbKat1.Text & "2"
                        FPP.Preis = unPers2_1.Value
                        FPP.Personen = 2
                        FPP.Kategorie = tbKat1.Text
                        ArtikelListe.Add(FPP)
                    End If
                    If unPers3_1.Value > 0 Then
                        f3 = Nothing
                        f3.Artikel = tbKat1.Text & "3"
                        f3.Preis = unPers3_1.Value
                        f3.Personen = 3
                        f3.Kategorie = tbKat1.Text
                        ArtikelListe.Add(f3)
                    End If
                    If unPers4_1.Value > 0 Then
                        f4 = Nothing
                        f4.Artikel = tbKat1.Text & "4"
                        f4.Preis = unPers4_1.Value
                        f4.Personen = 4
                        f4.Kategorie = tbKat1.Text
                        ArtikelListe.Add(f4)
                    End If
                End If
                ' Same pattern for the second category, reading the *_2 price boxes; the suffix
                ' digit again equals Personen.
                If Not Fl.IsLeerStr(tbKat2.Text) Then
                    If unPers1_2.Value > 0 Then
                        st1 = Nothing
                        st1.Artikel = tbKat2.Text & "1"
                        st1.Preis = unPers1_2.Value
                        st1.Personen = 1
                        st1.Kategorie = tbKat2.Text
                        ArtikelListe.Add(st1)
                    End If
                    If unPers2_2.Value > 0 Then
                        st2 = Nothing
                        st2.Artikel = tbKat2.Text & "2"
                        st2.Preis = unPers2_2.Value
                        st2.Personen = 2
                        st2.Kategorie = tbKat2.Text
                        ArtikelListe.Add(st2)
                    End If
                    If unPers3_2.Value > 0 Then
                        st3 = Nothing
                        st3.Artikel = tbKat2.Text & "3"
                        st3.Preis = unPers3_2.Value
                        st3.Personen = 3
                        st3.Kategorie = tbKat2.Text
                        ArtikelListe.Add(st3)
                    End If
                    If unPers4_2.Value > 0 Then
                        st4 = Nothing
                        st4.Artikel = tbKat2.Text & "4"
                        st4.Preis = unPers4_2.Value
                        st4.Personen = 4
                        st4.Kategorie = tbKat2.Text
                        ArtikelListe.Add(st4)
                    End If
                End If

                ' Third category, *_3 price boxes.
                If Not Fl.IsLeerStr(tbKat3.Text) Then
                    If unPers1_3.Value > 0 Then
                        bz1 = Nothing
                        bz1.Artikel = tbKat3.Text & "1"
                        bz1.Preis = unPers1_3.Value
                        bz1.Personen = 1
                        bz1.Kategorie = tbKat3.Text
                        ArtikelListe.Add(bz1)
                    End If
                    If unPers2_3.Value > 0 Then
                        bz2 = Nothing
                        bz2.Artikel = tbKat3.Text & "2"
                        bz2.Preis = unPers2_3.Value
                        bz2.Personen = 2
                        bz2.Kategorie = tbKat3.Text
                        ArtikelListe.Add(bz2)
                    End If
                    If unPers3_3.Value > 0 Then
                        bz3 = Nothing
                        bz3.Artikel = tbKat3.Text & "3"
                        bz3.Preis = unPers3_3.Value
                        bz3.Personen = 3
                        bz3.Kategorie = tbKat3.Text
                        ArtikelListe.Add(bz3)
                    End If
                    If unPers4_3.Value > 0 Then
                        bz4 = Nothing
                        bz4.Artikel = tbKat3.Text & "4"
                        bz4.Preis = unPers4_3.Value
                        bz4.Personen = 4
                        bz4.Kategorie = tbKat3.Text
                        ArtikelListe.Add(bz4)
                    End If
                End If
                ' Fourth category, *_4 price boxes.
                If Not Fl.IsLeerStr(tbKat4.Text) Then
                    If unPers1_4.Value > 0 Then
                        sf = Nothing
                        sf.Artikel = tbKat4.Text & "1"
                        sf.Preis = unPers1_4.Value
                        sf.Personen = 1
                        sf.Kategorie = tbKat4.Text
                        ArtikelListe.Add(sf)
                    End If
                    If unPers2_4.Value > 0 Then
                        sf2 = Nothing
                        sf2.Artikel = tbKat4.Text & "2"
                        sf2.Preis = unPers2_4.Value
                        sf2.Personen = 2
                        sf2.Kategorie = tbKat4.Text
                        ArtikelListe.Add(sf2)
                    End If
                    If unPers3_4.Value > 0 Then
                        sf3 = Nothing
                        sf3.Artikel = tbKat4.Text & "3"
                        sf3.Preis = unPers3_4.Value
                        sf3.Personen = 3
                        sf3.Kategorie = tbKat4.Text
                        ArtikelListe.Add(sf3)
                    End If
                    If unPers4_4.Value > 0 Then
                        sf4 = Nothing
                        sf4.Artikel = tbKat4.Text & "4"
                        sf4.Preis = unPers4_4.Value
                        sf4.Personen = 4
                        sf4.Kategorie = tbKat4.Text
                        ArtikelListe.Add(sf4)
                    End If
                End If
                ' Fifth category, *_5 price boxes.
                If Not Fl.IsLeerStr(tbKat5.Text) Then
                    If unPers1_5.Value > 0 Then
                        az = Nothing
                        az.Artikel = tbKat5.Text & "1"
                        az.Preis = unPers1_5.Value
                        az.Personen = 1
                        az.Kategorie = tbKat5.Text
                        ArtikelListe.Add(az)
                    End If
                    If unPers2_5.Value > 0 Then
                        az2 = Nothing
                        az2.Artikel = tbKat5.Text & "2"
                        az2.Preis = unPers2_5.Value
                        az2.Personen = 2
                        az2.Kategorie = tbKat5.Text
                        ArtikelListe.Add(az2)
                    End If
                    If unPers3_5.Value > 0 Then
                        az3 = Nothing
                        az3.Artikel = tbKat5.Text & "3"
                        az3.Preis = unPers3_5.Value
                        az3.Personen = 3
                        az3.Kategorie = tbKat5.Text
                        ArtikelListe.Add(az3)
                    End If
                    If unPers4_5.Value > 0 Then
                        az4 = Nothing
                        az4.Artikel = tbKat5.Text & "4"
                        az4.Preis = unPers4_5.Value
                        az4.Personen = 4
                        az4.Kategorie = tbKat5.Text
                        ArtikelListe.Add(az4)
                    End If
                End If
                ' Sixth category, *_6 price boxes.
                If Not Fl.IsLeerStr(tbKat6.Text) Then
                    If unPers1_6.Value > 0 Then
                        sg = Nothing
                        sg.Artikel = tbKat6.Text & "1"
                        sg.Preis = unPers1_6.Value
                        sg.Personen = 1
                        sg.Kategorie = tbKat6.Text
                        ArtikelListe.Add(sg)
                    End If
                    If unPers2_6.Value > 0 Then
                        sg2 = Nothing
                        sg2.Artikel = tbKat6.Text & "2"
                        sg2.Preis = unPers2_6.Value
                        sg2.Personen = 2
                        sg2.Kategorie = tbKat6.Text
                        ArtikelListe.Add(sg2)
                    End If
                    If unPers3_6.Value > 0 Then
                        sg3 = Nothing
                        sg3.Artikel = tbKat6.Text & "3"
                        sg3.Preis = unPers3_6.Value
                        sg3.Personen = 3
                        sg3.Kategorie = tbKat6.Text
                        ArtikelListe.Add(sg3)
                    End If
                    If unPers4_6.Value > 0 Then
                        sg4 = Nothing
                        sg4.Artikel = tbKat6.Text & "4"
                        sg4.Preis = unPers4_6.Value
                        sg4.Personen = 4
                        sg4.Kategorie = tbKat6.Text
                        ArtikelListe.Add(sg4)
                    End If
                End If
                ' Seventh and last category, *_7 price boxes; two categories with the same name
                ' would produce duplicate article names in the list.
                If Not Fl.IsLeerStr(tbKat7.Text) Then
                    If unPers1_7.Value > 0 Then
                        wo = Nothing
                        wo.Artikel = tbKat7.Text & "1"
                        wo.Preis = unPers1_7.Value
                        wo.Personen = 1
                        wo.Kategorie = tbKat7.Text
                        ArtikelListe.Add(wo)
                    End If
                    If unPers2_7.Value > 0 Then
                        wo2 = Nothing
                        wo2.Artikel = tbKat7.Text & "2"
                        wo2.Preis = unPers2_7.Value
                        wo2.Personen = 2
                        wo2.Kategorie = tbKat7.Text
                        ArtikelListe.Add(wo2)
                    End If
                    If unPers3_7.Value > 0 Then
                        wo3 = Nothing
                        wo3.Artikel = tbKat7.Text & "3"
                        wo3.Preis = unPers3_7.Value
                        wo3.Personen = 3
                        wo3.Kategorie = tbKat7.Text
                        ArtikelListe.Add(wo3)
                    End If
                    If unPers4_7.Value > 0 Then
                        wo4 = Nothing
                        wo4.Artikel = tbKat7.Text & "4"
                        wo4.Preis = unPers4_7.Value
                        wo4.Personen = 4
                        wo4.Kategorie = tbKat7.Text
                        ArtikelListe.Add(wo4)
                    End If
                End If
                ' Empty starting numbers default to "1"; the default is written back into the text
                ' boxes, so the form shows what was stored in Companys.
                If Fl.IsLeerStr(txtRechNr1.Text) Then
                    txtRechNr1.Text = "1"
                End If
                If Fl.IsLeerStr(txtRechNr.Text) Then
                    txtRechNr.Text = "1"
                End If
                If Fl.IsLeerStr(txtBestNr.Text) Then
                    txtBestNr.Text = "1"
                End If
                If Fl.IsLeerStr(txtMeldeNr.Text) Then
                    txtMeldeNr.Text = "1"
                End If
                ' Rappenrundung is True only when Cnf.NationKurzzeichen is exactly "CH"; every
                ' other value, including empty, gives False.
                Rappenrundung = False
                If Cnf.NationKurzzeichen = "CH" Then Rappenrundung = True

                '--------------------------------------------------------------------------------------------------------
                sSql = "Insert into Companys (companys_ID, CID, Arbeitsdatum, Name1, Name2, StrasseNr, Plz, Ort, Mwst1, MwSt2, MwSt3, MwSt4, MwSt5, VatName1, VatName2, VatName3, VatName4, VatName5, Zusatz1, Zusatz2, Zusatz3, Zusatz4, Zusatz5, Telefon, Telefax, SteuerNr, UmsatzSteuerID, RechnungsNr1, RechnungsNr, ReservierungsNr, MeldescheinNr, Nation, Land, Email, LandKurz, NationKurz, Proxy, Netto, DoppelterNummernKreis,StartNr1,StartNr2,DoppelterSteuersatz,Rappenrundung,Kassenbuch) VALUES({$},{$},{@},{$},{$},{$},{$},{$}, {%},{%},{%},{%},{%},{$},{$},{$},{$},{$}, {!},{!},{!},{!},{!}, {$},{$},{$},{$}, {$},{$},{$},{$},{$},{$},{$},{$},{$},{!},{!},{!},{$},{$},{!},{!},{!});"
                ' Values are passed in the same order as the columns listed in the statement;
                ' Proxy and Kassenbuch are always True, StartNr1 and StartNr2 are always "1", and
                ' Netto comes from the form field mNetto.
                sSql = Fl.ImplantSQL(sSql, Cnf.Companys_ID, Cnf.CID, Cnf.Arbeitsdatum, tbFirmenname.Text, tbZusatz.Text, tbStrasse.Text, tbPlz.Text, tbOrt.Text, unMwSt1.Value, unMwst2.Value, unMwst3.Value, unMwst4.Value, unMwst5.Value, tbVatName1.Text, tbVatName2.Text, tbVatName3.Text, tbVatName4.Text, tbVatName5.Text _
                    , Zusatz1.Checked, Zusatz2.Checked, Zusatz3.Checked, Zusatz4.Checked, Zusatz5.Checked _
                    , tbTelefonFirma.Text, tbFaxFirma.Text, tbSteuerNr.Text, tbSteuerID.Text, txtRechNr1.Text, txtRechNr.Text, txtBestNr.Text, txtMeldeNr.Text, combNation.Text, combLand.Text, tbEmailFirma.Text, lblLandKurz.Text, lblNationKurz.Text, True _
                    , mNetto, cbNummernkeis.Checked, "1", "1", cbDoppelterSteuersatz.Checked, Rappenrundung, True)
                ' The company row has to exist before the user, group and article rows that refer
                ' to Companys_ID and CID.
                Con.ExecuteNQ(sSql)
                ' This UPDATE has no WHERE clause, so it sets the three web columns on every
                ' Companys row; user and password are read from the application settings keys
                ' WebFTPUser and WebFTPPasswort.
                sSql = Fl.ImplantSQL("UPDATE Companys SET WebFTPUser={$}, WebFTPPasswort={$}, WebFTPServer={$}", System.Configuration.ConfigurationManager.AppSettings("WebFTPUser"), System.Configuration.ConfigurationManager.AppSettings("WebFTPPasswort"), "ftp://office.example/")
                Con.ExecuteNQ(sSql)


                '----------------------------------------------------------------------------------
                Anrede_alt = cbSprache.SelectedItem.ToString
                ' The chosen language text is turned into the number stored in Users.Sprache.
                sprach = Cnf.Sprachen.GetNummer(Anrede_alt)
                ' The first user takes ID, name and password from Cnf, which was filled from the
                ' form at the top; first name and short sign come straight from their text boxes.
                sSql = "Insert into Users (Users_ID, Name1, Vorname, Passwort, Kurzzeichen, Sprache) VALUES({$},{$},{$},{$},{$},{#});"
                sSql = Fl.ImplantSQL(sSql, Cnf.Users_ID, Cnf.UserName, tbUserVorname.Text, Cnf.Passwort, tbKurzzeichen.Text, sprach)
                Con.ExecuteNQ(sSql)
                ' Links the new user to the new company; together with the rows below this gives
                ' the user access to that company through the manager group.
                sSql = "Insert into Users_Companys (Users_ID, Companys_ID) VALUES({$},{$});"
                sSql = Fl.ImplantSQL(sSql, Cnf.Users_ID, Cnf.Companys_ID)
                Con.ExecuteNQ(sSql)
                ' Creates the manager group with the translated text fetched at the start as its
                ' remark.
                sSql = "Insert into UserGroups (UserGroups_ID, Bemerkung) VALUES({$},{$});"
                sSql = Fl.ImplantSQL(sSql, Cnf.Usergroups_ID, lStr)
                Con.ExecuteNQ(sSql)
                ' Assigns the group to the company.
                sSql = "Insert into UserGroups_Companys (UserGroups_ID,Companys_ID) VALUES({$},{$});"
                sSql = Fl.ImplantSQL(sSql, Cnf.Usergroups_ID, Cnf.Companys_ID)
                Con.ExecuteNQ(sSql)
                ' Ties group, user and company together; the group ID must match the UserGroups
                ' row inserted above.
                sSql = "Insert into UserBerechtigungen (UserGroups_ID, Users_ID, Companys_ID) VALUES({$},{$},{$});"
                sSql = Fl.ImplantSQL(sSql, "MANAGER", Cnf.Users_ID, Cnf.Companys_ID)
                Con.ExecuteNQ(sSql)
                ' These three calls run only after the UserGroups rows exist, and all of them use
                ' the same group ID stored in Cnf.Usergroups_ID.
                With Lz
                    .AlleRechte()
                    .SaveBerechtigungen(Cnf.Usergroups_ID)
                    .getBerechtigung(Cnf.Usergroups_ID)
                End With
                '-----------------------------------------------------------------------



                If Cnf.SystemSpracheWindows = "DE" Then
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    ' The lodging group ID is CID & "LOGIS" in every branch; the room-price
                    ' articles below refer to exactly that ID.
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & "LOGIS", Cnf.CID, 0, "Übernachtung")
                    Con.ExecuteNQ(sSql)
                    ' key holds the suffix of the food group and is reused for both breakfast
                    ' articles, so with CID "01" they point to "01SPEISEN" under DE and to
                    ' "01FOOD" under every other language.
                    key = "SPEISEN"
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & key, Cnf.CID, 1, "Speisen")
                    Con.ExecuteNQ(sSql)
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & "GETRÄNKE", Cnf.CID, 2, "Getränke")
                    Con.ExecuteNQ(sSql)
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & "SONST", Cnf.CID, 3, "Sonstiges")
                    Con.ExecuteNQ(sSql)
                ElseIf Cnf.SystemSpracheWindows = "NL" Then
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & "LOGIS", Cnf.CID, 0, "Overnight stays")
                    Con.ExecuteNQ(sSql)
                    key = "FOOD"
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & key, Cnf.CID, 1, "Food")
                    Con.ExecuteNQ(sSql)
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & "BEVERAGE", Cnf.CID, 2, "Beverage")
                    Con.ExecuteNQ(sSql)
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & "NONFOOD", Cnf.CID, 3, "Non Food")
                    Con.ExecuteNQ(sSql)
                ElseIf Cnf.SystemSpracheWindows = "ES" Then
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & "LOGIS", Cnf.CID, 0, "Alojamiento")
                    Con.ExecuteNQ(sSql)
                    key = "FOOD"
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & key, Cnf.CID, 1, "Comidas")
                    Con.ExecuteNQ(sSql)
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & "BEVERAGE", Cnf.CID, 2, "Bebidas")
                    Con.ExecuteNQ(sSql)
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & "NONFOOD", Cnf.CID, 3, "Otros")
                    Con.ExecuteNQ(sSql)
                ElseIf Cnf.SystemSpracheWindows = "PT" Then
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & "LOGIS", Cnf.CID, 0, "Alojamento")
                    Con.ExecuteNQ(sSql)
                    key = "FOOD"
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & key, Cnf.CID, 1, "Comidas")
                    Con.ExecuteNQ(sSql)
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & "BEVERAGE", Cnf.CID, 2, "Bebidas")
                    Con.ExecuteNQ(sSql)
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & "NONFOOD", Cnf.CID, 3, "Outros")
                    Con.ExecuteNQ(sSql)
                Else
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & "LOGIS", Cnf.CID, 0, "Overnight stays")
                    Con.ExecuteNQ(sSql)
                    key = "FOOD"
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & key, Cnf.CID, 1, "Food")
                    Con.ExecuteNQ(sSql)
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & "BEVERAGE", Cnf.CID, 2, "Beverage")
                    Con.ExecuteNQ(sSql)
                    sSql = "Insert into Hauptgruppen (Hauptgruppen_ID, CID, Bereich, Bezeichnung) VALUES({$},{$},{#},{$});"
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & "NONFOOD", Cnf.CID, 3, "Non Food")
                    Con.ExecuteNQ(sSql)
                End If
                ' i becomes the number of the first checked Zusatz box, or 0 when none is checked;
                ' for example with Zusatz2 and Zusatz4 checked, the i = 0 test stops at Zusatz2
                ' and i is 2. It is stored as MwStKeyZusatz on every article.
                i = 0
                If i = 0 And Zusatz1.Checked = True Then i = 1
                If i = 0 And Zusatz2.Checked = True Then i = 2
                If i = 0 And Zusatz3.Checked = True Then i = 3
                If i = 0 And Zusatz4.Checked = True Then i = 4
                If i = 0 And Zusatz5.Checked = True Then i = 5
                ' Defaults: tax key 1 and Umbuchung True for the room-price articles.
                MWstKey = 1
                Umbuchung = True
                ' Only culture de-DE switches to tax key 2 and Umbuchung False; since Arbeitsdatum
                ' is today, the date test holds on any current run, so the culture alone decides.
                If Application.CurrentCulture.Name = "de-DE" And Cnf.Arbeitsdatum > DateSerial(2009, 12, 31) Then
                    MWstKey = 2
                    Umbuchung = False
                End If
                ' fr-FR keeps tax key 1 but also turns Umbuchung off.
                If Application.CurrentCulture.Name = "fr-FR" Then Umbuchung = False
                ' Both breakfast articles start at a fixed price of 10.
                FruehstueckPreis = 10
                ' The breakfast article code and text follow the system language; IT and FR have
                ' their own codes here although they got English main groups above.
                If Cnf.SystemSpracheWindows = "DE" Then
                    sCode = "FRÜ"
                    cText = "Frühstück"
                ElseIf Cnf.SystemSpracheWindows = "NL" Then
                    sCode = "ONT"
                    cText = "Ontbijt"
                ElseIf Cnf.SystemSpracheWindows = "ES" Then
                    sCode = "DES"
                    cText = "Desayuno"
                ElseIf Cnf.SystemSpracheWindows = "IT" Then
                    sCode = "COL"
                    cText = "colazione"
                ElseIf Cnf.SystemSpracheWindows = "FR" Then
                    sCode = "PDJ"
                    cText = "Petit déjeuner"
                Else
                    sCode = "BF"
                    cText = "Breakfast"
                End If
                ' The first breakfast article always has MwStKey 1 regardless of MWstKey, FS True
                ' and ProPerson False.
                sSql = "Insert INTO Artikel (Artikel_ID, CID ,Bezeichnung, MwStKey,MwStKeyZusatz, Hauptgruppen_ID, BasisPreis,FS,ProPerson) VALUES ({$},{$},{$},{#},{#},{$},{€},{!},{!})"
                ' Artikel_ID is CID & code, for example "01FRÜ" under DE or "01BF" in the Else
                ' branch, and Hauptgruppen_ID is CID & key from the main-group step.
                sSql = Fl.ImplantSQL(sSql, Cnf.CID & sCode, Cnf.CID, cText, 1, i, Cnf.CID & key, FruehstueckPreis, True, False)
                Con.ExecuteNQ(sSql)
                '-----------------------------------------------------------------------
                If Cnf.SystemSpracheWindows = "DE" Then
                    sCode = "FRÜ-PP"
                    cText = "Frühstück"
                ElseIf Cnf.SystemSpracheWindows = "NL" Then
                    sCode = "ONT-PP"
                    cText = "Ontbijt"
                ElseIf Cnf.SystemSpracheWindows = "ES" Then
                    sCode = "DES-PP"
                    cText = "Desayuno"
                ElseIf Cnf.SystemSpracheWindows = "IT" Then
                    sCode = "COL-PP"
                    cText = "colazione"
                ElseIf Cnf.SystemSpracheWindows = "FR" Then
                    sCode = "PDJ-PP"
                    cText = "Petit déjeuner"
                Else
                    sCode = "BF-PP"
                    cText = "Breakfast"
                End If
                sSql = "Insert INTO Artikel (Artikel_ID, CID ,Bezeichnung, MwStKey,MwStKeyZusatz, Hauptgruppen_ID, BasisPreis,FS,ProPerson) VALUES ({$},{$},{$},{#},{#},{$},{€},{!},{!})"
                ' Differs from the first breakfast insert only in its ID and ProPerson True, for
                ' example "01BF-PP".
                sSql = Fl.ImplantSQL(sSql, Cnf.CID & sCode, Cnf.CID, cText, 1, i, Cnf.CID & key, FruehstueckPreis, True, True)
                Con.ExecuteNQ(sSql)
                '-----------------------------------------------------------------------

                For Each xA In ArtikelListe
                    ' Every collected room-price article gets Bezeichnung "Logis" in any language
                    ' and the lodging group; its FS column is filled from Umbuchung, and unlike
                    ' breakfast no ProPerson value is written.
                    With xA
                        sSql = "Insert INTO Artikel (Artikel_ID, CID ,Bezeichnung, MwStKey,MwStKeyZusatz, Hauptgruppen_ID, BasisPreis,FS) VALUES ({$},{$},{$},{#},{#},{$},{€},{!})"
                        ' The ID is CID & Artikel, so category "DZ" with a two-person price gives
                        ' "01DZ2", with MwStKey from the culture check and MwStKeyZusatz from i.
                        sSql = Fl.ImplantSQL(sSql, Cnf.CID & .Artikel, Cnf.CID, "Logis", MWstKey, i, Cnf.CID & "LOGIS", .Preis, Umbuchung)
                        Con.ExecuteNQ(sSql)
                    End With
                Next

                ' Each non-empty category is saved with its bed count and the per-person breakfast
                ' code still held in sCode, for example "FRÜ-PP"; these calls must stay before the
                ' Anrede block, which overwrites sCode with SQL text.
                If Not Fl.IsLeerStr(tbKat1.Text) Then SpeicherKategorie(ArtikelListe, tbKat1.Text, CInt(unBett1.Value), sCode)
                If Not Fl.IsLeerStr(tbKat2.Text) Then SpeicherKategorie(ArtikelListe, tbKat2.Text, CInt(unBett2.Value), sCode)
                If Not Fl.IsLeerStr(tbKat3.Text) Then SpeicherKategorie(ArtikelListe, tbKat3.Text, CInt(unBett3.Value), sCode)
                If Not Fl.IsLeerStr(tbKat4.Text) Then SpeicherKategorie(ArtikelListe, tbKat4.Text, CInt(unBett4.Value), sCode)
                If Not Fl.IsLeerStr(tbKat5.Text) Then SpeicherKategorie(ArtikelListe, tbKat5.Text, CInt(unBett5.Value), sCode)
                If Not Fl.IsLeerStr(tbKat6.Text) Then SpeicherKategorie(ArtikelListe, tbKat6.Text, CInt(unBett6.Value), sCode)
                If Not Fl.IsLeerStr(tbKat7.Text) Then SpeicherKategorie(ArtikelListe, tbKat7.Text, CInt(unBett7.Value), sCode)
                Zrow = dtZim.NewRow
                ' One Rooms row per row of dtZim; when dtZim is empty, which passed only after the
                ' confirmation above, no rooms are written.
                For Each Zrow In dtZim.Rows
                    ' Column 0 must convert to an integer; CInt throws on non-numeric text and
                    ' stops the save partway, after earlier inserts have already run.
                    roomnr = CInt(Zrow(0))
                    sSql = "Insert INTO Rooms (Rooms_ID, CID, Categorys_ID, Betten, RoomName, Merkmal, Telefon1, MaxBetten, RoomNr) VALUES ({$},{$},{$},{#},{$},{$},{$},{#},{#});"
                    ' Column 0 gives Rooms_ID and RoomNr, column 1 the category (prefixed with CID
                    ' so it matches the category keys), 2 to 4 name, feature and phone, and column
                    ' 5 fills both Betten and MaxBetten; room 101 in category "DZ" gives "01101"
                    ' and "01DZ".
                    sSql = Fl.ImplantSQL(sSql, Cnf.CID & Zrow(0).ToString, Cnf.CID, Cnf.CID & Zrow(1).ToString, Zrow(5), Zrow(2).ToString, Zrow(3).ToString, Zrow(4).ToString, Zrow(5), roomnr)
                    Con.ExecuteNQ(sSql)
                Next
                '------------------------------------------------------------------------------------



                If Cnf.SystemSpracheWindows = "DE" Then
                    sSql = "Insert INTO Zahlarten (ZahlartID,  Bezeichnung, Zahlartgruppe, ListPos) VALUES ({$},{$},{#},{#});"
                    sSql = Fl.ImplantSQL(sSql, "BAR", Mu.TransText("Barzahlung"), 0, 0)
                    Con.ExecuteNQ(sSql)
                    sSql = "Insert INTO Zahlarten (ZahlartID,  Bezeichnung, Zahlartgruppe, ListPos) VALUES ({$},{$},{#},{#});"
                    sSql = Fl.ImplantSQL(sSql, "DEB", Mu.TransText("Debitor"), 2, 1)
                    Con.ExecuteNQ(sSql)
                    sSql = "Insert INTO Zahlarten (ZahlartID,  Bezeichnung, Zahlartgruppe, ListPos) VALUES ({$},{$},{#},{#});"
                    sSql = Fl.ImplantSQL(sSql, "VISA", Mu.TransText("Visa Karte"), 1, 2)
                    Con.ExecuteNQ(sSql)
                ElseIf Cnf.SystemSpracheWindows = "IT" Then
                    sSql = "Insert INTO Zahlarten (ZahlartID,  Bezeichnung, Zahlartgruppe, ListPos) VALUES ({$},{$},{#},{#});"
                    sSql = Fl.ImplantSQL(sSql, "CASH", Mu.TransText("Barzahlung"), 0, 0)
                    Con.ExecuteNQ(sSql)
                    sSql = "Insert INTO Zahlarten (ZahlartID,  Bezeichnung, Zahlartgruppe, ListPos) VALUES ({$},{$},{#},{#});"
                    sSql = Fl.ImplantSQL(sSql, "FATT", Mu.TransText("Debitor"), 2, 1)
                    Con.ExecuteNQ(sSql)
                    sSql = "Insert INTO Zahlarten (ZahlartID,  Bezeichnung, Zahlartgruppe, ListPos) VALUES ({$},{$},{#},{#});"
                    sSql = Fl.ImplantSQL(sSql, "VISA", Mu.TransText("Visa"), 1, 2)
                    Con.ExecuteNQ(sSql)
                Else
                    sSql = "Insert INTO Zahlarten (ZahlartID,  Bezeichnung, Zahlartgruppe, ListPos) VALUES ({$},{$},{#},{#});"
                    sSql = Fl.ImplantSQL(sSql, "CASH", Mu.TransText("Barzahlung"), 0, 0)
                    Con.ExecuteNQ(sSql)
                    sSql = "Insert INTO Zahlarten (ZahlartID,  Bezeichnung, Zahlartgruppe, ListPos) VALUES ({$},{$},{#},{#});"
                    sSql = Fl.ImplantSQL(sSql, "DEB", Mu.TransText("Debitor"), 2, 1)
                    Con.ExecuteNQ(sSql)
                    sSql = "Insert INTO Zahlarten (ZahlartID,  Bezeichnung, Zahlartgruppe, ListPos) VALUES ({$},{$},{#},{#});"
                    sSql = Fl.ImplantSQL(sSql, "VISA", Mu.TransText("Visa"), 1, 2)
                    Con.ExecuteNQ(sSql)
                End If

                ' sCode is reused as the statement text for every salutation; its three flags
                ' gvAnrede, gvTitel and gvName1 are set per row.
                sCode = "Insert INTO Anrede (Anrede,  Brieftext, gvAnrede, gvTitel, gvName1) VALUES ({$},{$},{!},{!},{!});"
                If Cnf.SystemSpracheWindows = "DE" Then
                    ' Personal salutations set all three flags, the family entry clears gvTitel,
                    ' and the company entry clears all three.
                    sSql = Fl.ImplantSQL(sCode, "Herr", "Sehr geehrter", True, True, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Frau", "Sehr geehrte", True, True, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Familie", "Sehr geehrte", True, False, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Firma", "Sehr geehrte Damen und Herren", False, False, False)
                    Con.ExecuteNQ(sSql)

                ElseIf Cnf.SystemSpracheWindows = "NL" Then
                    sSql = Fl.ImplantSQL(sCode, "Heer", "Geachte heer", True, True, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Mevrouw", "Geachte mevrouw", True, True, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Familie", "Geachte familie", True, False, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Bedrijf", "Zeer geachte damesen heren", False, False, False)
                    Con.ExecuteNQ(sSql)

                ElseIf Cnf.SystemSpracheWindows = "IT" Then
                    ' IT stores "Egregi" as the company salutation key.
                    sSql = Fl.ImplantSQL(sCode, "signore", "Egregio", True, True, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "signora", "Gentile", True, True, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "famiglia", "Gentile", True, False, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Egregi", "Egregi signore e signori", False, False, False)
                    Con.ExecuteNQ(sSql)

                ElseIf Cnf.SystemSpracheWindows = "ES" Then
                    sSql = Fl.ImplantSQL(sCode, "Señor", "Estimado Sr.", True, True, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Señora", "Estimada Sra.", True, True, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Familia", "Estimados", True, False, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Empresa", "Estimados señores:", False, False, False)
                    Con.ExecuteNQ(sSql)

                ElseIf Cnf.SystemSpracheWindows = "PT" Then
                    ' PT uses "Sobrenome" as the family entry.
                    sSql = Fl.ImplantSQL(sCode, "Senhor", "Ex.mo Senhor", True, True, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Senhora", "Ex.ma Senhora", True, True, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Sobrenome", "Ex.mos Senhores", True, False, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Empresa", "Ex.mos Senhores", False, False, False)
                    Con.ExecuteNQ(sSql)

                Else
                    ' The English branch inserts three salutations, with no family entry, while
                    ' every other branch inserts four.
                    sSql = Fl.ImplantSQL(sCode, "Mr.", "Dear", True, True, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Mrs.", "Dear", True, True, True)
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Company", "To whom it may concern", False, False, False)
                    Con.ExecuteNQ(sSql)
                End If

                ' sCode now holds the reservation-type statement; each row is a short key and a
                ' description.
                sCode = "Insert INTO ReservArten (ReservArten,  Bezeichnung) VALUES ({$},{$});"
                ' Each language branch inserts the same five kinds in the same order: phone, fax,
                ' letter, e-mail and in person.
                If Cnf.SystemSpracheWindows = "DE" Then
                    sSql = Fl.ImplantSQL(sCode, "Telefonisch", "per Telefon")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Fax", "per Fax")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Schriftlich", "per Brief")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "E-Mail", "per E-Mail")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Persönlich", "Gast war vor Ort")
                    Con.ExecuteNQ(sSql)

                ElseIf Cnf.SystemSpracheWindows = "NL" Then
                    sSql = Fl.ImplantSQL(sCode, "Telefonisch", "per telefoon")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Fax", "per Fax")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Schriftelijk", "per brief")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "E-Mail", "per E-Mail")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Persoonlijk", "Gast was hier aanwezig")
                    Con.ExecuteNQ(sSql)

                ElseIf Cnf.SystemSpracheWindows = "IT" Then
                    sSql = Fl.ImplantSQL(sCode, "telefonicamnete", "per telefono")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "fax", "per fax")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "per iscritto", "via posta")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "email", "via  email")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "personalmente", "cliente era presente")
                    Con.ExecuteNQ(sSql)

                ElseIf Cnf.SystemSpracheWindows = "ES" Then
                    sSql = Fl.ImplantSQL(sCode, "Telefónica", "por teléfono")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Fax", "por fax")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "por escrito", "por carta")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "E-Mail", "por correo electrónico")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Personalmente", "El huésped estuvo en el lugar")
                    Con.ExecuteNQ(sSql)

                ElseIf Cnf.SystemSpracheWindows = "PT" Then
                    sSql = Fl.ImplantSQL(sCode, "Pelo telefone", "pelo telefone")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Fax", "por fax")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Escrito", "por carta")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "E-Mail", "por correio e-mail")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "Pessoalmente", "O hospede esteve presente pessoalmente")
                    Con.ExecuteNQ(sSql)
                Else

                    sSql = Fl.ImplantSQL(sCode, "telephone", "via telephone")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "fax", "via Fax")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "letter", "via letter")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "email", "via email")
                    Con.ExecuteNQ(sSql)
                    sSql = Fl.ImplantSQL(sCode, "personally", "guest was on location")
                    Con.ExecuteNQ(sSql)
                End If

                ' These locals are reset before the feature loop; i, which held the Zusatz index,
                ' is free now because every article is already written.
                strFilePath = ""
                cText = ""
                sCode = ""
                ' Ten fixed room features, 0 to 9; every value of i has a Case, so cText and
                ' strFilePath are always set fresh on each pass.
                For i = 0 To 9
                    Select Case i
                        Case 0 'Garten
                            cText = Mu.TransText("Garten")
                            ' The picture path is gbl_AppPfad followed directly by RoomSign\, with
                            ' no separator added here, so the stored path is only as complete as
                            ' gbl_AppPfad.
                            strFilePath = gbl_AppPfad & "RoomSign\garden.gif"
                        Case 1 'Nichtraucher
                            cText = Mu.TransText("Nichtraucher")
                            strFilePath = gbl_AppPfad & "RoomSign\nonsmoking.gif"
                        Case 2 'Badewanne
                            cText = Mu.TransText("Badewanne")
                            strFilePath = gbl_AppPfad & "RoomSign\tub.gif"
                        Case 3 'Balkon
                            cText = Mu.TransText("Balkon")
                            strFilePath = gbl_AppPfad & "RoomSign\balcony.gif"
                        Case 4 'Extrabett
                            cText = Mu.TransText("Extrabett")
                            strFilePath = gbl_AppPfad & "RoomSign\extrabed.gif"
                        Case 5 'Kinderbett
                            cText = Mu.TransText("Kinderbett")
                            strFilePath = gbl_AppPfad & "RoomSign\crib.gif"
                        Case 6 'Dusche
                            cText = Mu.TransText("Dusche")
                            strFilePath = gbl_AppPfad & "RoomSign\shower.gif"
                        Case 7 'Rollstuhl
                            cText = Mu.TransText("Rollstuhl")
                            strFilePath = gbl_AppPfad & "RoomSign\wheelchair.gif"
                        Case 8 'Haustier
                            cText = Mu.TransText("Haustier")
                            strFilePath = gbl_AppPfad & "RoomSign\pet.gif"
                        Case 9 'Internet
                            cText = Mu.TransText("Internet")
                            strFilePath = gbl_AppPfad & "RoomSign\Internet.gif"
                    End Select
                    ' Feature names are cut to their first 20 characters, so a translated text of
                    ' 25 characters is stored as its first 20; two texts that agree in their first
                    ' 20 characters would be stored alike.
                    If cText.Length > 20 Then
                        cText = cText.Substring(0, 20)
                    End If
                    ' Each feature row stores the display text and the picture path.
                    sSql = Fl.ImplantSQL("INSERT INTO Merkmale (Merkmal, Picture) VALUES({$},{$});", cText, strFilePath)
                    Con.ExecuteNQ(sSql)
                Next

                ' OK is set only when every step above ran without an exception; after an
                ' exception earlier rows stay written while OK keeps its earlier value.
                OK = True
                ' The form is hidden rather than closed, so the caller can still read OK and the
                ' controls afterwards.
                Me.Hide()
            End If
        End If
    End Sub


End Class
