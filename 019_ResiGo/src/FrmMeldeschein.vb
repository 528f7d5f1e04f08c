''' <summary>
''' The registration form (Meldeschein) of a guest: the identity data it needs are completed here
''' (birth date and place, passport type, number, issued on and by), the guest gets the next
''' registration number (IncrementMeldescheinNr) when he has none, is saved, and the form is
''' printed with a Meldeschein layout (ClsNullBeleg, which fills the guest's fields). Returns True
''' when the guest was saved.
''' </summary>
Friend Class FrmMeldeschein
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' StarteMeldeschein lays the controls out in the two-column table, fills them from the guest
    ''' and shows the form modally. The DialogResult of the button pressed decides what follows.
    ''' Cancel leaves the guest untouched. OK and Yes both write the fields back and save the guest,
    ''' then print or preview the chosen layout. Rows are added on each call, so one instance serves
    ''' one call.
    ''' </summary>
    Private ReadOnly tbl As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(8)}
    Private ReadOnly dtpGeburt As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .ShowCheckBox = True}
    Private ReadOnly tbGeburtsOrt As New TextBox With {.Width = 200}
    Private ReadOnly tbPassTyp As New TextBox With {.Width = 200}
    Private ReadOnly tbPassNr As New TextBox With {.Width = 200}
    Private ReadOnly dtpAusgestelltAm As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .ShowCheckBox = True}
    Private ReadOnly tbAusgestelltVon As New TextBox With {.Width = 200}
    Private ReadOnly cbLayout As New ComboBox With {.Width = 200, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
    ''' <summary>
    ''' These DialogResults close the modal form, and StarteMeldeschein reads them back: OK prints,
    ''' Yes previews, Cancel returns False.
    ''' </summary>
    Private ReadOnly btnDrucken As New Button With {.DialogResult = DialogResult.OK, .AutoSize = True}
    Private ReadOnly btnVorschau As New Button With {.DialogResult = DialogResult.Yes, .AutoSize = True}
    Private ReadOnly btnAbbruch As New Button With {.DialogResult = DialogResult.Cancel, .AutoSize = True}

    Public Sub New()
        ' With RightToLeft flow the first control added sits at the right edge, so from the left
        ' the buttons read Drucken, Vorschau, Abbruch.
        pnl.Controls.AddRange(New Control() {btnAbbruch, btnVorschau, btnDrucken})
        Controls.Add(tbl)
        ' pnl is added after tbl, so it is docked first, and the Fill table takes only the space
        ' above the button strip.
        Controls.Add(pnl)
        CancelButton = btnAbbruch
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(380, 280)
    End Sub

    ''' <summary>
    ''' With two columns, each call places the label on the left and its control on the right of one
    ''' row.
    ''' </summary>
    Private Sub Zeile(ByVal Beschriftung As String, ByVal c As Control)
        tbl.Controls.Add(New Label With {.Text = Mu.TransText(Beschriftung), .AutoSize = True, .Anchor = AnchorStyles.Left})
        tbl.Controls.Add(c)
    End Sub

    Friend Function StarteMeldeschein(ByVal Gast As ClsGast) As Boolean
        Text = Mu.TransText("Meldeschein") & " - " & Gast.Vorname & " " & Gast.Name1
        btnDrucken.Text = Mu.TransText("Drucken")
        btnVorschau.Text = Mu.TransText("Vorschau")
        btnAbbruch.Text = Mu.TransText("Abbruch")
        Zeile("Geburtsdatum", dtpGeburt)
        Zeile("Geburtsort", tbGeburtsOrt)
        Zeile("Ausweis", tbPassTyp)
        Zeile("Ausweis Nr.", tbPassNr)
        Zeile("Ausgestellt am", dtpAusgestelltAm)
        Zeile("Ausgestellt von", tbAusgestelltVon)
        Zeile("Layout", cbLayout)
        Dim Layouts As ArrayList = New ClsPrintParm().LoadDocuNamen(drDocumentenTypen.Meldeschein)
        For Each d As Dokumente In Layouts
            cbLayout.Items.Add(d.DisplayName)
        Next
        If cbLayout.Items.Count > 0 Then cbLayout.SelectedIndex = 0
        With Gast
            ' A date not after MinDatum counts as none stored: the check box is cleared and the
            ' picker keeps its current value.
            dtpGeburt.Checked = .GeburtsDatum > MinDatum
            If dtpGeburt.Checked Then dtpGeburt.Value = .GeburtsDatum
            tbGeburtsOrt.Text = .GeburtsOrt
            tbPassTyp.Text = .PassTyp
            tbPassNr.Text = .PassNummer
            dtpAusgestelltAm.Checked = .AusgestelltAm > MinDatum
            If dtpAusgestelltAm.Checked Then dtpAusgestelltAm.Value = .AusgestelltAm
            tbAusgestelltVon.Text = .AusgestelltVon
        End With
        Dim Antwort As DialogResult = ShowDialog()
        If Antwort = DialogResult.Cancel Then Return False

        With Gast
            ' An unchecked picker writes MinDatum back, the same marker read when filling.
            .GeburtsDatum = If(dtpGeburt.Checked, dtpGeburt.Value.Date, MinDatum)
            .GeburtsOrt = tbGeburtsOrt.Text
            .PassTyp = tbPassTyp.Text
            .PassNummer = tbPassNr.Text
            .AusgestelltAm = If(dtpAusgestelltAm.Checked, dtpAusgestelltAm.Value.Date, MinDatum)
            .AusgestelltVon = tbAusgestelltVon.Text
            ' A number is drawn only when the guest has none, so printing again keeps the number
            ' already given.
            If Fl.IsLeerStr(.MeldescheinNr) Then .MeldescheinNr = IncrementMeldescheinNr()
            .SaveGast(False)
        End With
        ' With no layout (empty list) the guest is still saved and True returned, but nothing is
        ' printed.
        If cbLayout.SelectedIndex >= 0 Then
            ' Layouts and the combo items were filled in the same order, so the combo index picks
            ' the matching Dokumente.
            Dim Doku As String = CType(Layouts(cbLayout.SelectedIndex), Dokumente).FullName
            Dim Beleg As New ClsNullBeleg(Gast.GastID)
            If Antwort = DialogResult.Yes Then Beleg.PrintVorschau(Doku, "", "") Else Beleg.PrintBeleg(Doku, "", "")
        End If
        Return True
    End Function
End Class
