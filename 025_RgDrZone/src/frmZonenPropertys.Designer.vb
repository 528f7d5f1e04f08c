Partial Class frmZonenPropertys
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

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbZonenTyp As System.Windows.Forms.ComboBox
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents cbFrame As System.Windows.Forms.CheckBox
    Friend WithEvents cbFixBreite As System.Windows.Forms.CheckBox
    Friend WithEvents cbNoPrn As System.Windows.Forms.CheckBox
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnAbbruch = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbZonenTyp = New System.Windows.Forms.ComboBox
        Me.lblColor = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.cbFrame = New System.Windows.Forms.CheckBox
        Me.cbFixBreite = New System.Windows.Forms.CheckBox
        Me.cbNoPrn = New System.Windows.Forms.CheckBox
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Zonentyp"
        '
        'cbZonenTyp
        '
        Me.cbZonenTyp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbZonenTyp.Location = New System.Drawing.Point(96, 12)
        Me.cbZonenTyp.Name = "cbZonenTyp"
        Me.cbZonenTyp.Size = New System.Drawing.Size(220, 21)
        Me.cbZonenTyp.TabIndex = 1
        Me.cbZonenTyp.Tag = "NOMULT"
        '
        'lblColor
        '
        Me.lblColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor.Location = New System.Drawing.Point(12, 44)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(148, 24)
        Me.lblColor.TabIndex = 2
        Me.lblColor.Text = "Füllfarbe"
        Me.lblColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(164, 44)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(28, 24)
        Me.Button1.TabIndex = 3
        Me.Button1.Tag = "NOMULT"
        Me.Button1.Text = "..."
        '
        'cbFrame
        '
        Me.cbFrame.Location = New System.Drawing.Point(12, 76)
        Me.cbFrame.Name = "cbFrame"
        Me.cbFrame.Size = New System.Drawing.Size(300, 20)
        Me.cbFrame.TabIndex = 4
        Me.cbFrame.Text = "Rahmen"
        '
        'cbFixBreite
        '
        Me.cbFixBreite.Location = New System.Drawing.Point(12, 100)
        Me.cbFixBreite.Name = "cbFixBreite"
        Me.cbFixBreite.Size = New System.Drawing.Size(300, 20)
        Me.cbFixBreite.TabIndex = 5
        Me.cbFixBreite.Text = "Feste Breite"
        '
        'cbNoPrn
        '
        Me.cbNoPrn.Location = New System.Drawing.Point(12, 124)
        Me.cbNoPrn.Name = "cbNoPrn"
        Me.cbNoPrn.Size = New System.Drawing.Size(300, 20)
        Me.cbNoPrn.TabIndex = 6
        Me.cbNoPrn.Text = "Nicht drucken"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(12, 156)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(92, 24)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "Übernehmen"
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Location = New System.Drawing.Point(224, 156)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(92, 24)
        Me.btnAbbruch.TabIndex = 8
        Me.btnAbbruch.Text = "Abbrechen"
        '
        'frmZonenPropertys
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(328, 190)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cbNoPrn)
        Me.Controls.Add(Me.cbFixBreite)
        Me.Controls.Add(Me.cbFrame)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lblColor)
        Me.Controls.Add(Me.cbZonenTyp)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmZonenPropertys"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Eigenschaften der Zone einstellen"
        Me.ResumeLayout(False)

    End Sub
End Class
