<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGutschrift
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGutschrift))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.rbDelete = New System.Windows.Forms.RadioButton
        Me.rbNeuKonto = New System.Windows.Forms.RadioButton
        Me.cbFussText = New System.Windows.Forms.ComboBox
        Me.comDruckLayout = New System.Windows.Forms.ComboBox
        Me.txtFusstext = New System.Windows.Forms.TextBox
        Me.tbFreitext = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblFussText = New System.Windows.Forms.Label
        Me.lblDrucklayout = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(422, 25)
        Me.ToolStrip1.TabIndex = 152
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'rbDelete
        '
        Me.rbDelete.Location = New System.Drawing.Point(8, 228)
        Me.rbDelete.Name = "rbDelete"
        Me.rbDelete.Size = New System.Drawing.Size(408, 28)
        Me.rbDelete.TabIndex = 151
        Me.rbDelete.Text = "Die Rechnung soll endgültig storniert werden"
        '
        'rbNeuKonto
        '
        Me.rbNeuKonto.Checked = True
        Me.rbNeuKonto.Location = New System.Drawing.Point(8, 188)
        Me.rbNeuKonto.Name = "rbNeuKonto"
        Me.rbNeuKonto.Size = New System.Drawing.Size(408, 28)
        Me.rbNeuKonto.TabIndex = 150
        Me.rbNeuKonto.TabStop = True
        Me.rbNeuKonto.Text = "Das Konto wird wieder geöffnet und kann erneut berechnet werden."
        '
        'cbFussText
        '
        Me.cbFussText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFussText.Location = New System.Drawing.Point(188, 93)
        Me.cbFussText.Name = "cbFussText"
        Me.cbFussText.Size = New System.Drawing.Size(228, 21)
        Me.cbFussText.TabIndex = 149
        '
        'comDruckLayout
        '
        Me.comDruckLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comDruckLayout.Location = New System.Drawing.Point(188, 65)
        Me.comDruckLayout.Name = "comDruckLayout"
        Me.comDruckLayout.Size = New System.Drawing.Size(228, 21)
        Me.comDruckLayout.TabIndex = 148
        '
        'txtFusstext
        '
        Me.txtFusstext.Location = New System.Drawing.Point(24, 152)
        Me.txtFusstext.Name = "txtFusstext"
        Me.txtFusstext.Size = New System.Drawing.Size(96, 20)
        Me.txtFusstext.TabIndex = 147
        Me.txtFusstext.Visible = False
        '
        'tbFreitext
        '
        Me.tbFreitext.Location = New System.Drawing.Point(188, 120)
        Me.tbFreitext.MaxLength = 255
        Me.tbFreitext.Multiline = True
        Me.tbFreitext.Name = "tbFreitext"
        Me.tbFreitext.Size = New System.Drawing.Size(228, 56)
        Me.tbFreitext.TabIndex = 146
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(4, 124)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(180, 16)
        Me.Label7.TabIndex = 145
        Me.Label7.Text = "Individueller Zusatztext"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFussText
        '
        Me.lblFussText.Location = New System.Drawing.Point(4, 93)
        Me.lblFussText.Name = "lblFussText"
        Me.lblFussText.Size = New System.Drawing.Size(180, 20)
        Me.lblFussText.TabIndex = 144
        Me.lblFussText.Text = "Fusstext"
        Me.lblFussText.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDrucklayout
        '
        Me.lblDrucklayout.Location = New System.Drawing.Point(4, 65)
        Me.lblDrucklayout.Name = "lblDrucklayout"
        Me.lblDrucklayout.Size = New System.Drawing.Size(180, 20)
        Me.lblDrucklayout.TabIndex = 143
        Me.lblDrucklayout.Text = "Drucklayout für diesen Beleg"
        Me.lblDrucklayout.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FrmGutschrift
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(422, 260)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.rbDelete)
        Me.Controls.Add(Me.rbNeuKonto)
        Me.Controls.Add(Me.cbFussText)
        Me.Controls.Add(Me.comDruckLayout)
        Me.Controls.Add(Me.txtFusstext)
        Me.Controls.Add(Me.tbFreitext)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblFussText)
        Me.Controls.Add(Me.lblDrucklayout)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmGutschrift"
        Me.Text = "Rechnungsgutschrift"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents rbDelete As System.Windows.Forms.RadioButton
    Friend WithEvents rbNeuKonto As System.Windows.Forms.RadioButton
    Friend WithEvents cbFussText As System.Windows.Forms.ComboBox
    Friend WithEvents comDruckLayout As System.Windows.Forms.ComboBox
    Friend WithEvents txtFusstext As System.Windows.Forms.TextBox
    Friend WithEvents tbFreitext As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblFussText As System.Windows.Forms.Label
    Friend WithEvents lblDrucklayout As System.Windows.Forms.Label
End Class
