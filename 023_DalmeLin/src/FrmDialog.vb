Partial Public Class FrmDialog
    Inherits System.Windows.Forms.Form

#Region " Vom Windows Form Designer generierter Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmDialog))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpKasse = New System.Windows.Forms.TabPage
        Me.TabControl2 = New System.Windows.Forms.TabControl
        Me.tpUni = New System.Windows.Forms.TabPage
        Me.lblStatus = New System.Windows.Forms.Label
        Me.gbUmsatz = New System.Windows.Forms.GroupBox
        Me.btnSuch = New System.Windows.Forms.Button
        Me.tbRT4 = New System.Windows.Forms.TextBox
        Me.tbRT3 = New System.Windows.Forms.TextBox
        Me.tbArt3 = New System.Windows.Forms.TextBox
        Me.tbRT2 = New System.Windows.Forms.TextBox
        Me.tbArt2 = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.tbRT1 = New System.Windows.Forms.TextBox
        Me.tbArt1 = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.tbKassenName = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.nudKasse = New System.Windows.Forms.NumericUpDown
        Me.Label14 = New System.Windows.Forms.Label
        Me.cbxUmsatz = New System.Windows.Forms.CheckBox
        Me.gbAuslage = New System.Windows.Forms.GroupBox
        Me.tb4 = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.tb3 = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.tb2 = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.tb1 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.nudIntervall = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cbxKassen = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbSendPfad = New System.Windows.Forms.TextBox
        Me.tbSendDateiNname = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.tpTelefon = New System.Windows.Forms.TabPage
        Me.lblStatusTelefon = New System.Windows.Forms.Label
        Me.tbTelDateiName = New System.Windows.Forms.TextBox
        Me.Label47 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.unBetragLen = New UniNum.UniNum
        Me.unBetragAB = New UniNum.UniNum
        Me.Label44 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.btnBuchartikel = New System.Windows.Forms.Button
        Me.tbBuchartikel = New System.Windows.Forms.TextBox
        Me.lblBuchArtikel = New System.Windows.Forms.Label
        Me.cbDauer = New System.Windows.Forms.CheckBox
        Me.unEndeSekundeLen = New UniNum.UniNum
        Me.unEndeSekundeAb = New UniNum.UniNum
        Me.unBeginnSekundeLen = New UniNum.UniNum
        Me.unBeginnSekundeAb = New UniNum.UniNum
        Me.Label46 = New System.Windows.Forms.Label
        Me.unEndeMinuteLen = New UniNum.UniNum
        Me.unEndeMinuteAb = New UniNum.UniNum
        Me.unBeginnMinuteLen = New UniNum.UniNum
        Me.unBeginnMinuteAb = New UniNum.UniNum
        Me.Label45 = New System.Windows.Forms.Label
        Me.lblGespraechsDauer = New System.Windows.Forms.Label
        Me.Label42 = New System.Windows.Forms.Label
        Me.unEndeStundeLen = New UniNum.UniNum
        Me.unEndeStundeAb = New UniNum.UniNum
        Me.unBeginnStundeLen = New UniNum.UniNum
        Me.unBeginnStundeAb = New UniNum.UniNum
        Me.Label43 = New System.Windows.Forms.Label
        Me.cbxDatum = New System.Windows.Forms.ComboBox
        Me.unDatumLen = New UniNum.UniNum
        Me.unDatumAb = New UniNum.UniNum
        Me.Label40 = New System.Windows.Forms.Label
        Me.unEinheitenLen = New UniNum.UniNum
        Me.unEinheitenAB = New UniNum.UniNum
        Me.Label41 = New System.Windows.Forms.Label
        Me.unRufnummerLen = New UniNum.UniNum
        Me.unRufnummerAb = New UniNum.UniNum
        Me.Label39 = New System.Windows.Forms.Label
        Me.unNebenstelleLen = New UniNum.UniNum
        Me.unNebenstelleAb = New UniNum.UniNum
        Me.Label38 = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.unEnde2 = New UniNum.UniNum
        Me.unEnde1 = New UniNum.UniNum
        Me.unStart2 = New UniNum.UniNum
        Me.unStart1 = New UniNum.UniNum
        Me.unSuchab = New UniNum.UniNum
        Me.Label33 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.cbxDTR = New System.Windows.Forms.ComboBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.cbxProtokoll = New System.Windows.Forms.ComboBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.cbxStopBits = New System.Windows.Forms.ComboBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.cbxBits = New System.Windows.Forms.ComboBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.cbxBaud = New System.Windows.Forms.ComboBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.cbxParitaet = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.cbxSchnittstelle = New System.Windows.Forms.ComboBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnMin = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.tpKasse.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.tpUni.SuspendLayout()
        Me.gbUmsatz.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nudKasse, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbAuslage.SuspendLayout()
        CType(Me.nudIntervall, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpTelefon.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tpKasse)
        Me.TabControl1.Controls.Add(Me.tpTelefon)
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(528, 420)
        Me.TabControl1.TabIndex = 0
        '
        'tpKasse
        '
        Me.tpKasse.Controls.Add(Me.TabControl2)
        Me.tpKasse.Location = New System.Drawing.Point(4, 22)
        Me.tpKasse.Name = "tpKasse"
        Me.tpKasse.Size = New System.Drawing.Size(520, 394)
        Me.tpKasse.TabIndex = 0
        Me.tpKasse.Text = "Kassenschnittstellen"
        '
        'TabControl2
        '
        Me.TabControl2.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.TabControl2.Controls.Add(Me.tpUni)
        Me.TabControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl2.Location = New System.Drawing.Point(0, 0)
        Me.TabControl2.Multiline = True
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(520, 394)
        Me.TabControl2.TabIndex = 0
        '
        'tpUni
        '
        Me.tpUni.Controls.Add(Me.lblStatus)
        Me.tpUni.Controls.Add(Me.gbUmsatz)
        Me.tpUni.Controls.Add(Me.GroupBox1)
        Me.tpUni.Controls.Add(Me.gbAuslage)
        Me.tpUni.Controls.Add(Me.Label7)
        Me.tpUni.Controls.Add(Me.nudIntervall)
        Me.tpUni.Controls.Add(Me.Label6)
        Me.tpUni.Controls.Add(Me.Label5)
        Me.tpUni.Controls.Add(Me.cbxKassen)
        Me.tpUni.Controls.Add(Me.Label2)
        Me.tpUni.Controls.Add(Me.Label1)
        Me.tpUni.Controls.Add(Me.tbSendPfad)
        Me.tpUni.Controls.Add(Me.tbSendDateiNname)
        Me.tpUni.Controls.Add(Me.Label4)
        Me.tpUni.Controls.Add(Me.Label3)
        Me.tpUni.Location = New System.Drawing.Point(23, 4)
        Me.tpUni.Name = "tpUni"
        Me.tpUni.Size = New System.Drawing.Size(493, 386)
        Me.tpUni.TabIndex = 0
        Me.tpUni.Text = "Universal"
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblStatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.DarkRed
        Me.lblStatus.Location = New System.Drawing.Point(4, 356)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(492, 24)
        Me.lblStatus.TabIndex = 99
        Me.lblStatus.Tag = "NOMULT"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbUmsatz
        '
        Me.gbUmsatz.BackColor = System.Drawing.Color.Transparent
        Me.gbUmsatz.Controls.Add(Me.btnSuch)
        Me.gbUmsatz.Controls.Add(Me.tbRT4)
        Me.gbUmsatz.Controls.Add(Me.tbRT3)
        Me.gbUmsatz.Controls.Add(Me.tbArt3)
        Me.gbUmsatz.Controls.Add(Me.tbRT2)
        Me.gbUmsatz.Controls.Add(Me.tbArt2)
        Me.gbUmsatz.Controls.Add(Me.Label20)
        Me.gbUmsatz.Controls.Add(Me.Label19)
        Me.gbUmsatz.Controls.Add(Me.tbRT1)
        Me.gbUmsatz.Controls.Add(Me.tbArt1)
        Me.gbUmsatz.Controls.Add(Me.Label15)
        Me.gbUmsatz.Controls.Add(Me.Label16)
        Me.gbUmsatz.Controls.Add(Me.Label17)
        Me.gbUmsatz.Controls.Add(Me.Label18)
        Me.gbUmsatz.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.gbUmsatz.ForeColor = System.Drawing.Color.Black
        Me.gbUmsatz.Location = New System.Drawing.Point(504, 76)
        Me.gbUmsatz.Name = "gbUmsatz"
        Me.gbUmsatz.Size = New System.Drawing.Size(485, 125)
        Me.gbUmsatz.TabIndex = 98
        Me.gbUmsatz.TabStop = False
        Me.gbUmsatz.Text = "Referenzartikel für Umsatzbuchung"
        Me.gbUmsatz.Visible = False
        '
        'btnSuch
        '
        Me.btnSuch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSuch.Image = CType(resources.GetObject("btnSuch.Image"), System.Drawing.Image)
        Me.btnSuch.Location = New System.Drawing.Point(100, 40)
        Me.btnSuch.Name = "btnSuch"
        Me.btnSuch.Size = New System.Drawing.Size(20, 20)
        Me.btnSuch.TabIndex = 82
        Me.btnSuch.Visible = False
        '
        'tbRT4
        '
        Me.tbRT4.Location = New System.Drawing.Point(212, 100)
        Me.tbRT4.MaxLength = 50
        Me.tbRT4.Name = "tbRT4"
        Me.tbRT4.Size = New System.Drawing.Size(268, 20)
        Me.tbRT4.TabIndex = 81
        Me.tbRT4.Text = ""
        '
        'tbRT3
        '
        Me.tbRT3.Location = New System.Drawing.Point(212, 80)
        Me.tbRT3.MaxLength = 50
        Me.tbRT3.Name = "tbRT3"
        Me.tbRT3.Size = New System.Drawing.Size(268, 20)
        Me.tbRT3.TabIndex = 79
        Me.tbRT3.Text = ""
        '
        'tbArt3
        '
        Me.tbArt3.Location = New System.Drawing.Point(120, 80)
        Me.tbArt3.MaxLength = 10
        Me.tbArt3.Name = "tbArt3"
        Me.tbArt3.Size = New System.Drawing.Size(75, 20)
        Me.tbArt3.TabIndex = 78
        Me.tbArt3.Text = ""
        '
        'tbRT2
        '
        Me.tbRT2.Location = New System.Drawing.Point(212, 60)
        Me.tbRT2.MaxLength = 50
        Me.tbRT2.Name = "tbRT2"
        Me.tbRT2.Size = New System.Drawing.Size(268, 20)
        Me.tbRT2.TabIndex = 77
        Me.tbRT2.Text = ""
        '
        'tbArt2
        '
        Me.tbArt2.Location = New System.Drawing.Point(120, 60)
        Me.tbArt2.MaxLength = 10
        Me.tbArt2.Name = "tbArt2"
        Me.tbArt2.Size = New System.Drawing.Size(75, 20)
        Me.tbArt2.TabIndex = 76
        Me.tbArt2.Text = ""
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label20.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label20.Location = New System.Drawing.Point(212, 24)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(268, 15)
        Me.Label20.TabIndex = 75
        Me.Label20.Text = "Rechnungstext"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label19.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label19.Location = New System.Drawing.Point(124, 24)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(76, 15)
        Me.Label19.TabIndex = 74
        Me.Label19.Text = "Artikel"
        '
        'tbRT1
        '
        Me.tbRT1.Location = New System.Drawing.Point(212, 40)
        Me.tbRT1.MaxLength = 50
        Me.tbRT1.Name = "tbRT1"
        Me.tbRT1.Size = New System.Drawing.Size(268, 20)
        Me.tbRT1.TabIndex = 73
        Me.tbRT1.Text = ""
        '
        'tbArt1
        '
        Me.tbArt1.Location = New System.Drawing.Point(120, 40)
        Me.tbArt1.MaxLength = 10
        Me.tbArt1.Name = "tbArt1"
        Me.tbArt1.Size = New System.Drawing.Size(75, 20)
        Me.tbArt1.TabIndex = 72
        Me.tbArt1.Text = ""
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label15.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label15.Location = New System.Drawing.Point(8, 104)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(200, 15)
        Me.Label15.TabIndex = 71
        Me.Label15.Text = "Gruppe 4 = Gastauslage"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label16.Location = New System.Drawing.Point(8, 84)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(92, 15)
        Me.Label16.TabIndex = 70
        Me.Label16.Text = "Gruppe 3"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label17.Location = New System.Drawing.Point(8, 64)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(92, 15)
        Me.Label17.TabIndex = 69
        Me.Label17.Text = "Gruppe 2"
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label18.Location = New System.Drawing.Point(8, 44)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(92, 15)
        Me.Label18.TabIndex = 68
        Me.Label18.Text = "Gruppe 1"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.tbKassenName)
        Me.GroupBox1.Controls.Add(Me.Label22)
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Controls.Add(Me.nudKasse)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.cbxUmsatz)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 112)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(485, 85)
        Me.GroupBox1.TabIndex = 97
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Kasse bestimmen"
        '
        'tbKassenName
        '
        Me.tbKassenName.Location = New System.Drawing.Point(116, 40)
        Me.tbKassenName.MaxLength = 19
        Me.tbKassenName.Name = "tbKassenName"
        Me.tbKassenName.Size = New System.Drawing.Size(240, 20)
        Me.tbKassenName.TabIndex = 87
        Me.tbKassenName.Text = ""
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label22.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label22.Location = New System.Drawing.Point(4, 44)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(110, 15)
        Me.Label22.TabIndex = 86
        Me.Label22.Text = "Kassenname"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label21.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.DarkRed
        Me.Label21.Location = New System.Drawing.Point(172, 24)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(310, 15)
        Me.Label21.TabIndex = 85
        Me.Label21.Text = "0 = Die Einstellung ist für alle Kassen gleich"
        '
        'nudKasse
        '
        Me.nudKasse.Location = New System.Drawing.Point(116, 20)
        Me.nudKasse.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nudKasse.Name = "nudKasse"
        Me.nudKasse.Size = New System.Drawing.Size(50, 20)
        Me.nudKasse.TabIndex = 84
        Me.nudKasse.Tag = "NOMULT"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label14.Location = New System.Drawing.Point(4, 24)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(110, 15)
        Me.Label14.TabIndex = 83
        Me.Label14.Text = "Kassennummer"
        '
        'cbxUmsatz
        '
        Me.cbxUmsatz.BackColor = System.Drawing.Color.Transparent
        Me.cbxUmsatz.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbxUmsatz.ForeColor = System.Drawing.Color.Black
        Me.cbxUmsatz.Location = New System.Drawing.Point(116, 64)
        Me.cbxUmsatz.Name = "cbxUmsatz"
        Me.cbxUmsatz.Size = New System.Drawing.Size(365, 18)
        Me.cbxUmsatz.TabIndex = 82
        Me.cbxUmsatz.Text = "Die Posten werden als Umsatz gebucht"
        '
        'gbAuslage
        '
        Me.gbAuslage.BackColor = System.Drawing.Color.Transparent
        Me.gbAuslage.Controls.Add(Me.tb4)
        Me.gbAuslage.Controls.Add(Me.Label13)
        Me.gbAuslage.Controls.Add(Me.tb3)
        Me.gbAuslage.Controls.Add(Me.Label12)
        Me.gbAuslage.Controls.Add(Me.tb2)
        Me.gbAuslage.Controls.Add(Me.Label11)
        Me.gbAuslage.Controls.Add(Me.tb1)
        Me.gbAuslage.Controls.Add(Me.Label9)
        Me.gbAuslage.Controls.Add(Me.Label8)
        Me.gbAuslage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.gbAuslage.ForeColor = System.Drawing.Color.Black
        Me.gbAuslage.Location = New System.Drawing.Point(4, 208)
        Me.gbAuslage.Name = "gbAuslage"
        Me.gbAuslage.Size = New System.Drawing.Size(485, 144)
        Me.gbAuslage.TabIndex = 96
        Me.gbAuslage.TabStop = False
        Me.gbAuslage.Text = "Einstellungen für die Kasse"
        '
        'tb4
        '
        Me.tb4.Location = New System.Drawing.Point(176, 116)
        Me.tb4.MaxLength = 30
        Me.tb4.Name = "tb4"
        Me.tb4.Size = New System.Drawing.Size(292, 20)
        Me.tb4.TabIndex = 68
        Me.tb4.Text = ""
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label13.Location = New System.Drawing.Point(8, 120)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(144, 15)
        Me.Label13.TabIndex = 67
        Me.Label13.Text = "Buchungsgruppe 4"
        '
        'tb3
        '
        Me.tb3.Location = New System.Drawing.Point(176, 92)
        Me.tb3.MaxLength = 30
        Me.tb3.Name = "tb3"
        Me.tb3.Size = New System.Drawing.Size(292, 20)
        Me.tb3.TabIndex = 66
        Me.tb3.Text = ""
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label12.Location = New System.Drawing.Point(8, 96)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(144, 15)
        Me.Label12.TabIndex = 65
        Me.Label12.Text = "Buchungsgruppe 3"
        '
        'tb2
        '
        Me.tb2.Location = New System.Drawing.Point(176, 68)
        Me.tb2.MaxLength = 30
        Me.tb2.Name = "tb2"
        Me.tb2.Size = New System.Drawing.Size(292, 20)
        Me.tb2.TabIndex = 64
        Me.tb2.Text = ""
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label11.Location = New System.Drawing.Point(8, 72)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(144, 15)
        Me.Label11.TabIndex = 63
        Me.Label11.Text = "Buchungsgruppe 2"
        '
        'tb1
        '
        Me.tb1.Location = New System.Drawing.Point(176, 44)
        Me.tb1.MaxLength = 30
        Me.tb1.Name = "tb1"
        Me.tb1.Size = New System.Drawing.Size(292, 20)
        Me.tb1.TabIndex = 62
        Me.tb1.Text = ""
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label9.Location = New System.Drawing.Point(176, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(292, 15)
        Me.Label9.TabIndex = 60
        Me.Label9.Text = "Rechnungstexte für Buchungsgruppe"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label8.Location = New System.Drawing.Point(8, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(144, 15)
        Me.Label8.TabIndex = 59
        Me.Label8.Text = "Buchungsgruppe 1"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label7.Location = New System.Drawing.Point(180, 88)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(124, 15)
        Me.Label7.TabIndex = 95
        Me.Label7.Text = "Sekunden"
        '
        'nudIntervall
        '
        Me.nudIntervall.Location = New System.Drawing.Point(124, 84)
        Me.nudIntervall.Name = "nudIntervall"
        Me.nudIntervall.Size = New System.Drawing.Size(50, 20)
        Me.nudIntervall.TabIndex = 94
        Me.nudIntervall.Tag = "NOMULT"
        Me.nudIntervall.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label6.Location = New System.Drawing.Point(12, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(110, 15)
        Me.Label6.TabIndex = 93
        Me.Label6.Text = "Intervall"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.DarkRed
        Me.Label5.Location = New System.Drawing.Point(320, 68)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(170, 30)
        Me.Label5.TabIndex = 92
        Me.Label5.Text = "Beachten Sie die Angaben des Kassenherstellers."
        '
        'cbxKassen
        '
        Me.cbxKassen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxKassen.Location = New System.Drawing.Point(124, 64)
        Me.cbxKassen.Name = "cbxKassen"
        Me.cbxKassen.Size = New System.Drawing.Size(190, 21)
        Me.cbxKassen.TabIndex = 91
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(12, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(110, 15)
        Me.Label2.TabIndex = 90
        Me.Label2.Text = "Kasse"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(12, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(480, 20)
        Me.Label1.TabIndex = 88
        Me.Label1.Text = "Kassenschnittstelle einrichten"
        '
        'tbSendPfad
        '
        Me.tbSendPfad.Location = New System.Drawing.Point(124, 44)
        Me.tbSendPfad.MaxLength = 255
        Me.tbSendPfad.Name = "tbSendPfad"
        Me.tbSendPfad.Size = New System.Drawing.Size(360, 20)
        Me.tbSendPfad.TabIndex = 87
        Me.tbSendPfad.Text = ""
        '
        'tbSendDateiNname
        '
        Me.tbSendDateiNname.Location = New System.Drawing.Point(124, 24)
        Me.tbSendDateiNname.MaxLength = 50
        Me.tbSendDateiNname.Name = "tbSendDateiNname"
        Me.tbSendDateiNname.Size = New System.Drawing.Size(190, 20)
        Me.tbSendDateiNname.TabIndex = 85
        Me.tbSendDateiNname.Text = ""
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label4.Location = New System.Drawing.Point(12, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(110, 15)
        Me.Label4.TabIndex = 86
        Me.Label4.Text = "Pfad"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(12, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(110, 15)
        Me.Label3.TabIndex = 84
        Me.Label3.Text = "Dateiname"
        '
        'tpTelefon
        '
        Me.tpTelefon.Controls.Add(Me.lblStatusTelefon)
        Me.tpTelefon.Controls.Add(Me.tbTelDateiName)
        Me.tpTelefon.Controls.Add(Me.Label47)
        Me.tpTelefon.Controls.Add(Me.GroupBox3)
        Me.tpTelefon.Controls.Add(Me.GroupBox2)
        Me.tpTelefon.Location = New System.Drawing.Point(4, 22)
        Me.tpTelefon.Name = "tpTelefon"
        Me.tpTelefon.Size = New System.Drawing.Size(520, 394)
        Me.tpTelefon.TabIndex = 1
        Me.tpTelefon.Text = "Telefonschnittstelle"
        '
        'lblStatusTelefon
        '
        Me.lblStatusTelefon.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatusTelefon.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblStatusTelefon.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatusTelefon.ForeColor = System.Drawing.Color.DarkRed
        Me.lblStatusTelefon.Location = New System.Drawing.Point(8, 368)
        Me.lblStatusTelefon.Name = "lblStatusTelefon"
        Me.lblStatusTelefon.Size = New System.Drawing.Size(512, 24)
        Me.lblStatusTelefon.TabIndex = 100
        Me.lblStatusTelefon.Tag = "NOMULT"
        Me.lblStatusTelefon.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbTelDateiName
        '
        Me.tbTelDateiName.Location = New System.Drawing.Point(236, 8)
        Me.tbTelDateiName.MaxLength = 255
        Me.tbTelDateiName.Name = "tbTelDateiName"
        Me.tbTelDateiName.Size = New System.Drawing.Size(284, 20)
        Me.tbTelDateiName.TabIndex = 0
        Me.tbTelDateiName.Text = ""
        '
        'Label47
        '
        Me.Label47.BackColor = System.Drawing.SystemColors.Control
        Me.Label47.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label47.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label47.Location = New System.Drawing.Point(8, 12)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(224, 15)
        Me.Label47.TabIndex = 1
        Me.Label47.Text = "Name und Pfad der Zwischendatei"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.unBetragLen)
        Me.GroupBox3.Controls.Add(Me.unBetragAB)
        Me.GroupBox3.Controls.Add(Me.Label44)
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Controls.Add(Me.btnBuchartikel)
        Me.GroupBox3.Controls.Add(Me.tbBuchartikel)
        Me.GroupBox3.Controls.Add(Me.lblBuchArtikel)
        Me.GroupBox3.Controls.Add(Me.cbDauer)
        Me.GroupBox3.Controls.Add(Me.unEndeSekundeLen)
        Me.GroupBox3.Controls.Add(Me.unEndeSekundeAb)
        Me.GroupBox3.Controls.Add(Me.unBeginnSekundeLen)
        Me.GroupBox3.Controls.Add(Me.unBeginnSekundeAb)
        Me.GroupBox3.Controls.Add(Me.Label46)
        Me.GroupBox3.Controls.Add(Me.unEndeMinuteLen)
        Me.GroupBox3.Controls.Add(Me.unEndeMinuteAb)
        Me.GroupBox3.Controls.Add(Me.unBeginnMinuteLen)
        Me.GroupBox3.Controls.Add(Me.unBeginnMinuteAb)
        Me.GroupBox3.Controls.Add(Me.Label45)
        Me.GroupBox3.Controls.Add(Me.lblGespraechsDauer)
        Me.GroupBox3.Controls.Add(Me.Label42)
        Me.GroupBox3.Controls.Add(Me.unEndeStundeLen)
        Me.GroupBox3.Controls.Add(Me.unEndeStundeAb)
        Me.GroupBox3.Controls.Add(Me.unBeginnStundeLen)
        Me.GroupBox3.Controls.Add(Me.unBeginnStundeAb)
        Me.GroupBox3.Controls.Add(Me.Label43)
        Me.GroupBox3.Controls.Add(Me.cbxDatum)
        Me.GroupBox3.Controls.Add(Me.unDatumLen)
        Me.GroupBox3.Controls.Add(Me.unDatumAb)
        Me.GroupBox3.Controls.Add(Me.Label40)
        Me.GroupBox3.Controls.Add(Me.unEinheitenLen)
        Me.GroupBox3.Controls.Add(Me.unEinheitenAB)
        Me.GroupBox3.Controls.Add(Me.Label41)
        Me.GroupBox3.Controls.Add(Me.unRufnummerLen)
        Me.GroupBox3.Controls.Add(Me.unRufnummerAb)
        Me.GroupBox3.Controls.Add(Me.Label39)
        Me.GroupBox3.Controls.Add(Me.unNebenstelleLen)
        Me.GroupBox3.Controls.Add(Me.unNebenstelleAb)
        Me.GroupBox3.Controls.Add(Me.Label38)
        Me.GroupBox3.Controls.Add(Me.Label36)
        Me.GroupBox3.Controls.Add(Me.Label37)
        Me.GroupBox3.Controls.Add(Me.Label35)
        Me.GroupBox3.Controls.Add(Me.Label34)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(4, 176)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(520, 188)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Datensatzaufbau"
        '
        'unBetragLen
        '
        Me.unBetragLen.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unBetragLen.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unBetragLen.FormatString = Nothing
        Me.unBetragLen.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unBetragLen.Location = New System.Drawing.Point(196, 76)
        Me.unBetragLen.MaxLength = 3
        Me.unBetragLen.Name = "unBetragLen"
        Me.unBetragLen.Size = New System.Drawing.Size(32, 20)
        Me.unBetragLen.TabIndex = 90
        Me.unBetragLen.Value = 0
        '
        'unBetragAB
        '
        Me.unBetragAB.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unBetragAB.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unBetragAB.FormatString = Nothing
        Me.unBetragAB.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unBetragAB.Location = New System.Drawing.Point(160, 76)
        Me.unBetragAB.MaxLength = 3
        Me.unBetragAB.Name = "unBetragAB"
        Me.unBetragAB.Size = New System.Drawing.Size(32, 20)
        Me.unBetragAB.TabIndex = 89
        Me.unBetragAB.Value = 0
        '
        'Label44
        '
        Me.Label44.BackColor = System.Drawing.SystemColors.Control
        Me.Label44.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label44.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label44.Location = New System.Drawing.Point(8, 80)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(148, 15)
        Me.Label44.TabIndex = 88
        Me.Label44.Text = "Gesamtpreis"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(236, 160)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(188, 24)
        Me.Button1.TabIndex = 87
        Me.Button1.Text = "Assistent starten"
        '
        'btnBuchartikel
        '
        Me.btnBuchartikel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBuchartikel.Image = CType(resources.GetObject("btnBuchartikel.Image"), System.Drawing.Image)
        Me.btnBuchartikel.Location = New System.Drawing.Point(408, 80)
        Me.btnBuchartikel.Name = "btnBuchartikel"
        Me.btnBuchartikel.Size = New System.Drawing.Size(20, 20)
        Me.btnBuchartikel.TabIndex = 86
        '
        'tbBuchartikel
        '
        Me.tbBuchartikel.Location = New System.Drawing.Point(432, 80)
        Me.tbBuchartikel.MaxLength = 10
        Me.tbBuchartikel.Name = "tbBuchartikel"
        Me.tbBuchartikel.Size = New System.Drawing.Size(80, 20)
        Me.tbBuchartikel.TabIndex = 85
        Me.tbBuchartikel.Text = ""
        '
        'lblBuchArtikel
        '
        Me.lblBuchArtikel.BackColor = System.Drawing.SystemColors.Control
        Me.lblBuchArtikel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBuchArtikel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBuchArtikel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblBuchArtikel.Location = New System.Drawing.Point(236, 84)
        Me.lblBuchArtikel.Name = "lblBuchArtikel"
        Me.lblBuchArtikel.Size = New System.Drawing.Size(168, 15)
        Me.lblBuchArtikel.TabIndex = 18
        Me.lblBuchArtikel.Text = "Buchartikel"
        Me.lblBuchArtikel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbDauer
        '
        Me.cbDauer.CheckAlign = System.Drawing.ContentAlignment.TopRight
        Me.cbDauer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbDauer.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.cbDauer.Location = New System.Drawing.Point(236, 124)
        Me.cbDauer.Name = "cbDauer"
        Me.cbDauer.Size = New System.Drawing.Size(188, 32)
        Me.cbDauer.TabIndex = 25
        Me.cbDauer.Text = "Die Gesprächsdauer wird übertragen."
        Me.cbDauer.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'unEndeSekundeLen
        '
        Me.unEndeSekundeLen.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unEndeSekundeLen.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unEndeSekundeLen.FormatString = Nothing
        Me.unEndeSekundeLen.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unEndeSekundeLen.Location = New System.Drawing.Point(480, 160)
        Me.unEndeSekundeLen.MaxLength = 3
        Me.unEndeSekundeLen.Name = "unEndeSekundeLen"
        Me.unEndeSekundeLen.Size = New System.Drawing.Size(32, 20)
        Me.unEndeSekundeLen.TabIndex = 37
        Me.unEndeSekundeLen.Value = 0
        '
        'unEndeSekundeAb
        '
        Me.unEndeSekundeAb.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unEndeSekundeAb.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unEndeSekundeAb.FormatString = Nothing
        Me.unEndeSekundeAb.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unEndeSekundeAb.Location = New System.Drawing.Point(432, 160)
        Me.unEndeSekundeAb.MaxLength = 3
        Me.unEndeSekundeAb.Name = "unEndeSekundeAb"
        Me.unEndeSekundeAb.Size = New System.Drawing.Size(32, 20)
        Me.unEndeSekundeAb.TabIndex = 36
        Me.unEndeSekundeAb.Value = 0
        '
        'unBeginnSekundeLen
        '
        Me.unBeginnSekundeLen.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unBeginnSekundeLen.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unBeginnSekundeLen.FormatString = Nothing
        Me.unBeginnSekundeLen.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unBeginnSekundeLen.Location = New System.Drawing.Point(196, 160)
        Me.unBeginnSekundeLen.MaxLength = 3
        Me.unBeginnSekundeLen.Name = "unBeginnSekundeLen"
        Me.unBeginnSekundeLen.Size = New System.Drawing.Size(32, 20)
        Me.unBeginnSekundeLen.TabIndex = 35
        Me.unBeginnSekundeLen.Value = 0
        '
        'unBeginnSekundeAb
        '
        Me.unBeginnSekundeAb.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unBeginnSekundeAb.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unBeginnSekundeAb.FormatString = Nothing
        Me.unBeginnSekundeAb.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unBeginnSekundeAb.Location = New System.Drawing.Point(148, 160)
        Me.unBeginnSekundeAb.MaxLength = 3
        Me.unBeginnSekundeAb.Name = "unBeginnSekundeAb"
        Me.unBeginnSekundeAb.Size = New System.Drawing.Size(32, 20)
        Me.unBeginnSekundeAb.TabIndex = 34
        Me.unBeginnSekundeAb.Value = 0
        '
        'Label46
        '
        Me.Label46.BackColor = System.Drawing.SystemColors.Control
        Me.Label46.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label46.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label46.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label46.Location = New System.Drawing.Point(8, 164)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(136, 15)
        Me.Label46.TabIndex = 33
        Me.Label46.Text = "Sekunde"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'unEndeMinuteLen
        '
        Me.unEndeMinuteLen.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unEndeMinuteLen.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unEndeMinuteLen.FormatString = Nothing
        Me.unEndeMinuteLen.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unEndeMinuteLen.Location = New System.Drawing.Point(480, 140)
        Me.unEndeMinuteLen.MaxLength = 3
        Me.unEndeMinuteLen.Name = "unEndeMinuteLen"
        Me.unEndeMinuteLen.Size = New System.Drawing.Size(32, 20)
        Me.unEndeMinuteLen.TabIndex = 32
        Me.unEndeMinuteLen.Value = 0
        '
        'unEndeMinuteAb
        '
        Me.unEndeMinuteAb.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unEndeMinuteAb.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unEndeMinuteAb.FormatString = Nothing
        Me.unEndeMinuteAb.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unEndeMinuteAb.Location = New System.Drawing.Point(432, 140)
        Me.unEndeMinuteAb.MaxLength = 3
        Me.unEndeMinuteAb.Name = "unEndeMinuteAb"
        Me.unEndeMinuteAb.Size = New System.Drawing.Size(32, 20)
        Me.unEndeMinuteAb.TabIndex = 31
        Me.unEndeMinuteAb.Value = 0
        '
        'unBeginnMinuteLen
        '
        Me.unBeginnMinuteLen.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unBeginnMinuteLen.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unBeginnMinuteLen.FormatString = Nothing
        Me.unBeginnMinuteLen.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unBeginnMinuteLen.Location = New System.Drawing.Point(196, 140)
        Me.unBeginnMinuteLen.MaxLength = 3
        Me.unBeginnMinuteLen.Name = "unBeginnMinuteLen"
        Me.unBeginnMinuteLen.Size = New System.Drawing.Size(32, 20)
        Me.unBeginnMinuteLen.TabIndex = 30
        Me.unBeginnMinuteLen.Value = 0
        '
        'unBeginnMinuteAb
        '
        Me.unBeginnMinuteAb.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unBeginnMinuteAb.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unBeginnMinuteAb.FormatString = Nothing
        Me.unBeginnMinuteAb.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unBeginnMinuteAb.Location = New System.Drawing.Point(148, 140)
        Me.unBeginnMinuteAb.MaxLength = 3
        Me.unBeginnMinuteAb.Name = "unBeginnMinuteAb"
        Me.unBeginnMinuteAb.Size = New System.Drawing.Size(32, 20)
        Me.unBeginnMinuteAb.TabIndex = 29
        Me.unBeginnMinuteAb.Value = 0
        '
        'Label45
        '
        Me.Label45.BackColor = System.Drawing.SystemColors.Control
        Me.Label45.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label45.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label45.Location = New System.Drawing.Point(8, 144)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(136, 15)
        Me.Label45.TabIndex = 28
        Me.Label45.Text = "Minute"
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblGespraechsDauer
        '
        Me.lblGespraechsDauer.BackColor = System.Drawing.SystemColors.Control
        Me.lblGespraechsDauer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblGespraechsDauer.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGespraechsDauer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblGespraechsDauer.Location = New System.Drawing.Point(236, 104)
        Me.lblGespraechsDauer.Name = "lblGespraechsDauer"
        Me.lblGespraechsDauer.Size = New System.Drawing.Size(276, 15)
        Me.lblGespraechsDauer.TabIndex = 21
        Me.lblGespraechsDauer.Tag = "NOMULT"
        Me.lblGespraechsDauer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label42
        '
        Me.Label42.BackColor = System.Drawing.SystemColors.Control
        Me.Label42.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label42.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label42.Location = New System.Drawing.Point(8, 104)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(220, 15)
        Me.Label42.TabIndex = 20
        Me.Label42.Text = "Gesprächsbeginn:"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'unEndeStundeLen
        '
        Me.unEndeStundeLen.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unEndeStundeLen.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unEndeStundeLen.FormatString = Nothing
        Me.unEndeStundeLen.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unEndeStundeLen.Location = New System.Drawing.Point(480, 120)
        Me.unEndeStundeLen.MaxLength = 3
        Me.unEndeStundeLen.Name = "unEndeStundeLen"
        Me.unEndeStundeLen.Size = New System.Drawing.Size(32, 20)
        Me.unEndeStundeLen.TabIndex = 27
        Me.unEndeStundeLen.Value = 0
        '
        'unEndeStundeAb
        '
        Me.unEndeStundeAb.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unEndeStundeAb.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unEndeStundeAb.FormatString = Nothing
        Me.unEndeStundeAb.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unEndeStundeAb.Location = New System.Drawing.Point(432, 120)
        Me.unEndeStundeAb.MaxLength = 3
        Me.unEndeStundeAb.Name = "unEndeStundeAb"
        Me.unEndeStundeAb.Size = New System.Drawing.Size(32, 20)
        Me.unEndeStundeAb.TabIndex = 26
        Me.unEndeStundeAb.Value = 0
        '
        'unBeginnStundeLen
        '
        Me.unBeginnStundeLen.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unBeginnStundeLen.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unBeginnStundeLen.FormatString = Nothing
        Me.unBeginnStundeLen.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unBeginnStundeLen.Location = New System.Drawing.Point(196, 120)
        Me.unBeginnStundeLen.MaxLength = 3
        Me.unBeginnStundeLen.Name = "unBeginnStundeLen"
        Me.unBeginnStundeLen.Size = New System.Drawing.Size(32, 20)
        Me.unBeginnStundeLen.TabIndex = 24
        Me.unBeginnStundeLen.Value = 0
        '
        'unBeginnStundeAb
        '
        Me.unBeginnStundeAb.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unBeginnStundeAb.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unBeginnStundeAb.FormatString = Nothing
        Me.unBeginnStundeAb.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unBeginnStundeAb.Location = New System.Drawing.Point(148, 120)
        Me.unBeginnStundeAb.MaxLength = 3
        Me.unBeginnStundeAb.Name = "unBeginnStundeAb"
        Me.unBeginnStundeAb.Size = New System.Drawing.Size(32, 20)
        Me.unBeginnStundeAb.TabIndex = 23
        Me.unBeginnStundeAb.Value = 0
        '
        'Label43
        '
        Me.Label43.BackColor = System.Drawing.SystemColors.Control
        Me.Label43.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label43.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label43.Location = New System.Drawing.Point(8, 124)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(136, 15)
        Me.Label43.TabIndex = 22
        Me.Label43.Text = "Stunde"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxDatum
        '
        Me.cbxDatum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDatum.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxDatum.Location = New System.Drawing.Point(336, 56)
        Me.cbxDatum.Name = "cbxDatum"
        Me.cbxDatum.Size = New System.Drawing.Size(92, 22)
        Me.cbxDatum.TabIndex = 14
        '
        'unDatumLen
        '
        Me.unDatumLen.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unDatumLen.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unDatumLen.FormatString = Nothing
        Me.unDatumLen.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unDatumLen.Location = New System.Drawing.Point(480, 56)
        Me.unDatumLen.MaxLength = 3
        Me.unDatumLen.Name = "unDatumLen"
        Me.unDatumLen.Size = New System.Drawing.Size(32, 20)
        Me.unDatumLen.TabIndex = 16
        Me.unDatumLen.Value = 0
        '
        'unDatumAb
        '
        Me.unDatumAb.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unDatumAb.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unDatumAb.FormatString = Nothing
        Me.unDatumAb.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unDatumAb.Location = New System.Drawing.Point(432, 56)
        Me.unDatumAb.MaxLength = 3
        Me.unDatumAb.Name = "unDatumAb"
        Me.unDatumAb.Size = New System.Drawing.Size(32, 20)
        Me.unDatumAb.TabIndex = 15
        Me.unDatumAb.Value = 0
        '
        'Label40
        '
        Me.Label40.BackColor = System.Drawing.SystemColors.Control
        Me.Label40.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label40.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label40.Location = New System.Drawing.Point(236, 60)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(92, 15)
        Me.Label40.TabIndex = 13
        Me.Label40.Text = "Datum"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'unEinheitenLen
        '
        Me.unEinheitenLen.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unEinheitenLen.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unEinheitenLen.FormatString = Nothing
        Me.unEinheitenLen.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unEinheitenLen.Location = New System.Drawing.Point(196, 56)
        Me.unEinheitenLen.MaxLength = 3
        Me.unEinheitenLen.Name = "unEinheitenLen"
        Me.unEinheitenLen.Size = New System.Drawing.Size(32, 20)
        Me.unEinheitenLen.TabIndex = 12
        Me.unEinheitenLen.Value = 0
        '
        'unEinheitenAB
        '
        Me.unEinheitenAB.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unEinheitenAB.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unEinheitenAB.FormatString = Nothing
        Me.unEinheitenAB.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unEinheitenAB.Location = New System.Drawing.Point(160, 56)
        Me.unEinheitenAB.MaxLength = 3
        Me.unEinheitenAB.Name = "unEinheitenAB"
        Me.unEinheitenAB.Size = New System.Drawing.Size(32, 20)
        Me.unEinheitenAB.TabIndex = 11
        Me.unEinheitenAB.Value = 0
        '
        'Label41
        '
        Me.Label41.BackColor = System.Drawing.SystemColors.Control
        Me.Label41.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label41.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label41.Location = New System.Drawing.Point(8, 60)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(148, 15)
        Me.Label41.TabIndex = 10
        Me.Label41.Text = "Einheiten"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'unRufnummerLen
        '
        Me.unRufnummerLen.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unRufnummerLen.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unRufnummerLen.FormatString = Nothing
        Me.unRufnummerLen.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unRufnummerLen.Location = New System.Drawing.Point(480, 36)
        Me.unRufnummerLen.MaxLength = 3
        Me.unRufnummerLen.Name = "unRufnummerLen"
        Me.unRufnummerLen.Size = New System.Drawing.Size(32, 20)
        Me.unRufnummerLen.TabIndex = 9
        Me.unRufnummerLen.Value = 0
        '
        'unRufnummerAb
        '
        Me.unRufnummerAb.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unRufnummerAb.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unRufnummerAb.FormatString = Nothing
        Me.unRufnummerAb.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unRufnummerAb.Location = New System.Drawing.Point(432, 36)
        Me.unRufnummerAb.MaxLength = 3
        Me.unRufnummerAb.Name = "unRufnummerAb"
        Me.unRufnummerAb.Size = New System.Drawing.Size(32, 20)
        Me.unRufnummerAb.TabIndex = 8
        Me.unRufnummerAb.Value = 0
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.SystemColors.Control
        Me.Label39.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label39.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label39.Location = New System.Drawing.Point(236, 40)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(192, 15)
        Me.Label39.TabIndex = 7
        Me.Label39.Text = "Rufnummer"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'unNebenstelleLen
        '
        Me.unNebenstelleLen.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unNebenstelleLen.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unNebenstelleLen.FormatString = Nothing
        Me.unNebenstelleLen.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unNebenstelleLen.Location = New System.Drawing.Point(196, 36)
        Me.unNebenstelleLen.MaxLength = 3
        Me.unNebenstelleLen.Name = "unNebenstelleLen"
        Me.unNebenstelleLen.Size = New System.Drawing.Size(32, 20)
        Me.unNebenstelleLen.TabIndex = 6
        Me.unNebenstelleLen.Value = 0
        '
        'unNebenstelleAb
        '
        Me.unNebenstelleAb.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unNebenstelleAb.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unNebenstelleAb.FormatString = Nothing
        Me.unNebenstelleAb.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unNebenstelleAb.Location = New System.Drawing.Point(160, 36)
        Me.unNebenstelleAb.MaxLength = 3
        Me.unNebenstelleAb.Name = "unNebenstelleAb"
        Me.unNebenstelleAb.Size = New System.Drawing.Size(32, 20)
        Me.unNebenstelleAb.TabIndex = 5
        Me.unNebenstelleAb.Value = 0
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.Control
        Me.Label38.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label38.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label38.Location = New System.Drawing.Point(8, 40)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(148, 15)
        Me.Label38.TabIndex = 4
        Me.Label38.Text = "Nebenstelle"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.SystemColors.Control
        Me.Label36.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label36.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label36.Location = New System.Drawing.Point(468, 20)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(44, 15)
        Me.Label36.TabIndex = 3
        Me.Label36.Text = "Länge"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.Control
        Me.Label37.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label37.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label37.Location = New System.Drawing.Point(424, 20)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(38, 15)
        Me.Label37.TabIndex = 2
        Me.Label37.Text = "Ab"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.SystemColors.Control
        Me.Label35.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label35.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label35.Location = New System.Drawing.Point(200, 20)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(53, 15)
        Me.Label35.TabIndex = 1
        Me.Label35.Text = "Länge"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label34.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label34.Location = New System.Drawing.Point(152, 20)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(38, 15)
        Me.Label34.TabIndex = 0
        Me.Label34.Text = "Ab"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.unEnde2)
        Me.GroupBox2.Controls.Add(Me.unEnde1)
        Me.GroupBox2.Controls.Add(Me.unStart2)
        Me.GroupBox2.Controls.Add(Me.unStart1)
        Me.GroupBox2.Controls.Add(Me.unSuchab)
        Me.GroupBox2.Controls.Add(Me.Label33)
        Me.GroupBox2.Controls.Add(Me.Label31)
        Me.GroupBox2.Controls.Add(Me.Label32)
        Me.GroupBox2.Controls.Add(Me.Label30)
        Me.GroupBox2.Controls.Add(Me.Label29)
        Me.GroupBox2.Controls.Add(Me.cbxDTR)
        Me.GroupBox2.Controls.Add(Me.Label28)
        Me.GroupBox2.Controls.Add(Me.cbxProtokoll)
        Me.GroupBox2.Controls.Add(Me.Label25)
        Me.GroupBox2.Controls.Add(Me.cbxStopBits)
        Me.GroupBox2.Controls.Add(Me.Label26)
        Me.GroupBox2.Controls.Add(Me.cbxBits)
        Me.GroupBox2.Controls.Add(Me.Label27)
        Me.GroupBox2.Controls.Add(Me.cbxBaud)
        Me.GroupBox2.Controls.Add(Me.Label24)
        Me.GroupBox2.Controls.Add(Me.cbxParitaet)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.cbxSchnittstelle)
        Me.GroupBox2.Controls.Add(Me.Label23)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(4, 36)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(520, 136)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "COM Schnittstelle"
        '
        'unEnde2
        '
        Me.unEnde2.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unEnde2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unEnde2.FormatString = Nothing
        Me.unEnde2.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unEnde2.Location = New System.Drawing.Point(484, 84)
        Me.unEnde2.MaxLength = 32767
        Me.unEnde2.Name = "unEnde2"
        Me.unEnde2.Size = New System.Drawing.Size(28, 20)
        Me.unEnde2.TabIndex = 27
        Me.unEnde2.Value = 0
        '
        'unEnde1
        '
        Me.unEnde1.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unEnde1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unEnde1.FormatString = Nothing
        Me.unEnde1.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unEnde1.Location = New System.Drawing.Point(440, 84)
        Me.unEnde1.MaxLength = 32767
        Me.unEnde1.Name = "unEnde1"
        Me.unEnde1.Size = New System.Drawing.Size(28, 20)
        Me.unEnde1.TabIndex = 26
        Me.unEnde1.Value = 0
        '
        'unStart2
        '
        Me.unStart2.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unStart2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unStart2.FormatString = Nothing
        Me.unStart2.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unStart2.Location = New System.Drawing.Point(172, 84)
        Me.unStart2.MaxLength = 32767
        Me.unStart2.Name = "unStart2"
        Me.unStart2.Size = New System.Drawing.Size(28, 20)
        Me.unStart2.TabIndex = 25
        Me.unStart2.Value = 0
        '
        'unStart1
        '
        Me.unStart1.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unStart1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unStart1.FormatString = Nothing
        Me.unStart1.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unStart1.Location = New System.Drawing.Point(128, 84)
        Me.unStart1.MaxLength = 32767
        Me.unStart1.Name = "unStart1"
        Me.unStart1.Size = New System.Drawing.Size(28, 20)
        Me.unStart1.TabIndex = 24
        Me.unStart1.Value = 0
        '
        'unSuchab
        '
        Me.unSuchab.CursorPosition = UniNum.UniNum.CursorPositionen.Rechts
        Me.unSuchab.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unSuchab.FormatString = Nothing
        Me.unSuchab.Inputstyl = UniNum.UniNum.Inputstyls.Zahl
        Me.unSuchab.Location = New System.Drawing.Point(480, 108)
        Me.unSuchab.MaxLength = 3
        Me.unSuchab.Name = "unSuchab"
        Me.unSuchab.Size = New System.Drawing.Size(32, 20)
        Me.unSuchab.TabIndex = 1
        Me.unSuchab.Value = 0
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label33.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label33.Location = New System.Drawing.Point(8, 112)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(468, 15)
        Me.Label33.TabIndex = 0
        Me.Label33.Text = "Suche das Endezeichen ab der Position:"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label31
        '
        Me.Label31.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(472, 88)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(12, 12)
        Me.Label31.TabIndex = 22
        Me.Label31.Tag = "NOMULT"
        Me.Label31.Text = "+"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.SystemColors.Control
        Me.Label32.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label32.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label32.Location = New System.Drawing.Point(264, 88)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(172, 15)
        Me.Label32.TabIndex = 18
        Me.Label32.Text = "Endezeichen"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label30
        '
        Me.Label30.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(160, 88)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(12, 12)
        Me.Label30.TabIndex = 16
        Me.Label30.Tag = "NOMULT"
        Me.Label30.Text = "+"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label29.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label29.Location = New System.Drawing.Point(8, 88)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(110, 15)
        Me.Label29.TabIndex = 14
        Me.Label29.Text = "Anfangszeichen"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxDTR
        '
        Me.cbxDTR.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDTR.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxDTR.Location = New System.Drawing.Point(296, 60)
        Me.cbxDTR.Name = "cbxDTR"
        Me.cbxDTR.Size = New System.Drawing.Size(44, 22)
        Me.cbxDTR.TabIndex = 13
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label28.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label28.Location = New System.Drawing.Point(8, 64)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(284, 15)
        Me.Label28.TabIndex = 12
        Me.Label28.Text = "Status der DTR-Leitung"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxProtokoll
        '
        Me.cbxProtokoll.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxProtokoll.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxProtokoll.Location = New System.Drawing.Point(448, 40)
        Me.cbxProtokoll.Name = "cbxProtokoll"
        Me.cbxProtokoll.Size = New System.Drawing.Size(68, 22)
        Me.cbxProtokoll.TabIndex = 11
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label25.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label25.Location = New System.Drawing.Point(344, 44)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(104, 15)
        Me.Label25.TabIndex = 10
        Me.Label25.Text = "Protokoll"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxStopBits
        '
        Me.cbxStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxStopBits.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxStopBits.Location = New System.Drawing.Point(296, 40)
        Me.cbxStopBits.Name = "cbxStopBits"
        Me.cbxStopBits.Size = New System.Drawing.Size(44, 22)
        Me.cbxStopBits.TabIndex = 9
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label26.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label26.Location = New System.Drawing.Point(200, 44)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(92, 15)
        Me.Label26.TabIndex = 8
        Me.Label26.Text = "Stopbits"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxBits
        '
        Me.cbxBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxBits.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxBits.Location = New System.Drawing.Point(128, 40)
        Me.cbxBits.Name = "cbxBits"
        Me.cbxBits.Size = New System.Drawing.Size(68, 22)
        Me.cbxBits.TabIndex = 7
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label27.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label27.Location = New System.Drawing.Point(8, 44)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(116, 15)
        Me.Label27.TabIndex = 6
        Me.Label27.Text = "Datenbits"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxBaud
        '
        Me.cbxBaud.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxBaud.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxBaud.Location = New System.Drawing.Point(448, 20)
        Me.cbxBaud.Name = "cbxBaud"
        Me.cbxBaud.Size = New System.Drawing.Size(68, 22)
        Me.cbxBaud.TabIndex = 5
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label24.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label24.Location = New System.Drawing.Point(344, 24)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(104, 15)
        Me.Label24.TabIndex = 4
        Me.Label24.Text = "Baudrate"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxParitaet
        '
        Me.cbxParitaet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxParitaet.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxParitaet.Location = New System.Drawing.Point(296, 20)
        Me.cbxParitaet.Name = "cbxParitaet"
        Me.cbxParitaet.Size = New System.Drawing.Size(44, 22)
        Me.cbxParitaet.TabIndex = 3
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label10.Location = New System.Drawing.Point(200, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 15)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Parität"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxSchnittstelle
        '
        Me.cbxSchnittstelle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSchnittstelle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxSchnittstelle.Location = New System.Drawing.Point(128, 20)
        Me.cbxSchnittstelle.Name = "cbxSchnittstelle"
        Me.cbxSchnittstelle.Size = New System.Drawing.Size(68, 22)
        Me.cbxSchnittstelle.TabIndex = 1
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label23.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label23.Location = New System.Drawing.Point(8, 24)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(120, 15)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "Schnittstelle"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Location = New System.Drawing.Point(212, 432)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(160, 25)
        Me.btnClose.TabIndex = 36
        Me.btnClose.Text = "Überwachung beenden"
        '
        'btnMin
        '
        Me.btnMin.BackColor = System.Drawing.SystemColors.Control
        Me.btnMin.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMin.Location = New System.Drawing.Point(436, 432)
        Me.btnMin.Name = "btnMin"
        Me.btnMin.Size = New System.Drawing.Size(90, 25)
        Me.btnMin.TabIndex = 35
        Me.btnMin.Text = "Verkleinern"
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.SystemColors.Control
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSave.Location = New System.Drawing.Point(8, 432)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(145, 25)
        Me.btnSave.TabIndex = 34
        Me.btnSave.Text = "Einstellungen speichern"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'FrmDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(534, 464)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnMin)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Schnittstellen einrichten"
        Me.TopMost = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.TabControl1.ResumeLayout(False)
        Me.tpKasse.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.tpUni.ResumeLayout(False)
        Me.gbUmsatz.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.nudKasse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbAuslage.ResumeLayout(False)
        CType(Me.nudIntervall, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpTelefon.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
