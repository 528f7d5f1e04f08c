''' <summary>
''' The translation editor (Ctrl+Alt+L on a control): shows the German text (T0) and the English
''' one (T1) of a text and lets the user edit the translation into the chosen language in
''' txtMultiling. StarteForm returns True when the user confirms.
''' </summary>
Friend Class CFrmMulilingForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtMultiling As TextBox
    Private ReadOnly lblT0 As New Label With {.Location = New Point(12, 12), .Size = New Size(420, 36)}
    Private ReadOnly lblT1 As New Label With {.Location = New Point(12, 52), .Size = New Size(420, 36)}
    Private ReadOnly lblSprache As New Label With {.Location = New Point(12, 92), .Size = New Size(420, 18)}
    Private ReadOnly btnOK As New Button With {.Location = New Point(276, 176), .Size = New Size(75, 25), .DialogResult = DialogResult.OK}
    Private ReadOnly btnAbbruch As New Button With {.Location = New Point(357, 176), .Size = New Size(75, 25), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        txtMultiling = New TextBox With {.Location = New Point(12, 112), .Size = New Size(420, 56), .Multiline = True}
        Controls.AddRange(New Control() {lblT0, lblT1, lblSprache, txtMultiling, btnOK, btnAbbruch})
        AcceptButton = btnOK
        CancelButton = btnAbbruch
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(444, 212)
    End Sub

    Friend Function StarteForm(ByVal T0 As String, ByVal T1 As String, ByVal Uebersetzung As String, ByVal TextID As Integer, ByVal Sprache As String) As Boolean
        Text = Mu.TransText("Übersetzung") & " " & TextID.ToString
        lblT0.Text = T0
        lblT1.Text = T1
        lblSprache.Text = Sprache & ":"
        txtMultiling.Text = Uebersetzung
        btnOK.Text = Mu.TransText("OK")
        btnAbbruch.Text = Mu.TransText("Abbruch")
        Return ShowDialog() = DialogResult.OK
    End Function
End Class
