<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSylaza
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSylaza))
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.lblMonate = New System.Windows.Forms.Label()
        Me.btnSenden = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.unPers1 = New UniNum.UniNum()
        Me.unFrei = New UniNum.UniNum()
        Me.btnInListeEintragen = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pbAktion = New System.Windows.Forms.ProgressBar()
        Me.lblAktion = New System.Windows.Forms.Label()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnListAnzeigen = New System.Windows.Forms.Button()
        Me.btnEinstellungen = New System.Windows.Forms.Button()
        Me.btnReservierunglesen = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.btnAllesNeu = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(8, 468)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(93, 36)
        Me.Button4.TabIndex = 9
        Me.Button4.Text = "Beenden"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(643, 468)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(94, 36)
        Me.Button3.TabIndex = 8
        Me.Button3.Text = "Minimieren"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'lblMonate
        '
        Me.lblMonate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMonate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMonate.Location = New System.Drawing.Point(545, 6)
        Me.lblMonate.Name = "lblMonate"
        Me.lblMonate.Size = New System.Drawing.Size(36, 20)
        Me.lblMonate.TabIndex = 37
        Me.lblMonate.Tag = "NOMULT"
        Me.lblMonate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSenden
        '
        Me.btnSenden.Location = New System.Drawing.Point(587, 280)
        Me.btnSenden.Name = "btnSenden"
        Me.btnSenden.Size = New System.Drawing.Size(150, 36)
        Me.btnSenden.TabIndex = 36
        Me.btnSenden.Text = "Daten übertragen"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.unPers1)
        Me.GroupBox1.Controls.Add(Me.unFrei)
        Me.GroupBox1.Controls.Add(Me.btnInListeEintragen)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Enabled = False
        Me.GroupBox1.Location = New System.Drawing.Point(8, 322)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(729, 58)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Markierte Zeilen bearbeiten"
        '
        'unPers1
        '
        Me.unPers1.CursorPosition = UniNum.UniNum.CursorPositionen.Ende
        Me.unPers1.FormatString = "currency"
        Me.unPers1.Inputstyl = UniNum.UniNum.Inputstyls.Leer
        Me.unPers1.Location = New System.Drawing.Point(355, 24)
        Me.unPers1.MaxLength = 32767
        Me.unPers1.Name = "unPers1"
        Me.unPers1.Size = New System.Drawing.Size(80, 20)
        Me.unPers1.TabIndex = 47
        Me.unPers1.Value = 0.0R
        '
        'unFrei
        '
        Me.unFrei.CursorPosition = UniNum.UniNum.CursorPositionen.Ende
        Me.unFrei.FormatString = Nothing
        Me.unFrei.Inputstyl = UniNum.UniNum.Inputstyls.Leer
        Me.unFrei.Location = New System.Drawing.Point(176, 23)
        Me.unFrei.MaxLength = 32767
        Me.unFrei.Name = "unFrei"
        Me.unFrei.Size = New System.Drawing.Size(32, 20)
        Me.unFrei.TabIndex = 46
        Me.unFrei.Value = 0.0R
        '
        'btnInListeEintragen
        '
        Me.btnInListeEintragen.Location = New System.Drawing.Point(506, 16)
        Me.btnInListeEintragen.Name = "btnInListeEintragen"
        Me.btnInListeEintragen.Size = New System.Drawing.Size(209, 33)
        Me.btnInListeEintragen.TabIndex = 10
        Me.btnInListeEintragen.Text = "Änderungen in die Liste übernehmen"
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(216, 27)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(133, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Zimmerpreis"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(4, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(164, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Freigegebene Zimmer"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pbAktion
        '
        Me.pbAktion.Location = New System.Drawing.Point(4, 450)
        Me.pbAktion.Name = "pbAktion"
        Me.pbAktion.Size = New System.Drawing.Size(733, 12)
        Me.pbAktion.TabIndex = 34
        Me.pbAktion.Tag = "NOMULT"
        '
        'lblAktion
        '
        Me.lblAktion.Location = New System.Drawing.Point(5, 383)
        Me.lblAktion.Name = "lblAktion"
        Me.lblAktion.Size = New System.Drawing.Size(732, 62)
        Me.lblAktion.TabIndex = 33
        Me.lblAktion.Tag = "NOMULT"
        Me.lblAktion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ListView1
        '
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(4, 29)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(577, 287)
        Me.ListView1.TabIndex = 32
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(270, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(269, 16)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Zeitbereich Monate"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnListAnzeigen
        '
        Me.btnListAnzeigen.Location = New System.Drawing.Point(587, 28)
        Me.btnListAnzeigen.Name = "btnListAnzeigen"
        Me.btnListAnzeigen.Size = New System.Drawing.Size(150, 36)
        Me.btnListAnzeigen.TabIndex = 30
        Me.btnListAnzeigen.Text = "Liste Anzeigen"
        '
        'btnEinstellungen
        '
        Me.btnEinstellungen.Location = New System.Drawing.Point(514, 468)
        Me.btnEinstellungen.Name = "btnEinstellungen"
        Me.btnEinstellungen.Size = New System.Drawing.Size(110, 36)
        Me.btnEinstellungen.TabIndex = 40
        Me.btnEinstellungen.Text = "Einstellungen"
        Me.btnEinstellungen.UseVisualStyleBackColor = True
        '
        'btnReservierunglesen
        '
        Me.btnReservierunglesen.Location = New System.Drawing.Point(213, 470)
        Me.btnReservierunglesen.Name = "btnReservierunglesen"
        Me.btnReservierunglesen.Size = New System.Drawing.Size(144, 36)
        Me.btnReservierunglesen.TabIndex = 41
        Me.btnReservierunglesen.Tag = ""
        Me.btnReservierunglesen.Text = "Reservierungen von Lanlavik lesen"
        Me.btnReservierunglesen.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(363, 470)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(135, 34)
        Me.Button5.TabIndex = 43
        Me.Button5.Text = "Reservierungen anzeigen"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'btnAllesNeu
        '
        Me.btnAllesNeu.Location = New System.Drawing.Point(587, 135)
        Me.btnAllesNeu.Name = "btnAllesNeu"
        Me.btnAllesNeu.Size = New System.Drawing.Size(150, 63)
        Me.btnAllesNeu.TabIndex = 44
        Me.btnAllesNeu.Text = "Alle Ressourcen für den Zeitbereich neu ermitteln und übertragen"
        '
        'FrmSylaza
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(744, 516)
        Me.Controls.Add(Me.btnAllesNeu)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.btnReservierunglesen)
        Me.Controls.Add(Me.btnEinstellungen)
        Me.Controls.Add(Me.lblMonate)
        Me.Controls.Add(Me.btnSenden)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.pbAktion)
        Me.Controls.Add(Me.lblAktion)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnListAnzeigen)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSylaza"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Schnittstelle SyreRio Lanlavik"
        Me.TopMost = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents lblMonate As System.Windows.Forms.Label
    Friend WithEvents btnSenden As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnInListeEintragen As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pbAktion As System.Windows.Forms.ProgressBar
    Friend WithEvents lblAktion As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnListAnzeigen As System.Windows.Forms.Button
    Friend WithEvents unPers1 As UniNum.UniNum
    Friend WithEvents unFrei As UniNum.UniNum
    Friend WithEvents btnEinstellungen As System.Windows.Forms.Button
    Friend WithEvents btnReservierunglesen As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents btnAllesNeu As System.Windows.Forms.Button

End Class
