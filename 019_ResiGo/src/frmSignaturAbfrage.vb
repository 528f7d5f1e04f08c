''' <summary>
''' Asks for the reason of a signature-unit event (Initialisierung(2): the unit is taken out of
''' service) and keeps it in GrundText; cancelling leaves GrundText empty.
''' </summary>
Friend Class frmSignaturAbfrage
    Inherits System.Windows.Forms.Form

    Private ReadOnly lblFrage As New Label With {.Location = New Point(12, 12), .Size = New Size(360, 20)}
    Private ReadOnly txtGrund As New TextBox With {.Location = New Point(12, 36), .Size = New Size(360, 60), .Multiline = True}
    ''' <summary>
    ''' The button's DialogResult closes the modal dialog with that result, so ShowDialog in
    ''' Initialisierung returns OK or Cancel without a click handler.
    ''' </summary>
    Private ReadOnly btnOK As New Button With {.Location = New Point(216, 104), .Size = New Size(75, 25), .DialogResult = DialogResult.OK}
    Private ReadOnly btnAbbruch As New Button With {.Location = New Point(297, 104), .Size = New Size(75, 25), .DialogResult = DialogResult.Cancel}
    Private mGrundText As String = ""

    Public Sub New()
        Controls.AddRange(New Control() {lblFrage, txtGrund, btnOK, btnAbbruch})
        ' Because txtGrund does not accept Return, Enter in the multiline box triggers this OK
        ' button instead of adding a line break.
        AcceptButton = btnOK
        CancelButton = btnAbbruch
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(384, 140)
    End Sub

    Friend ReadOnly Property GrundText() As String
        Get
            Return mGrundText
        End Get
    End Property

    Friend Sub Initialisierung(ByVal Art As Integer)
        Text = Mu.TransText("Signatureinheit")
        lblFrage.Text = Mu.TransText("Grund") & ":"
        btnOK.Text = Mu.TransText("OK")
        btnAbbruch.Text = Mu.TransText("Abbruch")
        ' ShowDialog blocks until the dialog closes. On OK the text is trimmed, so a reason of
        ' only spaces gives "". Any other result leaves mGrundText as it was.
        If ShowDialog() = DialogResult.OK Then mGrundText = txtGrund.Text.Trim
    End Sub
End Class
