Partial Class CFrmBLPGastinfo
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.tcGast = New System.Windows.Forms.TabControl
        Me.tpAdresseGast = New System.Windows.Forms.TabPage
        Me.Label61 = New System.Windows.Forms.Label
        Me.cbVermittler = New System.Windows.Forms.ComboBox
        Me.Label85 = New System.Windows.Forms.Label
        Me.unRabattGast = New UniNum.UniNum
        Me.Label83 = New System.Windows.Forms.Label
        Me.Label81 = New System.Windows.Forms.Label
        Me.Label80 = New System.Windows.Forms.Label
        Me.Label66 = New System.Windows.Forms.Label
        Me.Label78 = New System.Windows.Forms.Label
        Me.lblLetzterPreis = New System.Windows.Forms.Label
        Me.lblLetzteAbreise = New System.Windows.Forms.Label
        Me.lblLetztesZimmer = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.lblLandKurz = New System.Windows.Forms.Label
        Me.lblNationKurz = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblSaldoTotal = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblResDaten = New System.Windows.Forms.Label
        Me.rbExtras = New System.Windows.Forms.RadioButton
        Me.rbFirma = New System.Windows.Forms.RadioButton
        Me.rbGast = New System.Windows.Forms.RadioButton
        Me.tbBriefanredeGast = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.lblKurznameGastInfo = New System.Windows.Forms.Label
        Me.cbLandGast = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.cbNationGast = New System.Windows.Forms.ComboBox
        Me.tbOrtGast = New System.Windows.Forms.TextBox
        Me.tbPLZGast = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.tbStrasseGast = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.tbName2Gast = New System.Windows.Forms.TextBox
        Me.tbName1Gast = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.cbTitelGast = New System.Windows.Forms.ComboBox
        Me.cbAnredeGast = New System.Windows.Forms.ComboBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.tbVornameGast = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.tbKurznameGast = New System.Windows.Forms.TextBox
        Me.tpPersGast = New System.Windows.Forms.TabPage
        Me.tbSteuerIDGast = New System.Windows.Forms.TextBox
        Me.tbSteuerNrGast = New System.Windows.Forms.TextBox
        Me.Label89 = New System.Windows.Forms.Label
        Me.Label88 = New System.Windows.Forms.Label
        Me.tbPartnernameGast = New System.Windows.Forms.TextBox
        Me.tbPartnerVornameGast = New System.Windows.Forms.TextBox
        Me.Label70 = New System.Windows.Forms.Label
        Me.Label71 = New System.Windows.Forms.Label
        Me.tbUrlGast = New System.Windows.Forms.TextBox
        Me.Label40 = New System.Windows.Forms.Label
        Me.tbEmailGast = New System.Windows.Forms.TextBox
        Me.Label41 = New System.Windows.Forms.Label
        Me.TbMobileGast = New System.Windows.Forms.TextBox
        Me.Label42 = New System.Windows.Forms.Label
        Me.tbTelefaxGast = New System.Windows.Forms.TextBox
        Me.Label43 = New System.Windows.Forms.Label
        Me.tbTelefonGast = New System.Windows.Forms.TextBox
        Me.Label44 = New System.Windows.Forms.Label
        Me.tbBemerkungGast = New System.Windows.Forms.TextBox
        Me.Label50 = New System.Windows.Forms.Label
        Me.cbStatusGast = New System.Windows.Forms.ComboBox
        Me.Label51 = New System.Windows.Forms.Label
        Me.Label53 = New System.Windows.Forms.Label
        Me.udGebDatPartnerGast = New UniNum.UniDate
        Me.Label54 = New System.Windows.Forms.Label
        Me.udGebdatGast = New UniNum.UniDate
        Me._2tpHistorieGast = New System.Windows.Forms.TabPage
        Me.lblAnreisenLast = New System.Windows.Forms.Label
        Me.lblAnreisenLfd = New System.Windows.Forms.Label
        Me.lblAnreisenTotal = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.lblUmsatzTotalLast = New System.Windows.Forms.Label
        Me.lblUmsatzTotalLfd = New System.Windows.Forms.Label
        Me.lblUmsatzTotal = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.AnzOverLast = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.AnzOverLfd = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.AnzOverTotal = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lvHistorieGast = New System.Windows.Forms.ListView
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.lblRabatt = New System.Windows.Forms.Label
        Me.chkVerankert = New System.Windows.Forms.CheckBox
        Me.txtZeit = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.lblAr4 = New System.Windows.Forms.Label
        Me.lblAr3 = New System.Windows.Forms.Label
        Me.lblAr2 = New System.Windows.Forms.Label
        Me.lblAr1 = New System.Windows.Forms.Label
        Me.lblAr0 = New System.Windows.Forms.Label
        Me.lblT4 = New System.Windows.Forms.Label
        Me.lblEB4 = New System.Windows.Forms.Label
        Me.lblPP4 = New System.Windows.Forms.Label
        Me.lblT3 = New System.Windows.Forms.Label
        Me.lblT2 = New System.Windows.Forms.Label
        Me.lblt1 = New System.Windows.Forms.Label
        Me.lblt0 = New System.Windows.Forms.Label
        Me.lblEB3 = New System.Windows.Forms.Label
        Me.lblEB2 = New System.Windows.Forms.Label
        Me.lblEB1 = New System.Windows.Forms.Label
        Me.lblPP3 = New System.Windows.Forms.Label
        Me.lblPP2 = New System.Windows.Forms.Label
        Me.lblPP1 = New System.Windows.Forms.Label
        Me.lblEB0 = New System.Windows.Forms.Label
        Me.lblPP0 = New System.Windows.Forms.Label
        Me.unEpreis4 = New UniNum.UniNum
        Me.unAnzahl4 = New UniNum.UniNum
        Me.tbTagesleistung4 = New System.Windows.Forms.TextBox
        Me.lblSchnittPreis4 = New System.Windows.Forms.Label
        Me.UnAnzKinder = New UniNum.UniNum
        Me.lblWotagAb = New System.Windows.Forms.Label
        Me.lblWoTagAn = New System.Windows.Forms.Label
        Me.dtpAbreise = New System.Windows.Forms.DateTimePicker
        Me.dtpAnreise = New System.Windows.Forms.DateTimePicker
        Me.unNaechte = New UniNum.UniNum
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.unEpreis3 = New UniNum.UniNum
        Me.unEpreis2 = New UniNum.UniNum
        Me.unEpreis1 = New UniNum.UniNum
        Me.lblSonderpreis = New System.Windows.Forms.Label
        Me.lblSchnittpreis = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.unAnzahl3 = New UniNum.UniNum
        Me.lblGesamtTotal = New System.Windows.Forms.Label
        Me.tbTagesleistung3 = New System.Windows.Forms.TextBox
        Me.unAnzahl2 = New UniNum.UniNum
        Me.tbTagesleistung2 = New System.Windows.Forms.TextBox
        Me.lblGesamtTotalSonder = New System.Windows.Forms.Label
        Me.lblSchnittpreisSonder = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.unAnzahl1 = New UniNum.UniNum
        Me.tbTagesleistung1 = New System.Windows.Forms.TextBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.lblSchnittPreis3 = New System.Windows.Forms.Label
        Me.lblZimmerNr = New System.Windows.Forms.Label
        Me.unAnzPersonen = New UniNum.UniNum
        Me.lblSchnittPreis2 = New System.Windows.Forms.Label
        Me.lblSchnittPreis1 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.Label56 = New System.Windows.Forms.Label
        Me.Label55 = New System.Windows.Forms.Label
        Me.cbPreisliste = New System.Windows.Forms.ComboBox
        Me.cbKategorie = New System.Windows.Forms.ComboBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.tbZimmerNr = New System.Windows.Forms.TextBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.chkOption = New System.Windows.Forms.CheckBox
        Me.gbOption = New System.Windows.Forms.GroupBox
        Me.udOptionsDatum = New UniNum.UniDate
        Me.chkOptionDelete = New System.Windows.Forms.CheckBox
        Me.Label35 = New System.Windows.Forms.Label
        Me.unOptionBisTage = New UniNum.UniNum
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.tcGast.SuspendLayout()
        Me.tpAdresseGast.SuspendLayout()
        Me.tpPersGast.SuspendLayout()
        Me._2tpHistorieGast.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.gbOption.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(0, 59)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(588, 436)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.tcGast)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(580, 407)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Gastdaten"
        '
        'tcGast
        '
        Me.tcGast.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.tcGast.Controls.Add(Me.tpAdresseGast)
        Me.tcGast.Controls.Add(Me.tpPersGast)
        Me.tcGast.Controls.Add(Me._2tpHistorieGast)
        Me.tcGast.Location = New System.Drawing.Point(0, 4)
        Me.tcGast.Multiline = True
        Me.tcGast.Name = "tcGast"
        Me.tcGast.SelectedIndex = 0
        Me.tcGast.Size = New System.Drawing.Size(576, 392)
        Me.tcGast.TabIndex = 0
        Me.tcGast.TabStop = False
        '
        'tpAdresseGast
        '
        Me.tpAdresseGast.Controls.Add(Me.Label61)
        Me.tpAdresseGast.Controls.Add(Me.cbVermittler)
        Me.tpAdresseGast.Controls.Add(Me.Label85)
        Me.tpAdresseGast.Controls.Add(Me.unRabattGast)
        Me.tpAdresseGast.Controls.Add(Me.Label83)
        Me.tpAdresseGast.Controls.Add(Me.Label81)
        Me.tpAdresseGast.Controls.Add(Me.Label80)
        Me.tpAdresseGast.Controls.Add(Me.Label66)
        Me.tpAdresseGast.Controls.Add(Me.Label78)
        Me.tpAdresseGast.Controls.Add(Me.lblLetzterPreis)
        Me.tpAdresseGast.Controls.Add(Me.lblLetzteAbreise)
        Me.tpAdresseGast.Controls.Add(Me.lblLetztesZimmer)
        Me.tpAdresseGast.Controls.Add(Me.Button1)
        Me.tpAdresseGast.Controls.Add(Me.lblLandKurz)
        Me.tpAdresseGast.Controls.Add(Me.lblNationKurz)
        Me.tpAdresseGast.Controls.Add(Me.Label8)
        Me.tpAdresseGast.Controls.Add(Me.lblSaldoTotal)
        Me.tpAdresseGast.Controls.Add(Me.Label1)
        Me.tpAdresseGast.Controls.Add(Me.lblResDaten)
        Me.tpAdresseGast.Controls.Add(Me.rbExtras)
        Me.tpAdresseGast.Controls.Add(Me.rbFirma)
        Me.tpAdresseGast.Controls.Add(Me.rbGast)
        Me.tpAdresseGast.Controls.Add(Me.tbBriefanredeGast)
        Me.tpAdresseGast.Controls.Add(Me.Label22)
        Me.tpAdresseGast.Controls.Add(Me.Label25)
        Me.tpAdresseGast.Controls.Add(Me.lblKurznameGastInfo)
        Me.tpAdresseGast.Controls.Add(Me.cbLandGast)
        Me.tpAdresseGast.Controls.Add(Me.Label7)
        Me.tpAdresseGast.Controls.Add(Me.cbNationGast)
        Me.tpAdresseGast.Controls.Add(Me.tbOrtGast)
        Me.tpAdresseGast.Controls.Add(Me.tbPLZGast)
        Me.tpAdresseGast.Controls.Add(Me.Label10)
        Me.tpAdresseGast.Controls.Add(Me.tbStrasseGast)
        Me.tpAdresseGast.Controls.Add(Me.Label11)
        Me.tpAdresseGast.Controls.Add(Me.tbName2Gast)
        Me.tpAdresseGast.Controls.Add(Me.tbName1Gast)
        Me.tpAdresseGast.Controls.Add(Me.Label13)
        Me.tpAdresseGast.Controls.Add(Me.cbTitelGast)
        Me.tpAdresseGast.Controls.Add(Me.cbAnredeGast)
        Me.tpAdresseGast.Controls.Add(Me.Label14)
        Me.tpAdresseGast.Controls.Add(Me.tbVornameGast)
        Me.tpAdresseGast.Controls.Add(Me.Label16)
        Me.tpAdresseGast.Controls.Add(Me.Label17)
        Me.tpAdresseGast.Controls.Add(Me.tbKurznameGast)
        Me.tpAdresseGast.Location = New System.Drawing.Point(23, 4)
        Me.tpAdresseGast.Name = "tpAdresseGast"
        Me.tpAdresseGast.Size = New System.Drawing.Size(549, 384)
        Me.tpAdresseGast.TabIndex = 0
        Me.tpAdresseGast.Text = "Adresse"
        '
        'Label61
        '
        Me.Label61.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label61.Location = New System.Drawing.Point(284, 240)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(96, 16)
        Me.Label61.TabIndex = 70
        Me.Label61.Text = "Vermittler"
        Me.Label61.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbVermittler
        '
        Me.cbVermittler.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbVermittler.Location = New System.Drawing.Point(384, 236)
        Me.cbVermittler.MaxLength = 16
        Me.cbVermittler.Name = "cbVermittler"
        Me.cbVermittler.Size = New System.Drawing.Size(136, 21)
        Me.cbVermittler.TabIndex = 69
        '
        'Label85
        '
        Me.Label85.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label85.Location = New System.Drawing.Point(236, 240)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(20, 16)
        Me.Label85.TabIndex = 28
        Me.Label85.Tag = "NOMULT"
        Me.Label85.Text = "%"
        '
        'unRabattGast
        '
        Me.unRabattGast.CursorPosition = UniNum.UniNum.CursorPositionen.Standart
        Me.unRabattGast.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unRabattGast.FormatString = Nothing
        Me.unRabattGast.Inputstyl = UniNum.UniNum.Inputstyls.Numerisch
        Me.unRabattGast.Location = New System.Drawing.Point(184, 236)
        Me.unRabattGast.MaxLength = 6
        Me.unRabattGast.Name = "unRabattGast"
        Me.unRabattGast.Size = New System.Drawing.Size(52, 21)
        Me.unRabattGast.TabIndex = 27
        Me.unRabattGast.Value = 0
        '
        'Label83
        '
        Me.Label83.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label83.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label83.Location = New System.Drawing.Point(12, 240)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(168, 15)
        Me.Label83.TabIndex = 26
        Me.Label83.Text = "Rabatt"
        Me.Label83.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label81
        '
        Me.Label81.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label81.Location = New System.Drawing.Point(396, 304)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(128, 16)
        Me.Label81.TabIndex = 35
        Me.Label81.Text = "Schnittpreis"
        Me.Label81.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label80
        '
        Me.Label80.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label80.Location = New System.Drawing.Point(284, 304)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(84, 16)
        Me.Label80.TabIndex = 34
        Me.Label80.Text = "Abreise"
        Me.Label80.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label66
        '
        Me.Label66.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label66.Location = New System.Drawing.Point(8, 304)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(172, 16)
        Me.Label66.TabIndex = 32
        Me.Label66.Text = "Vorheriger Aufenthalt:"
        Me.Label66.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label78
        '
        Me.Label78.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label78.Location = New System.Drawing.Point(188, 304)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(80, 16)
        Me.Label78.TabIndex = 33
        Me.Label78.Text = "Zimmer"
        Me.Label78.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLetzterPreis
        '
        Me.lblLetzterPreis.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLetzterPreis.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblLetzterPreis.Location = New System.Drawing.Point(432, 324)
        Me.lblLetzterPreis.Name = "lblLetzterPreis"
        Me.lblLetzterPreis.Size = New System.Drawing.Size(92, 20)
        Me.lblLetzterPreis.TabIndex = 39
        Me.lblLetzterPreis.Tag = "NOMULT"
        Me.lblLetzterPreis.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLetzteAbreise
        '
        Me.lblLetzteAbreise.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLetzteAbreise.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblLetzteAbreise.Location = New System.Drawing.Point(280, 324)
        Me.lblLetzteAbreise.Name = "lblLetzteAbreise"
        Me.lblLetzteAbreise.Size = New System.Drawing.Size(92, 20)
        Me.lblLetzteAbreise.TabIndex = 38
        Me.lblLetzteAbreise.Tag = "NOMULT"
        Me.lblLetzteAbreise.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLetztesZimmer
        '
        Me.lblLetztesZimmer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLetztesZimmer.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblLetztesZimmer.Location = New System.Drawing.Point(184, 324)
        Me.lblLetztesZimmer.Name = "lblLetztesZimmer"
        Me.lblLetztesZimmer.Size = New System.Drawing.Size(52, 20)
        Me.lblLetztesZimmer.TabIndex = 37
        Me.lblLetztesZimmer.Tag = "NOMULT"
        Me.lblLetztesZimmer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 324)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 52)
        Me.Button1.TabIndex = 36
        Me.Button1.Text = "Adresse in Stammdaten speichern"
        '
        'lblLandKurz
        '
        Me.lblLandKurz.Location = New System.Drawing.Point(372, 180)
        Me.lblLandKurz.Name = "lblLandKurz"
        Me.lblLandKurz.Size = New System.Drawing.Size(40, 16)
        Me.lblLandKurz.TabIndex = 20
        Me.lblLandKurz.Tag = "NOMULT"
        Me.lblLandKurz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNationKurz
        '
        Me.lblNationKurz.Location = New System.Drawing.Point(372, 160)
        Me.lblNationKurz.Name = "lblNationKurz"
        Me.lblNationKurz.Size = New System.Drawing.Size(40, 16)
        Me.lblNationKurz.TabIndex = 17
        Me.lblNationKurz.Tag = "NOMULT"
        Me.lblNationKurz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label8.Location = New System.Drawing.Point(8, 180)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(172, 16)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Bundesland"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSaldoTotal
        '
        Me.lblSaldoTotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSaldoTotal.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblSaldoTotal.Location = New System.Drawing.Point(432, 348)
        Me.lblSaldoTotal.Name = "lblSaldoTotal"
        Me.lblSaldoTotal.Size = New System.Drawing.Size(92, 20)
        Me.lblSaldoTotal.TabIndex = 41
        Me.lblSaldoTotal.Tag = "NOMULT"
        Me.lblSaldoTotal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label1.Location = New System.Drawing.Point(156, 352)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(272, 24)
        Me.Label1.TabIndex = 40
        Me.Label1.Text = "Gesamt Saldo aller Gastkonten"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblResDaten
        '
        Me.lblResDaten.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblResDaten.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResDaten.Location = New System.Drawing.Point(4, 4)
        Me.lblResDaten.Name = "lblResDaten"
        Me.lblResDaten.Size = New System.Drawing.Size(540, 20)
        Me.lblResDaten.TabIndex = 0
        Me.lblResDaten.Tag = "NOMULT"
        Me.lblResDaten.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rbExtras
        '
        Me.rbExtras.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.rbExtras.Location = New System.Drawing.Point(348, 264)
        Me.rbExtras.Name = "rbExtras"
        Me.rbExtras.Size = New System.Drawing.Size(192, 32)
        Me.rbExtras.TabIndex = 31
        Me.rbExtras.Text = "2 Extras selbst"
        '
        'rbFirma
        '
        Me.rbFirma.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.rbFirma.Location = New System.Drawing.Point(180, 264)
        Me.rbFirma.Name = "rbFirma"
        Me.rbFirma.Size = New System.Drawing.Size(160, 32)
        Me.rbFirma.TabIndex = 30
        Me.rbFirma.Text = "1 Firma zahlt alles"
        '
        'rbGast
        '
        Me.rbGast.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.rbGast.Location = New System.Drawing.Point(12, 264)
        Me.rbGast.Name = "rbGast"
        Me.rbGast.Size = New System.Drawing.Size(160, 32)
        Me.rbGast.TabIndex = 29
        Me.rbGast.Text = "0 Gast zahlt alles"
        '
        'tbBriefanredeGast
        '
        Me.tbBriefanredeGast.Location = New System.Drawing.Point(184, 216)
        Me.tbBriefanredeGast.MaxLength = 100
        Me.tbBriefanredeGast.Name = "tbBriefanredeGast"
        Me.tbBriefanredeGast.Size = New System.Drawing.Size(336, 20)
        Me.tbBriefanredeGast.TabIndex = 25
        Me.tbBriefanredeGast.Tag = ""
        '
        'Label22
        '
        Me.Label22.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label22.Location = New System.Drawing.Point(12, 220)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(168, 16)
        Me.Label22.TabIndex = 24
        Me.Label22.Text = "Briefanrede"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label25
        '
        Me.Label25.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label25.Location = New System.Drawing.Point(12, 200)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(168, 16)
        Me.Label25.TabIndex = 21
        Me.Label25.Text = "Plz / Ort"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblKurznameGastInfo
        '
        Me.lblKurznameGastInfo.Location = New System.Drawing.Point(324, 28)
        Me.lblKurznameGastInfo.Name = "lblKurznameGastInfo"
        Me.lblKurznameGastInfo.Size = New System.Drawing.Size(220, 16)
        Me.lblKurznameGastInfo.TabIndex = 3
        Me.lblKurznameGastInfo.Tag = "NOMULT"
        Me.lblKurznameGastInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbLandGast
        '
        Me.cbLandGast.Location = New System.Drawing.Point(184, 176)
        Me.cbLandGast.MaxLength = 50
        Me.cbLandGast.Name = "cbLandGast"
        Me.cbLandGast.Size = New System.Drawing.Size(184, 21)
        Me.cbLandGast.TabIndex = 19
        Me.cbLandGast.Tag = ""
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label7.Location = New System.Drawing.Point(16, 108)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(164, 16)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Name 2"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbNationGast
        '
        Me.cbNationGast.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbNationGast.Location = New System.Drawing.Point(184, 156)
        Me.cbNationGast.MaxLength = 50
        Me.cbNationGast.Name = "cbNationGast"
        Me.cbNationGast.Size = New System.Drawing.Size(184, 21)
        Me.cbNationGast.TabIndex = 16
        Me.cbNationGast.Tag = ""
        '
        'tbOrtGast
        '
        Me.tbOrtGast.Location = New System.Drawing.Point(260, 196)
        Me.tbOrtGast.MaxLength = 50
        Me.tbOrtGast.Name = "tbOrtGast"
        Me.tbOrtGast.Size = New System.Drawing.Size(260, 20)
        Me.tbOrtGast.TabIndex = 23
        Me.tbOrtGast.Tag = ""
        '
        'tbPLZGast
        '
        Me.tbPLZGast.Location = New System.Drawing.Point(184, 196)
        Me.tbPLZGast.MaxLength = 10
        Me.tbPLZGast.Name = "tbPLZGast"
        Me.tbPLZGast.Size = New System.Drawing.Size(76, 20)
        Me.tbPLZGast.TabIndex = 22
        Me.tbPLZGast.Tag = ""
        '
        'Label10
        '
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label10.Location = New System.Drawing.Point(12, 160)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(168, 16)
        Me.Label10.TabIndex = 15
        Me.Label10.Text = "Nation"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbStrasseGast
        '
        Me.tbStrasseGast.Location = New System.Drawing.Point(184, 124)
        Me.tbStrasseGast.MaxLength = 200
        Me.tbStrasseGast.Multiline = True
        Me.tbStrasseGast.Name = "tbStrasseGast"
        Me.tbStrasseGast.Size = New System.Drawing.Size(312, 32)
        Me.tbStrasseGast.TabIndex = 14
        Me.tbStrasseGast.Tag = ""
        '
        'Label11
        '
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label11.Location = New System.Drawing.Point(12, 128)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(168, 16)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "Strasse"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbName2Gast
        '
        Me.tbName2Gast.Location = New System.Drawing.Point(184, 104)
        Me.tbName2Gast.MaxLength = 50
        Me.tbName2Gast.Name = "tbName2Gast"
        Me.tbName2Gast.Size = New System.Drawing.Size(312, 20)
        Me.tbName2Gast.TabIndex = 12
        Me.tbName2Gast.Tag = ""
        '
        'tbName1Gast
        '
        Me.tbName1Gast.Location = New System.Drawing.Point(184, 84)
        Me.tbName1Gast.MaxLength = 50
        Me.tbName1Gast.Name = "tbName1Gast"
        Me.tbName1Gast.Size = New System.Drawing.Size(312, 20)
        Me.tbName1Gast.TabIndex = 10
        Me.tbName1Gast.Tag = ""
        '
        'Label13
        '
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label13.Location = New System.Drawing.Point(16, 88)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(164, 16)
        Me.Label13.TabIndex = 9
        Me.Label13.Text = "Name 1"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbTitelGast
        '
        Me.cbTitelGast.Location = New System.Drawing.Point(332, 44)
        Me.cbTitelGast.MaxLength = 20
        Me.cbTitelGast.Name = "cbTitelGast"
        Me.cbTitelGast.Size = New System.Drawing.Size(144, 21)
        Me.cbTitelGast.TabIndex = 6
        Me.cbTitelGast.Tag = ""
        '
        'cbAnredeGast
        '
        Me.cbAnredeGast.Location = New System.Drawing.Point(184, 44)
        Me.cbAnredeGast.MaxLength = 20
        Me.cbAnredeGast.Name = "cbAnredeGast"
        Me.cbAnredeGast.Size = New System.Drawing.Size(148, 21)
        Me.cbAnredeGast.TabIndex = 5
        Me.cbAnredeGast.Tag = ""
        '
        'Label14
        '
        Me.Label14.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label14.Location = New System.Drawing.Point(8, 48)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(172, 16)
        Me.Label14.TabIndex = 4
        Me.Label14.Text = "Anrede / Titel"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbVornameGast
        '
        Me.tbVornameGast.Location = New System.Drawing.Point(184, 64)
        Me.tbVornameGast.MaxLength = 50
        Me.tbVornameGast.Name = "tbVornameGast"
        Me.tbVornameGast.Size = New System.Drawing.Size(312, 20)
        Me.tbVornameGast.TabIndex = 8
        Me.tbVornameGast.Tag = ""
        '
        'Label16
        '
        Me.Label16.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label16.Location = New System.Drawing.Point(16, 68)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(164, 16)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "Vorname"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label17
        '
        Me.Label17.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Blue
        Me.Label17.Location = New System.Drawing.Point(8, 24)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(172, 20)
        Me.Label17.TabIndex = 1
        Me.Label17.Text = "Kurzname"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbKurznameGast
        '
        Me.tbKurznameGast.BackColor = System.Drawing.SystemColors.Window
        Me.tbKurznameGast.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbKurznameGast.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbKurznameGast.Location = New System.Drawing.Point(184, 24)
        Me.tbKurznameGast.MaxLength = 16
        Me.tbKurznameGast.Name = "tbKurznameGast"
        Me.tbKurznameGast.Size = New System.Drawing.Size(131, 20)
        Me.tbKurznameGast.TabIndex = 2
        Me.tbKurznameGast.Tag = ""
        '
        'tpPersGast
        '
        Me.tpPersGast.Controls.Add(Me.tbSteuerIDGast)
        Me.tpPersGast.Controls.Add(Me.tbSteuerNrGast)
        Me.tpPersGast.Controls.Add(Me.Label89)
        Me.tpPersGast.Controls.Add(Me.Label88)
        Me.tpPersGast.Controls.Add(Me.tbPartnernameGast)
        Me.tpPersGast.Controls.Add(Me.tbPartnerVornameGast)
        Me.tpPersGast.Controls.Add(Me.Label70)
        Me.tpPersGast.Controls.Add(Me.Label71)
        Me.tpPersGast.Controls.Add(Me.tbUrlGast)
        Me.tpPersGast.Controls.Add(Me.Label40)
        Me.tpPersGast.Controls.Add(Me.tbEmailGast)
        Me.tpPersGast.Controls.Add(Me.Label41)
        Me.tpPersGast.Controls.Add(Me.TbMobileGast)
        Me.tpPersGast.Controls.Add(Me.Label42)
        Me.tpPersGast.Controls.Add(Me.tbTelefaxGast)
        Me.tpPersGast.Controls.Add(Me.Label43)
        Me.tpPersGast.Controls.Add(Me.tbTelefonGast)
        Me.tpPersGast.Controls.Add(Me.Label44)
        Me.tpPersGast.Controls.Add(Me.tbBemerkungGast)
        Me.tpPersGast.Controls.Add(Me.Label50)
        Me.tpPersGast.Controls.Add(Me.cbStatusGast)
        Me.tpPersGast.Controls.Add(Me.Label51)
        Me.tpPersGast.Controls.Add(Me.Label53)
        Me.tpPersGast.Controls.Add(Me.udGebDatPartnerGast)
        Me.tpPersGast.Controls.Add(Me.Label54)
        Me.tpPersGast.Controls.Add(Me.udGebdatGast)
        Me.tpPersGast.Location = New System.Drawing.Point(23, 4)
        Me.tpPersGast.Name = "tpPersGast"
        Me.tpPersGast.Size = New System.Drawing.Size(549, 384)
        Me.tpPersGast.TabIndex = 4
        Me.tpPersGast.Text = "Persönliches"
        '
        'tbSteuerIDGast
        '
        Me.tbSteuerIDGast.Location = New System.Drawing.Point(200, 284)
        Me.tbSteuerIDGast.MaxLength = 20
        Me.tbSteuerIDGast.Name = "tbSteuerIDGast"
        Me.tbSteuerIDGast.Size = New System.Drawing.Size(192, 20)
        Me.tbSteuerIDGast.TabIndex = 65
        '
        'tbSteuerNrGast
        '
        Me.tbSteuerNrGast.Location = New System.Drawing.Point(200, 264)
        Me.tbSteuerNrGast.MaxLength = 20
        Me.tbSteuerNrGast.Name = "tbSteuerNrGast"
        Me.tbSteuerNrGast.Size = New System.Drawing.Size(192, 20)
        Me.tbSteuerNrGast.TabIndex = 64
        '
        'Label89
        '
        Me.Label89.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label89.Location = New System.Drawing.Point(8, 284)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(184, 16)
        Me.Label89.TabIndex = 63
        Me.Label89.Text = "Umsatzsteuer ID"
        Me.Label89.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label88
        '
        Me.Label88.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label88.Location = New System.Drawing.Point(8, 264)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(184, 16)
        Me.Label88.TabIndex = 62
        Me.Label88.Text = "Steuernummer"
        Me.Label88.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbPartnernameGast
        '
        Me.tbPartnernameGast.Location = New System.Drawing.Point(200, 212)
        Me.tbPartnernameGast.MaxLength = 50
        Me.tbPartnernameGast.Name = "tbPartnernameGast"
        Me.tbPartnernameGast.Size = New System.Drawing.Size(256, 20)
        Me.tbPartnernameGast.TabIndex = 17
        '
        'tbPartnerVornameGast
        '
        Me.tbPartnerVornameGast.Location = New System.Drawing.Point(200, 188)
        Me.tbPartnerVornameGast.MaxLength = 50
        Me.tbPartnerVornameGast.Name = "tbPartnerVornameGast"
        Me.tbPartnerVornameGast.Size = New System.Drawing.Size(256, 20)
        Me.tbPartnerVornameGast.TabIndex = 15
        '
        'Label70
        '
        Me.Label70.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label70.Location = New System.Drawing.Point(8, 216)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(184, 16)
        Me.Label70.TabIndex = 16
        Me.Label70.Text = "Name Begleitperson"
        Me.Label70.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label71
        '
        Me.Label71.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label71.Location = New System.Drawing.Point(8, 192)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(184, 16)
        Me.Label71.TabIndex = 14
        Me.Label71.Text = "Vorname Begleitperson"
        Me.Label71.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbUrlGast
        '
        Me.tbUrlGast.Location = New System.Drawing.Point(200, 108)
        Me.tbUrlGast.MaxLength = 100
        Me.tbUrlGast.Name = "tbUrlGast"
        Me.tbUrlGast.Size = New System.Drawing.Size(256, 20)
        Me.tbUrlGast.TabIndex = 9
        Me.tbUrlGast.Tag = ""
        '
        'Label40
        '
        Me.Label40.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label40.Location = New System.Drawing.Point(20, 112)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(172, 16)
        Me.Label40.TabIndex = 8
        Me.Label40.Text = "Web-Adresse (URL)"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbEmailGast
        '
        Me.tbEmailGast.Location = New System.Drawing.Point(200, 84)
        Me.tbEmailGast.MaxLength = 100
        Me.tbEmailGast.Name = "tbEmailGast"
        Me.tbEmailGast.Size = New System.Drawing.Size(256, 20)
        Me.tbEmailGast.TabIndex = 7
        Me.tbEmailGast.Tag = ""
        '
        'Label41
        '
        Me.Label41.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label41.Location = New System.Drawing.Point(20, 88)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(172, 16)
        Me.Label41.TabIndex = 6
        Me.Label41.Text = "E-Mail"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TbMobileGast
        '
        Me.TbMobileGast.Location = New System.Drawing.Point(200, 36)
        Me.TbMobileGast.MaxLength = 50
        Me.TbMobileGast.Name = "TbMobileGast"
        Me.TbMobileGast.Size = New System.Drawing.Size(256, 20)
        Me.TbMobileGast.TabIndex = 3
        Me.TbMobileGast.Tag = ""
        '
        'Label42
        '
        Me.Label42.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label42.Location = New System.Drawing.Point(20, 40)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(172, 16)
        Me.Label42.TabIndex = 2
        Me.Label42.Text = "Mobile"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbTelefaxGast
        '
        Me.tbTelefaxGast.Location = New System.Drawing.Point(200, 60)
        Me.tbTelefaxGast.MaxLength = 50
        Me.tbTelefaxGast.Name = "tbTelefaxGast"
        Me.tbTelefaxGast.Size = New System.Drawing.Size(256, 20)
        Me.tbTelefaxGast.TabIndex = 5
        Me.tbTelefaxGast.Tag = ""
        '
        'Label43
        '
        Me.Label43.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label43.Location = New System.Drawing.Point(20, 64)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(172, 16)
        Me.Label43.TabIndex = 4
        Me.Label43.Text = "Fax"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbTelefonGast
        '
        Me.tbTelefonGast.Location = New System.Drawing.Point(200, 12)
        Me.tbTelefonGast.MaxLength = 50
        Me.tbTelefonGast.Name = "tbTelefonGast"
        Me.tbTelefonGast.Size = New System.Drawing.Size(256, 20)
        Me.tbTelefonGast.TabIndex = 1
        Me.tbTelefonGast.Tag = ""
        '
        'Label44
        '
        Me.Label44.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label44.Location = New System.Drawing.Point(20, 16)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(172, 16)
        Me.Label44.TabIndex = 0
        Me.Label44.Text = "Telefon"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbBemerkungGast
        '
        Me.tbBemerkungGast.Location = New System.Drawing.Point(200, 312)
        Me.tbBemerkungGast.MaxLength = 255
        Me.tbBemerkungGast.Multiline = True
        Me.tbBemerkungGast.Name = "tbBemerkungGast"
        Me.tbBemerkungGast.Size = New System.Drawing.Size(256, 56)
        Me.tbBemerkungGast.TabIndex = 21
        Me.tbBemerkungGast.Tag = ""
        '
        'Label50
        '
        Me.Label50.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label50.Location = New System.Drawing.Point(20, 316)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(172, 16)
        Me.Label50.TabIndex = 20
        Me.Label50.Text = "Bemerkungen"
        Me.Label50.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbStatusGast
        '
        Me.cbStatusGast.Location = New System.Drawing.Point(200, 240)
        Me.cbStatusGast.MaxLength = 20
        Me.cbStatusGast.Name = "cbStatusGast"
        Me.cbStatusGast.Size = New System.Drawing.Size(192, 21)
        Me.cbStatusGast.TabIndex = 19
        Me.cbStatusGast.Tag = ""
        '
        'Label51
        '
        Me.Label51.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label51.Location = New System.Drawing.Point(8, 244)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(184, 15)
        Me.Label51.TabIndex = 18
        Me.Label51.Text = "Kundenstatus"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label53
        '
        Me.Label53.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label53.Location = New System.Drawing.Point(8, 168)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(184, 16)
        Me.Label53.TabIndex = 12
        Me.Label53.Text = "Geburtsdatum Begleitperson"
        Me.Label53.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'udGebDatPartnerGast
        '
        Me.udGebDatPartnerGast.CursorPosition = UniNum.UniDate.CursorPositionen.Standart
        Me.udGebDatPartnerGast.FormatString = Nothing
        Me.udGebDatPartnerGast.Location = New System.Drawing.Point(200, 164)
        Me.udGebDatPartnerGast.MaxLength = 10
        Me.udGebDatPartnerGast.Name = "udGebDatPartnerGast"
        Me.udGebDatPartnerGast.Size = New System.Drawing.Size(108, 20)
        Me.udGebDatPartnerGast.TabIndex = 13
        Me.udGebDatPartnerGast.Tag = ""
        Me.udGebDatPartnerGast.Value = New Date(1900, 1, 1, 0, 0, 0, 0)
        '
        'Label54
        '
        Me.Label54.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label54.Location = New System.Drawing.Point(20, 144)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(172, 15)
        Me.Label54.TabIndex = 10
        Me.Label54.Text = "Geburtsdatum"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'udGebdatGast
        '
        Me.udGebdatGast.CursorPosition = UniNum.UniDate.CursorPositionen.Standart
        Me.udGebdatGast.FormatString = Nothing
        Me.udGebdatGast.Location = New System.Drawing.Point(200, 140)
        Me.udGebdatGast.MaxLength = 10
        Me.udGebdatGast.Name = "udGebdatGast"
        Me.udGebdatGast.Size = New System.Drawing.Size(108, 20)
        Me.udGebdatGast.TabIndex = 11
        Me.udGebdatGast.Tag = ""
        Me.udGebdatGast.Value = New Date(1900, 1, 1, 0, 0, 0, 0)
        '
        '_2tpHistorieGast
        '
        Me._2tpHistorieGast.Controls.Add(Me.lblAnreisenLast)
        Me._2tpHistorieGast.Controls.Add(Me.lblAnreisenLfd)
        Me._2tpHistorieGast.Controls.Add(Me.lblAnreisenTotal)
        Me._2tpHistorieGast.Controls.Add(Me.Label18)
        Me._2tpHistorieGast.Controls.Add(Me.lblUmsatzTotalLast)
        Me._2tpHistorieGast.Controls.Add(Me.lblUmsatzTotalLfd)
        Me._2tpHistorieGast.Controls.Add(Me.lblUmsatzTotal)
        Me._2tpHistorieGast.Controls.Add(Me.Label5)
        Me._2tpHistorieGast.Controls.Add(Me.Label6)
        Me._2tpHistorieGast.Controls.Add(Me.AnzOverLast)
        Me._2tpHistorieGast.Controls.Add(Me.Label4)
        Me._2tpHistorieGast.Controls.Add(Me.AnzOverLfd)
        Me._2tpHistorieGast.Controls.Add(Me.Label3)
        Me._2tpHistorieGast.Controls.Add(Me.AnzOverTotal)
        Me._2tpHistorieGast.Controls.Add(Me.Label2)
        Me._2tpHistorieGast.Controls.Add(Me.lvHistorieGast)
        Me._2tpHistorieGast.Location = New System.Drawing.Point(23, 4)
        Me._2tpHistorieGast.Name = "_2tpHistorieGast"
        Me._2tpHistorieGast.Size = New System.Drawing.Size(549, 384)
        Me._2tpHistorieGast.TabIndex = 3
        Me._2tpHistorieGast.Tag = "legende"
        Me._2tpHistorieGast.Text = "Historie"
        Me._2tpHistorieGast.Visible = False
        '
        'lblAnreisenLast
        '
        Me.lblAnreisenLast.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAnreisenLast.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblAnreisenLast.Location = New System.Drawing.Point(368, 28)
        Me.lblAnreisenLast.Name = "lblAnreisenLast"
        Me.lblAnreisenLast.Size = New System.Drawing.Size(88, 16)
        Me.lblAnreisenLast.TabIndex = 15
        Me.lblAnreisenLast.Tag = "NOMULT"
        Me.lblAnreisenLast.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAnreisenLfd
        '
        Me.lblAnreisenLfd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAnreisenLfd.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblAnreisenLfd.Location = New System.Drawing.Point(252, 28)
        Me.lblAnreisenLfd.Name = "lblAnreisenLfd"
        Me.lblAnreisenLfd.Size = New System.Drawing.Size(88, 16)
        Me.lblAnreisenLfd.TabIndex = 14
        Me.lblAnreisenLfd.Tag = "NOMULT"
        Me.lblAnreisenLfd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAnreisenTotal
        '
        Me.lblAnreisenTotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAnreisenTotal.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblAnreisenTotal.Location = New System.Drawing.Point(136, 28)
        Me.lblAnreisenTotal.Name = "lblAnreisenTotal"
        Me.lblAnreisenTotal.Size = New System.Drawing.Size(88, 16)
        Me.lblAnreisenTotal.TabIndex = 13
        Me.lblAnreisenTotal.Tag = "NOMULT"
        Me.lblAnreisenTotal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label18.Location = New System.Drawing.Point(8, 28)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(124, 16)
        Me.Label18.TabIndex = 12
        Me.Label18.Text = "Anreisen"
        '
        'lblUmsatzTotalLast
        '
        Me.lblUmsatzTotalLast.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUmsatzTotalLast.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblUmsatzTotalLast.Location = New System.Drawing.Point(368, 68)
        Me.lblUmsatzTotalLast.Name = "lblUmsatzTotalLast"
        Me.lblUmsatzTotalLast.Size = New System.Drawing.Size(88, 16)
        Me.lblUmsatzTotalLast.TabIndex = 11
        Me.lblUmsatzTotalLast.Tag = "NOMULT"
        Me.lblUmsatzTotalLast.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUmsatzTotalLfd
        '
        Me.lblUmsatzTotalLfd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUmsatzTotalLfd.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblUmsatzTotalLfd.Location = New System.Drawing.Point(252, 68)
        Me.lblUmsatzTotalLfd.Name = "lblUmsatzTotalLfd"
        Me.lblUmsatzTotalLfd.Size = New System.Drawing.Size(88, 16)
        Me.lblUmsatzTotalLfd.TabIndex = 10
        Me.lblUmsatzTotalLfd.Tag = "NOMULT"
        Me.lblUmsatzTotalLfd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUmsatzTotal
        '
        Me.lblUmsatzTotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUmsatzTotal.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblUmsatzTotal.Location = New System.Drawing.Point(136, 68)
        Me.lblUmsatzTotal.Name = "lblUmsatzTotal"
        Me.lblUmsatzTotal.Size = New System.Drawing.Size(88, 16)
        Me.lblUmsatzTotal.TabIndex = 9
        Me.lblUmsatzTotal.Tag = "NOMULT"
        Me.lblUmsatzTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label5.Location = New System.Drawing.Point(8, 68)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(124, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Rechnungsausgang"
        '
        'Label6
        '
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label6.Location = New System.Drawing.Point(372, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 16)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Vorjahr"
        '
        'AnzOverLast
        '
        Me.AnzOverLast.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AnzOverLast.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.AnzOverLast.Location = New System.Drawing.Point(368, 48)
        Me.AnzOverLast.Name = "AnzOverLast"
        Me.AnzOverLast.Size = New System.Drawing.Size(88, 16)
        Me.AnzOverLast.TabIndex = 6
        Me.AnzOverLast.Tag = "NOMULT"
        Me.AnzOverLast.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label4.Location = New System.Drawing.Point(256, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 16)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Lfd. Jahr"
        '
        'AnzOverLfd
        '
        Me.AnzOverLfd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AnzOverLfd.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.AnzOverLfd.Location = New System.Drawing.Point(252, 48)
        Me.AnzOverLfd.Name = "AnzOverLfd"
        Me.AnzOverLfd.Size = New System.Drawing.Size(88, 16)
        Me.AnzOverLfd.TabIndex = 4
        Me.AnzOverLfd.Tag = "NOMULT"
        Me.AnzOverLfd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label3.Location = New System.Drawing.Point(140, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Gesamt"
        '
        'AnzOverTotal
        '
        Me.AnzOverTotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AnzOverTotal.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.AnzOverTotal.Location = New System.Drawing.Point(136, 48)
        Me.AnzOverTotal.Name = "AnzOverTotal"
        Me.AnzOverTotal.Size = New System.Drawing.Size(88, 16)
        Me.AnzOverTotal.TabIndex = 2
        Me.AnzOverTotal.Tag = "NOMULT"
        Me.AnzOverTotal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Übernachtungen"
        '
        'lvHistorieGast
        '
        Me.lvHistorieGast.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvHistorieGast.FullRowSelect = True
        Me.lvHistorieGast.Location = New System.Drawing.Point(4, 88)
        Me.lvHistorieGast.MultiSelect = False
        Me.lvHistorieGast.Name = "lvHistorieGast"
        Me.lvHistorieGast.Size = New System.Drawing.Size(544, 292)
        Me.lvHistorieGast.TabIndex = 0
        Me.lvHistorieGast.UseCompatibleStateImageBehavior = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lblRabatt)
        Me.TabPage3.Controls.Add(Me.chkVerankert)
        Me.TabPage3.Controls.Add(Me.txtZeit)
        Me.TabPage3.Controls.Add(Me.Label24)
        Me.TabPage3.Controls.Add(Me.lblAr4)
        Me.TabPage3.Controls.Add(Me.lblAr3)
        Me.TabPage3.Controls.Add(Me.lblAr2)
        Me.TabPage3.Controls.Add(Me.lblAr1)
        Me.TabPage3.Controls.Add(Me.lblAr0)
        Me.TabPage3.Controls.Add(Me.lblT4)
        Me.TabPage3.Controls.Add(Me.lblEB4)
        Me.TabPage3.Controls.Add(Me.lblPP4)
        Me.TabPage3.Controls.Add(Me.lblT3)
        Me.TabPage3.Controls.Add(Me.lblT2)
        Me.TabPage3.Controls.Add(Me.lblt1)
        Me.TabPage3.Controls.Add(Me.lblt0)
        Me.TabPage3.Controls.Add(Me.lblEB3)
        Me.TabPage3.Controls.Add(Me.lblEB2)
        Me.TabPage3.Controls.Add(Me.lblEB1)
        Me.TabPage3.Controls.Add(Me.lblPP3)
        Me.TabPage3.Controls.Add(Me.lblPP2)
        Me.TabPage3.Controls.Add(Me.lblPP1)
        Me.TabPage3.Controls.Add(Me.lblEB0)
        Me.TabPage3.Controls.Add(Me.lblPP0)
        Me.TabPage3.Controls.Add(Me.unEpreis4)
        Me.TabPage3.Controls.Add(Me.unAnzahl4)
        Me.TabPage3.Controls.Add(Me.tbTagesleistung4)
        Me.TabPage3.Controls.Add(Me.lblSchnittPreis4)
        Me.TabPage3.Controls.Add(Me.UnAnzKinder)
        Me.TabPage3.Controls.Add(Me.lblWotagAb)
        Me.TabPage3.Controls.Add(Me.lblWoTagAn)
        Me.TabPage3.Controls.Add(Me.dtpAbreise)
        Me.TabPage3.Controls.Add(Me.dtpAnreise)
        Me.TabPage3.Controls.Add(Me.unNaechte)
        Me.TabPage3.Controls.Add(Me.Label20)
        Me.TabPage3.Controls.Add(Me.Label19)
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage3.Controls.Add(Me.unEpreis3)
        Me.TabPage3.Controls.Add(Me.unEpreis2)
        Me.TabPage3.Controls.Add(Me.unEpreis1)
        Me.TabPage3.Controls.Add(Me.lblSonderpreis)
        Me.TabPage3.Controls.Add(Me.lblSchnittpreis)
        Me.TabPage3.Controls.Add(Me.Label32)
        Me.TabPage3.Controls.Add(Me.unAnzahl3)
        Me.TabPage3.Controls.Add(Me.lblGesamtTotal)
        Me.TabPage3.Controls.Add(Me.tbTagesleistung3)
        Me.TabPage3.Controls.Add(Me.unAnzahl2)
        Me.TabPage3.Controls.Add(Me.tbTagesleistung2)
        Me.TabPage3.Controls.Add(Me.lblGesamtTotalSonder)
        Me.TabPage3.Controls.Add(Me.lblSchnittpreisSonder)
        Me.TabPage3.Controls.Add(Me.Label28)
        Me.TabPage3.Controls.Add(Me.unAnzahl1)
        Me.TabPage3.Controls.Add(Me.tbTagesleistung1)
        Me.TabPage3.Controls.Add(Me.CheckBox1)
        Me.TabPage3.Controls.Add(Me.Label23)
        Me.TabPage3.Controls.Add(Me.lblSchnittPreis3)
        Me.TabPage3.Controls.Add(Me.lblZimmerNr)
        Me.TabPage3.Controls.Add(Me.unAnzPersonen)
        Me.TabPage3.Controls.Add(Me.lblSchnittPreis2)
        Me.TabPage3.Controls.Add(Me.lblSchnittPreis1)
        Me.TabPage3.Controls.Add(Me.Label30)
        Me.TabPage3.Controls.Add(Me.Label56)
        Me.TabPage3.Controls.Add(Me.Label55)
        Me.TabPage3.Controls.Add(Me.cbPreisliste)
        Me.TabPage3.Controls.Add(Me.cbKategorie)
        Me.TabPage3.Controls.Add(Me.Label21)
        Me.TabPage3.Controls.Add(Me.tbZimmerNr)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(580, 407)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Reservierung"
        '
        'lblRabatt
        '
        Me.lblRabatt.Location = New System.Drawing.Point(16, 128)
        Me.lblRabatt.Name = "lblRabatt"
        Me.lblRabatt.Size = New System.Drawing.Size(488, 16)
        Me.lblRabatt.TabIndex = 133
        Me.lblRabatt.Tag = "NOMULT"
        Me.lblRabatt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkVerankert
        '
        Me.chkVerankert.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkVerankert.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkVerankert.Location = New System.Drawing.Point(20, 336)
        Me.chkVerankert.Name = "chkVerankert"
        Me.chkVerankert.Size = New System.Drawing.Size(524, 16)
        Me.chkVerankert.TabIndex = 55
        Me.chkVerankert.Text = "Soll der Gast auf dem Zimmer verankert werden? (kein Umzug)"
        '
        'txtZeit
        '
        Me.txtZeit.Location = New System.Drawing.Point(452, 304)
        Me.txtZeit.MaxLength = 10
        Me.txtZeit.Name = "txtZeit"
        Me.txtZeit.Size = New System.Drawing.Size(92, 20)
        Me.txtZeit.TabIndex = 54
        '
        'Label24
        '
        Me.Label24.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label24.Location = New System.Drawing.Point(60, 308)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(388, 16)
        Me.Label24.TabIndex = 53
        Me.Label24.Text = "Voraussichtliche  Ankunftszeit"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAr4
        '
        Me.lblAr4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAr4.Location = New System.Drawing.Point(16, 228)
        Me.lblAr4.Name = "lblAr4"
        Me.lblAr4.Size = New System.Drawing.Size(16, 16)
        Me.lblAr4.TabIndex = 41
        Me.lblAr4.Tag = "NOMULT"
        Me.lblAr4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAr3
        '
        Me.lblAr3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAr3.Location = New System.Drawing.Point(16, 208)
        Me.lblAr3.Name = "lblAr3"
        Me.lblAr3.Size = New System.Drawing.Size(16, 16)
        Me.lblAr3.TabIndex = 35
        Me.lblAr3.Tag = "NOMULT"
        Me.lblAr3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAr2
        '
        Me.lblAr2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAr2.Location = New System.Drawing.Point(16, 188)
        Me.lblAr2.Name = "lblAr2"
        Me.lblAr2.Size = New System.Drawing.Size(16, 16)
        Me.lblAr2.TabIndex = 29
        Me.lblAr2.Tag = "NOMULT"
        Me.lblAr2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAr1
        '
        Me.lblAr1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAr1.Location = New System.Drawing.Point(16, 168)
        Me.lblAr1.Name = "lblAr1"
        Me.lblAr1.Size = New System.Drawing.Size(16, 16)
        Me.lblAr1.TabIndex = 23
        Me.lblAr1.Tag = "NOMULT"
        Me.lblAr1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAr0
        '
        Me.lblAr0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAr0.Location = New System.Drawing.Point(16, 152)
        Me.lblAr0.Name = "lblAr0"
        Me.lblAr0.Size = New System.Drawing.Size(16, 12)
        Me.lblAr0.TabIndex = 17
        Me.lblAr0.Tag = "NOMULT"
        Me.lblAr0.Text = "A"
        Me.lblAr0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblT4
        '
        Me.lblT4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblT4.Location = New System.Drawing.Point(64, 228)
        Me.lblT4.Name = "lblT4"
        Me.lblT4.Size = New System.Drawing.Size(16, 16)
        Me.lblT4.TabIndex = 42
        Me.lblT4.Tag = "NOMULT"
        Me.lblT4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEB4
        '
        Me.lblEB4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblEB4.Location = New System.Drawing.Point(48, 228)
        Me.lblEB4.Name = "lblEB4"
        Me.lblEB4.Size = New System.Drawing.Size(16, 16)
        Me.lblEB4.TabIndex = 123
        Me.lblEB4.Tag = "NOMULT"
        Me.lblEB4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPP4
        '
        Me.lblPP4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPP4.Location = New System.Drawing.Point(32, 228)
        Me.lblPP4.Name = "lblPP4"
        Me.lblPP4.Size = New System.Drawing.Size(16, 16)
        Me.lblPP4.TabIndex = 122
        Me.lblPP4.Tag = "NOMULT"
        Me.lblPP4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblT3
        '
        Me.lblT3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblT3.Location = New System.Drawing.Point(64, 208)
        Me.lblT3.Name = "lblT3"
        Me.lblT3.Size = New System.Drawing.Size(16, 16)
        Me.lblT3.TabIndex = 36
        Me.lblT3.Tag = "NOMULT"
        Me.lblT3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblT2
        '
        Me.lblT2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblT2.Location = New System.Drawing.Point(64, 188)
        Me.lblT2.Name = "lblT2"
        Me.lblT2.Size = New System.Drawing.Size(16, 16)
        Me.lblT2.TabIndex = 30
        Me.lblT2.Tag = "NOMULT"
        Me.lblT2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblt1
        '
        Me.lblt1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblt1.Location = New System.Drawing.Point(64, 168)
        Me.lblt1.Name = "lblt1"
        Me.lblt1.Size = New System.Drawing.Size(16, 16)
        Me.lblt1.TabIndex = 24
        Me.lblt1.Tag = "NOMULT"
        Me.lblt1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblt0
        '
        Me.lblt0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblt0.Location = New System.Drawing.Point(64, 152)
        Me.lblt0.Name = "lblt0"
        Me.lblt0.Size = New System.Drawing.Size(16, 12)
        Me.lblt0.TabIndex = 18
        Me.lblt0.Tag = "NOMULT"
        Me.lblt0.Text = "T"
        Me.lblt0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEB3
        '
        Me.lblEB3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblEB3.Location = New System.Drawing.Point(48, 208)
        Me.lblEB3.Name = "lblEB3"
        Me.lblEB3.Size = New System.Drawing.Size(16, 16)
        Me.lblEB3.TabIndex = 117
        Me.lblEB3.Tag = "NOMULT"
        Me.lblEB3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEB2
        '
        Me.lblEB2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblEB2.Location = New System.Drawing.Point(48, 188)
        Me.lblEB2.Name = "lblEB2"
        Me.lblEB2.Size = New System.Drawing.Size(16, 16)
        Me.lblEB2.TabIndex = 115
        Me.lblEB2.Tag = "NOMULT"
        Me.lblEB2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEB1
        '
        Me.lblEB1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblEB1.Location = New System.Drawing.Point(48, 168)
        Me.lblEB1.Name = "lblEB1"
        Me.lblEB1.Size = New System.Drawing.Size(16, 16)
        Me.lblEB1.TabIndex = 113
        Me.lblEB1.Tag = "NOMULT"
        Me.lblEB1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPP3
        '
        Me.lblPP3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPP3.Location = New System.Drawing.Point(32, 208)
        Me.lblPP3.Name = "lblPP3"
        Me.lblPP3.Size = New System.Drawing.Size(16, 16)
        Me.lblPP3.TabIndex = 116
        Me.lblPP3.Tag = "NOMULT"
        Me.lblPP3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPP2
        '
        Me.lblPP2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPP2.Location = New System.Drawing.Point(32, 188)
        Me.lblPP2.Name = "lblPP2"
        Me.lblPP2.Size = New System.Drawing.Size(16, 16)
        Me.lblPP2.TabIndex = 114
        Me.lblPP2.Tag = "NOMULT"
        Me.lblPP2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPP1
        '
        Me.lblPP1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPP1.Location = New System.Drawing.Point(32, 168)
        Me.lblPP1.Name = "lblPP1"
        Me.lblPP1.Size = New System.Drawing.Size(16, 16)
        Me.lblPP1.TabIndex = 112
        Me.lblPP1.Tag = "NOMULT"
        Me.lblPP1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEB0
        '
        Me.lblEB0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEB0.Location = New System.Drawing.Point(48, 152)
        Me.lblEB0.Name = "lblEB0"
        Me.lblEB0.Size = New System.Drawing.Size(16, 12)
        Me.lblEB0.TabIndex = 111
        Me.lblEB0.Tag = "NOMULT"
        Me.lblEB0.Text = "E"
        Me.lblEB0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPP0
        '
        Me.lblPP0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPP0.Location = New System.Drawing.Point(32, 152)
        Me.lblPP0.Name = "lblPP0"
        Me.lblPP0.Size = New System.Drawing.Size(16, 12)
        Me.lblPP0.TabIndex = 110
        Me.lblPP0.Tag = "NOMULT"
        Me.lblPP0.Text = "P"
        Me.lblPP0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'unEpreis4
        '
        Me.unEpreis4.CursorPosition = UniNum.UniNum.CursorPositionen.Standart
        Me.unEpreis4.FormatString = "Currency"
        Me.unEpreis4.Inputstyl = UniNum.UniNum.Inputstyls.Numerisch
        Me.unEpreis4.Location = New System.Drawing.Point(436, 228)
        Me.unEpreis4.MaxLength = 10
        Me.unEpreis4.Name = "unEpreis4"
        Me.unEpreis4.Size = New System.Drawing.Size(104, 20)
        Me.unEpreis4.TabIndex = 46
        Me.unEpreis4.Value = 0
        '
        'unAnzahl4
        '
        Me.unAnzahl4.CursorPosition = UniNum.UniNum.CursorPositionen.Standart
        Me.unAnzahl4.FormatString = Nothing
        Me.unAnzahl4.Inputstyl = UniNum.UniNum.Inputstyls.Int
        Me.unAnzahl4.Location = New System.Drawing.Point(204, 228)
        Me.unAnzahl4.MaxLength = 4
        Me.unAnzahl4.Name = "unAnzahl4"
        Me.unAnzahl4.Size = New System.Drawing.Size(40, 20)
        Me.unAnzahl4.TabIndex = 44
        Me.unAnzahl4.Value = 0
        '
        'tbTagesleistung4
        '
        Me.tbTagesleistung4.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbTagesleistung4.Location = New System.Drawing.Point(84, 228)
        Me.tbTagesleistung4.MaxLength = 10
        Me.tbTagesleistung4.Name = "tbTagesleistung4"
        Me.tbTagesleistung4.Size = New System.Drawing.Size(88, 20)
        Me.tbTagesleistung4.TabIndex = 43
        '
        'lblSchnittPreis4
        '
        Me.lblSchnittPreis4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnittPreis4.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblSchnittPreis4.Location = New System.Drawing.Point(264, 228)
        Me.lblSchnittPreis4.Name = "lblSchnittPreis4"
        Me.lblSchnittPreis4.Size = New System.Drawing.Size(112, 20)
        Me.lblSchnittPreis4.TabIndex = 45
        Me.lblSchnittPreis4.Tag = "NOMULT"
        Me.lblSchnittPreis4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'UnAnzKinder
        '
        Me.UnAnzKinder.CursorPosition = UniNum.UniNum.CursorPositionen.Standart
        Me.UnAnzKinder.FormatString = Nothing
        Me.UnAnzKinder.Inputstyl = UniNum.UniNum.Inputstyls.Int
        Me.UnAnzKinder.Location = New System.Drawing.Point(380, 72)
        Me.UnAnzKinder.MaxLength = 32767
        Me.UnAnzKinder.Name = "UnAnzKinder"
        Me.UnAnzKinder.Size = New System.Drawing.Size(24, 20)
        Me.UnAnzKinder.TabIndex = 13
        Me.UnAnzKinder.Value = 0
        Me.UnAnzKinder.Visible = False
        '
        'lblWotagAb
        '
        Me.lblWotagAb.Location = New System.Drawing.Point(488, 28)
        Me.lblWotagAb.Name = "lblWotagAb"
        Me.lblWotagAb.Size = New System.Drawing.Size(56, 16)
        Me.lblWotagAb.TabIndex = 7
        Me.lblWotagAb.Tag = "NOMULT"
        Me.lblWotagAb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblWoTagAn
        '
        Me.lblWoTagAn.Location = New System.Drawing.Point(120, 28)
        Me.lblWoTagAn.Name = "lblWoTagAn"
        Me.lblWoTagAn.Size = New System.Drawing.Size(48, 16)
        Me.lblWoTagAn.TabIndex = 4
        Me.lblWoTagAn.Tag = "NOMULT"
        Me.lblWoTagAn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtpAbreise
        '
        Me.dtpAbreise.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpAbreise.Location = New System.Drawing.Point(396, 24)
        Me.dtpAbreise.Name = "dtpAbreise"
        Me.dtpAbreise.Size = New System.Drawing.Size(88, 20)
        Me.dtpAbreise.TabIndex = 6
        '
        'dtpAnreise
        '
        Me.dtpAnreise.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpAnreise.Location = New System.Drawing.Point(28, 24)
        Me.dtpAnreise.Name = "dtpAnreise"
        Me.dtpAnreise.Size = New System.Drawing.Size(88, 20)
        Me.dtpAnreise.TabIndex = 3
        '
        'unNaechte
        '
        Me.unNaechte.CursorPosition = UniNum.UniNum.CursorPositionen.Standart
        Me.unNaechte.FormatString = Nothing
        Me.unNaechte.Inputstyl = UniNum.UniNum.Inputstyls.Int
        Me.unNaechte.Location = New System.Drawing.Point(268, 24)
        Me.unNaechte.MaxLength = 5
        Me.unNaechte.Name = "unNaechte"
        Me.unNaechte.Size = New System.Drawing.Size(40, 20)
        Me.unNaechte.TabIndex = 5
        Me.unNaechte.Value = 1
        '
        'Label20
        '
        Me.Label20.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label20.Location = New System.Drawing.Point(228, 8)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(132, 16)
        Me.Label20.TabIndex = 1
        Me.Label20.Text = "Übernachtungen"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label19
        '
        Me.Label19.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label19.Location = New System.Drawing.Point(396, 8)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(152, 16)
        Me.Label19.TabIndex = 2
        Me.Label19.Text = "Abreisedatum"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label15.Location = New System.Drawing.Point(28, 8)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(136, 16)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Anreisedatum"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'unEpreis3
        '
        Me.unEpreis3.CursorPosition = UniNum.UniNum.CursorPositionen.Standart
        Me.unEpreis3.FormatString = "Currency"
        Me.unEpreis3.Inputstyl = UniNum.UniNum.Inputstyls.Numerisch
        Me.unEpreis3.Location = New System.Drawing.Point(436, 208)
        Me.unEpreis3.MaxLength = 10
        Me.unEpreis3.Name = "unEpreis3"
        Me.unEpreis3.Size = New System.Drawing.Size(104, 20)
        Me.unEpreis3.TabIndex = 40
        Me.unEpreis3.Value = 0
        '
        'unEpreis2
        '
        Me.unEpreis2.CursorPosition = UniNum.UniNum.CursorPositionen.Standart
        Me.unEpreis2.FormatString = "Currency"
        Me.unEpreis2.Inputstyl = UniNum.UniNum.Inputstyls.Numerisch
        Me.unEpreis2.Location = New System.Drawing.Point(436, 188)
        Me.unEpreis2.MaxLength = 10
        Me.unEpreis2.Name = "unEpreis2"
        Me.unEpreis2.Size = New System.Drawing.Size(104, 20)
        Me.unEpreis2.TabIndex = 34
        Me.unEpreis2.Value = 0
        '
        'unEpreis1
        '
        Me.unEpreis1.CursorPosition = UniNum.UniNum.CursorPositionen.Standart
        Me.unEpreis1.FormatString = "Currency"
        Me.unEpreis1.Inputstyl = UniNum.UniNum.Inputstyls.Numerisch
        Me.unEpreis1.Location = New System.Drawing.Point(436, 168)
        Me.unEpreis1.MaxLength = 10
        Me.unEpreis1.Name = "unEpreis1"
        Me.unEpreis1.Size = New System.Drawing.Size(104, 20)
        Me.unEpreis1.TabIndex = 28
        Me.unEpreis1.Value = 0
        '
        'lblSonderpreis
        '
        Me.lblSonderpreis.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblSonderpreis.Location = New System.Drawing.Point(404, 152)
        Me.lblSonderpreis.Name = "lblSonderpreis"
        Me.lblSonderpreis.Size = New System.Drawing.Size(136, 16)
        Me.lblSonderpreis.TabIndex = 22
        Me.lblSonderpreis.Text = "Sonderpreis"
        Me.lblSonderpreis.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSchnittpreis
        '
        Me.lblSchnittpreis.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnittpreis.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblSchnittpreis.Location = New System.Drawing.Point(264, 276)
        Me.lblSchnittpreis.Name = "lblSchnittpreis"
        Me.lblSchnittpreis.Size = New System.Drawing.Size(112, 20)
        Me.lblSchnittpreis.TabIndex = 51
        Me.lblSchnittpreis.Tag = "NOMULT"
        Me.lblSchnittpreis.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label32
        '
        Me.Label32.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label32.Location = New System.Drawing.Point(20, 260)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(240, 16)
        Me.Label32.TabIndex = 47
        Me.Label32.Text = "Gesamtpreis der Reservierung"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'unAnzahl3
        '
        Me.unAnzahl3.CursorPosition = UniNum.UniNum.CursorPositionen.Standart
        Me.unAnzahl3.FormatString = Nothing
        Me.unAnzahl3.Inputstyl = UniNum.UniNum.Inputstyls.Int
        Me.unAnzahl3.Location = New System.Drawing.Point(204, 208)
        Me.unAnzahl3.MaxLength = 4
        Me.unAnzahl3.Name = "unAnzahl3"
        Me.unAnzahl3.Size = New System.Drawing.Size(40, 20)
        Me.unAnzahl3.TabIndex = 38
        Me.unAnzahl3.Value = 0
        '
        'lblGesamtTotal
        '
        Me.lblGesamtTotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGesamtTotal.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblGesamtTotal.Location = New System.Drawing.Point(264, 256)
        Me.lblGesamtTotal.Name = "lblGesamtTotal"
        Me.lblGesamtTotal.Size = New System.Drawing.Size(112, 20)
        Me.lblGesamtTotal.TabIndex = 48
        Me.lblGesamtTotal.Tag = "NOMULT"
        Me.lblGesamtTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbTagesleistung3
        '
        Me.tbTagesleistung3.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbTagesleistung3.Location = New System.Drawing.Point(84, 208)
        Me.tbTagesleistung3.MaxLength = 10
        Me.tbTagesleistung3.Name = "tbTagesleistung3"
        Me.tbTagesleistung3.Size = New System.Drawing.Size(88, 20)
        Me.tbTagesleistung3.TabIndex = 37
        '
        'unAnzahl2
        '
        Me.unAnzahl2.CursorPosition = UniNum.UniNum.CursorPositionen.Standart
        Me.unAnzahl2.FormatString = Nothing
        Me.unAnzahl2.Inputstyl = UniNum.UniNum.Inputstyls.Int
        Me.unAnzahl2.Location = New System.Drawing.Point(204, 188)
        Me.unAnzahl2.MaxLength = 4
        Me.unAnzahl2.Name = "unAnzahl2"
        Me.unAnzahl2.Size = New System.Drawing.Size(40, 20)
        Me.unAnzahl2.TabIndex = 32
        Me.unAnzahl2.Value = 0
        '
        'tbTagesleistung2
        '
        Me.tbTagesleistung2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbTagesleistung2.Location = New System.Drawing.Point(84, 188)
        Me.tbTagesleistung2.MaxLength = 10
        Me.tbTagesleistung2.Name = "tbTagesleistung2"
        Me.tbTagesleistung2.Size = New System.Drawing.Size(88, 20)
        Me.tbTagesleistung2.TabIndex = 31
        '
        'lblGesamtTotalSonder
        '
        Me.lblGesamtTotalSonder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGesamtTotalSonder.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblGesamtTotalSonder.Location = New System.Drawing.Point(436, 256)
        Me.lblGesamtTotalSonder.Name = "lblGesamtTotalSonder"
        Me.lblGesamtTotalSonder.Size = New System.Drawing.Size(104, 20)
        Me.lblGesamtTotalSonder.TabIndex = 49
        Me.lblGesamtTotalSonder.Tag = "NOMULT"
        Me.lblGesamtTotalSonder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSchnittpreisSonder
        '
        Me.lblSchnittpreisSonder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnittpreisSonder.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblSchnittpreisSonder.Location = New System.Drawing.Point(436, 276)
        Me.lblSchnittpreisSonder.Name = "lblSchnittpreisSonder"
        Me.lblSchnittpreisSonder.Size = New System.Drawing.Size(104, 20)
        Me.lblSchnittpreisSonder.TabIndex = 52
        Me.lblSchnittpreisSonder.Tag = "NOMULT"
        Me.lblSchnittpreisSonder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label28
        '
        Me.Label28.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label28.Location = New System.Drawing.Point(20, 280)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(240, 16)
        Me.Label28.TabIndex = 50
        Me.Label28.Text = "Durchschnittspreis je Tag"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'unAnzahl1
        '
        Me.unAnzahl1.CursorPosition = UniNum.UniNum.CursorPositionen.Standart
        Me.unAnzahl1.FormatString = Nothing
        Me.unAnzahl1.Inputstyl = UniNum.UniNum.Inputstyls.Int
        Me.unAnzahl1.Location = New System.Drawing.Point(204, 168)
        Me.unAnzahl1.MaxLength = 4
        Me.unAnzahl1.Name = "unAnzahl1"
        Me.unAnzahl1.Size = New System.Drawing.Size(40, 20)
        Me.unAnzahl1.TabIndex = 26
        Me.unAnzahl1.Value = 0
        '
        'tbTagesleistung1
        '
        Me.tbTagesleistung1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbTagesleistung1.Location = New System.Drawing.Point(84, 168)
        Me.tbTagesleistung1.MaxLength = 10
        Me.tbTagesleistung1.Name = "tbTagesleistung1"
        Me.tbTagesleistung1.Size = New System.Drawing.Size(88, 20)
        Me.tbTagesleistung1.TabIndex = 25
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(28, 104)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(316, 16)
        Me.CheckBox1.TabIndex = 15
        Me.CheckBox1.Text = "Preisliste erzwingen"
        '
        'Label23
        '
        Me.Label23.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label23.Location = New System.Drawing.Point(244, 56)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(132, 16)
        Me.Label23.TabIndex = 9
        Me.Label23.Text = "Personenzahl"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSchnittPreis3
        '
        Me.lblSchnittPreis3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnittPreis3.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblSchnittPreis3.Location = New System.Drawing.Point(264, 208)
        Me.lblSchnittPreis3.Name = "lblSchnittPreis3"
        Me.lblSchnittPreis3.Size = New System.Drawing.Size(112, 20)
        Me.lblSchnittPreis3.TabIndex = 39
        Me.lblSchnittPreis3.Tag = "NOMULT"
        Me.lblSchnittPreis3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblZimmerNr
        '
        Me.lblZimmerNr.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblZimmerNr.Location = New System.Drawing.Point(440, 56)
        Me.lblZimmerNr.Name = "lblZimmerNr"
        Me.lblZimmerNr.Size = New System.Drawing.Size(96, 16)
        Me.lblZimmerNr.TabIndex = 10
        Me.lblZimmerNr.Text = "Zimmer"
        Me.lblZimmerNr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'unAnzPersonen
        '
        Me.unAnzPersonen.CursorPosition = UniNum.UniNum.CursorPositionen.Standart
        Me.unAnzPersonen.FormatString = Nothing
        Me.unAnzPersonen.Inputstyl = UniNum.UniNum.Inputstyls.Int
        Me.unAnzPersonen.Location = New System.Drawing.Point(288, 72)
        Me.unAnzPersonen.MaxLength = 3
        Me.unAnzPersonen.Name = "unAnzPersonen"
        Me.unAnzPersonen.Size = New System.Drawing.Size(44, 20)
        Me.unAnzPersonen.TabIndex = 12
        Me.unAnzPersonen.Value = 0
        '
        'lblSchnittPreis2
        '
        Me.lblSchnittPreis2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnittPreis2.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblSchnittPreis2.Location = New System.Drawing.Point(264, 188)
        Me.lblSchnittPreis2.Name = "lblSchnittPreis2"
        Me.lblSchnittPreis2.Size = New System.Drawing.Size(112, 20)
        Me.lblSchnittPreis2.TabIndex = 33
        Me.lblSchnittPreis2.Tag = "NOMULT"
        Me.lblSchnittPreis2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSchnittPreis1
        '
        Me.lblSchnittPreis1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnittPreis1.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lblSchnittPreis1.Location = New System.Drawing.Point(264, 168)
        Me.lblSchnittPreis1.Name = "lblSchnittPreis1"
        Me.lblSchnittPreis1.Size = New System.Drawing.Size(112, 20)
        Me.lblSchnittPreis1.TabIndex = 27
        Me.lblSchnittPreis1.Tag = "NOMULT"
        Me.lblSchnittPreis1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label30
        '
        Me.Label30.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label30.Location = New System.Drawing.Point(264, 152)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(128, 16)
        Me.Label30.TabIndex = 21
        Me.Label30.Text = "Listenpreis / Tag"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label56
        '
        Me.Label56.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label56.Location = New System.Drawing.Point(192, 152)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(56, 16)
        Me.Label56.TabIndex = 20
        Me.Label56.Text = "Anzahl"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label55
        '
        Me.Label55.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label55.Location = New System.Drawing.Point(84, 152)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(104, 16)
        Me.Label55.TabIndex = 19
        Me.Label55.Text = "Tagesleistungen"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbPreisliste
        '
        Me.cbPreisliste.Location = New System.Drawing.Point(348, 100)
        Me.cbPreisliste.Name = "cbPreisliste"
        Me.cbPreisliste.Size = New System.Drawing.Size(196, 21)
        Me.cbPreisliste.TabIndex = 16
        Me.cbPreisliste.Visible = False
        '
        'cbKategorie
        '
        Me.cbKategorie.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cbKategorie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbKategorie.Location = New System.Drawing.Point(28, 72)
        Me.cbKategorie.Name = "cbKategorie"
        Me.cbKategorie.Size = New System.Drawing.Size(196, 21)
        Me.cbKategorie.TabIndex = 11
        '
        'Label21
        '
        Me.Label21.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label21.Location = New System.Drawing.Point(32, 56)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(192, 16)
        Me.Label21.TabIndex = 8
        Me.Label21.Text = "Zimmerkategorie"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbZimmerNr
        '
        Me.tbZimmerNr.Location = New System.Drawing.Point(440, 72)
        Me.tbZimmerNr.MaxLength = 5
        Me.tbZimmerNr.Name = "tbZimmerNr"
        Me.tbZimmerNr.Size = New System.Drawing.Size(64, 20)
        Me.tbZimmerNr.TabIndex = 14
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.chkOption)
        Me.TabPage2.Controls.Add(Me.gbOption)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(580, 407)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Optionen"
        '
        'chkOption
        '
        Me.chkOption.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkOption.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkOption.Location = New System.Drawing.Point(12, 80)
        Me.chkOption.Name = "chkOption"
        Me.chkOption.Size = New System.Drawing.Size(532, 16)
        Me.chkOption.TabIndex = 0
        Me.chkOption.Text = "Die Reservierung für diesen Gast auf Option setzen?"
        '
        'gbOption
        '
        Me.gbOption.Controls.Add(Me.udOptionsDatum)
        Me.gbOption.Controls.Add(Me.chkOptionDelete)
        Me.gbOption.Controls.Add(Me.Label35)
        Me.gbOption.Controls.Add(Me.unOptionBisTage)
        Me.gbOption.Controls.Add(Me.Label34)
        Me.gbOption.Controls.Add(Me.Label33)
        Me.gbOption.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.gbOption.Location = New System.Drawing.Point(12, 116)
        Me.gbOption.Name = "gbOption"
        Me.gbOption.Size = New System.Drawing.Size(532, 109)
        Me.gbOption.TabIndex = 1
        Me.gbOption.TabStop = False
        Me.gbOption.Text = "Optionstermin"
        Me.gbOption.Visible = False
        '
        'udOptionsDatum
        '
        Me.udOptionsDatum.CursorPosition = UniNum.UniDate.CursorPositionen.Standart
        Me.udOptionsDatum.FormatString = Nothing
        Me.udOptionsDatum.Location = New System.Drawing.Point(216, 20)
        Me.udOptionsDatum.MaxLength = 10
        Me.udOptionsDatum.Name = "udOptionsDatum"
        Me.udOptionsDatum.Size = New System.Drawing.Size(76, 20)
        Me.udOptionsDatum.TabIndex = 1
        Me.udOptionsDatum.Value = New Date(1900, 1, 1, 0, 0, 0, 0)
        '
        'chkOptionDelete
        '
        Me.chkOptionDelete.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkOptionDelete.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkOptionDelete.Location = New System.Drawing.Point(8, 68)
        Me.chkOptionDelete.Name = "chkOptionDelete"
        Me.chkOptionDelete.Size = New System.Drawing.Size(512, 32)
        Me.chkOptionDelete.TabIndex = 5
        Me.chkOptionDelete.Text = "Soll die Reservierung nach Ablauf der Option automatisch gelöscht werden?"
        '
        'Label35
        '
        Me.Label35.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label35.Location = New System.Drawing.Point(216, 44)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(300, 16)
        Me.Label35.TabIndex = 4
        Me.Label35.Text = "Tage vor Anreise"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'unOptionBisTage
        '
        Me.unOptionBisTage.CursorPosition = UniNum.UniNum.CursorPositionen.Standart
        Me.unOptionBisTage.FormatString = Nothing
        Me.unOptionBisTage.Inputstyl = UniNum.UniNum.Inputstyls.Int
        Me.unOptionBisTage.Location = New System.Drawing.Point(180, 40)
        Me.unOptionBisTage.MaxLength = 3
        Me.unOptionBisTage.Name = "unOptionBisTage"
        Me.unOptionBisTage.Size = New System.Drawing.Size(32, 20)
        Me.unOptionBisTage.TabIndex = 3
        Me.unOptionBisTage.Value = 0
        '
        'Label34
        '
        Me.Label34.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label34.Location = New System.Drawing.Point(8, 44)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(168, 16)
        Me.Label34.TabIndex = 2
        Me.Label34.Text = "Bis"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label33
        '
        Me.Label33.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.Label33.Location = New System.Drawing.Point(8, 22)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(204, 16)
        Me.Label33.TabIndex = 0
        Me.Label33.Text = "Ablaufatum der Option"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.TreeView1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 25)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(580, 407)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Tag = "konten"
        Me.TabPage4.Text = "Konten"
        '
        'TreeView1
        '
        Me.TreeView1.Location = New System.Drawing.Point(0, 4)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(576, 380)
        Me.TreeView1.TabIndex = 0
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.ListView1)
        Me.TabPage5.Location = New System.Drawing.Point(4, 25)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(580, 407)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Tag = "leistungen"
        Me.TabPage5.Text = "Tagesleistungen"
        '
        'ListView1
        '
        Me.ListView1.Location = New System.Drawing.Point(0, 4)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(580, 384)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(586, 25)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'CFrmBLPGastinfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(586, 496)
        Me.ControlBox = False
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CFrmBLPGastinfo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = "NOMULT"
        Me.Text = "Gastinformation"
        Me.TopMost = True
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.tcGast.ResumeLayout(False)
        Me.tpAdresseGast.ResumeLayout(False)
        Me.tpAdresseGast.PerformLayout()
        Me.tpPersGast.ResumeLayout(False)
        Me.tpPersGast.PerformLayout()
        Me._2tpHistorieGast.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.gbOption.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
