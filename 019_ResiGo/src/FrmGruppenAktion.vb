''' <summary>
''' What to do with a whole marked reservation (group) that is not in house: check all its guests
''' in (1), cancel it (1), or open it (2). Returns 0 when nothing was done.
''' </summary>
Friend Class FrmGruppenAktion
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This option starts checked even when the CheckIn right disables it. OK then returns 0,
    ''' because the actions below also test Enabled.
    ''' </summary>
    Private ReadOnly rbCheckIn As New RadioButton With {.Location = New Point(12, 12), .Width = 300, .Checked = True}
    Private ReadOnly rbStorno As New RadioButton With {.Location = New Point(12, 38), .Width = 300}
    Private ReadOnly rbOeffnen As New RadioButton With {.Location = New Point(12, 64), .Width = 300}
    Private ReadOnly btnOK As New Button With {.Location = New Point(156, 98), .Size = New Size(75, 25), .DialogResult = DialogResult.OK}
    Private ReadOnly btnAbbruch As New Button With {.Location = New Point(237, 98), .Size = New Size(75, 25), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Controls.AddRange(New Control() {rbCheckIn, rbStorno, rbOeffnen, btnOK, btnAbbruch})
        AcceptButton = btnOK
        CancelButton = btnAbbruch
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(324, 134)
    End Sub

    ''' <summary>
    ''' ResNr goes unchanged into the window title, CheckIn and StornoReservierung. A 0 result means
    ''' the dialog was cancelled, or the checked option was disabled by rights.
    ''' </summary>
    Friend Function StarteGruppenAktion(ByVal ResNr As String) As Integer
        Text = Mu.TransText("Gruppe") & " " & ResNr
        rbCheckIn.Text = Mu.TransText("Alle Gäste einchecken")
        rbStorno.Text = Mu.TransText("Reservierung stornieren")
        rbOeffnen.Text = Mu.TransText("Reservierung öffnen")
        ' The options are enabled from the user's rights each time. The open option needs no
        ' right.
        rbCheckIn.Enabled = Lz.ModulRechte("CheckIn")
        rbStorno.Enabled = Lz.AufgabenRechte("Reservierung", "Storno")
        btnOK.Text = Mu.TransText("OK")
        btnAbbruch.Text = Mu.TransText("Abbruch")
        If ShowDialog() <> DialogResult.OK Then Return 0
        ' Opening is left to the caller, who acts on 2. No right is checked for it here.
        If rbOeffnen.Checked Then Return 2
        ' Enabled is tested again because a disabled option can still be the checked one, as with
        ' the default rbCheckIn.
        If rbCheckIn.Checked AndAlso rbCheckIn.Enabled Then
            Blog.Reservierung.CheckIn(ResNr, False)
            Return 1
        End If
        If rbStorno.Checked AndAlso rbStorno.Enabled Then
            Blog.Reservierung.StornoReservierung(ResNr)
            Return 1
        End If
        Return 0
    End Function
End Class

''' <summary>
''' What to do with a whole marked reservation (group) that is in house: check all its guests out
''' (1), take back today's check-in of all (1), put the open charges of all its guests on the account
''' of the guest chosen (ClsBusinesBuchung.Zusammenfassen, 1), open the reservation (2) or the marked
''' guest's account (3). Returns 0 when nothing was done.
''' </summary>
Friend Class FrmGruppenAktionChin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This is the default choice. As in FrmGruppenAktion, without the CheckOut right it stays
    ''' checked but disabled, and OK returns 0.
    ''' </summary>
    Private ReadOnly rbCheckOut As New RadioButton With {.Location = New Point(12, 12), .Width = 300, .Checked = True}
    Private ReadOnly rbCheckInStorno As New RadioButton With {.Location = New Point(12, 38), .Width = 300}
    Private ReadOnly rbOeffnen As New RadioButton With {.Location = New Point(12, 64), .Width = 300}
    Private ReadOnly rbKonto As New RadioButton With {.Location = New Point(12, 90), .Width = 300}
    Private ReadOnly rbZusammen As New RadioButton With {.Location = New Point(12, 116), .Width = 300}
    ''' <summary>
    ''' The entries line up by index with the Gaeste list in StarteGruppenAktionChin. Both are
    ''' filled in the same read loop.
    ''' </summary>
    Private ReadOnly cbZahler As New ComboBox With {.Location = New Point(30, 142), .Width = 282, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly btnOK As New Button With {.Location = New Point(156, 176), .Size = New Size(75, 25), .DialogResult = DialogResult.OK}
    Private ReadOnly btnAbbruch As New Button With {.Location = New Point(237, 176), .Size = New Size(75, 25), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Controls.AddRange(New Control() {rbCheckOut, rbCheckInStorno, rbOeffnen, rbKonto, rbZusammen, cbZahler, btnOK, btnAbbruch})
        AcceptButton = btnOK
        CancelButton = btnAbbruch
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(324, 212)
    End Sub

    Friend Function StarteGruppenAktionChin(ByVal ResNr As String) As Integer
        Text = Mu.TransText("Gruppe") & " " & ResNr
        rbCheckOut.Text = Mu.TransText("Alle Gäste auschecken")
        rbCheckInStorno.Text = Mu.TransText("Anreise aller Gäste stornieren")
        rbOeffnen.Text = Mu.TransText("Reservierung öffnen")
        rbKonto.Text = Mu.TransText("Konto")
        rbZusammen.Text = Mu.TransText("Alle Leistungen auf das Konto von:")
        rbCheckOut.Enabled = Lz.ModulRechte("CheckOut")
        rbCheckInStorno.Enabled = Lz.ModulRechte("CheckIn")
        rbKonto.Enabled = Lz.ModulRechte("Leistungbuchen")
        ' Combining charges needs the same right as opening the account.
        rbZusammen.Enabled = rbKonto.Enabled
        btnOK.Text = Mu.TransText("OK")
        btnAbbruch.Text = Mu.TransText("Abbruch")
        Dim Gaeste As New List(Of Integer)
        ' Stored reservation numbers carry the CID prefix, so the parameter is Cnf.CID & ResNr.
        ' Only guests of kind Gast that are not inactive are read.
        Dim rd As OleDb.OleDbDataReader = Con.ReaderRead("SELECT GastID, Vorname, Name1, Rooms_ID FROM Guests WHERE ReservNr=? AND GastArt=? AND GInaktiv=?;", Cnf.CID & ResNr, CInt(Gastarten.Gast), False)
        While rd.Read
            Gaeste.Add(Fl.GetInt(0, rd))
            ' The label is "first name last name (room)". Trim removes the gap when a name part is
            ' empty, and Mid(…, 3) drops the first two characters of Rooms_ID.
            cbZahler.Items.Add((Fl.GetString(1, rd) & " " & Fl.GetString(2, rd)).Trim & " (" & Mid(Fl.GetString(3, rd), 3) & ")")
        End While
        Con.ReaderClos(rd)
        ' With no guests, SelectedIndex stays -1. The combine branch is then skipped, and the
        ' function ends with 0.
        If cbZahler.Items.Count > 0 Then cbZahler.SelectedIndex = 0
        If ShowDialog() <> DialogResult.OK Then Return 0
        If rbOeffnen.Checked Then Return 2
        If rbKonto.Checked AndAlso rbKonto.Enabled Then Return 3
        If rbZusammen.Checked AndAlso rbZusammen.Enabled AndAlso cbZahler.SelectedIndex >= 0 Then
            ' Because both lists were filled together, the combo index picks the payer's GastID
            ' from Gaeste.
            Dim Zahler As Integer = Gaeste(cbZahler.SelectedIndex)
            ' The target is the payer's first unbilled account in ClsKonten order. A payer without
            ' an unbilled account gets 0 at the next Return.
            For Each k As ClsKonto In New ClsKonten(Zahler)
                If Not k.Berechnet Then Return If(Blog.Buchung.Zusammenfassen(ResNr, k.KontoNr, Zahler), 1, 0)
            Next
            Return 0
        End If
        If rbCheckOut.Checked AndAlso rbCheckOut.Enabled Then
            ' Guests are checked out one by one from the list read before the dialog opened.
            For Each id As Integer In Gaeste
                Blog.Reservierung.CheckOut(id, False)
            Next
            Return 1
        End If
        If rbCheckInStorno.Checked AndAlso rbCheckInStorno.Enabled Then
            For Each id As Integer In Gaeste
                Blog.Reservierung.CheckInStorno(id, False)
            Next
            Return 1
        End If
        ' This is reached when the checked option is disabled by rights.
        Return 0
    End Function
End Class
