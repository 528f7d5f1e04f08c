<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPatch
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblText1 As System.Windows.Forms.Label
    Friend WithEvents btnAbbrechen As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents gbSuche As System.Windows.Forms.GroupBox
    Friend WithEvents lblSuche As System.Windows.Forms.Label
    Friend WithEvents btnSucheAbbrechen As System.Windows.Forms.Button
    Friend WithEvents btnSuche As System.Windows.Forms.Button
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents lblAktion As System.Windows.Forms.Label
    Friend WithEvents lblAktionAnzeige As System.Windows.Forms.Label

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPatch))
        Me.Label1 = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.btnAbbrechen = New System.Windows.Forms.Button
        Me.lblText1 = New System.Windows.Forms.Label
        Me.btnStart = New System.Windows.Forms.Button
        Me.gbSuche = New System.Windows.Forms.GroupBox
        Me.btnSuche = New System.Windows.Forms.Button
        Me.btnSucheAbbrechen = New System.Windows.Forms.Button
        Me.lblSuche = New System.Windows.Forms.Label
        Me.lblError = New System.Windows.Forms.Label
        Me.lblAktion = New System.Windows.Forms.Label
        Me.lblAktionAnzeige = New System.Windows.Forms.Label
        Me.gbSuche.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Verdana", 27.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.Label1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label1.Location = New System.Drawing.Point(0, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(572, 40)
        Me.Label1.TabIndex = 3
        Me.Label1.Tag = "NOMULT"
        Me.Label1.Text = "ResiGo"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAbbrechen
        '
        Me.btnAbbrechen.BackColor = System.Drawing.Color.Transparent
        Me.btnAbbrechen.Location = New System.Drawing.Point(424, 308)
        Me.btnAbbrechen.Name = "btnAbbrechen"
        Me.btnAbbrechen.Size = New System.Drawing.Size(132, 28)
        Me.btnAbbrechen.TabIndex = 4
        Me.btnAbbrechen.UseVisualStyleBackColor = False
        '
        'lblText1
        '
        Me.lblText1.BackColor = System.Drawing.Color.Transparent
        Me.lblText1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblText1.ForeColor = System.Drawing.Color.Firebrick
        Me.lblText1.Location = New System.Drawing.Point(4, 48)
        Me.lblText1.Name = "lblText1"
        Me.lblText1.Size = New System.Drawing.Size(564, 52)
        Me.lblText1.TabIndex = 5
        Me.lblText1.Tag = "NOMULT"
        Me.lblText1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnStart
        '
        Me.btnStart.BackColor = System.Drawing.Color.Transparent
        Me.btnStart.Enabled = False
        Me.btnStart.Location = New System.Drawing.Point(12, 308)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(180, 28)
        Me.btnStart.TabIndex = 6
        Me.btnStart.UseVisualStyleBackColor = False
        '
        'gbSuche
        '
        Me.gbSuche.BackColor = System.Drawing.Color.Tomato
        Me.gbSuche.Controls.Add(Me.btnSuche)
        Me.gbSuche.Controls.Add(Me.btnSucheAbbrechen)
        Me.gbSuche.Controls.Add(Me.lblSuche)
        Me.gbSuche.Location = New System.Drawing.Point(50, 123)
        Me.gbSuche.Name = "gbSuche"
        Me.gbSuche.Size = New System.Drawing.Size(472, 112)
        Me.gbSuche.TabIndex = 7
        Me.gbSuche.TabStop = False
        Me.gbSuche.Visible = False
        '
        'btnSuche
        '
        Me.btnSuche.BackColor = System.Drawing.Color.Transparent
        Me.btnSuche.Location = New System.Drawing.Point(12, 76)
        Me.btnSuche.Name = "btnSuche"
        Me.btnSuche.Size = New System.Drawing.Size(132, 28)
        Me.btnSuche.TabIndex = 6
        Me.btnSuche.UseVisualStyleBackColor = False
        '
        'btnSucheAbbrechen
        '
        Me.btnSucheAbbrechen.BackColor = System.Drawing.Color.Transparent
        Me.btnSucheAbbrechen.Location = New System.Drawing.Point(328, 72)
        Me.btnSucheAbbrechen.Name = "btnSucheAbbrechen"
        Me.btnSucheAbbrechen.Size = New System.Drawing.Size(132, 28)
        Me.btnSucheAbbrechen.TabIndex = 5
        Me.btnSucheAbbrechen.UseVisualStyleBackColor = False
        '
        'lblSuche
        '
        Me.lblSuche.BackColor = System.Drawing.Color.Tomato
        Me.lblSuche.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblSuche.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSuche.ForeColor = System.Drawing.Color.Yellow
        Me.lblSuche.Location = New System.Drawing.Point(8, 20)
        Me.lblSuche.Name = "lblSuche"
        Me.lblSuche.Size = New System.Drawing.Size(460, 44)
        Me.lblSuche.TabIndex = 0
        Me.lblSuche.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblError
        '
        Me.lblError.BackColor = System.Drawing.Color.Tomato
        Me.lblError.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError.ForeColor = System.Drawing.Color.Yellow
        Me.lblError.Location = New System.Drawing.Point(50, 68)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(472, 56)
        Me.lblError.TabIndex = 8
        Me.lblError.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblError.Visible = False
        '
        'lblAktion
        '
        Me.lblAktion.BackColor = System.Drawing.Color.Transparent
        Me.lblAktion.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblAktion.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAktion.Location = New System.Drawing.Point(4, 240)
        Me.lblAktion.Name = "lblAktion"
        Me.lblAktion.Size = New System.Drawing.Size(564, 24)
        Me.lblAktion.TabIndex = 9
        Me.lblAktion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAktionAnzeige
        '
        Me.lblAktionAnzeige.BackColor = System.Drawing.Color.Transparent
        Me.lblAktionAnzeige.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAktionAnzeige.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblAktionAnzeige.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAktionAnzeige.Location = New System.Drawing.Point(4, 264)
        Me.lblAktionAnzeige.Name = "lblAktionAnzeige"
        Me.lblAktionAnzeige.Size = New System.Drawing.Size(564, 36)
        Me.lblAktionAnzeige.TabIndex = 10
        Me.lblAktionAnzeige.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmPatch
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackgroundImage = My.Resources.Resources.Kachel
        Me.ClientSize = New System.Drawing.Size(572, 348)
        Me.Controls.Add(Me.lblAktionAnzeige)
        Me.Controls.Add(Me.lblAktion)
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.gbSuche)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.lblText1)
        Me.Controls.Add(Me.btnAbbrechen)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmPatch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.gbSuche.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
