<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmErrorPartner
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

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.   
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblHinweis = New System.Windows.Forms.Label
        Me.txtKommentar = New System.Windows.Forms.TextBox
        Me.lbl2 = New System.Windows.Forms.Label
        Me.lbl1 = New System.Windows.Forms.Label
        Me.btmBeneden = New System.Windows.Forms.Button
        Me.btmSenden = New System.Windows.Forms.Button
        Me.btmDrucken = New System.Windows.Forms.Button
        Me.txtMeldung = New System.Windows.Forms.TextBox
        Me.lblEmail = New System.Windows.Forms.Label
        Me.btEmail = New System.Windows.Forms.TextBox
        Me.btmIgnore = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblHinweis
        '
        Me.lblHinweis.Location = New System.Drawing.Point(-1, 170)
        Me.lblHinweis.Name = "lblHinweis"
        Me.lblHinweis.Size = New System.Drawing.Size(558, 28)
        Me.lblHinweis.TabIndex = 12
        Me.lblHinweis.Tag = "NOMULT"
        Me.lblHinweis.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtKommentar
        '
        Me.txtKommentar.Location = New System.Drawing.Point(-1, 198)
        Me.txtKommentar.Multiline = True
        Me.txtKommentar.Name = "txtKommentar"
        Me.txtKommentar.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtKommentar.Size = New System.Drawing.Size(558, 59)
        Me.txtKommentar.TabIndex = 13
        '
        'lbl2
        '
        Me.lbl2.BackColor = System.Drawing.Color.LightYellow
        Me.lbl2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lbl2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl2.ForeColor = System.Drawing.Color.Tomato
        Me.lbl2.Location = New System.Drawing.Point(-1, 35)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(558, 36)
        Me.lbl2.TabIndex = 10
        Me.lbl2.Tag = "NOMULT"
        Me.lbl2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl2.UseMnemonic = False
        '
        'lbl1
        '
        Me.lbl1.BackColor = System.Drawing.Color.LightYellow
        Me.lbl1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lbl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl1.ForeColor = System.Drawing.Color.Tomato
        Me.lbl1.Location = New System.Drawing.Point(-1, -1)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(558, 36)
        Me.lbl1.TabIndex = 9
        Me.lbl1.Tag = "NOMULT"
        Me.lbl1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl1.UseMnemonic = False
        '
        'btmBeneden
        '
        Me.btmBeneden.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btmBeneden.Location = New System.Drawing.Point(12, 288)
        Me.btmBeneden.Name = "btmBeneden"
        Me.btmBeneden.Size = New System.Drawing.Size(139, 34)
        Me.btmBeneden.TabIndex = 16
        Me.btmBeneden.Tag = "NOMULT"
        '
        'btmSenden
        '
        Me.btmSenden.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btmSenden.Location = New System.Drawing.Point(405, 288)
        Me.btmSenden.Name = "btmSenden"
        Me.btmSenden.Size = New System.Drawing.Size(142, 34)
        Me.btmSenden.TabIndex = 14
        Me.btmSenden.Tag = "NOMULT"
        '
        'btmDrucken
        '
        Me.btmDrucken.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btmDrucken.Location = New System.Drawing.Point(208, 288)
        Me.btmDrucken.Name = "btmDrucken"
        Me.btmDrucken.Size = New System.Drawing.Size(153, 34)
        Me.btmDrucken.TabIndex = 15
        Me.btmDrucken.Tag = "NOMULT"
        '
        'txtMeldung
        '
        Me.txtMeldung.Location = New System.Drawing.Point(-1, 74)
        Me.txtMeldung.Multiline = True
        Me.txtMeldung.Name = "txtMeldung"
        Me.txtMeldung.ReadOnly = True
        Me.txtMeldung.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtMeldung.Size = New System.Drawing.Size(558, 93)
        Me.txtMeldung.TabIndex = 11
        '
        'lblEmail
        '
        Me.lblEmail.Location = New System.Drawing.Point(12, 264)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(152, 20)
        Me.lblEmail.TabIndex = 17
        Me.lblEmail.Tag = "NOMULT"
        '
        'btEmail
        '
        Me.btEmail.Location = New System.Drawing.Point(170, 264)
        Me.btEmail.Name = "btEmail"
        Me.btEmail.Size = New System.Drawing.Size(377, 20)
        Me.btEmail.TabIndex = 18
        '
        'btmIgnore
        '
        Me.btmIgnore.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btmIgnore.Location = New System.Drawing.Point(12, 328)
        Me.btmIgnore.Name = "btmIgnore"
        Me.btmIgnore.Size = New System.Drawing.Size(139, 34)
        Me.btmIgnore.TabIndex = 19
        Me.btmIgnore.Tag = "NOMULT"
        '
        'FrmErrorPartner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(559, 368)
        Me.Controls.Add(Me.btmIgnore)
        Me.Controls.Add(Me.btEmail)
        Me.Controls.Add(Me.lblEmail)
        Me.Controls.Add(Me.lblHinweis)
        Me.Controls.Add(Me.txtKommentar)
        Me.Controls.Add(Me.lbl2)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.btmBeneden)
        Me.Controls.Add(Me.btmSenden)
        Me.Controls.Add(Me.btmDrucken)
        Me.Controls.Add(Me.txtMeldung)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmErrorPartner"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Error message"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblHinweis As System.Windows.Forms.Label
    Friend WithEvents txtKommentar As System.Windows.Forms.TextBox
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents btmBeneden As System.Windows.Forms.Button
    Friend WithEvents btmSenden As System.Windows.Forms.Button
    Friend WithEvents btmDrucken As System.Windows.Forms.Button
    Friend WithEvents txtMeldung As System.Windows.Forms.TextBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents btEmail As System.Windows.Forms.TextBox
    Friend WithEvents btmIgnore As System.Windows.Forms.Button

End Class
