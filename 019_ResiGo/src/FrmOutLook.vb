''' <summary>
''' Sends a reservation's confirmation by mail: shows the recipient (the reservation's e-mail),
''' takes the introduction and closing text, whether each service is listed, and whether the mail
''' goes out at once through Outlook or by SMTP (Cnf's SMTP settings). StarteBestaetigung returns
''' True when the user chose to send; clsOutLook.SendMail then sends with these values.
''' </summary>
Friend Class FrmOutLook
    Inherits System.Windows.Forms.Form

    Private ReadOnly lblAn As New Label With {.Location = New Point(12, 12), .Size = New Size(440, 20)}
    Private ReadOnly tbEinleitung As New TextBox With {.Location = New Point(12, 56), .Size = New Size(440, 60), .Multiline = True}
    Private ReadOnly tbSchluss As New TextBox With {.Location = New Point(12, 140), .Size = New Size(440, 60), .Multiline = True}
    Private ReadOnly lblEinleitung As New Label With {.Location = New Point(12, 38), .AutoSize = True}
    Private ReadOnly lblSchluss As New Label With {.Location = New Point(12, 122), .AutoSize = True}
    Private ReadOnly chkEinzel As New CheckBox With {.Location = New Point(12, 208), .Width = 440}
    Private ReadOnly chkSofort As New CheckBox With {.Location = New Point(12, 232), .Width = 440}
    Private ReadOnly chkSmtp As New CheckBox With {.Location = New Point(12, 256), .Width = 440}
    Private ReadOnly btnSenden As New Button With {.Location = New Point(296, 288), .Size = New Size(75, 25), .DialogResult = DialogResult.OK}
    Private ReadOnly btnAbbruch As New Button With {.Location = New Point(377, 288), .Size = New Size(75, 25), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Controls.AddRange(New Control() {lblAn, lblEinleitung, tbEinleitung, lblSchluss, tbSchluss, chkEinzel, chkSofort, chkSmtp, btnSenden, btnAbbruch})
        CancelButton = btnAbbruch
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(464, 324)
    End Sub

    Friend ReadOnly Property Einleitung As String
        Get
            Return tbEinleitung.Text
        End Get
    End Property
    Friend ReadOnly Property SchlussText As String
        Get
            Return tbSchluss.Text
        End Get
    End Property
    Friend ReadOnly Property Einzelleistung As Boolean
        Get
            Return chkEinzel.Checked
        End Get
    End Property
    Friend ReadOnly Property OutLookSofort As Boolean
        Get
            Return chkSofort.Checked
        End Get
    End Property
    Friend ReadOnly Property smtp As Boolean
        Get
            Return chkSmtp.Checked
        End Get
    End Property

    Friend Function StarteBestaetigung(ByVal ResNr As String) As Boolean
        Dim Res As New ClsReservierung(ResNr, False, False)
        Text = Mu.TransText("Reservierungsbestätigung") & " " & ResNr
        lblAn.Text = Mu.TransText("An") & ": " & Res.EMail
        lblEinleitung.Text = Mu.TransText("Einleitung")
        lblSchluss.Text = Mu.TransText("Schlusstext")
        chkEinzel.Text = Mu.TransText("Einzelleistungen aufführen")
        chkSofort.Text = Mu.TransText("Sofort senden")
        chkSmtp.Text = Mu.TransText("Über SMTP senden")
        chkSmtp.Checked = Not Fl.IsLeerStr(Cnf.SmtpServer)
        ' The company's introduction and closing (FrmStmCompany): a text block or a text of its own.
        tbEinleitung.Text = If(Cnf.BlockStart, New clsTextblock(Cnf.BlockStartName).TextBlock, Cnf.StartText)
        tbSchluss.Text = If(Cnf.BlockEnd, New clsTextblock(Cnf.BlockEndName).TextBlock, Cnf.EndText)
        btnSenden.Text = Mu.TransText("Senden")
        btnAbbruch.Text = Mu.TransText("Abbruch")
        Return ShowDialog() = DialogResult.OK
    End Function
End Class
