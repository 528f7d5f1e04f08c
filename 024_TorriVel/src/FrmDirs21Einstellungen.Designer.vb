<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDirs21Einstellungen
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.components = New System.ComponentModel.Container
        Me.Label9 = New System.Windows.Forms.Label
        Me.cbSound = New System.Windows.Forms.ComboBox
        Me.lblInfo = New System.Windows.Forms.Label
        Me.cbxRestrans = New System.Windows.Forms.CheckBox
        Me.cbxAutobuchen = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.btnColor = New System.Windows.Forms.Button
        Me.unMonate = New System.Windows.Forms.NumericUpDown
        Me.cbMitPreis = New System.Windows.Forms.CheckBox
        Me.nupMinuten = New UniNum.UniNum
        Me.Label48 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.lblStatus = New System.Windows.Forms.Label
        Me.btnTest = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.tbxHotellID = New System.Windows.Forms.TextBox
        Me.gbKat = New System.Windows.Forms.GroupBox
        Me.tbxWebKennung = New System.Windows.Forms.TextBox
        Me.btnZeileSpeichern = New System.Windows.Forms.Button
        Me.tbxKat = New System.Windows.Forms.TextBox
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.tbxPW = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        CType(Me.unMonate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbKat.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label9.Location = New System.Drawing.Point(15, 228)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(344, 20)
        Me.Label9.TabIndex = 89
        Me.Label9.Text = "Sound für neue oder geänderte Reservierung"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbSound
        '
        Me.cbSound.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSound.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbSound.FormattingEnabled = True
        Me.cbSound.Location = New System.Drawing.Point(368, 227)
        Me.cbSound.Name = "cbSound"
        Me.cbSound.Size = New System.Drawing.Size(259, 21)
        Me.cbSound.TabIndex = 88
        '
        'lblInfo
        '
        Me.lblInfo.ForeColor = System.Drawing.Color.Red
        Me.lblInfo.Location = New System.Drawing.Point(12, 255)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(619, 45)
        Me.lblInfo.TabIndex = 87
        Me.lblInfo.Tag = "NOMULT"
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbxRestrans
        '
        Me.cbxRestrans.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxRestrans.Checked = True
        Me.cbxRestrans.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxRestrans.Location = New System.Drawing.Point(18, 172)
        Me.cbxRestrans.Name = "cbxRestrans"
        Me.cbxRestrans.Size = New System.Drawing.Size(581, 17)
        Me.cbxRestrans.TabIndex = 86
        Me.cbxRestrans.Text = "Reservierungen von Lanlavik übertragen"
        Me.cbxRestrans.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxRestrans.UseVisualStyleBackColor = True
        '
        'cbxAutobuchen
        '
        Me.cbxAutobuchen.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxAutobuchen.Checked = True
        Me.cbxAutobuchen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxAutobuchen.Location = New System.Drawing.Point(18, 195)
        Me.cbxAutobuchen.Name = "cbxAutobuchen"
        Me.cbxAutobuchen.Size = New System.Drawing.Size(581, 17)
        Me.cbxAutobuchen.TabIndex = 85
        Me.cbxAutobuchen.Text = "Übertragene Reservierungen von Lanlavik automatisch in ResiGo buchen"
        Me.cbxAutobuchen.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxAutobuchen.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(1, 67)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(121, 28)
        Me.Label7.TabIndex = 84
        Me.Label7.Text = "Rahmenfarbe"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnColor
        '
        Me.btnColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnColor.Location = New System.Drawing.Point(128, 67)
        Me.btnColor.Name = "btnColor"
        Me.btnColor.Size = New System.Drawing.Size(80, 28)
        Me.btnColor.TabIndex = 83
        Me.btnColor.Tag = ""
        Me.btnColor.Text = "Farbe"
        '
        'unMonate
        '
        Me.unMonate.Location = New System.Drawing.Point(586, 147)
        Me.unMonate.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.unMonate.Name = "unMonate"
        Me.unMonate.Size = New System.Drawing.Size(45, 20)
        Me.unMonate.TabIndex = 82
        Me.unMonate.Tag = "NOMULT"
        Me.unMonate.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cbMitPreis
        '
        Me.cbMitPreis.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbMitPreis.Location = New System.Drawing.Point(1, 149)
        Me.cbMitPreis.Name = "cbMitPreis"
        Me.cbMitPreis.Size = New System.Drawing.Size(358, 17)
        Me.cbMitPreis.TabIndex = 81
        Me.cbMitPreis.Text = "Preis berechnen und mit übertragen"
        Me.cbMitPreis.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbMitPreis.UseVisualStyleBackColor = True
        '
        'nupMinuten
        '
        Me.nupMinuten.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.nupMinuten.FormatString = Nothing
        Me.nupMinuten.Inputstyl = UniNum.UniNum.Inputstyls.OhneKomma
        Me.nupMinuten.Location = New System.Drawing.Point(586, 112)
        Me.nupMinuten.MaxLength = 2
        Me.nupMinuten.Name = "nupMinuten"
        Me.nupMinuten.Size = New System.Drawing.Size(41, 20)
        Me.nupMinuten.TabIndex = 79
        Me.nupMinuten.Tag = "NOMULT"
        Me.nupMinuten.Value = 30
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(365, 146)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(215, 20)
        Me.Label48.TabIndex = 77
        Me.Label48.Text = "Zeitrahmen in Monate"
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(427, 444)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(204, 32)
        Me.Button1.TabIndex = 76
        Me.Button1.Text = "Speichern und beenden"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(427, 302)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(204, 135)
        Me.lblStatus.TabIndex = 74
        Me.lblStatus.Tag = "NOMULT"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnTest
        '
        Me.btnTest.Location = New System.Drawing.Point(492, 67)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(139, 28)
        Me.btnTest.TabIndex = 73
        Me.btnTest.Text = "Verbindung prüfen"
        Me.btnTest.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(9, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(576, 27)
        Me.Label3.TabIndex = 70
        Me.Label3.Text = "Alle wie viele Minuten soll auf Veränderungen geprüft und gegebenenfalls übertrage" & _
            "n werden. Bei 0 Minuten kann nur noch manuell übertragen werden. "
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(13, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 19)
        Me.Label1.TabIndex = 67
        Me.Label1.Text = "Hotel ID"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'tbxHotellID
        '
        Me.tbxHotellID.Location = New System.Drawing.Point(131, 8)
        Me.tbxHotellID.MaxLength = 30
        Me.tbxHotellID.Name = "tbxHotellID"
        Me.tbxHotellID.Size = New System.Drawing.Size(172, 20)
        Me.tbxHotellID.TabIndex = 90
        '
        'gbKat
        '
        Me.gbKat.Controls.Add(Me.tbxWebKennung)
        Me.gbKat.Controls.Add(Me.btnZeileSpeichern)
        Me.gbKat.Controls.Add(Me.tbxKat)
        Me.gbKat.Controls.Add(Me.ListView1)
        Me.gbKat.Location = New System.Drawing.Point(1, 299)
        Me.gbKat.Name = "gbKat"
        Me.gbKat.Size = New System.Drawing.Size(263, 177)
        Me.gbKat.TabIndex = 91
        Me.gbKat.TabStop = False
        Me.gbKat.Text = "Zimmerkategorien zuweisen"
        Me.gbKat.Visible = False
        '
        'tbxWebKennung
        '
        Me.tbxWebKennung.Location = New System.Drawing.Point(137, 116)
        Me.tbxWebKennung.MaxLength = 8
        Me.tbxWebKennung.Name = "tbxWebKennung"
        Me.tbxWebKennung.Size = New System.Drawing.Size(100, 20)
        Me.tbxWebKennung.TabIndex = 4
        '
        'btnZeileSpeichern
        '
        Me.btnZeileSpeichern.Location = New System.Drawing.Point(14, 144)
        Me.btnZeileSpeichern.Name = "btnZeileSpeichern"
        Me.btnZeileSpeichern.Size = New System.Drawing.Size(229, 26)
        Me.btnZeileSpeichern.TabIndex = 3
        Me.btnZeileSpeichern.Text = "Zeile übernehmen"
        Me.btnZeileSpeichern.UseVisualStyleBackColor = True
        '
        'tbxKat
        '
        Me.tbxKat.Location = New System.Drawing.Point(14, 115)
        Me.tbxKat.Name = "tbxKat"
        Me.tbxKat.ReadOnly = True
        Me.tbxKat.Size = New System.Drawing.Size(110, 20)
        Me.tbxKat.TabIndex = 1
        Me.tbxKat.Tag = "NOMULT"
        '
        'ListView1
        '
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(14, 19)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.ShowGroups = False
        Me.ListView1.Size = New System.Drawing.Size(229, 89)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'tbxPW
        '
        Me.tbxPW.Location = New System.Drawing.Point(128, 34)
        Me.tbxPW.MaxLength = 30
        Me.tbxPW.Name = "tbxPW"
        Me.tbxPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbxPW.Size = New System.Drawing.Size(231, 20)
        Me.tbxPW.TabIndex = 93
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 35)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(109, 19)
        Me.Label5.TabIndex = 92
        Me.Label5.Text = "Passwort"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FrmDirs21Einstellungen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(637, 482)
        Me.Controls.Add(Me.tbxPW)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.gbKat)
        Me.Controls.Add(Me.tbxHotellID)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.cbSound)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.cbxRestrans)
        Me.Controls.Add(Me.cbxAutobuchen)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.btnColor)
        Me.Controls.Add(Me.unMonate)
        Me.Controls.Add(Me.cbMitPreis)
        Me.Controls.Add(Me.nupMinuten)
        Me.Controls.Add(Me.Label48)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnTest)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmDirs21Einstellungen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Einstellungen für Lanlavik"
        Me.TopMost = True
        CType(Me.unMonate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbKat.ResumeLayout(False)
        Me.gbKat.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cbSound As System.Windows.Forms.ComboBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents cbxRestrans As System.Windows.Forms.CheckBox
    Friend WithEvents cbxAutobuchen As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnColor As System.Windows.Forms.Button
    Friend WithEvents unMonate As System.Windows.Forms.NumericUpDown
    Friend WithEvents cbMitPreis As System.Windows.Forms.CheckBox
    Friend WithEvents nupMinuten As UniNum.UniNum
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents tbxHotellID As System.Windows.Forms.TextBox
    Friend WithEvents gbKat As System.Windows.Forms.GroupBox
    Friend WithEvents btnZeileSpeichern As System.Windows.Forms.Button
    Friend WithEvents tbxKat As System.Windows.Forms.TextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents tbxWebKennung As System.Windows.Forms.TextBox
    Friend WithEvents tbxPW As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
