''' <summary>
''' Prints a reservation's confirmation: the layout is chosen from the confirmation layouts, then
''' it goes to the printer, the preview or a printer chosen in the dialog (ClsReservierung.PrintBest,
''' PrintVorschau, PrintDuckerauswahl).
''' </summary>
Friend Class FrmBestaetigung
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Items are added in the same order as the Layouts list, so the selected index maps straight
    ''' back to the matching Dokumente entry after the dialog closes.
    ''' </summary>
    Private ReadOnly cbLayout As New ComboBox With {.Location = New Point(12, 12), .Width = 300, .DropDownStyle = ComboBoxStyle.DropDownList}
    ''' <summary>
    ''' The DialogResult of each button closes the modal dialog and tells StarteBestaetigung which
    ''' output to use: OK prints, Yes previews, Retry lets a printer be chosen.
    ''' </summary>
    Private ReadOnly btnDrucken As New Button With {.Location = New Point(12, 46), .AutoSize = True, .DialogResult = DialogResult.OK}
    Private ReadOnly btnVorschau As New Button With {.Location = New Point(100, 46), .AutoSize = True, .DialogResult = DialogResult.Yes}
    Private ReadOnly btnDrucker As New Button With {.Location = New Point(188, 46), .AutoSize = True, .DialogResult = DialogResult.Retry}
    Private ReadOnly btnAbbruch As New Button With {.Location = New Point(276, 46), .AutoSize = True, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Controls.AddRange(New Control() {cbLayout, btnDrucken, btnVorschau, btnDrucker, btnAbbruch})
        ' Escape acts like Abbruch and returns Cancel, so nothing is printed.
        CancelButton = btnAbbruch
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(380, 84)
    End Sub

    Friend Sub StarteBestaetigung(ByVal ResNr As String)
        Text = Mu.TransText("Reservierungsbestätigung") & " " & ResNr
        btnDrucken.Text = Mu.TransText("Drucken")
        btnVorschau.Text = Mu.TransText("Vorschau")
        btnDrucker.Text = Mu.TransText("Drucker")
        btnAbbruch.Text = Mu.TransText("Abbruch")
        Dim Layouts As ArrayList = New ClsPrintParm().LoadDocuNamen(drDocumentenTypen.Bestätigung)
        For Each d As Dokumente In Layouts
            cbLayout.Items.Add(d.DisplayName)
        Next
        ' With no confirmation layout the dialog is never shown, and message 81 is shown instead.
        If cbLayout.Items.Count = 0 Then
            Mel.Message(81)
            Return
        End If
        ' A DropDownList cannot be cleared, so SelectedIndex stays a valid index into Layouts once
        ' the dialog returns.
        cbLayout.SelectedIndex = 0
        Dim Antwort As DialogResult = ShowDialog()
        If Antwort = DialogResult.Cancel Then Return
        Dim Doku As String = CType(Layouts(cbLayout.SelectedIndex), Dokumente).FullName
        ' The reservation is loaded only after an output was chosen.
        Dim Res As New ClsReservierung(ResNr, True, True)
        Select Case Antwort
            Case DialogResult.OK : Res.PrintBest(Doku)
            Case DialogResult.Yes : Res.PrintVorschau(Doku)
            Case DialogResult.Retry : Res.PrintDuckerauswahl(Doku)
        End Select
        ' The work log entry is written for printing, preview and printer choice alike.
        Fl.SchreibArbeitsProtokoll(Mu.TransText("Reservierungsbestätigung"), 0, ResNr, 0)
    End Sub
End Class
