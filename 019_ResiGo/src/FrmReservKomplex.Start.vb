' Opens the reservation form in one of five ways: as a blank new reservation, as a new one preset
' with dates and a category, as a new one preset with dates and a room, or loaded from an existing
' reservation found by its number or by a guest ID. Every overload first returns early when
' mStartverbot is set, and the new-reservation paths return early without the "Reservierung"/"Neu"
' right. Each overload that goes on sets Vorbereitung to True while fields are filled, resets it,
' then calls ResumeLayout and MyBase.Show. The clsInputDate and clsInputNum fields are declared
' WithEvents so that their events can be handled in the form.
Partial Class FrmReservKomplex
    Inherits System.Windows.Forms.Form

#Region "--- Start ---"

#Region "Membervariablen"

    ' Kunden/Reservierungs/Rechnungsdaten

    Private WithEvents udDepositDatumX As clsInputDate
    Private WithEvents udWiederVorlageX As clsInputDate
    Private WithEvents udGebdatGastX As clsInputDate
    Private WithEvents udGebDatPartnerGastX As clsInputDate
    Private WithEvents udGebDatFirmaX As clsInputDate
    Private WithEvents udGebDatPartnerFirmaX As clsInputDate
    Private WithEvents txtZeitX As clsInputTime
    Private WithEvents unEpreis1X As clsInputNum
    Private WithEvents unEpreis2X As clsInputNum
    Private WithEvents unEpreis3X As clsInputNum
    Private WithEvents unEpreis4X As clsInputNum
    Private WithEvents unAnzZimmerX As clsInputNum
    Private WithEvents unAnzPersonenX As clsInputNum
    Private WithEvents unAnzKinderX As clsInputNum
    Private WithEvents unNaechtex As clsInputNum
    Private WithEvents unAnzahl1X As clsInputNum
    Private WithEvents unAnzahl2X As clsInputNum
    Private WithEvents unAnzahl3X As clsInputNum
    Private WithEvents unAnzahl4X As clsInputNum
    Private WithEvents unDepositProzentX As clsInputNum
    Private WithEvents unDepositBetragX As clsInputNum

#End Region

    ''' <summary>
    ''' Creates a fresh ClsReservierung and adds one guest to it, which becomes cGS, the guest being
    ''' edited; the title joins Texte(7) with the new reservation number.
    ''' </summary>
    Friend Sub StarteReservierung()
        If mStartverbot = True Then
            Exit Sub
        End If
        If Not Lz.AufgabenRechte("Reservierung", "Neu") Then
            Exit Sub
        End If
        Me.Vorbereitung = True

        cRS = New ClsReservierung
        cGS = cRS.Guests.AddNew

        Me.Text = Me.Texte(7) + " " + cRS.ReservierungsNr

        Me.NeueReservierung()
        Cursor.Current = Cursors.Default
        Me.Vorbereitung = False
        Me.ResumeLayout()
        MyBase.Show()


    End Sub

    ''' <summary>
    ''' Presets a category reservation: rbKatRes is checked and the room field is cleared.
    ''' </summary>
    Friend Sub StarteReservierung(ByVal Anreise As Date, ByVal Abreise As Date, ByVal Kategorie As String, ByVal Dummy As Boolean)
        If mStartverbot = True Then
            Exit Sub
        End If
        If Not Lz.AufgabenRechte("Reservierung", "Neu") Then
            Exit Sub
        End If
        Vorbereitung = True
        NeueReservierung()
        rbKatRes.Checked = True
        Cursor.Current = Cursors.Default
        Vorbereitung = False
        Me.ResumeLayout()
        MyBase.Show()

        ' Category and dates are assigned only after Vorbereitung is reset and the form is
        ' visible; ptest then marks Kategorie and Abreise before Plausibilitaet runs.
        cbKategorie.Text = Kategorie
        dtpAnreise.Value = Anreise
        dtpAbreise.Value = Abreise

        Me.tbZimmerNr.Text = ""
        Me.ptest.Kategorie = True
        Me.ptest.Abreise = True
        Me.Plausibilitaet()
        Me.tbName1Firma.Focus()

    End Sub

    ''' <summary>
    ''' This overload checks the right before mStartverbot, unlike the others, but either failing
    ''' check exits the same way.
    ''' </summary>
    Friend Sub StarteReservierung(ByVal Anreise As Date, ByVal Abreise As Date, ByVal Zimmer As String)
        If Not Lz.AufgabenRechte("Reservierung", "Neu") Then
            Exit Sub
        End If

        If mStartverbot = True Then
            Exit Sub
        End If
        Vorbereitung = True
        NeueReservierung()
        dtpAnreise.Value = Anreise
        dtpAbreise.Value = Abreise
        ' A room value has each "-" replaced by "#", so "12-3" becomes "12#3"; otherwise the room
        ' field is cleared.
        If Not Fl.IsLeerStr(Zimmer) Then
            tbZimmerNr.Text = Zimmer.Replace("-", "#")
        Else
            tbZimmerNr.Text = ""
        End If
        Me.ptest.Zimmer = True
        Me.ptest.Abreise = True
        ' Vorbereitung is reset before validation. Plausibilitaet runs twice: first with the
        ' Zimmer and Abreise flags, then again with Kategorie also set.
        Vorbereitung = False
        Me.Plausibilitaet()
        ptest.Kategorie = True
        Me.Plausibilitaet()
        Me.ResumeLayout()
        MyBase.Show()
        Cursor.Current = Cursors.Default
    End Sub

    Friend Sub StarteReservierung(ByVal ResNr As String)
        If mStartverbot = True Then
            Exit Sub
        End If
        Me.Vorbereitung = True

        ' If the number exists, the reservation is loaded and locked. If SatztSperren fails, the
        ' method returns without showing the form.
        Dim RS As New ClsReservTest
        If RS.IsReservierungVorhanden(ResNr) Then
            cRS = New ClsReservierung(ResNr, True, False)
            If Me.SatztSperren = False Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If

            Me.LadeReservierungAusKlasse()
            Me.FuelleListView()

            ' After the existing data is loaded, an empty guest is added and the guest fields are
            ' cleared, so the form opens ready for another guest.
            cGS = cRS.Guests.AddNew

            Me.FelderLeerGast(False)

            Me.Text = Me.Texte(7) + " " + cRS.ReservierungsNr
        Else
            ' An unknown number falls back to a new reservation, which needs the "Neu" right.
            If Not Lz.AufgabenRechte("Reservierung", "Neu") Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
            Me.NeueReservierung()
        End If
        Cursor.Current = Cursors.Default
        Me.Vorbereitung = False
        Me.ResumeLayout()
        MyBase.Show()
        ' Without the "Aendern" right the form still opens, but TabPage3 and TabPage6 are
        ' disabled.
        If Lz.AufgabenRechte("Reservierung", "Aendern") = False Then
            TabPage3.Enabled = False
            TabPage6.Enabled = False
        End If
    End Sub

    Friend Sub StarteReservierung(ByVal GastID As Integer)
        If mStartverbot = True Then
            Exit Sub
        End If

        Dim cR As New ClsReservTest
        Me.Vorbereitung = True
        ' This overload of IsReservierungVorhanden returns a reservation number as a string; an
        ' empty result means no reservation was found for the guest.
        Dim ResNr As String = cR.IsReservierungVorhanden(GastID)

        If ResNr <> "" Then
            cRS = New ClsReservierung(ResNr, True, False)
            If Me.SatztSperren = False Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If

            Me.Text = Me.Texte(7) + " " + cRS.ReservierungsNr
            Me.LadeReservierungAusKlasse()
            Me.FuelleListView()

            ' The guest's own record becomes cGS and its data is loaded, rather than a new empty
            ' guest being added.
            cGS = cRS.Guests.GetGast(GastID)
            Me.LadeGastdatenAusKlasse()

        Else
            If Not Lz.AufgabenRechte("Reservierung", "Neu") Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
            Me.NeueReservierung()
        End If
        Cursor.Current = Cursors.Default
        Me.Vorbereitung = False
        Me.ResumeLayout()
        MyBase.Show()
        If Lz.AufgabenRechte("Reservierung", "Aendern") = False Then
            TabPage3.Enabled = False
            TabPage6.Enabled = False
        End If

    End Sub

#End Region


End Class
