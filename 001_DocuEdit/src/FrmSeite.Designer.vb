<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmSeite
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rbLetter As System.Windows.Forms.RadioButton
    Friend WithEvents rbA4 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents nupdUnten As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents nupdOben As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents nupdRechts As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents nupdLinks As System.Windows.Forms.NumericUpDown
    Friend WithEvents rbBenutzer As System.Windows.Forms.RadioButton
    Friend WithEvents pnlBenutzer As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nudHoehe As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudBreite As System.Windows.Forms.NumericUpDown
    'NOTE: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.pnlBenutzer = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.nudHoehe = New System.Windows.Forms.NumericUpDown
        Me.nudBreite = New System.Windows.Forms.NumericUpDown
        Me.rbBenutzer = New System.Windows.Forms.RadioButton
        Me.rbLetter = New System.Windows.Forms.RadioButton
        Me.rbA4 = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.nupdUnten = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.nupdOben = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.nupdRechts = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.nupdLinks = New System.Windows.Forms.NumericUpDown
        Me.GroupBox3.SuspendLayout()
        Me.pnlBenutzer.SuspendLayout()
        CType(Me.nudHoehe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBreite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nupdUnten, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nupdOben, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nupdRechts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nupdLinks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 156)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(112, 24)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Übernehmen"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(216, 156)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(112, 24)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Abbrechen"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.pnlBenutzer)
        Me.GroupBox3.Controls.Add(Me.rbBenutzer)
        Me.GroupBox3.Controls.Add(Me.rbLetter)
        Me.GroupBox3.Controls.Add(Me.rbA4)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(176, 132)
        Me.GroupBox3.TabIndex = 11
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Papierformat"
        '
        'pnlBenutzer
        '
        Me.pnlBenutzer.Controls.Add(Me.Label6)
        Me.pnlBenutzer.Controls.Add(Me.Label1)
        Me.pnlBenutzer.Controls.Add(Me.nudHoehe)
        Me.pnlBenutzer.Controls.Add(Me.nudBreite)
        Me.pnlBenutzer.Location = New System.Drawing.Point(4, 68)
        Me.pnlBenutzer.Name = "pnlBenutzer"
        Me.pnlBenutzer.Size = New System.Drawing.Size(168, 56)
        Me.pnlBenutzer.TabIndex = 10
        Me.pnlBenutzer.Visible = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(4, 32)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 16)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Höhe"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Breite"
        '
        'nudHoehe
        '
        Me.nudHoehe.Location = New System.Drawing.Point(88, 32)
        Me.nudHoehe.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.nudHoehe.Name = "nudHoehe"
        Me.nudHoehe.Size = New System.Drawing.Size(72, 20)
        Me.nudHoehe.TabIndex = 15
        Me.nudHoehe.Tag = "NOMULT"
        '
        'nudBreite
        '
        Me.nudBreite.Location = New System.Drawing.Point(88, 4)
        Me.nudBreite.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.nudBreite.Name = "nudBreite"
        Me.nudBreite.Size = New System.Drawing.Size(72, 20)
        Me.nudBreite.TabIndex = 14
        Me.nudBreite.Tag = "NOMULT"
        '
        'rbBenutzer
        '
        Me.rbBenutzer.Location = New System.Drawing.Point(8, 44)
        Me.rbBenutzer.Name = "rbBenutzer"
        Me.rbBenutzer.Size = New System.Drawing.Size(164, 20)
        Me.rbBenutzer.TabIndex = 9
        Me.rbBenutzer.Text = "Benutzerdefiniert"
        '
        'rbLetter
        '
        Me.rbLetter.Location = New System.Drawing.Point(84, 14)
        Me.rbLetter.Name = "rbLetter"
        Me.rbLetter.Size = New System.Drawing.Size(84, 20)
        Me.rbLetter.TabIndex = 8
        Me.rbLetter.Text = "US Letter"
        '
        'rbA4
        '
        Me.rbA4.Location = New System.Drawing.Point(8, 14)
        Me.rbA4.Name = "rbA4"
        Me.rbA4.Size = New System.Drawing.Size(56, 20)
        Me.rbA4.TabIndex = 7
        Me.rbA4.Text = "A4"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.nupdUnten)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.nupdOben)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.nupdRechts)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.nupdLinks)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(180, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(160, 132)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Seitenränder"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(72, 100)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 16)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "unten"
        '
        'nupdUnten
        '
        Me.nupdUnten.Location = New System.Drawing.Point(12, 96)
        Me.nupdUnten.Name = "nupdUnten"
        Me.nupdUnten.Size = New System.Drawing.Size(52, 20)
        Me.nupdUnten.TabIndex = 6
        Me.nupdUnten.Tag = "NOMULT"
        Me.nupdUnten.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(72, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(76, 16)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "oben"
        '
        'nupdOben
        '
        Me.nupdOben.Location = New System.Drawing.Point(12, 72)
        Me.nupdOben.Name = "nupdOben"
        Me.nupdOben.Size = New System.Drawing.Size(52, 20)
        Me.nupdOben.TabIndex = 4
        Me.nupdOben.Tag = "NOMULT"
        Me.nupdOben.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(72, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "rechts"
        '
        'nupdRechts
        '
        Me.nupdRechts.Location = New System.Drawing.Point(12, 48)
        Me.nupdRechts.Name = "nupdRechts"
        Me.nupdRechts.Size = New System.Drawing.Size(52, 20)
        Me.nupdRechts.TabIndex = 2
        Me.nupdRechts.Tag = "NOMULT"
        Me.nupdRechts.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(72, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "links"
        '
        'nupdLinks
        '
        Me.nupdLinks.Location = New System.Drawing.Point(12, 24)
        Me.nupdLinks.Name = "nupdLinks"
        Me.nupdLinks.Size = New System.Drawing.Size(52, 20)
        Me.nupdLinks.TabIndex = 0
        Me.nupdLinks.Tag = "NOMULT"
        Me.nupdLinks.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'FrmSeite
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(342, 188)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmSeite"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seite einrichten"
        Me.GroupBox3.ResumeLayout(False)
        Me.pnlBenutzer.ResumeLayout(False)
        CType(Me.nudHoehe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBreite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.nupdUnten, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nupdOben, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nupdRechts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nupdLinks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
