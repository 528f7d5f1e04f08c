' Validates and reacts to input on a first-run setup form, and writes one category row to the
' database. The seven bed-count boxes and seven category-name boxes are checked in shared
' Validating handlers. Each handler clears or sets its error on ErrorProvider1 and cancels the
' event to keep focus on bad input. ComboBox1 copies the bed count of the category whose name it
' shows into unBetten. Checkbox and radio handlers toggle labels and panels and set the form field
' mNetto, while SpeicherKategorie builds an insert from an article list filtered by category name.
Imports System.Windows.Forms
Imports System.ComponentModel

Partial Class FrmErststart
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One handler serves all seven unBett boxes and branches on the control's Name, so renaming a
    ''' control silently drops it from validation. A value outside 1..4 is accepted only when the
    ''' paired tbKat box makes Fl.IsLeerStr return True: the value is reset to 1 and focus moves to
    ''' that text box. Otherwise ErrText(6) is shown and focus stays. Example: unBett3 = 5 with
    ''' tbKat3 "Suite" cancels, but with tbKat3 blank it becomes 1.
    ''' </summary>
    Private Sub unBett1_Validating(ByVal Sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles unBett1.Validating, unBett2.Validating, unBett3.Validating, unBett4.Validating, unBett5.Validating, unBett6.Validating, unBett7.Validating
        ' The implicit conversion from Object throws InvalidCastException if the sender is not a
        ' UniNum.UniNum, so only such controls may be added to the Handles list.
        Dim nm As UniNum.UniNum = Sender
        Select Case nm.Name
            Case "unBett1"
                If nm.Value < 1 Or nm.Value > 4 Then
                    If Fl.IsLeerStr(tbKat1.Text) Then
                        nm.Value = 1
                        tbKat1.Focus()
                    Else
                        ErrorProvider1.SetError(nm, ErrText(6))
                        e.Cancel = True
                    End If
                Else
                    ErrorProvider1.SetError(nm, "")
                End If
            Case "unBett2"
                If nm.Value < 1 Or nm.Value > 4 Then
                    If Fl.IsLeerStr(tbKat2.Text) Then
                        nm.Value = 1
                        tbKat2.Focus()
                    Else
                        ErrorProvider1.SetError(nm, ErrText(6))
                        e.Cancel = True
                    End If
                Else
                    ErrorProvider1.SetError(nm, "")
                End If
            Case "unBett3"
                If nm.Value < 1 Or nm.Value > 4 Then
                    If Fl.IsLeerStr(tbKat3.Text) Then
                        nm.Value = 1
                        tbKat3.Focus()
                    Else
                        ErrorProvider1.SetError(nm, ErrText(6))
                        e.Cancel = True
                    End If
                Else
                    ErrorProvider1.SetError(nm, "")
                End If
            Case "unBett4"
                If nm.Value < 1 Or nm.Value > 4 Then
                    If Fl.IsLeerStr(tbKat4.Text) Then
                        nm.Value = 1
                        tbKat4.Focus()
                    Else
                        ErrorProvider1.SetError(nm, ErrText(6))
                        e.Cancel = True
                    End If
                Else
                    ErrorProvider1.SetError(nm, "")
                End If
            Case "unBett5"
                If nm.Value < 1 Or nm.Value > 4 Then
                    If Fl.IsLeerStr(tbKat5.Text) Then
                        nm.Value = 1
                        tbKat5.Focus()
                    Else
                        ErrorProvider1.SetError(nm, ErrText(6))
                        e.Cancel = True
                    End If
                Else
                    ErrorProvider1.SetError(nm, "")
                End If
            Case "unBett6"
                If nm.Value < 1 Or nm.Value > 4 Then
                    If Fl.IsLeerStr(tbKat6.Text) Then
                        nm.Value = 1
                        tbKat6.Focus()
                    Else
                        ErrorProvider1.SetError(nm, ErrText(6))
                        e.Cancel = True
                    End If
                Else
                    ErrorProvider1.SetError(nm, "")
                End If
            Case "unBett7"
                If nm.Value < 1 Or nm.Value > 4 Then
                    If Fl.IsLeerStr(tbKat7.Text) Then
                        nm.Value = 1
                        tbKat7.Focus()
                    Else
                        ErrorProvider1.SetError(nm, ErrText(6))
                        e.Cancel = True
                    End If
                Else
                    ErrorProvider1.SetError(nm, "")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Rejects a category name that equals any other tbKat box, ignoring case. Example: tbKat2
    ''' "suite" and tbKat5 "SUITE" make validating tbKat5 show ErrText(5) and cancel.
    ''' </summary>
    Private Sub tbKat1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbKat1.Validating, tbKat2.Validating, tbKat3.Validating, tbKat4.Validating, tbKat5.Validating, tbKat6.Validating, tbKat7.Validating
        Dim dubl As Boolean = False
        Dim tb As TextBox = sender
        ' The error is cleared first so a stale duplicate message disappears once the text is
        ' changed or emptied.
        ErrorProvider1.SetError(tb, "")
        ' Names for which Fl.IsLeerStr returns True skip every comparison, so any number of boxes
        ' may stay unused.
        If Not Fl.IsLeerStr(tb.Text) Then
            ' Each box is compared with all seven, skipping itself by Name, because otherwise it
            ' would always match its own text.
            If Not tb.Name = "tbKat1" Then
                If tb.Text.ToUpper = tbKat1.Text.ToUpper Then
                    dubl = True
                    ErrorProvider1.SetError(tb, ErrText(5))
                End If
            End If
            If Not tb.Name = "tbKat2" Then
                If tb.Text.ToUpper = tbKat2.Text.ToUpper Then
                    dubl = True
                    ErrorProvider1.SetError(tb, ErrText(5))
                End If
            End If
            If Not tb.Name = "tbKat3" Then
                If tb.Text.ToUpper = tbKat3.Text.ToUpper Then
                    dubl = True
                    ErrorProvider1.SetError(tb, ErrText(5))
                End If
            End If
            If Not tb.Name = "tbKat4" Then
                If tb.Text.ToUpper = tbKat4.Text.ToUpper Then
                    dubl = True
                    ErrorProvider1.SetError(tb, ErrText(5))
                End If
            End If
            If Not tb.Name = "tbKat5" Then
                If tb.Text.ToUpper = tbKat5.Text.ToUpper Then
                    dubl = True
                    ErrorProvider1.SetError(tb, ErrText(5))
                End If
            End If
            If Not tb.Name = "tbKat6" Then
                If tb.Text.ToUpper = tbKat6.Text.ToUpper Then
                    dubl = True
                    ErrorProvider1.SetError(tb, ErrText(5))
                End If
            End If
            If Not tb.Name = "tbKat7" Then
                If tb.Text.ToUpper = tbKat7.Text.ToUpper Then
                    dubl = True
                    ErrorProvider1.SetError(tb, ErrText(5))
                End If
            End If
        End If
        ' Cancelling waits until all seven boxes are compared. The message is the same no matter
        ' how many duplicates were found.
        If dubl Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The first tbKat box whose text exactly equals ComboBox1.Text supplies its bed count to
    ''' unBetten. This match is case-sensitive, unlike the duplicate check. If nothing matches,
    ''' unBetten keeps its previous value. An empty combo text matches the first empty tbKat box.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim MStr As String = ComboBox1.Text
        Select Case MStr
            Case tbKat1.Text
                unBetten.Value = unBett1.Value
            Case tbKat2.Text
                unBetten.Value = unBett2.Value
            Case tbKat3.Text
                unBetten.Value = unBett3.Value
            Case tbKat4.Text
                unBetten.Value = unBett4.Value
            Case tbKat5.Text
                unBetten.Value = unBett5.Value
            Case tbKat6.Text
                unBetten.Value = unBett6.Value
            Case tbKat7.Text
                unBetten.Value = unBett7.Value
        End Select
    End Sub

    ''' <summary>
    ''' One article entry. Kategorie is compared with the category name in SpeicherKategorie, and
    ''' Personen (1..4) picks which of the four service slots the article fills.
    ''' </summary>
    Private Structure Artikels
        Dim Artikel As String
        Dim Preis As Decimal
        Dim Personen As Integer
        Dim Kategorie As String
    End Structure
    ''' <summary>
    ''' Writes one Categorys row for KatText and does nothing when Fl.IsLeerStr returns True for it.
    ''' Slots with no matching article are stored as empty strings.
    ''' </summary>
    Private Sub SpeicherKategorie(ByVal artlist As ArrayList, ByVal KatText As String, ByVal Betten As Integer, ByVal frArtikelID As String)
        Dim sql As String
        Dim ALeistung1 As String = ""
        Dim ALeistung2 As String = ""
        Dim ALeistung3 As String = ""
        Dim ALeistung4 As String = ""
        Dim BLeistung1 As String = ""
        Dim BLeistung2 As String = ""
        Dim BLeistung3 As String = ""
        Dim BLeistung4 As String = ""
        If Not Fl.IsLeerStr(KatText) Then
            ' Each ArrayList element is converted to Artikels here, so an element of another type
            ' throws InvalidCastException.
            For Each ar As Artikels In artlist
                ' Matching is exact and case-sensitive. For each Personen value 1..4 the last
                ' matching entry wins, and entries with other Personen values are ignored.
                ' Example: an entry with Kategorie "DZ", Personen 2 and Artikel "A7" sets
                ' ALeistung2 to Cnf.CID & "A7" and BLeistung2 to Cnf.CID & frArtikelID.
                If ar.Kategorie = KatText Then
                    'Leistung 1 Person
                    If ar.Personen = 1 Then
                        ALeistung1 = Cnf.CID & ar.Artikel
                        BLeistung1 = Cnf.CID & frArtikelID
                    End If
                    'Leistung 2 Personen
                    If ar.Personen = 2 Then
                        ALeistung2 = Cnf.CID & ar.Artikel
                        BLeistung2 = Cnf.CID & frArtikelID
                    End If
                    'Leistung 3 Personen
                    If ar.Personen = 3 Then
                        ALeistung3 = Cnf.CID & ar.Artikel
                        BLeistung3 = Cnf.CID & frArtikelID
                    End If
                    'Leistung 4 Personen
                    If ar.Personen = 4 Then
                        ALeistung4 = Cnf.CID & ar.Artikel
                        BLeistung4 = Cnf.CID & frArtikelID
                    End If
                End If
            Next
            ' The column list, the eleven placeholders and the eleven values on the next line are
            ' in the same order. Betten is the only {#} placeholder and matches the Integer
            ' argument, so a column added here needs a placeholder and an argument in the same
            ' position.
            sql = _
                "Insert INTO Categorys (Categorys_ID, CID, Betten, ALeistung1, Aleistung2, Aleistung3, Aleistung4,BLeistung1, Bleistung2, Bleistung3, Bleistung4) VALUES ({$},{$},{#},{$},{$},{$},{$},{$},{$},{$},{$})"
            ' The key column gets Cnf.CID & KatText, so the same category name stored twice under
            ' one Cnf.CID gives the same key value.
            sql = Fl.ImplantSQL(sql, Cnf.CID & KatText, Cnf.CID, Betten, ALeistung1, ALeistung2, ALeistung3, ALeistung4, BLeistung1, BLeistung2, BLeistung3, BLeistung4)
            Con.ExecuteNQ(sql)
        End If
    End Sub

    ''' <summary>
    ''' Releases the form's reference to Plz when the form closes.
    ''' </summary>
    Private Sub FrmErststart_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Not Plz Is Nothing Then
            Plz = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Zusatz1 to Zusatz5 share this pattern: the matching label shows the translated "Ja" when
    ''' checked and "Nein" when unchecked.
    ''' </summary>
    Private Sub Zusatz1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Zusatz1.CheckedChanged
        If Zusatz1.Checked Then
            lblZusatz1.Text = Mu.TransText("Ja")
        Else
            lblZusatz1.Text = Mu.TransText("Nein")
        End If
    End Sub

    Private Sub Zusatz2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Zusatz2.CheckedChanged
        If Zusatz2.Checked Then
            lblZusatz2.Text = Mu.TransText("Ja")
        Else
            lblZusatz2.Text = Mu.TransText("Nein")
        End If
    End Sub

    Private Sub Zusatz3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Zusatz3.CheckedChanged
        If Zusatz3.Checked Then
            lblZusatz3.Text = Mu.TransText("Ja")
        Else
            lblZusatz3.Text = Mu.TransText("Nein")
        End If
    End Sub

    Private Sub Zusatz4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Zusatz4.CheckedChanged
        If Zusatz4.Checked Then
            lblZusatz4.Text = Mu.TransText("Ja")
        Else
            lblZusatz4.Text = Mu.TransText("Nein")
        End If
    End Sub

    Private Sub Zusatz5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Zusatz5.CheckedChanged
        If Zusatz5.Checked Then
            lblZusatz5.Text = Mu.TransText("Ja")
        Else
            lblZusatz5.Text = Mu.TransText("Nein")
        End If
    End Sub

    ''' <summary>
    ''' Both Alt and Ctrl must be held with L. Shift is not checked, so Ctrl+Alt+Shift+L also
    ''' triggers it. The current screen mouse position is passed on.
    ''' </summary>
    Private Sub FrmErststart_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Alt And e.Control Then
            Select Case e.KeyCode
                Case Keys.L
                    Mu.ViewFormControl(Me, MousePosition.X, MousePosition.Y)
            End Select
        End If
    End Sub

    Private Sub tbEmailFirma_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbEmailFirma.Validating
        ' An empty address skips validation, so the field is optional. Only a non-empty invalid
        ' address shows the message and blocks leaving the box.
        If tbEmailFirma.Text.Length > 0 Then
            If Fl.IsValidEmail(tbEmailFirma.Text) Then
                ErrorProvider1.SetError(tbEmailFirma, "")
            Else
                ErrorProvider1.SetError(tbEmailFirma, Mu.TransText("Die Eingabe ist keine gültige Email Adresse!"))
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub txtBestNr_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBestNr.KeyPress
        ' Only the characters 0..9 and backspace (ChrW(8)) get through. Every other key press is
        ' marked Handled and is not inserted into the box.
        If (e.KeyChar >= "0" And e.KeyChar <= "9") Or e.KeyChar = ChrW(8) Then
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtRechNr_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRechNr.KeyPress
        ' Same digit-and-backspace filter as txtBestNr.
        If (e.KeyChar >= "0" And e.KeyChar <= "9") Or e.KeyChar = ChrW(8) Then
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtMeldeNr_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMeldeNr.KeyPress
        ' Same digit-and-backspace filter as txtBestNr.
        If (e.KeyChar >= "0" And e.KeyChar <= "9") Or e.KeyChar = ChrW(8) Then
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub rbBrutto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbBrutto.CheckedChanged
        ' Only the button being checked sets mNetto. The CheckedChanged event raised for the
        ' unchecked button leaves it unchanged, so rbBrutto means False.
        If rbBrutto.Checked Then
            mNetto = False
        End If
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ' RadioButton1 is the counterpart that sets mNetto to True.
        If RadioButton1.Checked Then
            mNetto = True
        End If
    End Sub

    Private Sub cbNummernkeis_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbNummernkeis.CheckedChanged
        ' When checked, the second number box and its label appear and the first label reads the
        ' translated "Firmenrechnung". Unchecking hides them and restores "Rechnung", but text
        ' already typed in txtRechNr1 is kept.
        If cbNummernkeis.Checked Then
            txtRechNr1.Visible = True
            lblPrivatRechnung.Visible = True
            lblRechnung.Text = Mu.TransText("Firmenrechnung")
        Else
            txtRechNr1.Visible = False
            lblPrivatRechnung.Visible = False
            lblRechnung.Text = Mu.TransText("Rechnung")
        End If
    End Sub

    Private Sub cbDoppelterSteuersatz_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDoppelterSteuersatz.CheckedChanged
        ' pnlZusatz is shown only while the checkbox is checked.
        If cbDoppelterSteuersatz.Checked Then
            pnlZusatz.Visible = True
        Else
            pnlZusatz.Visible = False
        End If
    End Sub
End Class
