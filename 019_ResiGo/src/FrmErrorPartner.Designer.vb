<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmErrorPartner
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtMeldung As System.Windows.Forms.TextBox
    Friend WithEvents btmSenden As System.Windows.Forms.Button
    Friend WithEvents btmDrucken As System.Windows.Forms.Button
    Friend WithEvents btmIgnore As System.Windows.Forms.Button
    Friend WithEvents btmBeneden As System.Windows.Forms.Button
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents txtKommentar As System.Windows.Forms.TextBox
    Friend WithEvents lblHinweis As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btmSenden = New System.Windows.Forms.Button()
        Me.btmDrucken = New System.Windows.Forms.Button()
        Me.btmIgnore = New System.Windows.Forms.Button()
        Me.txtMeldung = New System.Windows.Forms.TextBox()
        Me.btmBeneden = New System.Windows.Forms.Button()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.lbl2 = New System.Windows.Forms.Label()
        Me.txtKommentar = New System.Windows.Forms.TextBox()
        Me.lblHinweis = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btmSenden
        '
        Me.btmSenden.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btmSenden.Location = New System.Drawing.Point(516, 400)
        Me.btmSenden.Name = "btmSenden"
        Me.btmSenden.Size = New System.Drawing.Size(160, 48)
        Me.btmSenden.TabIndex = 5
        Me.btmSenden.Tag = "NOMULT"
        '
        'btmDrucken
        '
        Me.btmDrucken.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btmDrucken.Location = New System.Drawing.Point(352, 400)
        Me.btmDrucken.Name = "btmDrucken"
        Me.btmDrucken.Size = New System.Drawing.Size(160, 48)
        Me.btmDrucken.TabIndex = 6
        Me.btmDrucken.Tag = "NOMULT"
        Me.btmDrucken.Visible = False
        '
        'btmIgnore
        '
        Me.btmIgnore.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btmIgnore.Location = New System.Drawing.Point(4, 400)
        Me.btmIgnore.Name = "btmIgnore"
        Me.btmIgnore.Size = New System.Drawing.Size(160, 48)
        Me.btmIgnore.TabIndex = 8
        Me.btmIgnore.Tag = "NOMULT"
        '
        'txtMeldung
        '
        Me.txtMeldung.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMeldung.Location = New System.Drawing.Point(0, 76)
        Me.txtMeldung.Multiline = True
        Me.txtMeldung.Name = "txtMeldung"
        Me.txtMeldung.ReadOnly = True
        Me.txtMeldung.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtMeldung.Size = New System.Drawing.Size(680, 216)
        Me.txtMeldung.TabIndex = 2
        Me.txtMeldung.Text = ""
        '
        'btmBeneden
        '
        Me.btmBeneden.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btmBeneden.Location = New System.Drawing.Point(168, 400)
        Me.btmBeneden.Name = "btmBeneden"
        Me.btmBeneden.Size = New System.Drawing.Size(160, 48)
        Me.btmBeneden.TabIndex = 7
        Me.btmBeneden.Tag = "NOMULT"
        '
        'lbl1
        '
        Me.lbl1.BackColor = System.Drawing.Color.Gold
        Me.lbl1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lbl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl1.ForeColor = System.Drawing.Color.Tomato
        Me.lbl1.Location = New System.Drawing.Point(0, 0)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(680, 36)
        Me.lbl1.TabIndex = 0
        Me.lbl1.Tag = "NOMULT"
        Me.lbl1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl1.UseMnemonic = False
        '
        'lbl2
        '
        Me.lbl2.BackColor = System.Drawing.Color.Gold
        Me.lbl2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lbl2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl2.ForeColor = System.Drawing.Color.Tomato
        Me.lbl2.Location = New System.Drawing.Point(0, 36)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(680, 36)
        Me.lbl2.TabIndex = 1
        Me.lbl2.Tag = "NOMULT"
        Me.lbl2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl2.UseMnemonic = False
        '
        'txtKommentar
        '
        Me.txtKommentar.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtKommentar.Location = New System.Drawing.Point(0, 324)
        Me.txtKommentar.Multiline = True
        Me.txtKommentar.Name = "txtKommentar"
        Me.txtKommentar.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtKommentar.Size = New System.Drawing.Size(680, 68)
        Me.txtKommentar.TabIndex = 4
        Me.txtKommentar.Text = ""
        '
        'lblHinweis
        '
        Me.lblHinweis.Location = New System.Drawing.Point(4, 296)
        Me.lblHinweis.Name = "lblHinweis"
        Me.lblHinweis.Size = New System.Drawing.Size(676, 28)
        Me.lblHinweis.TabIndex = 3
        Me.lblHinweis.Tag = "NOMULT"
        Me.lblHinweis.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmErrorPartner
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(680, 454)
        Me.Controls.Add(Me.lblHinweis)
        Me.Controls.Add(Me.txtKommentar)
        Me.Controls.Add(Me.lbl2)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.btmBeneden)
        Me.Controls.Add(Me.btmSenden)
        Me.Controls.Add(Me.btmDrucken)
        Me.Controls.Add(Me.btmIgnore)
        Me.Controls.Add(Me.txtMeldung)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.Name = "FrmErrorPartner"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
