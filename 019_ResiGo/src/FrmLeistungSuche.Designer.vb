Imports ResiGoConst


Partial Class FrmLeistungSuche
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    '[15.07.2005] Für Suche nach Leistung

    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents rbAlle As System.Windows.Forms.RadioButton
    Friend WithEvents btmUebernehmen As System.Windows.Forms.Button
    Friend WithEvents btmNeu As System.Windows.Forms.Button
    Friend WithEvents btmAbbrechen As System.Windows.Forms.Button
    Friend WithEvents tbHauptgruppe As System.Windows.Forms.TextBox
    Friend WithEvents tbBezeichnung As System.Windows.Forms.TextBox
    Friend WithEvents tbArtikel As System.Windows.Forms.TextBox
    Friend WithEvents rbBeverage As System.Windows.Forms.RadioButton
    Friend WithEvents rbFood As System.Windows.Forms.RadioButton
    Friend WithEvents rbLogis As System.Windows.Forms.RadioButton
    Friend WithEvents rbNonFood As System.Windows.Forms.RadioButton
    Friend WithEvents lblPauschalen As System.Windows.Forms.Label

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Das Folgende ist für den Windows Form-Designer erforderlich
    '_______________________________________________________________

    '   [15.07.2005] Suche nach Leistung
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmLeistungSuche))
        Me.tbHauptgruppe = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tbBezeichnung = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbArtikel = New System.Windows.Forms.TextBox()
        Me.rbBeverage = New System.Windows.Forms.RadioButton()
        Me.rbFood = New System.Windows.Forms.RadioButton()
        Me.rbAlle = New System.Windows.Forms.RadioButton()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.btmUebernehmen = New System.Windows.Forms.Button()
        Me.btmNeu = New System.Windows.Forms.Button()
        Me.btmAbbrechen = New System.Windows.Forms.Button()
        Me.rbLogis = New System.Windows.Forms.RadioButton()
        Me.rbNonFood = New System.Windows.Forms.RadioButton()
        Me.lblPauschalen = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'tbHauptgruppe
        '
        Me.tbHauptgruppe.Location = New System.Drawing.Point(466, 37)
        Me.tbHauptgruppe.MaxLength = 35
        Me.tbHauptgruppe.Name = "tbHauptgruppe"
        Me.tbHauptgruppe.Size = New System.Drawing.Size(201, 22)
        Me.tbHauptgruppe.TabIndex = 27
        Me.tbHauptgruppe.Tag = ""
        '
        'Label8
        '
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Location = New System.Drawing.Point(307, 42)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(154, 18)
        Me.Label8.TabIndex = 26
        Me.Label8.Text = "Hauptgruppe"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbBezeichnung
        '
        Me.tbBezeichnung.Location = New System.Drawing.Point(144, 65)
        Me.tbBezeichnung.MaxLength = 35
        Me.tbBezeichnung.Name = "tbBezeichnung"
        Me.tbBezeichnung.Size = New System.Drawing.Size(523, 22)
        Me.tbBezeichnung.TabIndex = 23
        Me.tbBezeichnung.Tag = ""
        '
        'Label6
        '
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Location = New System.Drawing.Point(5, 65)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(134, 18)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Rechnungstext"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(5, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(134, 18)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Artikel"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbArtikel
        '
        Me.tbArtikel.BackColor = System.Drawing.SystemColors.Window
        Me.tbArtikel.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbArtikel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbArtikel.Location = New System.Drawing.Point(144, 37)
        Me.tbArtikel.MaxLength = 10
        Me.tbArtikel.Name = "tbArtikel"
        Me.tbArtikel.Size = New System.Drawing.Size(130, 22)
        Me.tbArtikel.TabIndex = 19
        Me.tbArtikel.Tag = ""
        '
        'rbBeverage
        '
        Me.rbBeverage.Location = New System.Drawing.Point(422, 14)
        Me.rbBeverage.Name = "rbBeverage"
        Me.rbBeverage.Size = New System.Drawing.Size(125, 18)
        Me.rbBeverage.TabIndex = 34
        Me.rbBeverage.Text = "Getränke"
        '
        'rbFood
        '
        Me.rbFood.Location = New System.Drawing.Point(278, 14)
        Me.rbFood.Name = "rbFood"
        Me.rbFood.Size = New System.Drawing.Size(135, 18)
        Me.rbFood.TabIndex = 33
        Me.rbFood.Text = "Speisen"
        '
        'rbAlle
        '
        Me.rbAlle.Location = New System.Drawing.Point(5, 14)
        Me.rbAlle.Name = "rbAlle"
        Me.rbAlle.Size = New System.Drawing.Size(125, 18)
        Me.rbAlle.TabIndex = 32
        Me.rbAlle.Text = "Alle"
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(5, 92)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(554, 181)
        Me.ListView1.TabIndex = 36
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'btmUebernehmen
        '
        Me.btmUebernehmen.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btmUebernehmen.Location = New System.Drawing.Point(-46, 301)
        Me.btmUebernehmen.Name = "btmUebernehmen"
        Me.btmUebernehmen.Size = New System.Drawing.Size(115, 28)
        Me.btmUebernehmen.TabIndex = 37
        Me.btmUebernehmen.Text = "Übernehmen"
        '
        'btmNeu
        '
        Me.btmNeu.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btmNeu.Location = New System.Drawing.Point(184, 301)
        Me.btmNeu.Name = "btmNeu"
        Me.btmNeu.Size = New System.Drawing.Size(216, 28)
        Me.btmNeu.TabIndex = 38
        Me.btmNeu.Text = "Neue Suche"
        '
        'btmAbbrechen
        '
        Me.btmAbbrechen.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btmAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btmAbbrechen.Location = New System.Drawing.Point(496, 301)
        Me.btmAbbrechen.Name = "btmAbbrechen"
        Me.btmAbbrechen.Size = New System.Drawing.Size(115, 28)
        Me.btmAbbrechen.TabIndex = 39
        Me.btmAbbrechen.Text = "Abbrechen"
        '
        'rbLogis
        '
        Me.rbLogis.Location = New System.Drawing.Point(144, 14)
        Me.rbLogis.Name = "rbLogis"
        Me.rbLogis.Size = New System.Drawing.Size(125, 18)
        Me.rbLogis.TabIndex = 40
        Me.rbLogis.Text = "Logis"
        '
        'rbNonFood
        '
        Me.rbNonFood.Location = New System.Drawing.Point(557, 14)
        Me.rbNonFood.Name = "rbNonFood"
        Me.rbNonFood.Size = New System.Drawing.Size(115, 18)
        Me.rbNonFood.TabIndex = 35
        Me.rbNonFood.Text = "Sonstige"
        '
        'lblPauschalen
        '
        Me.lblPauschalen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPauschalen.Location = New System.Drawing.Point(5, 314)
        Me.lblPauschalen.Name = "lblPauschalen"
        Me.lblPauschalen.Size = New System.Drawing.Size(667, 18)
        Me.lblPauschalen.TabIndex = 41
        Me.lblPauschalen.Tag = "NOMULT"
        Me.lblPauschalen.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmLeistungSuche
        '
        Me.AcceptButton = Me.btmUebernehmen
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.CancelButton = Me.btmAbbrechen
        Me.ClientSize = New System.Drawing.Size(564, 336)
        Me.Controls.Add(Me.lblPauschalen)
        Me.Controls.Add(Me.rbLogis)
        Me.Controls.Add(Me.btmAbbrechen)
        Me.Controls.Add(Me.btmNeu)
        Me.Controls.Add(Me.btmUebernehmen)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.rbNonFood)
        Me.Controls.Add(Me.rbBeverage)
        Me.Controls.Add(Me.rbFood)
        Me.Controls.Add(Me.rbAlle)
        Me.Controls.Add(Me.tbHauptgruppe)
        Me.Controls.Add(Me.tbBezeichnung)
        Me.Controls.Add(Me.tbArtikel)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(571, 383)
        Me.Name = "FrmLeistungSuche"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Artikel/Leistung Suche"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
