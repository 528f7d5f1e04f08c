''' <summary>
''' Quick reservation from the rooms marked on the plan: one reservation, one guest per marked
''' room for the marked days. Art 0 books without a booker (the guest's name is the reservation's),
''' Art 1 with a booker who is asked for as well. Returns the new reservation number, or "" when
''' nothing was booked.
''' </summary>
Friend Class FrmReservierungBlitz
    Inherits System.Windows.Forms.Form

    Private ReadOnly lblName As New Label With {.Location = New Point(12, 15), .AutoSize = True}
    Friend ReadOnly tbName1 As New TextBox With {.Location = New Point(130, 12), .Width = 200}
    Private ReadOnly lblVorname As New Label With {.Location = New Point(12, 43), .AutoSize = True}
    Friend ReadOnly tbVorname As New TextBox With {.Location = New Point(130, 40), .Width = 200}
    Private ReadOnly lblPersonen As New Label With {.Location = New Point(12, 71), .AutoSize = True}
    Friend ReadOnly nudPersonen As New NumericUpDown With {.Location = New Point(130, 68), .Width = 50, .Minimum = 1, .Maximum = 9, .Value = 1}
    Private ReadOnly lblBesteller As New Label With {.Location = New Point(12, 99), .AutoSize = True}
    Friend ReadOnly tbBesteller As New TextBox With {.Location = New Point(130, 96), .Width = 200}
    Private ReadOnly lblZimmer As New Label With {.Location = New Point(12, 126), .Size = New Size(320, 34)}
    Friend ReadOnly btnOK As New Button With {.Location = New Point(174, 166), .Size = New Size(75, 25), .DialogResult = DialogResult.OK}
    Friend ReadOnly btnAbbruch As New Button With {.Location = New Point(255, 166), .Size = New Size(75, 25), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Controls.AddRange(New Control() {lblName, tbName1, lblVorname, tbVorname, lblPersonen, nudPersonen, lblBesteller, tbBesteller, lblZimmer, btnOK, btnAbbruch})
        AcceptButton = btnOK
        CancelButton = btnAbbruch
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(344, 202)
    End Sub

    Friend Function StarteBlitzreservierung(ByVal Art As Integer, ByVal Rahmen As ArrayList) As String
        If Rahmen Is Nothing OrElse Rahmen.Count = 0 Then Return ""
        Select Case Blog.Reservierung.IsZimmerRahmenOK(Rahmen)
            Case 1 : Mel.Message(Mu.TransText("Markierung unvollständig")) : Return ""
            Case 2 : Mel.Message(Mu.TransText("Zimmer nicht vorhanden")) : Return ""
            Case 3 : Mel.Message(Mu.TransText("Zimmer überbelegt")) : Return ""
        End Select

        Text = Mu.TransText("Blitzreservierung")
        lblName.Text = Mu.TransText("Name")
        lblVorname.Text = Mu.TransText("Vorname")
        lblPersonen.Text = Mu.TransText("Personen")
        lblBesteller.Text = Mu.TransText("Besteller")
        lblBesteller.Visible = (Art = 1)
        tbBesteller.Visible = (Art = 1)
        btnOK.Text = Mu.TransText("OK")
        btnAbbruch.Text = Mu.TransText("Abbruch")
        Dim Kat As New ClsReservKategorieTest
        Dim sb As New System.Text.StringBuilder
        For Each r As FrmBLP.MarkierungsMerker In Rahmen
            sb.Append(Mu.TransText("Zimmer") & " " & r.Zimmer & ": " & r.Von.ToShortDateString & " - " & r.Bis.ToShortDateString & "  ")
            ' The persons start at the rooms' occupancy, as the booking dialog fills them in for a room.
            Kat.GetKategorieZumZimmer(r.Zimmer)
            nudPersonen.Value = Math.Max(nudPersonen.Value, Math.Min(Kat.Belegung, nudPersonen.Maximum))
        Next
        lblZimmer.Text = sb.ToString

        Do
            If ShowDialog() <> DialogResult.OK Then Return ""
            If Not Fl.IsLeerStr(tbName1.Text) AndAlso (Art = 0 OrElse Not Fl.IsLeerStr(tbBesteller.Text)) Then Exit Do
            Mel.Message(Mu.TransText("Bitte einen Namen eingeben"))
        Loop

        Dim Res As New ClsReservierung
        With Res
            .Name1 = If(Art = 1, tbBesteller.Text.Trim, tbName1.Text.Trim)
            If Art = 0 Then .Vorname = tbVorname.Text.Trim
            .Kurzname = Blog.Reservierung.Autokurzname(.Name1, "", .Vorname)
            .ReservArt = If(Rahmen.Count > 1, ResArten.Gruppe, ResArten.Normal)
            .SaveReservierung()
        End With

        For Each r As FrmBLP.MarkierungsMerker In Rahmen
            Dim g As New ClsGast
            With g
                .ReservierungsNr = Res.ReservierungsNr
                .GastArt = Gastarten.Gast
                .Name1 = tbName1.Text.Trim
                .Vorname = tbVorname.Text.Trim
                .AktuellesZimmer = r.Zimmer
                .Anreise = r.Von
                .Abreise = r.Bis
                ' The category's daily services for at most its occupancy, as the booking dialog takes
                ' them (Plausibilitaet); SaveGast prices them night by night (TransFixInKlasse).
                .AktuelleKategorie = Kat.GetKategorieZumZimmer(r.Zimmer)
                .PersonenZahl = CInt(Math.Min(nudPersonen.Value, Math.Max(1, Kat.Belegung)))
                Kat.GetKategorieLeistungen(.AktuelleKategorie, .PersonenZahl)
                .FixArtikel1 = Kat.Leistung1
                .FixArtikel2 = Kat.Leistung2
                .FixArtikel3 = Kat.Leistung3
                .FixAnzahl1 = 1
                .FixAnzahl2 = 1
                .FixAnzahl3 = 1
                ' Their day prices and day sum as the booking dialog stores them (Plausibilitaet):
                ' clsPreisFindung's average with its package part, times the persons where per person.
                Dim Epreis(2) As Decimal
                For i As Integer = 0 To 2
                    Dim cPL As New clsPreisFindung(.Anreise, .Abreise, {.FixArtikel1, .FixArtikel2, .FixArtikel3}(i), .Preisliste, .AktuelleKategorie, .PersonenZahl)
                    If cPL.Status <> 0 Then Continue For
                    Epreis(i) = cPL.Schnittpreis + cPL.SchnittpreisArrangement
                    .Schnittpreis += Epreis(i) * If(cPL.ProPerson, .PersonenZahl, 1)
                Next
                .FixEpreis1 = Epreis(0)
                .FixEpreis2 = Epreis(1)
                .FixEpreis3 = Epreis(2)
                .SaveGast(False)
            End With
        Next
        Fl.SchreibArbeitsProtokoll(Mu.TransText("Blitzreservierung"), 0, Res.ReservierungsNr, 0)
        DatenGeaendert()
        Return Res.ReservierungsNr
    End Function
End Class
