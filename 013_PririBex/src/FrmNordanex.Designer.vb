<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmNordanex
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmNordanex))
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Button5 = New System.Windows.Forms.Button()
        Me.btnReservierunglesen = New System.Windows.Forms.Button()
        Me.btnEinstellungen = New System.Windows.Forms.Button()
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
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.btnAllesNeu = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(359, 469)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(135, 34)
        Me.Button5.TabIndex = 56
        Me.Button5.Text = "Reservierungen anzeigen"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'btnReservierunglesen
        '
        Me.btnReservierunglesen.Location = New System.Drawing.Point(209, 469)
        Me.btnReservierunglesen.Name = "btnReservierunglesen"
        Me.btnReservierunglesen.Size = New System.Drawing.Size(144, 36)
        Me.btnReservierunglesen.TabIndex = 55
        Me.btnReservierunglesen.Tag = ""
        Me.btnReservierunglesen.Text = "Reservierungen von Nordanex lesen"
        Me.btnReservierunglesen.UseVisualStyleBackColor = True
        '
        'btnEinstellungen
        '
        Me.btnEinstellungen.Location = New System.Drawing.Point(510, 467)
        Me.btnEinstellungen.Name = "btnEinstellungen"
        Me.btnEinstellungen.Size = New System.Drawing.Size(110, 36)
        Me.btnEinstellungen.TabIndex = 54
        Me.btnEinstellungen.Text = "Einstellungen"
        Me.btnEinstellungen.UseVisualStyleBackColor = True
        '
        'lblMonate
        '
        Me.lblMonate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMonate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMonate.Location = New System.Drawing.Point(541, 5)
        Me.lblMonate.Name = "lblMonate"
        Me.lblMonate.Size = New System.Drawing.Size(36, 20)
        Me.lblMonate.TabIndex = 53
        Me.lblMonate.Tag = "NOMULT"
        Me.lblMonate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSenden
        '
        Me.btnSenden.Location = New System.Drawing.Point(583, 279)
        Me.btnSenden.Name = "btnSenden"
        Me.btnSenden.Size = New System.Drawing.Size(150, 36)
        Me.btnSenden.TabIndex = 52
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
        Me.GroupBox1.Location = New System.Drawing.Point(4, 321)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(729, 50)
        Me.GroupBox1.TabIndex = 51
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Markierte Zeilen bearbeiten"
        '
        'unPers1
        '
        Me.unPers1.CursorPosition = UniNum.UniNum.CursorPositionen.Last
        Me.unPers1.FormatString = "currency"
        Me.unPers1.Inputstyl = UniNum.UniNum.Inputstyls.Interger
        Me.unPers1.Location = New System.Drawing.Point(355, 21)
        Me.unPers1.MaxLength = 32767
        Me.unPers1.Name = "unPers1"
        Me.unPers1.Size = New System.Drawing.Size(80, 20)
        Me.unPers1.TabIndex = 47
        Me.unPers1.Value = 0
        Me.unPers1.Visible = False
        '
        'unFrei
        '
        Me.unFrei.CursorPosition = UniNum.UniNum.CursorPositionen.Last
        Me.unFrei.FormatString = Nothing
        Me.unFrei.Inputstyl = UniNum.UniNum.Inputstyls.Interger
        Me.unFrei.Location = New System.Drawing.Point(176, 20)
        Me.unFrei.MaxLength = 32767
        Me.unFrei.Name = "unFrei"
        Me.unFrei.Size = New System.Drawing.Size(32, 20)
        Me.unFrei.TabIndex = 46
        Me.unFrei.Value = 0
        '
        'btnInListeEintragen
        '
        Me.btnInListeEintragen.Location = New System.Drawing.Point(511, 11)
        Me.btnInListeEintragen.Name = "btnInListeEintragen"
        Me.btnInListeEintragen.Size = New System.Drawing.Size(209, 33)
        Me.btnInListeEintragen.TabIndex = 10
        Me.btnInListeEintragen.Text = "Änderungen in die Liste übernehmen"
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(216, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(133, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Zimmerpreis"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.Visible = False
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(4, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(164, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Freigegebene Zimmer"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pbAktion
        '
        Me.pbAktion.Location = New System.Drawing.Point(2, 449)
        Me.pbAktion.Name = "pbAktion"
        Me.pbAktion.Size = New System.Drawing.Size(733, 12)
        Me.pbAktion.TabIndex = 50
        Me.pbAktion.Tag = "NOMULT"
        '
        'lblAktion
        '
        Me.lblAktion.Location = New System.Drawing.Point(3, 374)
        Me.lblAktion.Name = "lblAktion"
        Me.lblAktion.Size = New System.Drawing.Size(732, 70)
        Me.lblAktion.TabIndex = 49
        Me.lblAktion.Tag = "NOMULT"
        Me.lblAktion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ListView1
        '
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(0, 28)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(577, 287)
        Me.ListView1.TabIndex = 48
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(266, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(269, 16)
        Me.Label1.TabIndex = 47
        Me.Label1.Text = "Zeitbereich Monate"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnListAnzeigen
        '
        Me.btnListAnzeigen.Location = New System.Drawing.Point(583, 27)
        Me.btnListAnzeigen.Name = "btnListAnzeigen"
        Me.btnListAnzeigen.Size = New System.Drawing.Size(150, 36)
        Me.btnListAnzeigen.TabIndex = 46
        Me.btnListAnzeigen.Text = "Liste Anzeigen"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(4, 467)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(93, 36)
        Me.Button4.TabIndex = 45
        Me.Button4.Text = "Beenden"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(639, 467)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(94, 36)
        Me.Button3.TabIndex = 44
        Me.Button3.Text = "Minimieren"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'btnAllesNeu
        '
        Me.btnAllesNeu.Location = New System.Drawing.Point(583, 136)
        Me.btnAllesNeu.Name = "btnAllesNeu"
        Me.btnAllesNeu.Size = New System.Drawing.Size(150, 63)
        Me.btnAllesNeu.TabIndex = 57
        Me.btnAllesNeu.Text = "Alle Ressourcen für den Zeitbereich neu ermitteln und übertragen"
        '
        'FrmNordanex
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(738, 507)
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
        Me.Name = "FrmNordanex"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Schnittstelle ResiGo Nordanex"
        Me.TopMost = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents btnReservierunglesen As System.Windows.Forms.Button
    Friend WithEvents btnEinstellungen As System.Windows.Forms.Button
    Friend WithEvents lblMonate As System.Windows.Forms.Label
    Friend WithEvents btnSenden As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents unPers1 As UniNum.UniNum
    Friend WithEvents unFrei As UniNum.UniNum
    Friend WithEvents btnInListeEintragen As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pbAktion As System.Windows.Forms.ProgressBar
    Friend WithEvents lblAktion As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnListAnzeigen As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents btnAllesNeu As System.Windows.Forms.Button
End Class
