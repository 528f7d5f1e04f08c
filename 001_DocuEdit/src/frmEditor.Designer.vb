Partial Class frmEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents pnlSeite2 As System.Windows.Forms.Panel
    Friend WithEvents pnlSeite1 As System.Windows.Forms.Panel
    Friend WithEvents pbLinealTop As System.Windows.Forms.PictureBox
    Friend WithEvents pbLinealLeft As System.Windows.Forms.PictureBox
    Friend WithEvents tp1 As System.Windows.Forms.TabPage
    Friend WithEvents tp2 As System.Windows.Forms.TabPage
    Friend WithEvents ilDocuEditor As System.Windows.Forms.ImageList
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents txtBeschreibung As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblDocutyp As System.Windows.Forms.Label
    Friend WithEvents pnlHightCtrl As System.Windows.Forms.Panel
    Friend WithEvents pb1 As System.Windows.Forms.PictureBox
    Friend WithEvents pb2 As System.Windows.Forms.PictureBox
    Friend WithEvents pb3 As System.Windows.Forms.PictureBox
    Friend WithEvents pb5 As System.Windows.Forms.PictureBox
    Friend WithEvents pb4 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbZoom As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents gbx As System.Windows.Forms.Label
    Friend WithEvents lblZoHoch As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents lblZoBreit As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblZoLeft As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblZoTop As System.Windows.Forms.Label
    Friend WithEvents pnlVariablen As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cbbVariablenGruppe As System.Windows.Forms.ComboBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents lblZeile As System.Windows.Forms.Label
    Friend WithEvents lblZoFont As System.Windows.Forms.Label
    Friend WithEvents lblFontSize As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblBewegenText As System.Windows.Forms.Label
    Friend WithEvents lblDoppelklick As System.Windows.Forms.Label

    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmEditor))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tp1 = New System.Windows.Forms.TabPage()
        Me.pnlSeite1 = New System.Windows.Forms.Panel()
        Me.tp2 = New System.Windows.Forms.TabPage()
        Me.pnlSeite2 = New System.Windows.Forms.Panel()
        Me.pbLinealTop = New System.Windows.Forms.PictureBox()
        Me.pbLinealLeft = New System.Windows.Forms.PictureBox()
        Me.ilDocuEditor = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.txtBeschreibung = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblDocutyp = New System.Windows.Forms.Label()
        Me.pnlHightCtrl = New System.Windows.Forms.Panel()
        Me.pb4 = New System.Windows.Forms.PictureBox()
        Me.pb5 = New System.Windows.Forms.PictureBox()
        Me.pb3 = New System.Windows.Forms.PictureBox()
        Me.pb2 = New System.Windows.Forms.PictureBox()
        Me.pb1 = New System.Windows.Forms.PictureBox()
        Me.cbZoom = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblZoFont = New System.Windows.Forms.Label()
        Me.lblFontSize = New System.Windows.Forms.Label()
        Me.lblZoHoch = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.lblZoBreit = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblZoLeft = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblZoTop = New System.Windows.Forms.Label()
        Me.lblZeile = New System.Windows.Forms.Label()
        Me.gbx = New System.Windows.Forms.Label()
        Me.pnlVariablen = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cbbVariablenGruppe = New System.Windows.Forms.ComboBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblBewegenText = New System.Windows.Forms.Label()
        Me.lblDoppelklick = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.tp1.SuspendLayout()
        Me.tp2.SuspendLayout()
        Me.pnlHightCtrl.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlVariablen.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Alignment = System.Windows.Forms.TabAlignment.Right
        Me.TabControl1.Controls.Add(Me.tp1)
        Me.TabControl1.Controls.Add(Me.tp2)
        Me.TabControl1.Location = New System.Drawing.Point(208, 88)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(500, 612)
        Me.TabControl1.TabIndex = 0
        '
        'tp1
        '
        Me.tp1.BackColor = System.Drawing.Color.White
        Me.tp1.Controls.Add(Me.pnlSeite1)
        Me.tp1.Location = New System.Drawing.Point(4, 4)
        Me.tp1.Name = "tp1"
        Me.tp1.Size = New System.Drawing.Size(473, 604)
        Me.tp1.TabIndex = 0
        Me.tp1.Text = "Erste Seite"
        '
        'pnlSeite1
        '
        Me.pnlSeite1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlSeite1.Location = New System.Drawing.Point(18, 18)
        Me.pnlSeite1.Name = "pnlSeite1"
        Me.pnlSeite1.Size = New System.Drawing.Size(434, 568)
        Me.pnlSeite1.TabIndex = 1
        '
        'tp2
        '
        Me.tp2.BackColor = System.Drawing.Color.White
        Me.tp2.Controls.Add(Me.pnlSeite2)
        Me.tp2.Location = New System.Drawing.Point(4, 4)
        Me.tp2.Name = "tp2"
        Me.tp2.Size = New System.Drawing.Size(473, 604)
        Me.tp2.TabIndex = 1
        Me.tp2.Text = "Folgeseiten"
        '
        'pnlSeite2
        '
        Me.pnlSeite2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlSeite2.Location = New System.Drawing.Point(20, 20)
        Me.pnlSeite2.Name = "pnlSeite2"
        Me.pnlSeite2.Size = New System.Drawing.Size(428, 568)
        Me.pnlSeite2.TabIndex = 0
        '
        'pbLinealTop
        '
        Me.pbLinealTop.BackColor = System.Drawing.Color.Gold
        Me.pbLinealTop.Location = New System.Drawing.Point(208, 72)
        Me.pbLinealTop.Name = "pbLinealTop"
        Me.pbLinealTop.Size = New System.Drawing.Size(500, 16)
        Me.pbLinealTop.TabIndex = 6
        Me.pbLinealTop.TabStop = False
        '
        'pbLinealLeft
        '
        Me.pbLinealLeft.BackColor = System.Drawing.Color.Gold
        Me.pbLinealLeft.Location = New System.Drawing.Point(188, 92)
        Me.pbLinealLeft.Name = "pbLinealLeft"
        Me.pbLinealLeft.Size = New System.Drawing.Size(20, 604)
        Me.pbLinealLeft.TabIndex = 5
        Me.pbLinealLeft.TabStop = False
        '
        'ilDocuEditor
        '
        Me.ilDocuEditor.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilDocuEditor.ImageStream = CType(resources.GetObject("ilDocuEditor.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilDocuEditor.TransparentColor = System.Drawing.Color.Transparent
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ilDocuEditor
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(892, 42)
        Me.ToolBar1.TabIndex = 12
        '
        'txtBeschreibung
        '
        Me.txtBeschreibung.Location = New System.Drawing.Point(508, 48)
        Me.txtBeschreibung.MaxLength = 50
        Me.txtBeschreibung.Name = "txtBeschreibung"
        Me.txtBeschreibung.Size = New System.Drawing.Size(272, 20)
        Me.txtBeschreibung.TabIndex = 27
        Me.txtBeschreibung.Text = ""
        '
        'Label6
        '
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label6.Location = New System.Drawing.Point(392, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 20)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Beschreibung:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label2.Location = New System.Drawing.Point(144, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(116, 20)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "Dokumententyp:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDocutyp
        '
        Me.lblDocutyp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDocutyp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDocutyp.Location = New System.Drawing.Point(264, 48)
        Me.lblDocutyp.Name = "lblDocutyp"
        Me.lblDocutyp.Size = New System.Drawing.Size(120, 20)
        Me.lblDocutyp.TabIndex = 24
        Me.lblDocutyp.Tag = "NOMULT"
        Me.lblDocutyp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlHightCtrl
        '
        Me.pnlHightCtrl.BackColor = System.Drawing.Color.Transparent
        Me.pnlHightCtrl.Controls.Add(Me.pb4)
        Me.pnlHightCtrl.Controls.Add(Me.pb5)
        Me.pnlHightCtrl.Controls.Add(Me.pb3)
        Me.pnlHightCtrl.Controls.Add(Me.pb2)
        Me.pnlHightCtrl.Controls.Add(Me.pb1)
        Me.pnlHightCtrl.Location = New System.Drawing.Point(168, 92)
        Me.pnlHightCtrl.Name = "pnlHightCtrl"
        Me.pnlHightCtrl.Size = New System.Drawing.Size(16, 604)
        Me.pnlHightCtrl.TabIndex = 28
        '
        'pb4
        '
        Me.pb4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pb4.BackColor = System.Drawing.Color.Brown
        Me.pb4.Cursor = System.Windows.Forms.Cursors.NoMoveVert
        Me.pb4.Location = New System.Drawing.Point(0, 301)
        Me.pb4.Name = "pb4"
        Me.pb4.Size = New System.Drawing.Size(16, 3)
        Me.pb4.TabIndex = 9
        Me.pb4.TabStop = False
        Me.pb4.Visible = False
        '
        'pb5
        '
        Me.pb5.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pb5.BackColor = System.Drawing.Color.Brown
        Me.pb5.Cursor = System.Windows.Forms.Cursors.NoMoveVert
        Me.pb5.Location = New System.Drawing.Point(0, 404)
        Me.pb5.Name = "pb5"
        Me.pb5.Size = New System.Drawing.Size(16, 3)
        Me.pb5.TabIndex = 8
        Me.pb5.TabStop = False
        Me.pb5.Visible = False
        '
        'pb3
        '
        Me.pb3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pb3.BackColor = System.Drawing.Color.Brown
        Me.pb3.Cursor = System.Windows.Forms.Cursors.NoMoveVert
        Me.pb3.Location = New System.Drawing.Point(0, 268)
        Me.pb3.Name = "pb3"
        Me.pb3.Size = New System.Drawing.Size(16, 3)
        Me.pb3.TabIndex = 7
        Me.pb3.TabStop = False
        Me.pb3.Visible = False
        '
        'pb2
        '
        Me.pb2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pb2.BackColor = System.Drawing.Color.Brown
        Me.pb2.Cursor = System.Windows.Forms.Cursors.NoMoveVert
        Me.pb2.Location = New System.Drawing.Point(0, 196)
        Me.pb2.Name = "pb2"
        Me.pb2.Size = New System.Drawing.Size(16, 3)
        Me.pb2.TabIndex = 6
        Me.pb2.TabStop = False
        Me.pb2.Visible = False
        '
        'pb1
        '
        Me.pb1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pb1.BackColor = System.Drawing.Color.Brown
        Me.pb1.Cursor = System.Windows.Forms.Cursors.NoMoveVert
        Me.pb1.Location = New System.Drawing.Point(0, 112)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(16, 3)
        Me.pb1.TabIndex = 5
        Me.pb1.TabStop = False
        Me.pb1.Visible = False
        '
        'cbZoom
        '
        Me.cbZoom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbZoom.Items.AddRange(New Object() {"50%", "75%", "100%", "125", "150%", "200%"})
        Me.cbZoom.Location = New System.Drawing.Point(68, 48)
        Me.cbZoom.Name = "cbZoom"
        Me.cbZoom.Size = New System.Drawing.Size(68, 21)
        Me.cbZoom.TabIndex = 29
        Me.cbZoom.TabStop = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Ansicht"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblZoFont)
        Me.GroupBox1.Controls.Add(Me.lblFontSize)
        Me.GroupBox1.Controls.Add(Me.lblZoHoch)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.lblZoBreit)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.lblZoLeft)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.lblZoTop)
        Me.GroupBox1.Controls.Add(Me.lblZeile)
        Me.GroupBox1.Controls.Add(Me.gbx)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 84)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(168, 124)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Positionen"
        '
        'lblZoFont
        '
        Me.lblZoFont.Location = New System.Drawing.Point(112, 104)
        Me.lblZoFont.Name = "lblZoFont"
        Me.lblZoFont.Size = New System.Drawing.Size(52, 16)
        Me.lblZoFont.TabIndex = 38
        Me.lblZoFont.Tag = "NOMULT"
        Me.lblZoFont.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFontSize
        '
        Me.lblFontSize.Location = New System.Drawing.Point(8, 104)
        Me.lblFontSize.Name = "lblFontSize"
        Me.lblFontSize.Size = New System.Drawing.Size(96, 16)
        Me.lblFontSize.TabIndex = 37
        Me.lblFontSize.Text = "Schriftgröße"
        '
        'lblZoHoch
        '
        Me.lblZoHoch.Location = New System.Drawing.Point(112, 56)
        Me.lblZoHoch.Name = "lblZoHoch"
        Me.lblZoHoch.Size = New System.Drawing.Size(52, 16)
        Me.lblZoHoch.TabIndex = 36
        Me.lblZoHoch.Tag = "NOMULT"
        Me.lblZoHoch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(8, 56)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(96, 16)
        Me.Label19.TabIndex = 35
        Me.Label19.Text = "Höhe"
        '
        'lblZoBreit
        '
        Me.lblZoBreit.Location = New System.Drawing.Point(112, 40)
        Me.lblZoBreit.Name = "lblZoBreit"
        Me.lblZoBreit.Size = New System.Drawing.Size(52, 16)
        Me.lblZoBreit.TabIndex = 34
        Me.lblZoBreit.Tag = "NOMULT"
        Me.lblZoBreit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 40)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(96, 16)
        Me.Label13.TabIndex = 33
        Me.Label13.Text = "Breite"
        '
        'lblZoLeft
        '
        Me.lblZoLeft.Location = New System.Drawing.Point(112, 88)
        Me.lblZoLeft.Name = "lblZoLeft"
        Me.lblZoLeft.Size = New System.Drawing.Size(52, 16)
        Me.lblZoLeft.TabIndex = 32
        Me.lblZoLeft.Tag = "NOMULT"
        Me.lblZoLeft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(8, 88)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(96, 16)
        Me.Label15.TabIndex = 31
        Me.Label15.Text = "Spalte"
        '
        'lblZoTop
        '
        Me.lblZoTop.Location = New System.Drawing.Point(112, 72)
        Me.lblZoTop.Name = "lblZoTop"
        Me.lblZoTop.Size = New System.Drawing.Size(52, 16)
        Me.lblZoTop.TabIndex = 30
        Me.lblZoTop.Tag = "NOMULT"
        Me.lblZoTop.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblZeile
        '
        Me.lblZeile.Location = New System.Drawing.Point(8, 72)
        Me.lblZeile.Name = "lblZeile"
        Me.lblZeile.Size = New System.Drawing.Size(96, 16)
        Me.lblZeile.TabIndex = 29
        Me.lblZeile.Text = "Zeile"
        '
        'gbx
        '
        Me.gbx.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.gbx.Location = New System.Drawing.Point(4, 20)
        Me.gbx.Name = "gbx"
        Me.gbx.Size = New System.Drawing.Size(160, 16)
        Me.gbx.TabIndex = 2
        Me.gbx.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlVariablen
        '
        Me.pnlVariablen.Controls.Add(Me.Label9)
        Me.pnlVariablen.Controls.Add(Me.Label8)
        Me.pnlVariablen.Controls.Add(Me.cbbVariablenGruppe)
        Me.pnlVariablen.Controls.Add(Me.ListBox1)
        Me.pnlVariablen.Location = New System.Drawing.Point(4, 264)
        Me.pnlVariablen.Name = "pnlVariablen"
        Me.pnlVariablen.Size = New System.Drawing.Size(168, 272)
        Me.pnlVariablen.TabIndex = 32
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(156, 16)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "Variablen"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 4)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(156, 16)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "Variablengruppe"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbbVariablenGruppe
        '
        Me.cbbVariablenGruppe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbbVariablenGruppe.Location = New System.Drawing.Point(4, 20)
        Me.cbbVariablenGruppe.Name = "cbbVariablenGruppe"
        Me.cbbVariablenGruppe.Size = New System.Drawing.Size(160, 21)
        Me.cbbVariablenGruppe.TabIndex = 27
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(4, 68)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(160, 199)
        Me.ListBox1.TabIndex = 26
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 212)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 52)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "Markierte Variable mit Doppelklick in die Textbox übertragen."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(0, 540)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(164, 56)
        Me.Label4.TabIndex = 35
        Me.Label4.Text = "Ein Doppelkick in die Zone oder in ein Druckobjekt schaltet den Bewegungsmodus ei" & _
        "n"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBewegenText
        '
        Me.lblBewegenText.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBewegenText.ForeColor = System.Drawing.Color.Red
        Me.lblBewegenText.Location = New System.Drawing.Point(0, 664)
        Me.lblBewegenText.Name = "lblBewegenText"
        Me.lblBewegenText.Size = New System.Drawing.Size(164, 80)
        Me.lblBewegenText.TabIndex = 36
        Me.lblBewegenText.Text = "Mit den Pfeiltasten können die Objekte bewegt werden. Strg+Pfeiltasten verkleiner" & _
        "t, Strg+Shift+Pfeiltasten vergrößert die Objekte."
        Me.lblBewegenText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblBewegenText.Visible = False
        '
        'lblDoppelklick
        '
        Me.lblDoppelklick.ForeColor = System.Drawing.Color.Blue
        Me.lblDoppelklick.Location = New System.Drawing.Point(0, 600)
        Me.lblDoppelklick.Name = "lblDoppelklick"
        Me.lblDoppelklick.Size = New System.Drawing.Size(164, 60)
        Me.lblDoppelklick.TabIndex = 37
        Me.lblDoppelklick.Text = "Die rechte Maustaste öffnet das Menü zum bearbeiten der Zonen- oder Objekteigensc" & _
        "haften."
        Me.lblDoppelklick.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmEditor
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(892, 766)
        Me.Controls.Add(Me.lblDoppelklick)
        Me.Controls.Add(Me.lblBewegenText)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.pnlVariablen)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbZoom)
        Me.Controls.Add(Me.pnlHightCtrl)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.pbLinealTop)
        Me.Controls.Add(Me.pbLinealLeft)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtBeschreibung)
        Me.Controls.Add(Me.lblDocutyp)
        Me.Controls.Add(Me.Label6)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmEditor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Dokumenten Editor"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.TabControl1.ResumeLayout(False)
        Me.tp1.ResumeLayout(False)
        Me.tp2.ResumeLayout(False)
        Me.pnlHightCtrl.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.pnlVariablen.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
