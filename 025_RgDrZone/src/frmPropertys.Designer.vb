Partial Class frmBildPropertys
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents cbProportionen As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnAbbruch = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.cbProportionen = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Location = New System.Drawing.Point(192, 60)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(92, 24)
        Me.btnAbbruch.TabIndex = 5
        Me.btnAbbruch.Text = "Abbrechen"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(12, 60)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(92, 24)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "Übernehmen"
        '
        'cbProportionen
        '
        Me.cbProportionen.Location = New System.Drawing.Point(20, 20)
        Me.cbProportionen.Name = "cbProportionen"
        Me.cbProportionen.Size = New System.Drawing.Size(272, 16)
        Me.cbProportionen.TabIndex = 6
        Me.cbProportionen.Text = "Bildproportionen beibehalten"
        '
        'frmBildPropertys
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(294, 96)
        Me.Controls.Add(Me.cbProportionen)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmBildPropertys"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Eigenschaften des Bildobjekts einstellen"
        Me.ResumeLayout(False)

    End Sub
End Class

Partial Class frmLinienPropertys
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents lblColor As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnAbbruch = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.lblColor = New System.Windows.Forms.Label
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Location = New System.Drawing.Point(152, 88)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(92, 24)
        Me.btnAbbruch.TabIndex = 7
        Me.btnAbbruch.Text = "Abbrechen"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(12, 88)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(92, 24)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "Übernehmen"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(164, 16)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(40, 20)
        Me.NumericUpDown1.TabIndex = 8
        Me.NumericUpDown1.Tag = "NOMULT"
        Me.NumericUpDown1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(36, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(124, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Linienstärke"
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(164, 44)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(28, 24)
        Me.Button1.TabIndex = 10
        Me.Button1.Tag = "NOMULT"
        Me.Button1.Text = "..."
        '
        'lblColor
        '
        Me.lblColor.BackColor = System.Drawing.Color.Black
        Me.lblColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblColor.ForeColor = System.Drawing.Color.White
        Me.lblColor.Location = New System.Drawing.Point(36, 44)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(124, 24)
        Me.lblColor.TabIndex = 11
        Me.lblColor.Text = "Linienfarbe"
        Me.lblColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmLinienPropertys
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(254, 120)
        Me.Controls.Add(Me.lblColor)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.NumericUpDown1)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmLinienPropertys"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Eigenschaften der Linie einstellen"
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class

Partial Class frmTextPropertys
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbLeft As System.Windows.Forms.RadioButton
    Friend WithEvents rbCenter As System.Windows.Forms.RadioButton
    Friend WithEvents rbRight As System.Windows.Forms.RadioButton
    Friend WithEvents cbStretch As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbNoPrn As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnAbbruch = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbRight = New System.Windows.Forms.RadioButton
        Me.rbCenter = New System.Windows.Forms.RadioButton
        Me.rbLeft = New System.Windows.Forms.RadioButton
        Me.cbStretch = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbNoPrn = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(12, 176)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(92, 24)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "Übernehmen"
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Location = New System.Drawing.Point(268, 176)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(92, 24)
        Me.btnAbbruch.TabIndex = 3
        Me.btnAbbruch.Text = "Abbrechen"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbRight)
        Me.GroupBox1.Controls.Add(Me.rbCenter)
        Me.GroupBox1.Controls.Add(Me.rbLeft)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(352, 48)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Textausrichtung"
        '
        'rbRight
        '
        Me.rbRight.Location = New System.Drawing.Point(256, 24)
        Me.rbRight.Name = "rbRight"
        Me.rbRight.Size = New System.Drawing.Size(92, 16)
        Me.rbRight.TabIndex = 2
        Me.rbRight.Text = "Rechts"
        '
        'rbCenter
        '
        Me.rbCenter.Location = New System.Drawing.Point(134, 24)
        Me.rbCenter.Name = "rbCenter"
        Me.rbCenter.Size = New System.Drawing.Size(106, 16)
        Me.rbCenter.TabIndex = 1
        Me.rbCenter.Text = "Zentriert"
        '
        'rbLeft
        '
        Me.rbLeft.Checked = True
        Me.rbLeft.Location = New System.Drawing.Point(12, 24)
        Me.rbLeft.Name = "rbLeft"
        Me.rbLeft.Size = New System.Drawing.Size(112, 16)
        Me.rbLeft.TabIndex = 0
        Me.rbLeft.TabStop = True
        Me.rbLeft.Text = "Links"
        '
        'cbStretch
        '
        Me.cbStretch.Location = New System.Drawing.Point(12, 100)
        Me.cbStretch.Name = "cbStretch"
        Me.cbStretch.Size = New System.Drawing.Size(352, 16)
        Me.cbStretch.TabIndex = 6
        Me.cbStretch.Text = "Der Text darf größer werden."
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 124)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(352, 48)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Die Einstellung - Text darf größer werden - ist nur beim untersten Textobjekt inn" & _
            "erhalb der Zonen sinnvoll, ansonsten kommt es zu Überschreibungen."
        '
        'cbNoPrn
        '
        Me.cbNoPrn.Location = New System.Drawing.Point(12, 68)
        Me.cbNoPrn.Name = "cbNoPrn"
        Me.cbNoPrn.Size = New System.Drawing.Size(352, 16)
        Me.cbNoPrn.TabIndex = 8
        Me.cbNoPrn.Text = "Textobjekt nicht drucken, wenn eine Variable leer ist."
        '
        'frmTextPropertys
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(372, 204)
        Me.Controls.Add(Me.cbNoPrn)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbStretch)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmTextPropertys"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Eigenschaften des Textobjekts einstellen"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
