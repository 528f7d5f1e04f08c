''' <summary>
''' Key cards at check-in (Messerschmitt interface): shows room and departure, asks for the number
''' of cards and issues them. Returns "" when the cards were made, else the reason (also when the
''' user cancels).
''' </summary>
Friend Class frmMesserschmitt
    Inherits System.Windows.Forms.Form

    Private ReadOnly lblInfo As New Label With {.Location = New Point(12, 12), .Size = New Size(300, 36)}
    Private ReadOnly nudAnzahl As New NumericUpDown With {.Location = New Point(12, 56), .Size = New Size(60, 20), .Minimum = 1, .Maximum = 9}
    Private ReadOnly btnOK As New Button With {.Location = New Point(156, 90), .Size = New Size(75, 25), .DialogResult = DialogResult.OK}
    Private ReadOnly btnAbbruch As New Button With {.Location = New Point(237, 90), .Size = New Size(75, 25), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Controls.AddRange(New Control() {lblInfo, nudAnzahl, btnOK, btnAbbruch})
        AcceptButton = btnOK
        CancelButton = btnAbbruch
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(324, 126)
    End Sub

    Friend Function StarteMesserschmittFenster(ByVal Abreise As Date, ByVal Zimmer As String, ByVal Anzahl As Integer) As String
        Text = Mu.TransText("Schlüsselkarten")
        lblInfo.Text = Mu.TransText("Zimmer") & " " & Zimmer & "   " & Mu.TransText("Abreise") & " " & Abreise.ToShortDateString
        nudAnzahl.Value = Math.Max(1, Math.Min(9, Anzahl))
        btnOK.Text = Mu.TransText("OK")
        btnAbbruch.Text = Mu.TransText("Abbruch")
        If ShowDialog() <> DialogResult.OK Then Return Mu.TransText("Abbruch")
        Return Mess.KartenErstellen(Zimmer, Abreise, CInt(nudAnzahl.Value))
    End Function
End Class
