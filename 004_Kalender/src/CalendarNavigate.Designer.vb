Partial Public Class CalendarNavigate
    Inherits System.Windows.Forms.UserControl

    'Die überschreibt den Löschvorgang des Formulars, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows-Formular-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows-Formular-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows-Formular-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents picMonate As System.Windows.Forms.PictureBox
    Friend WithEvents picTage As System.Windows.Forms.PictureBox
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btmHeute As System.Windows.Forms.Button
    Friend WithEvents btmZumDatum As System.Windows.Forms.Button
    Friend WithEvents dtPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents picJahrMinus As System.Windows.Forms.PictureBox
    Friend WithEvents picJahrPlus As System.Windows.Forms.PictureBox
    Friend WithEvents lblDummy As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.picMonate = New System.Windows.Forms.PictureBox
        Me.picTage = New System.Windows.Forms.PictureBox
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.lblDummy = New System.Windows.Forms.Label
        Me.picJahrPlus = New System.Windows.Forms.PictureBox
        Me.picJahrMinus = New System.Windows.Forms.PictureBox
        Me.btmHeute = New System.Windows.Forms.Button
        Me.btmZumDatum = New System.Windows.Forms.Button
        Me.dtPicker = New System.Windows.Forms.DateTimePicker
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'picMonate
        '
        Me.picMonate.BackColor = System.Drawing.Color.White
        Me.picMonate.Location = New System.Drawing.Point(188, 0)
        Me.picMonate.Name = "picMonate"
        Me.picMonate.Size = New System.Drawing.Size(724, 28)
        Me.picMonate.TabIndex = 5
        Me.picMonate.TabStop = False
        '
        'picTage
        '
        Me.picTage.BackColor = System.Drawing.Color.Black
        Me.picTage.Location = New System.Drawing.Point(192, 28)
        Me.picTage.Name = "picTage"
        Me.picTage.Size = New System.Drawing.Size(720, 28)
        Me.picTage.TabIndex = 6
        Me.picTage.TabStop = False
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.lblDummy)
        Me.pnlButtons.Controls.Add(Me.picJahrPlus)
        Me.pnlButtons.Controls.Add(Me.picJahrMinus)
        Me.pnlButtons.Controls.Add(Me.btmHeute)
        Me.pnlButtons.Controls.Add(Me.btmZumDatum)
        Me.pnlButtons.Controls.Add(Me.dtPicker)
        Me.pnlButtons.Location = New System.Drawing.Point(0, 0)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(180, 52)
        Me.pnlButtons.TabIndex = 7
        '
        'lblDummy
        '
        Me.lblDummy.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblDummy.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDummy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblDummy.Location = New System.Drawing.Point(104, 4)
        Me.lblDummy.Name = "lblDummy"
        Me.lblDummy.Size = New System.Drawing.Size(48, 24)
        Me.lblDummy.TabIndex = 13
        Me.lblDummy.Tag = "NOMULT"
        Me.lblDummy.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblDummy.Visible = False
        '
        'picJahrPlus
        '
        Me.picJahrPlus.Location = New System.Drawing.Point(56, 4)
        Me.picJahrPlus.Name = "picJahrPlus"
        Me.picJahrPlus.Size = New System.Drawing.Size(28, 24)
        Me.picJahrPlus.TabIndex = 12
        Me.picJahrPlus.TabStop = False
        '
        'picJahrMinus
        '
        Me.picJahrMinus.Location = New System.Drawing.Point(4, 4)
        Me.picJahrMinus.Name = "picJahrMinus"
        Me.picJahrMinus.Size = New System.Drawing.Size(36, 24)
        Me.picJahrMinus.TabIndex = 11
        Me.picJahrMinus.TabStop = False
        '
        'btmHeute
        '
        Me.btmHeute.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btmHeute.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btmHeute.Location = New System.Drawing.Point(122, 32)
        Me.btmHeute.Name = "btmHeute"
        Me.btmHeute.Size = New System.Drawing.Size(60, 20)
        Me.btmHeute.TabIndex = 7
        Me.btmHeute.Text = "Heute"
        '
        'btmZumDatum
        '
        Me.btmZumDatum.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btmZumDatum.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btmZumDatum.Location = New System.Drawing.Point(94, 32)
        Me.btmZumDatum.Name = "btmZumDatum"
        Me.btmZumDatum.Size = New System.Drawing.Size(24, 20)
        Me.btmZumDatum.TabIndex = 6
        Me.btmZumDatum.Tag = "NOMULT"
        Me.btmZumDatum.Text = "<-"
        '
        'dtPicker
        '
        Me.dtPicker.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.dtPicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtPicker.Location = New System.Drawing.Point(2, 32)
        Me.dtPicker.Name = "dtPicker"
        Me.dtPicker.Size = New System.Drawing.Size(88, 20)
        Me.dtPicker.TabIndex = 5
        '
        'CalendarNavigate
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.picTage)
        Me.Controls.Add(Me.picMonate)
        Me.Name = "CalendarNavigate"
        Me.Size = New System.Drawing.Size(916, 60)
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
