''' <summary>
''' The login: company and user from Companys and Users, the password as stored in Users (case
''' counts, as the first-start wizard tells). An empty password is refused as the wizard refuses
''' it. On success Cnf.Companys_ID and then Cnf.Users_ID are set, which loads company, user and
''' rights.
''' </summary>
Friend Class FrmAnmeldung
    Inherits System.Windows.Forms.Form

    Friend ReadOnly cbFirma As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(120, 16), .Width = 200}
    Friend ReadOnly cbUser As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(120, 48), .Width = 200}
    Friend ReadOnly tbPasswort As New TextBox With {.UseSystemPasswordChar = True, .Location = New Point(120, 80), .Width = 200, .MaxLength = 10}
    Friend ReadOnly btnOK As New Button With {.Location = New Point(120, 120), .Width = 96}
    Private ReadOnly btnAbbruch As New Button With {.Location = New Point(224, 120), .Width = 96, .DialogResult = DialogResult.Cancel}
    Private ReadOnly ErrorProvider1 As New ErrorProvider

    Public Sub New()
        Dim Beschriftung = Sub(t As String, y As Integer) Controls.Add(New Label With {.Text = Mu.TransText(t), .Location = New Point(12, y + 3), .AutoSize = True})
        Beschriftung("Firma", 16)
        Beschriftung("Benutzer", 48)
        Beschriftung("Passwort", 80)
        Controls.AddRange(New Control() {cbFirma, cbUser, tbPasswort, btnOK, btnAbbruch})
        btnOK.Text = Mu.TransText("Anmelden")
        btnAbbruch.Text = Mu.TransText("Beenden")
        AcceptButton = btnOK
        CancelButton = btnAbbruch
        Text = Application.ProductName & " - " & Mu.TransText("Anmeldung")
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(344, 160)
        AddHandler btnOK.Click, AddressOf btnOK_Click
    End Sub

    ''' <summary>Shows the login; True once a user has logged in.</summary>
    Friend Function StarteAnmeldung() As Boolean
        Dim r As OleDb.OleDbDataReader = Con.ReaderRead("SELECT Companys_ID FROM Companys ORDER BY CID;")
        While r.Read
            cbFirma.Items.Add(Fl.GetString(0, r))
        End While
        Con.ReaderClos(r)
        r = Con.ReaderRead("SELECT Users_ID FROM Users ORDER BY Users_ID;")
        While r.Read
            cbUser.Items.Add(Fl.GetString(0, r))
        End While
        Con.ReaderClos(r)
        ' The company and user of this session (after the first-start wizard) are preselected.
        cbFirma.SelectedItem = Cnf.Companys_ID
        If cbFirma.SelectedIndex < 0 AndAlso cbFirma.Items.Count > 0 Then cbFirma.SelectedIndex = 0
        cbUser.SelectedItem = Cnf.Users_ID
        If cbUser.SelectedIndex < 0 AndAlso cbUser.Items.Count > 0 Then cbUser.SelectedIndex = 0
        ActiveControl = tbPasswort
        Return ShowDialog() = DialogResult.OK
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        ErrorProvider1.SetError(tbPasswort, "")
        If Fl.IsLeerStr(tbPasswort.Text) Then
            ErrorProvider1.SetError(tbPasswort, Mu.GetText(630, Cnf.SystemSpracheNummer))
            Return
        End If
        If cbFirma.SelectedIndex < 0 Or cbUser.SelectedIndex < 0 Then Return
        Dim Gespeichert As String = Con.ExecuteSCString("SELECT Passwort FROM Users WHERE Users_ID=?;", cbUser.Text)
        If Not String.Equals(Gespeichert, tbPasswort.Text, StringComparison.Ordinal) Then
            ErrorProvider1.SetError(tbPasswort, Mu.TransText("Falsches Passwort"))
            tbPasswort.SelectAll()
            Return
        End If
        Cnf.Companys_ID = cbFirma.Text
        Cnf.Users_ID = cbUser.Text
        DialogResult = DialogResult.OK
    End Sub

End Class
