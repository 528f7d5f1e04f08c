Partial Class FrmReservKomplex
    Inherits System.Windows.Forms.Form

    'ACHTUNG: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmReservKomplex))
        Me.tcGastFirma = New System.Windows.Forms.TabControl
        Me.tpGast = New System.Windows.Forms.TabPage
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
        Me.lblLetzterPreis = New System.Windows.Forms.Label
        Me.lblLetzteAbreise = New System.Windows.Forms.Label
        Me.lblLetztesZimmer = New System.Windows.Forms.Label
        Me.Label78 = New System.Windows.Forms.Label
        Me.cbNationGast = New System.Windows.Forms.ComboBox
        Me.lblLandKurz = New System.Windows.Forms.Label
        Me.lblNationKurz = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.btmKreditkarteGast = New System.Windows.Forms.Button
        Me.cbLandGast = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label64 = New System.Windows.Forms.Label
        Me.tbBriefanredeGast = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.lblKurznameGastInfo = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.tbOrtGast = New System.Windows.Forms.TextBox
        Me.tbPLZGast = New System.Windows.Forms.TextBox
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
        Me.Label94 = New System.Windows.Forms.Label
        Me.tbSteuerIDGast = New System.Windows.Forms.TextBox
        Me.tbSteuerNrGast = New System.Windows.Forms.TextBox
        Me.Label89 = New System.Windows.Forms.Label
        Me.Label88 = New System.Windows.Forms.Label
        Me.tbPartnernameGast = New System.Windows.Forms.TextBox
        Me.tbPartnerVornameGast = New System.Windows.Forms.TextBox
        Me.Label70 = New System.Windows.Forms.Label
        Me.Label71 = New System.Windows.Forms.Label
        Me.udGebDatPartnerGast = New System.Windows.Forms.TextBox
        Me.udGebdatGast = New System.Windows.Forms.TextBox
        Me.tbBemerkungGast = New System.Windows.Forms.TextBox
        Me.Label50 = New System.Windows.Forms.Label
        Me.cbStatusGast = New System.Windows.Forms.ComboBox
        Me.Label51 = New System.Windows.Forms.Label
        Me.Label53 = New System.Windows.Forms.Label
        Me.Label54 = New System.Windows.Forms.Label
        Me.tpTelGast = New System.Windows.Forms.TabPage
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
        Me._2tpHistorieGast = New System.Windows.Forms.TabPage
        Me.lblAnreisenLast = New System.Windows.Forms.Label
        Me.lblAnreisenLfd = New System.Windows.Forms.Label
        Me.lblAnreisenTotal = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.lblUmsatzTotalLast = New System.Windows.Forms.Label
        Me.lblUmsatzTotalLfd = New System.Windows.Forms.Label
        Me.lblUmsatzTotal = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label57 = New System.Windows.Forms.Label
        Me.AnzOverLast = New System.Windows.Forms.Label
        Me.Label58 = New System.Windows.Forms.Label
        Me.AnzOverLfd = New System.Windows.Forms.Label
        Me.Label59 = New System.Windows.Forms.Label
        Me.AnzOverTotal = New System.Windows.Forms.Label
        Me.Label60 = New System.Windows.Forms.Label
        Me.lvHistorieGast = New System.Windows.Forms.ListView
        Me.tpFirma = New System.Windows.Forms.TabPage
        Me.tcFirma = New System.Windows.Forms.TabControl
        Me.tpAdresseFirma = New System.Windows.Forms.TabPage
        Me.Label92 = New System.Windows.Forms.Label
        Me.cbVermittler1 = New System.Windows.Forms.ComboBox
        Me.Label87 = New System.Windows.Forms.Label
        Me.unRabattFirma = New UniNum.UniNum
        Me.Label84 = New System.Windows.Forms.Label
        Me.labelVorufenthalt = New System.Windows.Forms.Label
        Me.Label69 = New System.Windows.Forms.Label
        Me.Label82 = New System.Windows.Forms.Label
        Me.lblLetzterPreisFirma = New System.Windows.Forms.Label
        Me.lblLetzteAbreiseFirma = New System.Windows.Forms.Label
        Me.lblLetztesZimmerFirma = New System.Windows.Forms.Label
        Me.Label86 = New System.Windows.Forms.Label
        Me.cbNationFirma = New System.Windows.Forms.ComboBox
        Me.lblLandKurzFirma = New System.Windows.Forms.Label
        Me.lblNationKurzFirma = New System.Windows.Forms.Label
        Me.Label65 = New System.Windows.Forms.Label
        Me.Button3 = New System.Windows.Forms.Button
        Me.Label62 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.cbLandFirma = New System.Windows.Forms.ComboBox
        Me.Label63 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TbBriefanredeFirma = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblKurznameFirmaInfo = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.tbOrtFirma = New System.Windows.Forms.TextBox
        Me.tbPlzFirma = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.tbStrasseFirma = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbName2Firma = New System.Windows.Forms.TextBox
        Me.tbName1Firma = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cbTitelFirma = New System.Windows.Forms.ComboBox
        Me.cbAnredeFirma = New System.Windows.Forms.ComboBox
        Me.tbVornameFirma = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbKurznameFirma = New System.Windows.Forms.TextBox
        Me.btmKreditkarteFirma = New System.Windows.Forms.Button
        Me.ptTelFirma = New System.Windows.Forms.TabPage
        Me.tbUrlFirma = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.tbEMailFirma = New System.Windows.Forms.TextBox
        Me.Label36 = New System.Windows.Forms.Label
        Me.tbMobileFirma = New System.Windows.Forms.TextBox
        Me.Label37 = New System.Windows.Forms.Label
        Me.tbTelefaxFirma = New System.Windows.Forms.TextBox
        Me.Label38 = New System.Windows.Forms.Label
        Me.tbTelefonFirma = New System.Windows.Forms.TextBox
        Me.Label39 = New System.Windows.Forms.Label
        Me.tpPersFirma = New System.Windows.Forms.TabPage
        Me.Label93 = New System.Windows.Forms.Label
        Me.tbSteuerIDFirma = New System.Windows.Forms.TextBox
        Me.tbSteuerNrFirma = New System.Windows.Forms.TextBox
        Me.Label90 = New System.Windows.Forms.Label
        Me.Label91 = New System.Windows.Forms.Label
        Me.tbPartnerNameFirma = New System.Windows.Forms.TextBox
        Me.tbPartnerVornameFirma = New System.Windows.Forms.TextBox
        Me.Label74 = New System.Windows.Forms.Label
        Me.Label76 = New System.Windows.Forms.Label
        Me.udGebDatFirma = New System.Windows.Forms.TextBox
        Me.udGebDatPartnerFirma = New System.Windows.Forms.TextBox
        Me.tbBemerkungFirma = New System.Windows.Forms.TextBox
        Me.Label45 = New System.Windows.Forms.Label
        Me.cbStatusFirma = New System.Windows.Forms.ComboBox
        Me.Label46 = New System.Windows.Forms.Label
        Me.Label48 = New System.Windows.Forms.Label
        Me.Label49 = New System.Windows.Forms.Label
        Me._2tpHistorieFirma = New System.Windows.Forms.TabPage
        Me.lblAnreisenLastFirma = New System.Windows.Forms.Label
        Me.lblAnreisenLfdFirma = New System.Windows.Forms.Label
        Me.lblAnreisenTotalFirma = New System.Windows.Forms.Label
        Me.Label68 = New System.Windows.Forms.Label
        Me.lblUmsatzTotalLastFirma = New System.Windows.Forms.Label
        Me.lblUmsatzTotalLfdFirma = New System.Windows.Forms.Label
        Me.lblUmsatzTotalFirma = New System.Windows.Forms.Label
        Me.Label72 = New System.Windows.Forms.Label
        Me.Label73 = New System.Windows.Forms.Label
        Me.AnzOverLastFirma = New System.Windows.Forms.Label
        Me.Label75 = New System.Windows.Forms.Label
        Me.AnzOverLfdFirma = New System.Windows.Forms.Label
        Me.Label77 = New System.Windows.Forms.Label
        Me.AnzOverTotalFirma = New System.Windows.Forms.Label
        Me.Label79 = New System.Windows.Forms.Label
        Me.lvHistorieFirma = New System.Windows.Forms.ListView
        Me.tcReservierung = New System.Windows.Forms.TabControl
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.lblRabatt = New System.Windows.Forms.Label
        Me.lblAr4 = New System.Windows.Forms.Label
        Me.lblAr3 = New System.Windows.Forms.Label
        Me.lblAr2 = New System.Windows.Forms.Label
        Me.lblAr1 = New System.Windows.Forms.Label
        Me.lblAr0 = New System.Windows.Forms.Label
        Me.lblT4 = New System.Windows.Forms.Label
        Me.unEpreis4 = New System.Windows.Forms.TextBox
        Me.unAnzahl4 = New System.Windows.Forms.TextBox
        Me.lblEB4 = New System.Windows.Forms.Label
        Me.lblPP4 = New System.Windows.Forms.Label
        Me.tbTagesleistung4 = New System.Windows.Forms.TextBox
        Me.lblSchnittPreis4 = New System.Windows.Forms.Label
        Me.lblT3 = New System.Windows.Forms.Label
        Me.lblT2 = New System.Windows.Forms.Label
        Me.lblt1 = New System.Windows.Forms.Label
        Me.lblt0 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.unAnzKinder = New System.Windows.Forms.TextBox
        Me.unNaechte = New System.Windows.Forms.TextBox
        Me.unAnzZimmer = New System.Windows.Forms.TextBox
        Me.unAnzPersonen = New System.Windows.Forms.TextBox
        Me.unEpreis3 = New System.Windows.Forms.TextBox
        Me.unEpreis2 = New System.Windows.Forms.TextBox
        Me.unEpreis1 = New System.Windows.Forms.TextBox
        Me.unAnzahl3 = New System.Windows.Forms.TextBox
        Me.unAnzahl2 = New System.Windows.Forms.TextBox
        Me.unAnzahl1 = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.rbExtras = New System.Windows.Forms.RadioButton
        Me.rbFirma = New System.Windows.Forms.RadioButton
        Me.rbGast = New System.Windows.Forms.RadioButton
        Me.lblSonderpreis = New System.Windows.Forms.Label
        Me.lblEB3 = New System.Windows.Forms.Label
        Me.lblEB2 = New System.Windows.Forms.Label
        Me.lblEB1 = New System.Windows.Forms.Label
        Me.lblPP3 = New System.Windows.Forms.Label
        Me.lblPP2 = New System.Windows.Forms.Label
        Me.lblPP1 = New System.Windows.Forms.Label
        Me.lblEB0 = New System.Windows.Forms.Label
        Me.lblPP0 = New System.Windows.Forms.Label
        Me.tbTagesleistung3 = New System.Windows.Forms.TextBox
        Me.tbTagesleistung2 = New System.Windows.Forms.TextBox
        Me.tbTagesleistung1 = New System.Windows.Forms.TextBox
        Me.lblWotagAb = New System.Windows.Forms.Label
        Me.lblWoTagAn = New System.Windows.Forms.Label
        Me.dtpAbreise = New System.Windows.Forms.DateTimePicker
        Me.dtpAnreise = New System.Windows.Forms.DateTimePicker
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me._2CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.lblSchnittPreis3 = New System.Windows.Forms.Label
        Me.lblZimmerNr = New System.Windows.Forms.Label
        Me.rbKatRes = New System.Windows.Forms.RadioButton
        Me.rbZimRes = New System.Windows.Forms.RadioButton
        Me.lblSchnittPreis2 = New System.Windows.Forms.Label
        Me.lblSchnittPreis1 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.Label56 = New System.Windows.Forms.Label
        Me.Label55 = New System.Windows.Forms.Label
        Me._2cbPreisliste = New System.Windows.Forms.ComboBox
        Me.cbKategorie = New System.Windows.Forms.ComboBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.tbZimmerNr = New System.Windows.Forms.TextBox
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me._2gbDeposit = New System.Windows.Forms.GroupBox
        Me.unDepositBetrag = New System.Windows.Forms.TextBox
        Me.unDepositProzent = New System.Windows.Forms.TextBox
        Me.udDepositDatum = New System.Windows.Forms.TextBox
        Me.lblDepositbetrag = New System.Windows.Forms.Label
        Me.chkDepositProzentBerechnen = New System.Windows.Forms.CheckBox
        Me.lblProzent = New System.Windows.Forms.Label
        Me.lblDepositDatum = New System.Windows.Forms.Label
        Me.chkDeposit = New System.Windows.Forms.CheckBox
        Me.txtZeit = New System.Windows.Forms.TextBox
        Me.chkVerankert = New System.Windows.Forms.CheckBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.chkOption = New System.Windows.Forms.CheckBox
        Me.gbOption = New System.Windows.Forms.GroupBox
        Me.unOptionBisTage = New System.Windows.Forms.TextBox
        Me.udOptionsDatum = New System.Windows.Forms.TextBox
        Me.chkOptionDelete = New System.Windows.Forms.CheckBox
        Me.Label35 = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblGesamtTotalSonder = New System.Windows.Forms.Label
        Me.lblSchnittpreisSonder = New System.Windows.Forms.Label
        Me.lblGesamtTotal = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.lblSchnittpreis = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.udWiederVorlage = New System.Windows.Forms.TextBox
        Me.Label67 = New System.Windows.Forms.Label
        Me.cbReservWie = New System.Windows.Forms.ComboBox
        Me.Label52 = New System.Windows.Forms.Label
        Me.tbReservDurch = New System.Windows.Forms.TextBox
        Me.Label47 = New System.Windows.Forms.Label
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LvReszeile = New System.Windows.Forms.ListView
        Me.lblStatusText = New System.Windows.Forms.Label
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tcGastFirma.SuspendLayout()
        Me.tpGast.SuspendLayout()
        Me.tcGast.SuspendLayout()
        Me.tpAdresseGast.SuspendLayout()
        Me.tpPersGast.SuspendLayout()
        Me.tpTelGast.SuspendLayout()
        Me._2tpHistorieGast.SuspendLayout()
        Me.tpFirma.SuspendLayout()
        Me.tcFirma.SuspendLayout()
        Me.tpAdresseFirma.SuspendLayout()
        Me.ptTelFirma.SuspendLayout()
        Me.tpPersFirma.SuspendLayout()
        Me._2tpHistorieFirma.SuspendLayout()
        Me.tcReservierung.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me._2gbDeposit.SuspendLayout()
        Me.gbOption.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tcGastFirma
        '
        Me.tcGastFirma.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.tcGastFirma.Controls.Add(Me.tpGast)
        Me.tcGastFirma.Controls.Add(Me.tpFirma)
        Me.tcGastFirma.Location = New System.Drawing.Point(0, 57)
        Me.tcGastFirma.Name = "tcGastFirma"
        Me.tcGastFirma.SelectedIndex = 0
        Me.tcGastFirma.Size = New System.Drawing.Size(500, 348)
        Me.tcGastFirma.TabIndex = 1
        '
        'tpGast
        '
        Me.tpGast.Controls.Add(Me.tcGast)
        Me.tpGast.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpGast.Location = New System.Drawing.Point(4, 25)
        Me.tpGast.Name = "tpGast"
        Me.tpGast.Size = New System.Drawing.Size(492, 319)
        Me.tpGast.TabIndex = 0
        Me.tpGast.Text = "Gastdaten"
        '
        'tcGast
        '
        Me.tcGast.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.tcGast.Controls.Add(Me.tpAdresseGast)
        Me.tcGast.Controls.Add(Me.tpPersGast)
        Me.tcGast.Controls.Add(Me.tpTelGast)
        Me.tcGast.Controls.Add(Me._2tpHistorieGast)
        Me.tcGast.Location = New System.Drawing.Point(0, 0)
        Me.tcGast.Multiline = True
        Me.tcGast.Name = "tcGast"
        Me.tcGast.SelectedIndex = 0
        Me.tcGast.Size = New System.Drawing.Size(493, 319)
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
        Me.tpAdresseGast.Controls.Add(Me.lblLetzterPreis)
        Me.tpAdresseGast.Controls.Add(Me.lblLetzteAbreise)
        Me.tpAdresseGast.Controls.Add(Me.lblLetztesZimmer)
        Me.tpAdresseGast.Controls.Add(Me.Label78)
        Me.tpAdresseGast.Controls.Add(Me.cbNationGast)
        Me.tpAdresseGast.Controls.Add(Me.lblLandKurz)
        Me.tpAdresseGast.Controls.Add(Me.lblNationKurz)
        Me.tpAdresseGast.Controls.Add(Me.Label29)
        Me.tpAdresseGast.Controls.Add(Me.btmKreditkarteGast)
        Me.tpAdresseGast.Controls.Add(Me.cbLandGast)
        Me.tpAdresseGast.Controls.Add(Me.Label10)
        Me.tpAdresseGast.Controls.Add(Me.Label64)
        Me.tpAdresseGast.Controls.Add(Me.tbBriefanredeGast)
        Me.tpAdresseGast.Controls.Add(Me.Label22)
        Me.tpAdresseGast.Controls.Add(Me.Label25)
        Me.tpAdresseGast.Controls.Add(Me.lblKurznameGastInfo)
        Me.tpAdresseGast.Controls.Add(Me.Label7)
        Me.tpAdresseGast.Controls.Add(Me.tbOrtGast)
        Me.tpAdresseGast.Controls.Add(Me.tbPLZGast)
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
        Me.tpAdresseGast.Size = New System.Drawing.Size(466, 311)
        Me.tpAdresseGast.TabIndex = 0
        Me.tpAdresseGast.Text = "Adresse"
        '
        'Label61
        '
        Me.Label61.Location = New System.Drawing.Point(224, 244)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(96, 16)
        Me.Label61.TabIndex = 29
        Me.Label61.Text = "Vermittler"
        Me.Label61.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbVermittler
        '
        Me.cbVermittler.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbVermittler.Location = New System.Drawing.Point(324, 240)
        Me.cbVermittler.MaxLength = 16
        Me.cbVermittler.Name = "cbVermittler"
        Me.cbVermittler.Size = New System.Drawing.Size(136, 21)
        Me.cbVermittler.TabIndex = 30
        '
        'Label85
        '
        Me.Label85.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label85.Location = New System.Drawing.Point(156, 244)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(16, 16)
        Me.Label85.TabIndex = 27
        Me.Label85.Tag = "NOMULT"
        Me.Label85.Text = "%"
        '
        'unRabattGast
        '
        Me.unRabattGast.CursorPosition = UniNum.UniNum.CursorPositionen.ganzLinks
        Me.unRabattGast.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unRabattGast.FormatString = Nothing
        Me.unRabattGast.Inputstyl = UniNum.UniNum.Inputstyls.number
        Me.unRabattGast.Location = New System.Drawing.Point(172, 240)
        Me.unRabattGast.MaxLength = 6
        Me.unRabattGast.Name = "unRabattGast"
        Me.unRabattGast.Size = New System.Drawing.Size(48, 21)
        Me.unRabattGast.TabIndex = 28
        Me.unRabattGast.Value = 0
        '
        'Label83
        '
        Me.Label83.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label83.Location = New System.Drawing.Point(4, 244)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(148, 15)
        Me.Label83.TabIndex = 26
        Me.Label83.Text = "Rabatt"
        Me.Label83.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label81
        '
        Me.Label81.Location = New System.Drawing.Point(348, 268)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(108, 16)
        Me.Label81.TabIndex = 34
        Me.Label81.Text = "Schnittpreis"
        Me.Label81.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label80
        '
        Me.Label80.Location = New System.Drawing.Point(264, 268)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(80, 16)
        Me.Label80.TabIndex = 33
        Me.Label80.Text = "Abreise"
        Me.Label80.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label66
        '
        Me.Label66.Location = New System.Drawing.Point(4, 268)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(164, 16)
        Me.Label66.TabIndex = 31
        Me.Label66.Text = "Vorheriger Aufenthalt:"
        Me.Label66.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLetzterPreis
        '
        Me.lblLetzterPreis.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLetzterPreis.Location = New System.Drawing.Point(376, 284)
        Me.lblLetzterPreis.Name = "lblLetzterPreis"
        Me.lblLetzterPreis.Size = New System.Drawing.Size(84, 20)
        Me.lblLetzterPreis.TabIndex = 37
        Me.lblLetzterPreis.Tag = "NOMULT"
        Me.lblLetzterPreis.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLetzteAbreise
        '
        Me.lblLetzteAbreise.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLetzteAbreise.Location = New System.Drawing.Point(260, 284)
        Me.lblLetzteAbreise.Name = "lblLetzteAbreise"
        Me.lblLetzteAbreise.Size = New System.Drawing.Size(72, 20)
        Me.lblLetzteAbreise.TabIndex = 36
        Me.lblLetzteAbreise.Tag = "NOMULT"
        Me.lblLetzteAbreise.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLetztesZimmer
        '
        Me.lblLetztesZimmer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLetztesZimmer.Location = New System.Drawing.Point(172, 284)
        Me.lblLetztesZimmer.Name = "lblLetztesZimmer"
        Me.lblLetztesZimmer.Size = New System.Drawing.Size(36, 20)
        Me.lblLetztesZimmer.TabIndex = 35
        Me.lblLetztesZimmer.Tag = "NOMULT"
        Me.lblLetztesZimmer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label78
        '
        Me.Label78.Location = New System.Drawing.Point(176, 268)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(84, 16)
        Me.Label78.TabIndex = 32
        Me.Label78.Text = "Zimmer"
        Me.Label78.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbNationGast
        '
        Me.cbNationGast.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbNationGast.Location = New System.Drawing.Point(172, 120)
        Me.cbNationGast.Name = "cbNationGast"
        Me.cbNationGast.Size = New System.Drawing.Size(172, 21)
        Me.cbNationGast.TabIndex = 14
        '
        'lblLandKurz
        '
        Me.lblLandKurz.Location = New System.Drawing.Point(352, 144)
        Me.lblLandKurz.Name = "lblLandKurz"
        Me.lblLandKurz.Size = New System.Drawing.Size(40, 16)
        Me.lblLandKurz.TabIndex = 18
        Me.lblLandKurz.Tag = "NOMULT"
        Me.lblLandKurz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNationKurz
        '
        Me.lblNationKurz.Location = New System.Drawing.Point(352, 124)
        Me.lblNationKurz.Name = "lblNationKurz"
        Me.lblNationKurz.Size = New System.Drawing.Size(40, 16)
        Me.lblNationKurz.TabIndex = 15
        Me.lblNationKurz.Tag = "NOMULT"
        Me.lblNationKurz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(4, 144)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(164, 16)
        Me.Label29.TabIndex = 16
        Me.Label29.Text = "Bundesland"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btmKreditkarteGast
        '
        Me.btmKreditkarteGast.Location = New System.Drawing.Point(388, 84)
        Me.btmKreditkarteGast.Name = "btmKreditkarteGast"
        Me.btmKreditkarteGast.Size = New System.Drawing.Size(72, 32)
        Me.btmKreditkarteGast.TabIndex = 38
        Me.btmKreditkarteGast.Text = "Kreditkarte"
        Me.btmKreditkarteGast.Visible = False
        '
        'cbLandGast
        '
        Me.cbLandGast.Location = New System.Drawing.Point(172, 140)
        Me.cbLandGast.MaxLength = 50
        Me.cbLandGast.Name = "cbLandGast"
        Me.cbLandGast.Size = New System.Drawing.Size(172, 21)
        Me.cbLandGast.TabIndex = 17
        Me.cbLandGast.Tag = ""
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(4, 124)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(164, 16)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "Nation"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label64
        '
        Me.Label64.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label64.Location = New System.Drawing.Point(4, 0)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(460, 16)
        Me.Label64.TabIndex = 0
        Me.Label64.Text = "Gastadresse"
        Me.Label64.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbBriefanredeGast
        '
        Me.tbBriefanredeGast.Location = New System.Drawing.Point(172, 216)
        Me.tbBriefanredeGast.MaxLength = 100
        Me.tbBriefanredeGast.Name = "tbBriefanredeGast"
        Me.tbBriefanredeGast.Size = New System.Drawing.Size(288, 20)
        Me.tbBriefanredeGast.TabIndex = 25
        Me.tbBriefanredeGast.Tag = ""
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(4, 220)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(164, 16)
        Me.Label22.TabIndex = 24
        Me.Label22.Text = "Briefanrede"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(4, 196)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(164, 16)
        Me.Label25.TabIndex = 21
        Me.Label25.Text = "Plz / Ort"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblKurznameGastInfo
        '
        Me.lblKurznameGastInfo.Location = New System.Drawing.Point(308, 20)
        Me.lblKurznameGastInfo.Name = "lblKurznameGastInfo"
        Me.lblKurznameGastInfo.Size = New System.Drawing.Size(148, 16)
        Me.lblKurznameGastInfo.TabIndex = 3
        Me.lblKurznameGastInfo.Tag = "NOMULT"
        Me.lblKurznameGastInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(4, 104)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(164, 16)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Name 2"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbOrtGast
        '
        Me.tbOrtGast.Location = New System.Drawing.Point(244, 192)
        Me.tbOrtGast.MaxLength = 50
        Me.tbOrtGast.Name = "tbOrtGast"
        Me.tbOrtGast.Size = New System.Drawing.Size(216, 20)
        Me.tbOrtGast.TabIndex = 23
        Me.tbOrtGast.Tag = ""
        '
        'tbPLZGast
        '
        Me.tbPLZGast.Location = New System.Drawing.Point(172, 192)
        Me.tbPLZGast.MaxLength = 10
        Me.tbPLZGast.Name = "tbPLZGast"
        Me.tbPLZGast.Size = New System.Drawing.Size(72, 20)
        Me.tbPLZGast.TabIndex = 22
        Me.tbPLZGast.Tag = ""
        '
        'tbStrasseGast
        '
        Me.tbStrasseGast.Location = New System.Drawing.Point(172, 160)
        Me.tbStrasseGast.MaxLength = 200
        Me.tbStrasseGast.Multiline = True
        Me.tbStrasseGast.Name = "tbStrasseGast"
        Me.tbStrasseGast.Size = New System.Drawing.Size(288, 32)
        Me.tbStrasseGast.TabIndex = 20
        Me.tbStrasseGast.Tag = ""
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(4, 164)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(164, 16)
        Me.Label11.TabIndex = 19
        Me.Label11.Text = "Strasse"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbName2Gast
        '
        Me.tbName2Gast.Location = New System.Drawing.Point(172, 100)
        Me.tbName2Gast.MaxLength = 50
        Me.tbName2Gast.Name = "tbName2Gast"
        Me.tbName2Gast.Size = New System.Drawing.Size(208, 20)
        Me.tbName2Gast.TabIndex = 12
        Me.tbName2Gast.Tag = ""
        '
        'tbName1Gast
        '
        Me.tbName1Gast.Location = New System.Drawing.Point(172, 80)
        Me.tbName1Gast.MaxLength = 50
        Me.tbName1Gast.Name = "tbName1Gast"
        Me.tbName1Gast.Size = New System.Drawing.Size(208, 20)
        Me.tbName1Gast.TabIndex = 10
        Me.tbName1Gast.Tag = ""
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(4, 84)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(164, 16)
        Me.Label13.TabIndex = 9
        Me.Label13.Text = "Name 1"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbTitelGast
        '
        Me.cbTitelGast.Location = New System.Drawing.Point(276, 40)
        Me.cbTitelGast.MaxLength = 20
        Me.cbTitelGast.Name = "cbTitelGast"
        Me.cbTitelGast.Size = New System.Drawing.Size(104, 21)
        Me.cbTitelGast.TabIndex = 6
        Me.cbTitelGast.Tag = ""
        '
        'cbAnredeGast
        '
        Me.cbAnredeGast.Location = New System.Drawing.Point(172, 40)
        Me.cbAnredeGast.MaxLength = 20
        Me.cbAnredeGast.Name = "cbAnredeGast"
        Me.cbAnredeGast.Size = New System.Drawing.Size(104, 21)
        Me.cbAnredeGast.TabIndex = 5
        Me.cbAnredeGast.Tag = ""
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(4, 44)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(164, 16)
        Me.Label14.TabIndex = 4
        Me.Label14.Text = "Anrede / Titel"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbVornameGast
        '
        Me.tbVornameGast.Location = New System.Drawing.Point(172, 60)
        Me.tbVornameGast.MaxLength = 50
        Me.tbVornameGast.Name = "tbVornameGast"
        Me.tbVornameGast.Size = New System.Drawing.Size(208, 20)
        Me.tbVornameGast.TabIndex = 8
        Me.tbVornameGast.Tag = ""
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(4, 64)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(164, 16)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "Vorname"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Blue
        Me.Label17.Location = New System.Drawing.Point(4, 16)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(168, 20)
        Me.Label17.TabIndex = 1
        Me.Label17.Text = "Kurzname"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbKurznameGast
        '
        Me.tbKurznameGast.BackColor = System.Drawing.SystemColors.Window
        Me.tbKurznameGast.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbKurznameGast.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbKurznameGast.Location = New System.Drawing.Point(172, 16)
        Me.tbKurznameGast.MaxLength = 16
        Me.tbKurznameGast.Name = "tbKurznameGast"
        Me.HelpProvider1.SetShowHelp(Me.tbKurznameGast, False)
        Me.tbKurznameGast.Size = New System.Drawing.Size(132, 20)
        Me.tbKurznameGast.TabIndex = 2
        Me.tbKurznameGast.Tag = ""
        '
        'tpPersGast
        '
        Me.tpPersGast.Controls.Add(Me.Label94)
        Me.tpPersGast.Controls.Add(Me.tbSteuerIDGast)
        Me.tpPersGast.Controls.Add(Me.tbSteuerNrGast)
        Me.tpPersGast.Controls.Add(Me.Label89)
        Me.tpPersGast.Controls.Add(Me.Label88)
        Me.tpPersGast.Controls.Add(Me.tbPartnernameGast)
        Me.tpPersGast.Controls.Add(Me.tbPartnerVornameGast)
        Me.tpPersGast.Controls.Add(Me.Label70)
        Me.tpPersGast.Controls.Add(Me.Label71)
        Me.tpPersGast.Controls.Add(Me.udGebDatPartnerGast)
        Me.tpPersGast.Controls.Add(Me.udGebdatGast)
        Me.tpPersGast.Controls.Add(Me.tbBemerkungGast)
        Me.tpPersGast.Controls.Add(Me.Label50)
        Me.tpPersGast.Controls.Add(Me.cbStatusGast)
        Me.tpPersGast.Controls.Add(Me.Label51)
        Me.tpPersGast.Controls.Add(Me.Label53)
        Me.tpPersGast.Controls.Add(Me.Label54)
        Me.tpPersGast.Location = New System.Drawing.Point(23, 4)
        Me.tpPersGast.Name = "tpPersGast"
        Me.tpPersGast.Size = New System.Drawing.Size(466, 311)
        Me.tpPersGast.TabIndex = 2
        Me.tpPersGast.Text = "Persönliches"
        Me.tpPersGast.Visible = False
        '
        'Label94
        '
        Me.Label94.ForeColor = System.Drawing.Color.Blue
        Me.Label94.Location = New System.Drawing.Point(12, 44)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(448, 32)
        Me.Label94.TabIndex = 67
        Me.Label94.Text = "Die Begleitperson wird nicht in die Adressdaten aufgenommen. Die Daten sind nur f" & _
            "ür diese Reservierung gültig."
        Me.Label94.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbSteuerIDGast
        '
        Me.tbSteuerIDGast.Location = New System.Drawing.Point(204, 204)
        Me.tbSteuerIDGast.MaxLength = 20
        Me.tbSteuerIDGast.Name = "tbSteuerIDGast"
        Me.tbSteuerIDGast.Size = New System.Drawing.Size(192, 20)
        Me.tbSteuerIDGast.TabIndex = 61
        '
        'tbSteuerNrGast
        '
        Me.tbSteuerNrGast.Location = New System.Drawing.Point(204, 184)
        Me.tbSteuerNrGast.MaxLength = 20
        Me.tbSteuerNrGast.Name = "tbSteuerNrGast"
        Me.tbSteuerNrGast.Size = New System.Drawing.Size(192, 20)
        Me.tbSteuerNrGast.TabIndex = 60
        '
        'Label89
        '
        Me.Label89.Location = New System.Drawing.Point(12, 204)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(184, 16)
        Me.Label89.TabIndex = 59
        Me.Label89.Text = "Umsatzsteuer ID"
        Me.Label89.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label88
        '
        Me.Label88.Location = New System.Drawing.Point(12, 184)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(184, 16)
        Me.Label88.TabIndex = 58
        Me.Label88.Text = "Steuernummer"
        Me.Label88.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbPartnernameGast
        '
        Me.tbPartnernameGast.Location = New System.Drawing.Point(204, 128)
        Me.tbPartnernameGast.MaxLength = 50
        Me.tbPartnernameGast.Name = "tbPartnernameGast"
        Me.tbPartnernameGast.Size = New System.Drawing.Size(256, 20)
        Me.tbPartnernameGast.TabIndex = 57
        '
        'tbPartnerVornameGast
        '
        Me.tbPartnerVornameGast.Location = New System.Drawing.Point(204, 108)
        Me.tbPartnerVornameGast.MaxLength = 50
        Me.tbPartnerVornameGast.Name = "tbPartnerVornameGast"
        Me.tbPartnerVornameGast.Size = New System.Drawing.Size(256, 20)
        Me.tbPartnerVornameGast.TabIndex = 56
        '
        'Label70
        '
        Me.Label70.Location = New System.Drawing.Point(12, 132)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(184, 16)
        Me.Label70.TabIndex = 55
        Me.Label70.Text = "Name Begleitperson"
        Me.Label70.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label71
        '
        Me.Label71.Location = New System.Drawing.Point(12, 112)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(184, 16)
        Me.Label71.TabIndex = 54
        Me.Label71.Text = "Vorname Begleitperson"
        Me.Label71.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'udGebDatPartnerGast
        '
        Me.udGebDatPartnerGast.Location = New System.Drawing.Point(204, 88)
        Me.udGebDatPartnerGast.MaxLength = 10
        Me.udGebDatPartnerGast.Name = "udGebDatPartnerGast"
        Me.udGebDatPartnerGast.Size = New System.Drawing.Size(88, 20)
        Me.udGebDatPartnerGast.TabIndex = 53
        '
        'udGebdatGast
        '
        Me.udGebdatGast.Location = New System.Drawing.Point(204, 20)
        Me.udGebdatGast.MaxLength = 10
        Me.udGebdatGast.Name = "udGebdatGast"
        Me.udGebdatGast.Size = New System.Drawing.Size(88, 20)
        Me.udGebdatGast.TabIndex = 52
        '
        'tbBemerkungGast
        '
        Me.tbBemerkungGast.Location = New System.Drawing.Point(204, 240)
        Me.tbBemerkungGast.MaxLength = 255
        Me.tbBemerkungGast.Multiline = True
        Me.tbBemerkungGast.Name = "tbBemerkungGast"
        Me.tbBemerkungGast.Size = New System.Drawing.Size(256, 53)
        Me.tbBemerkungGast.TabIndex = 51
        Me.tbBemerkungGast.Tag = ""
        '
        'Label50
        '
        Me.Label50.Location = New System.Drawing.Point(7, 248)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(189, 16)
        Me.Label50.TabIndex = 50
        Me.Label50.Text = "Bemerkungen"
        Me.Label50.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbStatusGast
        '
        Me.cbStatusGast.Location = New System.Drawing.Point(204, 156)
        Me.cbStatusGast.MaxLength = 20
        Me.cbStatusGast.Name = "cbStatusGast"
        Me.cbStatusGast.Size = New System.Drawing.Size(192, 21)
        Me.cbStatusGast.TabIndex = 49
        Me.cbStatusGast.Tag = ""
        '
        'Label51
        '
        Me.Label51.Location = New System.Drawing.Point(11, 160)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(185, 15)
        Me.Label51.TabIndex = 48
        Me.Label51.Text = "Kundenstatus"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label53
        '
        Me.Label53.Location = New System.Drawing.Point(11, 92)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(185, 16)
        Me.Label53.TabIndex = 45
        Me.Label53.Text = "Geburtsdatum Begleitperson"
        Me.Label53.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label54
        '
        Me.Label54.Location = New System.Drawing.Point(11, 20)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(185, 15)
        Me.Label54.TabIndex = 43
        Me.Label54.Text = "Geburtsdatum"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tpTelGast
        '
        Me.tpTelGast.Controls.Add(Me.tbUrlGast)
        Me.tpTelGast.Controls.Add(Me.Label40)
        Me.tpTelGast.Controls.Add(Me.tbEmailGast)
        Me.tpTelGast.Controls.Add(Me.Label41)
        Me.tpTelGast.Controls.Add(Me.TbMobileGast)
        Me.tpTelGast.Controls.Add(Me.Label42)
        Me.tpTelGast.Controls.Add(Me.tbTelefaxGast)
        Me.tpTelGast.Controls.Add(Me.Label43)
        Me.tpTelGast.Controls.Add(Me.tbTelefonGast)
        Me.tpTelGast.Controls.Add(Me.Label44)
        Me.tpTelGast.Location = New System.Drawing.Point(23, 4)
        Me.tpTelGast.Name = "tpTelGast"
        Me.tpTelGast.Size = New System.Drawing.Size(466, 311)
        Me.tpTelGast.TabIndex = 4
        Me.tpTelGast.Text = "Telefon"
        '
        'tbUrlGast
        '
        Me.tbUrlGast.Location = New System.Drawing.Point(220, 180)
        Me.tbUrlGast.MaxLength = 100
        Me.tbUrlGast.Name = "tbUrlGast"
        Me.tbUrlGast.Size = New System.Drawing.Size(220, 20)
        Me.tbUrlGast.TabIndex = 9
        Me.tbUrlGast.Tag = ""
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(8, 180)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(200, 16)
        Me.Label40.TabIndex = 8
        Me.Label40.Text = "Web-Adresse (URL)"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbEmailGast
        '
        Me.tbEmailGast.Location = New System.Drawing.Point(220, 156)
        Me.tbEmailGast.MaxLength = 100
        Me.tbEmailGast.Name = "tbEmailGast"
        Me.tbEmailGast.Size = New System.Drawing.Size(220, 20)
        Me.tbEmailGast.TabIndex = 7
        Me.tbEmailGast.Tag = ""
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(8, 156)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(200, 16)
        Me.Label41.TabIndex = 6
        Me.Label41.Text = "E-Mail"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TbMobileGast
        '
        Me.TbMobileGast.Location = New System.Drawing.Point(220, 108)
        Me.TbMobileGast.MaxLength = 50
        Me.TbMobileGast.Name = "TbMobileGast"
        Me.TbMobileGast.Size = New System.Drawing.Size(220, 20)
        Me.TbMobileGast.TabIndex = 3
        Me.TbMobileGast.Tag = ""
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(12, 112)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(200, 12)
        Me.Label42.TabIndex = 2
        Me.Label42.Text = "Mobile"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbTelefaxGast
        '
        Me.tbTelefaxGast.Location = New System.Drawing.Point(220, 132)
        Me.tbTelefaxGast.MaxLength = 50
        Me.tbTelefaxGast.Name = "tbTelefaxGast"
        Me.tbTelefaxGast.Size = New System.Drawing.Size(220, 20)
        Me.tbTelefaxGast.TabIndex = 5
        Me.tbTelefaxGast.Tag = ""
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(12, 132)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(200, 16)
        Me.Label43.TabIndex = 4
        Me.Label43.Text = "Fax"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbTelefonGast
        '
        Me.tbTelefonGast.Location = New System.Drawing.Point(220, 84)
        Me.tbTelefonGast.MaxLength = 50
        Me.tbTelefonGast.Name = "tbTelefonGast"
        Me.tbTelefonGast.Size = New System.Drawing.Size(220, 20)
        Me.tbTelefonGast.TabIndex = 1
        Me.tbTelefonGast.Tag = ""
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(12, 88)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(200, 16)
        Me.Label44.TabIndex = 0
        Me.Label44.Text = "Telefon"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_2tpHistorieGast
        '
        Me._2tpHistorieGast.Controls.Add(Me.lblAnreisenLast)
        Me._2tpHistorieGast.Controls.Add(Me.lblAnreisenLfd)
        Me._2tpHistorieGast.Controls.Add(Me.lblAnreisenTotal)
        Me._2tpHistorieGast.Controls.Add(Me.Label12)
        Me._2tpHistorieGast.Controls.Add(Me.lblUmsatzTotalLast)
        Me._2tpHistorieGast.Controls.Add(Me.lblUmsatzTotalLfd)
        Me._2tpHistorieGast.Controls.Add(Me.lblUmsatzTotal)
        Me._2tpHistorieGast.Controls.Add(Me.Label31)
        Me._2tpHistorieGast.Controls.Add(Me.Label57)
        Me._2tpHistorieGast.Controls.Add(Me.AnzOverLast)
        Me._2tpHistorieGast.Controls.Add(Me.Label58)
        Me._2tpHistorieGast.Controls.Add(Me.AnzOverLfd)
        Me._2tpHistorieGast.Controls.Add(Me.Label59)
        Me._2tpHistorieGast.Controls.Add(Me.AnzOverTotal)
        Me._2tpHistorieGast.Controls.Add(Me.Label60)
        Me._2tpHistorieGast.Controls.Add(Me.lvHistorieGast)
        Me._2tpHistorieGast.Location = New System.Drawing.Point(23, 4)
        Me._2tpHistorieGast.Name = "_2tpHistorieGast"
        Me._2tpHistorieGast.Size = New System.Drawing.Size(466, 311)
        Me._2tpHistorieGast.TabIndex = 3
        Me._2tpHistorieGast.Tag = "legende"
        Me._2tpHistorieGast.Text = "Historie"
        Me._2tpHistorieGast.Visible = False
        '
        'lblAnreisenLast
        '
        Me.lblAnreisenLast.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAnreisenLast.Location = New System.Drawing.Point(372, 24)
        Me.lblAnreisenLast.Name = "lblAnreisenLast"
        Me.lblAnreisenLast.Size = New System.Drawing.Size(88, 16)
        Me.lblAnreisenLast.TabIndex = 30
        Me.lblAnreisenLast.Tag = "NOMULT"
        Me.lblAnreisenLast.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAnreisenLfd
        '
        Me.lblAnreisenLfd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAnreisenLfd.Location = New System.Drawing.Point(268, 24)
        Me.lblAnreisenLfd.Name = "lblAnreisenLfd"
        Me.lblAnreisenLfd.Size = New System.Drawing.Size(88, 16)
        Me.lblAnreisenLfd.TabIndex = 29
        Me.lblAnreisenLfd.Tag = "NOMULT"
        Me.lblAnreisenLfd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAnreisenTotal
        '
        Me.lblAnreisenTotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAnreisenTotal.Location = New System.Drawing.Point(164, 24)
        Me.lblAnreisenTotal.Name = "lblAnreisenTotal"
        Me.lblAnreisenTotal.Size = New System.Drawing.Size(88, 16)
        Me.lblAnreisenTotal.TabIndex = 28
        Me.lblAnreisenTotal.Tag = "NOMULT"
        Me.lblAnreisenTotal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(4, 24)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(156, 16)
        Me.Label12.TabIndex = 27
        Me.Label12.Text = "Anreisen"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUmsatzTotalLast
        '
        Me.lblUmsatzTotalLast.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUmsatzTotalLast.Location = New System.Drawing.Point(372, 64)
        Me.lblUmsatzTotalLast.Name = "lblUmsatzTotalLast"
        Me.lblUmsatzTotalLast.Size = New System.Drawing.Size(88, 16)
        Me.lblUmsatzTotalLast.TabIndex = 26
        Me.lblUmsatzTotalLast.Tag = "NOMULT"
        Me.lblUmsatzTotalLast.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUmsatzTotalLfd
        '
        Me.lblUmsatzTotalLfd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUmsatzTotalLfd.Location = New System.Drawing.Point(268, 64)
        Me.lblUmsatzTotalLfd.Name = "lblUmsatzTotalLfd"
        Me.lblUmsatzTotalLfd.Size = New System.Drawing.Size(88, 16)
        Me.lblUmsatzTotalLfd.TabIndex = 25
        Me.lblUmsatzTotalLfd.Tag = "NOMULT"
        Me.lblUmsatzTotalLfd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUmsatzTotal
        '
        Me.lblUmsatzTotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUmsatzTotal.Location = New System.Drawing.Point(164, 64)
        Me.lblUmsatzTotal.Name = "lblUmsatzTotal"
        Me.lblUmsatzTotal.Size = New System.Drawing.Size(88, 16)
        Me.lblUmsatzTotal.TabIndex = 24
        Me.lblUmsatzTotal.Tag = "NOMULT"
        Me.lblUmsatzTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(4, 64)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(156, 16)
        Me.Label31.TabIndex = 23
        Me.Label31.Text = "Rechnungsausgang"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label57
        '
        Me.Label57.Location = New System.Drawing.Point(376, 4)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(88, 16)
        Me.Label57.TabIndex = 22
        Me.Label57.Text = "Vorjahr"
        '
        'AnzOverLast
        '
        Me.AnzOverLast.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AnzOverLast.Location = New System.Drawing.Point(372, 44)
        Me.AnzOverLast.Name = "AnzOverLast"
        Me.AnzOverLast.Size = New System.Drawing.Size(88, 16)
        Me.AnzOverLast.TabIndex = 21
        Me.AnzOverLast.Tag = "NOMULT"
        Me.AnzOverLast.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label58
        '
        Me.Label58.Location = New System.Drawing.Point(272, 4)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(92, 16)
        Me.Label58.TabIndex = 20
        Me.Label58.Text = "Lfd. Jahr"
        '
        'AnzOverLfd
        '
        Me.AnzOverLfd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AnzOverLfd.Location = New System.Drawing.Point(268, 44)
        Me.AnzOverLfd.Name = "AnzOverLfd"
        Me.AnzOverLfd.Size = New System.Drawing.Size(88, 16)
        Me.AnzOverLfd.TabIndex = 19
        Me.AnzOverLfd.Tag = "NOMULT"
        Me.AnzOverLfd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label59
        '
        Me.Label59.Location = New System.Drawing.Point(168, 4)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(92, 16)
        Me.Label59.TabIndex = 18
        Me.Label59.Text = "Gesamt"
        '
        'AnzOverTotal
        '
        Me.AnzOverTotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AnzOverTotal.Location = New System.Drawing.Point(164, 44)
        Me.AnzOverTotal.Name = "AnzOverTotal"
        Me.AnzOverTotal.Size = New System.Drawing.Size(88, 16)
        Me.AnzOverTotal.TabIndex = 17
        Me.AnzOverTotal.Tag = "NOMULT"
        Me.AnzOverTotal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label60
        '
        Me.Label60.Location = New System.Drawing.Point(4, 44)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(156, 16)
        Me.Label60.TabIndex = 16
        Me.Label60.Text = "Übernachtungen"
        Me.Label60.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lvHistorieGast
        '
        Me.lvHistorieGast.HideSelection = False
        Me.lvHistorieGast.Location = New System.Drawing.Point(4, 84)
        Me.lvHistorieGast.Name = "lvHistorieGast"
        Me.lvHistorieGast.Size = New System.Drawing.Size(456, 196)
        Me.lvHistorieGast.TabIndex = 0
        Me.lvHistorieGast.UseCompatibleStateImageBehavior = False
        '
        'tpFirma
        '
        Me.tpFirma.Controls.Add(Me.tcFirma)
        Me.tpFirma.Location = New System.Drawing.Point(4, 25)
        Me.tpFirma.Name = "tpFirma"
        Me.tpFirma.Size = New System.Drawing.Size(492, 319)
        Me.tpFirma.TabIndex = 1
        Me.tpFirma.Text = "Besteller- Firmendaten"
        '
        'tcFirma
        '
        Me.tcFirma.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.tcFirma.Controls.Add(Me.tpAdresseFirma)
        Me.tcFirma.Controls.Add(Me.ptTelFirma)
        Me.tcFirma.Controls.Add(Me.tpPersFirma)
        Me.tcFirma.Controls.Add(Me._2tpHistorieFirma)
        Me.tcFirma.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcFirma.Location = New System.Drawing.Point(0, 0)
        Me.tcFirma.Multiline = True
        Me.tcFirma.Name = "tcFirma"
        Me.tcFirma.SelectedIndex = 0
        Me.tcFirma.Size = New System.Drawing.Size(492, 319)
        Me.tcFirma.TabIndex = 0
        Me.tcFirma.TabStop = False
        '
        'tpAdresseFirma
        '
        Me.tpAdresseFirma.Controls.Add(Me.Label92)
        Me.tpAdresseFirma.Controls.Add(Me.cbVermittler1)
        Me.tpAdresseFirma.Controls.Add(Me.Label87)
        Me.tpAdresseFirma.Controls.Add(Me.unRabattFirma)
        Me.tpAdresseFirma.Controls.Add(Me.Label84)
        Me.tpAdresseFirma.Controls.Add(Me.labelVorufenthalt)
        Me.tpAdresseFirma.Controls.Add(Me.Label69)
        Me.tpAdresseFirma.Controls.Add(Me.Label82)
        Me.tpAdresseFirma.Controls.Add(Me.lblLetzterPreisFirma)
        Me.tpAdresseFirma.Controls.Add(Me.lblLetzteAbreiseFirma)
        Me.tpAdresseFirma.Controls.Add(Me.lblLetztesZimmerFirma)
        Me.tpAdresseFirma.Controls.Add(Me.Label86)
        Me.tpAdresseFirma.Controls.Add(Me.cbNationFirma)
        Me.tpAdresseFirma.Controls.Add(Me.lblLandKurzFirma)
        Me.tpAdresseFirma.Controls.Add(Me.lblNationKurzFirma)
        Me.tpAdresseFirma.Controls.Add(Me.Label65)
        Me.tpAdresseFirma.Controls.Add(Me.Button3)
        Me.tpAdresseFirma.Controls.Add(Me.Label62)
        Me.tpAdresseFirma.Controls.Add(Me.Label27)
        Me.tpAdresseFirma.Controls.Add(Me.cbLandFirma)
        Me.tpAdresseFirma.Controls.Add(Me.Label63)
        Me.tpAdresseFirma.Controls.Add(Me.Label2)
        Me.tpAdresseFirma.Controls.Add(Me.TbBriefanredeFirma)
        Me.tpAdresseFirma.Controls.Add(Me.Label4)
        Me.tpAdresseFirma.Controls.Add(Me.lblKurznameFirmaInfo)
        Me.tpAdresseFirma.Controls.Add(Me.Label5)
        Me.tpAdresseFirma.Controls.Add(Me.tbOrtFirma)
        Me.tpAdresseFirma.Controls.Add(Me.tbPlzFirma)
        Me.tpAdresseFirma.Controls.Add(Me.Label9)
        Me.tpAdresseFirma.Controls.Add(Me.tbStrasseFirma)
        Me.tpAdresseFirma.Controls.Add(Me.Label8)
        Me.tpAdresseFirma.Controls.Add(Me.tbName2Firma)
        Me.tpAdresseFirma.Controls.Add(Me.tbName1Firma)
        Me.tpAdresseFirma.Controls.Add(Me.Label6)
        Me.tpAdresseFirma.Controls.Add(Me.cbTitelFirma)
        Me.tpAdresseFirma.Controls.Add(Me.cbAnredeFirma)
        Me.tpAdresseFirma.Controls.Add(Me.tbVornameFirma)
        Me.tpAdresseFirma.Controls.Add(Me.Label3)
        Me.tpAdresseFirma.Controls.Add(Me.Label1)
        Me.tpAdresseFirma.Controls.Add(Me.tbKurznameFirma)
        Me.tpAdresseFirma.Controls.Add(Me.btmKreditkarteFirma)
        Me.tpAdresseFirma.Location = New System.Drawing.Point(23, 4)
        Me.tpAdresseFirma.Name = "tpAdresseFirma"
        Me.tpAdresseFirma.Size = New System.Drawing.Size(465, 311)
        Me.tpAdresseFirma.TabIndex = 0
        Me.tpAdresseFirma.Text = "Adresse"
        '
        'Label92
        '
        Me.Label92.Location = New System.Drawing.Point(224, 252)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(96, 16)
        Me.Label92.TabIndex = 32
        Me.Label92.Text = "Vermittler"
        Me.Label92.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbVermittler1
        '
        Me.cbVermittler1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbVermittler1.Location = New System.Drawing.Point(324, 248)
        Me.cbVermittler1.MaxLength = 16
        Me.cbVermittler1.Name = "cbVermittler1"
        Me.cbVermittler1.Size = New System.Drawing.Size(136, 21)
        Me.cbVermittler1.TabIndex = 33
        '
        'Label87
        '
        Me.Label87.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label87.Location = New System.Drawing.Point(156, 252)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(16, 16)
        Me.Label87.TabIndex = 30
        Me.Label87.Tag = "NOMULT"
        Me.Label87.Text = "%"
        '
        'unRabattFirma
        '
        Me.unRabattFirma.CursorPosition = UniNum.UniNum.CursorPositionen.ganzLinks
        Me.unRabattFirma.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unRabattFirma.FormatString = Nothing
        Me.unRabattFirma.Inputstyl = UniNum.UniNum.Inputstyls.number
        Me.unRabattFirma.Location = New System.Drawing.Point(172, 248)
        Me.unRabattFirma.MaxLength = 6
        Me.unRabattFirma.Name = "unRabattFirma"
        Me.unRabattFirma.Size = New System.Drawing.Size(48, 21)
        Me.unRabattFirma.TabIndex = 31
        Me.unRabattFirma.Value = 0
        '
        'Label84
        '
        Me.Label84.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label84.Location = New System.Drawing.Point(4, 252)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(148, 15)
        Me.Label84.TabIndex = 29
        Me.Label84.Text = "Rabatt"
        Me.Label84.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labelVorufenthalt
        '
        Me.labelVorufenthalt.Location = New System.Drawing.Point(4, 272)
        Me.labelVorufenthalt.Name = "labelVorufenthalt"
        Me.labelVorufenthalt.Size = New System.Drawing.Size(168, 16)
        Me.labelVorufenthalt.TabIndex = 34
        Me.labelVorufenthalt.Text = "Vorheriger Aufenthalt:"
        Me.labelVorufenthalt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label69
        '
        Me.Label69.Location = New System.Drawing.Point(344, 272)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(108, 16)
        Me.Label69.TabIndex = 37
        Me.Label69.Text = "Schnittpreis"
        Me.Label69.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label82
        '
        Me.Label82.Location = New System.Drawing.Point(260, 272)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(80, 16)
        Me.Label82.TabIndex = 36
        Me.Label82.Text = "Abreise"
        Me.Label82.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLetzterPreisFirma
        '
        Me.lblLetzterPreisFirma.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLetzterPreisFirma.Location = New System.Drawing.Point(372, 288)
        Me.lblLetzterPreisFirma.Name = "lblLetzterPreisFirma"
        Me.lblLetzterPreisFirma.Size = New System.Drawing.Size(84, 20)
        Me.lblLetzterPreisFirma.TabIndex = 40
        Me.lblLetzterPreisFirma.Tag = "NOMULT"
        Me.lblLetzterPreisFirma.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLetzteAbreiseFirma
        '
        Me.lblLetzteAbreiseFirma.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLetzteAbreiseFirma.Location = New System.Drawing.Point(256, 288)
        Me.lblLetzteAbreiseFirma.Name = "lblLetzteAbreiseFirma"
        Me.lblLetzteAbreiseFirma.Size = New System.Drawing.Size(72, 20)
        Me.lblLetzteAbreiseFirma.TabIndex = 39
        Me.lblLetzteAbreiseFirma.Tag = "NOMULT"
        Me.lblLetzteAbreiseFirma.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLetztesZimmerFirma
        '
        Me.lblLetztesZimmerFirma.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLetztesZimmerFirma.Location = New System.Drawing.Point(172, 288)
        Me.lblLetztesZimmerFirma.Name = "lblLetztesZimmerFirma"
        Me.lblLetztesZimmerFirma.Size = New System.Drawing.Size(36, 20)
        Me.lblLetztesZimmerFirma.TabIndex = 38
        Me.lblLetztesZimmerFirma.Tag = "NOMULT"
        Me.lblLetztesZimmerFirma.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label86
        '
        Me.Label86.Location = New System.Drawing.Point(176, 272)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(80, 16)
        Me.Label86.TabIndex = 35
        Me.Label86.Text = "Zimmer"
        Me.Label86.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbNationFirma
        '
        Me.cbNationFirma.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbNationFirma.Location = New System.Drawing.Point(172, 120)
        Me.cbNationFirma.Name = "cbNationFirma"
        Me.cbNationFirma.Size = New System.Drawing.Size(164, 21)
        Me.cbNationFirma.TabIndex = 16
        '
        'lblLandKurzFirma
        '
        Me.lblLandKurzFirma.Location = New System.Drawing.Point(340, 148)
        Me.lblLandKurzFirma.Name = "lblLandKurzFirma"
        Me.lblLandKurzFirma.Size = New System.Drawing.Size(40, 16)
        Me.lblLandKurzFirma.TabIndex = 21
        Me.lblLandKurzFirma.Tag = "NOMULT"
        Me.lblLandKurzFirma.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNationKurzFirma
        '
        Me.lblNationKurzFirma.Location = New System.Drawing.Point(340, 124)
        Me.lblNationKurzFirma.Name = "lblNationKurzFirma"
        Me.lblNationKurzFirma.Size = New System.Drawing.Size(40, 20)
        Me.lblNationKurzFirma.TabIndex = 17
        Me.lblNationKurzFirma.Tag = "NOMULT"
        Me.lblNationKurzFirma.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label65
        '
        Me.Label65.Location = New System.Drawing.Point(4, 144)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(164, 16)
        Me.Label65.TabIndex = 19
        Me.Label65.Text = "Bundesland"
        Me.Label65.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button3
        '
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(384, 84)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(76, 20)
        Me.Button3.TabIndex = 12
        Me.Button3.Tag = "NOMULT"
        Me.Button3.Text = "..."
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label62
        '
        Me.Label62.Location = New System.Drawing.Point(384, 56)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(76, 24)
        Me.Label62.TabIndex = 9
        Me.Label62.Text = "Rahmenfarbe"
        Me.Label62.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(4, 124)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(164, 16)
        Me.Label27.TabIndex = 15
        Me.Label27.Text = "Nation"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbLandFirma
        '
        Me.cbLandFirma.Location = New System.Drawing.Point(172, 140)
        Me.cbLandFirma.MaxLength = 50
        Me.cbLandFirma.Name = "cbLandFirma"
        Me.cbLandFirma.Size = New System.Drawing.Size(164, 21)
        Me.cbLandFirma.TabIndex = 20
        Me.cbLandFirma.Tag = ""
        '
        'Label63
        '
        Me.Label63.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label63.Location = New System.Drawing.Point(4, 0)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(456, 16)
        Me.Label63.TabIndex = 0
        Me.Label63.Text = "Besteller oder Firmenadresse"
        Me.Label63.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(164, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Anrede / Titel"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TbBriefanredeFirma
        '
        Me.TbBriefanredeFirma.Location = New System.Drawing.Point(172, 224)
        Me.TbBriefanredeFirma.MaxLength = 100
        Me.TbBriefanredeFirma.Name = "TbBriefanredeFirma"
        Me.TbBriefanredeFirma.Size = New System.Drawing.Size(288, 20)
        Me.TbBriefanredeFirma.TabIndex = 28
        Me.TbBriefanredeFirma.Tag = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(4, 228)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(164, 16)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "Briefanrede"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblKurznameFirmaInfo
        '
        Me.lblKurznameFirmaInfo.Location = New System.Drawing.Point(312, 20)
        Me.lblKurznameFirmaInfo.Name = "lblKurznameFirmaInfo"
        Me.lblKurznameFirmaInfo.Size = New System.Drawing.Size(148, 16)
        Me.lblKurznameFirmaInfo.TabIndex = 3
        Me.lblKurznameFirmaInfo.Tag = "NOMULT"
        Me.lblKurznameFirmaInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(4, 104)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(164, 16)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Name 2"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbOrtFirma
        '
        Me.tbOrtFirma.Location = New System.Drawing.Point(244, 200)
        Me.tbOrtFirma.MaxLength = 50
        Me.tbOrtFirma.Name = "tbOrtFirma"
        Me.tbOrtFirma.Size = New System.Drawing.Size(216, 20)
        Me.tbOrtFirma.TabIndex = 26
        Me.tbOrtFirma.Tag = ""
        '
        'tbPlzFirma
        '
        Me.tbPlzFirma.Location = New System.Drawing.Point(172, 200)
        Me.tbPlzFirma.MaxLength = 10
        Me.tbPlzFirma.Name = "tbPlzFirma"
        Me.tbPlzFirma.Size = New System.Drawing.Size(72, 20)
        Me.tbPlzFirma.TabIndex = 25
        Me.tbPlzFirma.Tag = ""
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(4, 204)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(164, 18)
        Me.Label9.TabIndex = 24
        Me.Label9.Text = "Plz / Ort"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbStrasseFirma
        '
        Me.tbStrasseFirma.Location = New System.Drawing.Point(172, 164)
        Me.tbStrasseFirma.MaxLength = 200
        Me.tbStrasseFirma.Multiline = True
        Me.tbStrasseFirma.Name = "tbStrasseFirma"
        Me.tbStrasseFirma.Size = New System.Drawing.Size(288, 36)
        Me.tbStrasseFirma.TabIndex = 23
        Me.tbStrasseFirma.Tag = ""
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(4, 168)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(164, 24)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "Strasse"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbName2Firma
        '
        Me.tbName2Firma.Location = New System.Drawing.Point(172, 100)
        Me.tbName2Firma.MaxLength = 50
        Me.tbName2Firma.Name = "tbName2Firma"
        Me.tbName2Firma.Size = New System.Drawing.Size(208, 20)
        Me.tbName2Firma.TabIndex = 14
        Me.tbName2Firma.Tag = ""
        '
        'tbName1Firma
        '
        Me.tbName1Firma.Location = New System.Drawing.Point(172, 80)
        Me.tbName1Firma.MaxLength = 50
        Me.tbName1Firma.Name = "tbName1Firma"
        Me.tbName1Firma.Size = New System.Drawing.Size(208, 20)
        Me.tbName1Firma.TabIndex = 11
        Me.tbName1Firma.Tag = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(4, 84)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(164, 16)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Name 1"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbTitelFirma
        '
        Me.cbTitelFirma.Location = New System.Drawing.Point(276, 40)
        Me.cbTitelFirma.MaxLength = 20
        Me.cbTitelFirma.Name = "cbTitelFirma"
        Me.cbTitelFirma.Size = New System.Drawing.Size(104, 21)
        Me.cbTitelFirma.TabIndex = 6
        Me.cbTitelFirma.Tag = ""
        '
        'cbAnredeFirma
        '
        Me.cbAnredeFirma.Location = New System.Drawing.Point(172, 40)
        Me.cbAnredeFirma.MaxLength = 20
        Me.cbAnredeFirma.Name = "cbAnredeFirma"
        Me.cbAnredeFirma.Size = New System.Drawing.Size(104, 21)
        Me.cbAnredeFirma.TabIndex = 5
        Me.cbAnredeFirma.Tag = ""
        '
        'tbVornameFirma
        '
        Me.tbVornameFirma.Location = New System.Drawing.Point(172, 60)
        Me.tbVornameFirma.MaxLength = 50
        Me.tbVornameFirma.Name = "tbVornameFirma"
        Me.tbVornameFirma.Size = New System.Drawing.Size(208, 20)
        Me.tbVornameFirma.TabIndex = 8
        Me.tbVornameFirma.Tag = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(164, 16)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Vorname"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(4, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(164, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Kurzname"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbKurznameFirma
        '
        Me.tbKurznameFirma.BackColor = System.Drawing.SystemColors.Window
        Me.tbKurznameFirma.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbKurznameFirma.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbKurznameFirma.Location = New System.Drawing.Point(172, 16)
        Me.tbKurznameFirma.MaxLength = 16
        Me.tbKurznameFirma.Name = "tbKurznameFirma"
        Me.tbKurznameFirma.Size = New System.Drawing.Size(136, 20)
        Me.tbKurznameFirma.TabIndex = 2
        Me.tbKurznameFirma.Tag = ""
        '
        'btmKreditkarteFirma
        '
        Me.btmKreditkarteFirma.Location = New System.Drawing.Point(384, 124)
        Me.btmKreditkarteFirma.Name = "btmKreditkarteFirma"
        Me.btmKreditkarteFirma.Size = New System.Drawing.Size(76, 36)
        Me.btmKreditkarteFirma.TabIndex = 18
        Me.btmKreditkarteFirma.Text = "Kreditkarte"
        Me.btmKreditkarteFirma.Visible = False
        '
        'ptTelFirma
        '
        Me.ptTelFirma.Controls.Add(Me.tbUrlFirma)
        Me.ptTelFirma.Controls.Add(Me.Label18)
        Me.ptTelFirma.Controls.Add(Me.tbEMailFirma)
        Me.ptTelFirma.Controls.Add(Me.Label36)
        Me.ptTelFirma.Controls.Add(Me.tbMobileFirma)
        Me.ptTelFirma.Controls.Add(Me.Label37)
        Me.ptTelFirma.Controls.Add(Me.tbTelefaxFirma)
        Me.ptTelFirma.Controls.Add(Me.Label38)
        Me.ptTelFirma.Controls.Add(Me.tbTelefonFirma)
        Me.ptTelFirma.Controls.Add(Me.Label39)
        Me.ptTelFirma.Location = New System.Drawing.Point(23, 4)
        Me.ptTelFirma.Name = "ptTelFirma"
        Me.ptTelFirma.Size = New System.Drawing.Size(466, 314)
        Me.ptTelFirma.TabIndex = 4
        Me.ptTelFirma.Text = "Telefon"
        '
        'tbUrlFirma
        '
        Me.tbUrlFirma.Location = New System.Drawing.Point(196, 160)
        Me.tbUrlFirma.MaxLength = 100
        Me.tbUrlFirma.Name = "tbUrlFirma"
        Me.tbUrlFirma.Size = New System.Drawing.Size(260, 20)
        Me.tbUrlFirma.TabIndex = 9
        Me.tbUrlFirma.Tag = ""
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(16, 164)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(176, 16)
        Me.Label18.TabIndex = 8
        Me.Label18.Text = "Web-Adresse (URL)"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbEMailFirma
        '
        Me.tbEMailFirma.Location = New System.Drawing.Point(196, 136)
        Me.tbEMailFirma.MaxLength = 100
        Me.tbEMailFirma.Name = "tbEMailFirma"
        Me.tbEMailFirma.Size = New System.Drawing.Size(260, 20)
        Me.tbEMailFirma.TabIndex = 7
        Me.tbEMailFirma.Tag = ""
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(12, 140)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(176, 16)
        Me.Label36.TabIndex = 6
        Me.Label36.Text = "E-Mail"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbMobileFirma
        '
        Me.tbMobileFirma.Location = New System.Drawing.Point(196, 88)
        Me.tbMobileFirma.MaxLength = 50
        Me.tbMobileFirma.Name = "tbMobileFirma"
        Me.tbMobileFirma.Size = New System.Drawing.Size(260, 20)
        Me.tbMobileFirma.TabIndex = 3
        Me.tbMobileFirma.Tag = ""
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(16, 92)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(176, 16)
        Me.Label37.TabIndex = 2
        Me.Label37.Text = "Mobile"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbTelefaxFirma
        '
        Me.tbTelefaxFirma.Location = New System.Drawing.Point(196, 112)
        Me.tbTelefaxFirma.MaxLength = 30
        Me.tbTelefaxFirma.Name = "tbTelefaxFirma"
        Me.tbTelefaxFirma.Size = New System.Drawing.Size(260, 20)
        Me.tbTelefaxFirma.TabIndex = 5
        Me.tbTelefaxFirma.Tag = ""
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(16, 116)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(176, 16)
        Me.Label38.TabIndex = 4
        Me.Label38.Text = "Fax"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbTelefonFirma
        '
        Me.tbTelefonFirma.Location = New System.Drawing.Point(196, 64)
        Me.tbTelefonFirma.MaxLength = 50
        Me.tbTelefonFirma.Name = "tbTelefonFirma"
        Me.tbTelefonFirma.Size = New System.Drawing.Size(260, 20)
        Me.tbTelefonFirma.TabIndex = 1
        Me.tbTelefonFirma.Tag = ""
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(12, 68)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(176, 16)
        Me.Label39.TabIndex = 0
        Me.Label39.Text = "Telefon"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tpPersFirma
        '
        Me.tpPersFirma.Controls.Add(Me.Label93)
        Me.tpPersFirma.Controls.Add(Me.tbSteuerIDFirma)
        Me.tpPersFirma.Controls.Add(Me.tbSteuerNrFirma)
        Me.tpPersFirma.Controls.Add(Me.Label90)
        Me.tpPersFirma.Controls.Add(Me.Label91)
        Me.tpPersFirma.Controls.Add(Me.tbPartnerNameFirma)
        Me.tpPersFirma.Controls.Add(Me.tbPartnerVornameFirma)
        Me.tpPersFirma.Controls.Add(Me.Label74)
        Me.tpPersFirma.Controls.Add(Me.Label76)
        Me.tpPersFirma.Controls.Add(Me.udGebDatFirma)
        Me.tpPersFirma.Controls.Add(Me.udGebDatPartnerFirma)
        Me.tpPersFirma.Controls.Add(Me.tbBemerkungFirma)
        Me.tpPersFirma.Controls.Add(Me.Label45)
        Me.tpPersFirma.Controls.Add(Me.cbStatusFirma)
        Me.tpPersFirma.Controls.Add(Me.Label46)
        Me.tpPersFirma.Controls.Add(Me.Label48)
        Me.tpPersFirma.Controls.Add(Me.Label49)
        Me.tpPersFirma.Location = New System.Drawing.Point(23, 4)
        Me.tpPersFirma.Name = "tpPersFirma"
        Me.tpPersFirma.Size = New System.Drawing.Size(466, 314)
        Me.tpPersFirma.TabIndex = 2
        Me.tpPersFirma.Text = "Persönliches"
        Me.tpPersFirma.Visible = False
        '
        'Label93
        '
        Me.Label93.ForeColor = System.Drawing.Color.Blue
        Me.Label93.Location = New System.Drawing.Point(8, 44)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(448, 32)
        Me.Label93.TabIndex = 66
        Me.Label93.Text = "Der Partner versteht sich als Ehepartner oder ähnliches. Die Daten werden in die " & _
            "Adressdaten aufgenommen."
        Me.Label93.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbSteuerIDFirma
        '
        Me.tbSteuerIDFirma.Location = New System.Drawing.Point(192, 204)
        Me.tbSteuerIDFirma.MaxLength = 20
        Me.tbSteuerIDFirma.Name = "tbSteuerIDFirma"
        Me.tbSteuerIDFirma.Size = New System.Drawing.Size(192, 20)
        Me.tbSteuerIDFirma.TabIndex = 65
        '
        'tbSteuerNrFirma
        '
        Me.tbSteuerNrFirma.Location = New System.Drawing.Point(192, 184)
        Me.tbSteuerNrFirma.MaxLength = 20
        Me.tbSteuerNrFirma.Name = "tbSteuerNrFirma"
        Me.tbSteuerNrFirma.Size = New System.Drawing.Size(192, 20)
        Me.tbSteuerNrFirma.TabIndex = 64
        '
        'Label90
        '
        Me.Label90.Location = New System.Drawing.Point(4, 204)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(184, 16)
        Me.Label90.TabIndex = 63
        Me.Label90.Text = "Umsatzsteuer ID"
        Me.Label90.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label91
        '
        Me.Label91.Location = New System.Drawing.Point(4, 184)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(184, 16)
        Me.Label91.TabIndex = 62
        Me.Label91.Text = "Steuernummer"
        Me.Label91.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbPartnerNameFirma
        '
        Me.tbPartnerNameFirma.Location = New System.Drawing.Point(192, 124)
        Me.tbPartnerNameFirma.MaxLength = 50
        Me.tbPartnerNameFirma.Name = "tbPartnerNameFirma"
        Me.tbPartnerNameFirma.Size = New System.Drawing.Size(256, 20)
        Me.tbPartnerNameFirma.TabIndex = 61
        '
        'tbPartnerVornameFirma
        '
        Me.tbPartnerVornameFirma.Location = New System.Drawing.Point(192, 104)
        Me.tbPartnerVornameFirma.MaxLength = 50
        Me.tbPartnerVornameFirma.Name = "tbPartnerVornameFirma"
        Me.tbPartnerVornameFirma.Size = New System.Drawing.Size(256, 20)
        Me.tbPartnerVornameFirma.TabIndex = 60
        '
        'Label74
        '
        Me.Label74.Location = New System.Drawing.Point(0, 128)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(184, 16)
        Me.Label74.TabIndex = 59
        Me.Label74.Text = "Name des Partners"
        Me.Label74.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label76
        '
        Me.Label76.Location = New System.Drawing.Point(0, 108)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(184, 16)
        Me.Label76.TabIndex = 58
        Me.Label76.Text = "Vorname des Partners"
        Me.Label76.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'udGebDatFirma
        '
        Me.udGebDatFirma.Location = New System.Drawing.Point(192, 16)
        Me.udGebDatFirma.MaxLength = 10
        Me.udGebDatFirma.Name = "udGebDatFirma"
        Me.udGebDatFirma.Size = New System.Drawing.Size(92, 20)
        Me.udGebDatFirma.TabIndex = 43
        '
        'udGebDatPartnerFirma
        '
        Me.udGebDatPartnerFirma.Location = New System.Drawing.Point(192, 84)
        Me.udGebDatPartnerFirma.MaxLength = 10
        Me.udGebDatPartnerFirma.Name = "udGebDatPartnerFirma"
        Me.udGebDatPartnerFirma.Size = New System.Drawing.Size(92, 20)
        Me.udGebDatPartnerFirma.TabIndex = 42
        '
        'tbBemerkungFirma
        '
        Me.tbBemerkungFirma.Location = New System.Drawing.Point(192, 236)
        Me.tbBemerkungFirma.MaxLength = 255
        Me.tbBemerkungFirma.Multiline = True
        Me.tbBemerkungFirma.Name = "tbBemerkungFirma"
        Me.tbBemerkungFirma.Size = New System.Drawing.Size(264, 53)
        Me.tbBemerkungFirma.TabIndex = 41
        Me.tbBemerkungFirma.Tag = ""
        '
        'Label45
        '
        Me.Label45.Location = New System.Drawing.Point(4, 244)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(180, 16)
        Me.Label45.TabIndex = 40
        Me.Label45.Text = "Bemerkungen"
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbStatusFirma
        '
        Me.cbStatusFirma.Location = New System.Drawing.Point(192, 160)
        Me.cbStatusFirma.MaxLength = 20
        Me.cbStatusFirma.Name = "cbStatusFirma"
        Me.cbStatusFirma.Size = New System.Drawing.Size(192, 21)
        Me.cbStatusFirma.TabIndex = 39
        Me.cbStatusFirma.Tag = ""
        '
        'Label46
        '
        Me.Label46.Location = New System.Drawing.Point(8, 164)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(180, 15)
        Me.Label46.TabIndex = 38
        Me.Label46.Text = "Kundenstatus"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(8, 84)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(180, 16)
        Me.Label48.TabIndex = 35
        Me.Label48.Text = "Geburtsdatum Partner"
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label49
        '
        Me.Label49.Location = New System.Drawing.Point(8, 16)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(180, 15)
        Me.Label49.TabIndex = 33
        Me.Label49.Text = "Geburtsdatum"
        Me.Label49.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_2tpHistorieFirma
        '
        Me._2tpHistorieFirma.Controls.Add(Me.lblAnreisenLastFirma)
        Me._2tpHistorieFirma.Controls.Add(Me.lblAnreisenLfdFirma)
        Me._2tpHistorieFirma.Controls.Add(Me.lblAnreisenTotalFirma)
        Me._2tpHistorieFirma.Controls.Add(Me.Label68)
        Me._2tpHistorieFirma.Controls.Add(Me.lblUmsatzTotalLastFirma)
        Me._2tpHistorieFirma.Controls.Add(Me.lblUmsatzTotalLfdFirma)
        Me._2tpHistorieFirma.Controls.Add(Me.lblUmsatzTotalFirma)
        Me._2tpHistorieFirma.Controls.Add(Me.Label72)
        Me._2tpHistorieFirma.Controls.Add(Me.Label73)
        Me._2tpHistorieFirma.Controls.Add(Me.AnzOverLastFirma)
        Me._2tpHistorieFirma.Controls.Add(Me.Label75)
        Me._2tpHistorieFirma.Controls.Add(Me.AnzOverLfdFirma)
        Me._2tpHistorieFirma.Controls.Add(Me.Label77)
        Me._2tpHistorieFirma.Controls.Add(Me.AnzOverTotalFirma)
        Me._2tpHistorieFirma.Controls.Add(Me.Label79)
        Me._2tpHistorieFirma.Controls.Add(Me.lvHistorieFirma)
        Me._2tpHistorieFirma.Location = New System.Drawing.Point(23, 4)
        Me._2tpHistorieFirma.Name = "_2tpHistorieFirma"
        Me._2tpHistorieFirma.Size = New System.Drawing.Size(466, 314)
        Me._2tpHistorieFirma.TabIndex = 3
        Me._2tpHistorieFirma.Tag = "legende"
        Me._2tpHistorieFirma.Text = "Historie"
        Me._2tpHistorieFirma.Visible = False
        '
        'lblAnreisenLastFirma
        '
        Me.lblAnreisenLastFirma.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAnreisenLastFirma.Location = New System.Drawing.Point(368, 24)
        Me.lblAnreisenLastFirma.Name = "lblAnreisenLastFirma"
        Me.lblAnreisenLastFirma.Size = New System.Drawing.Size(88, 16)
        Me.lblAnreisenLastFirma.TabIndex = 45
        Me.lblAnreisenLastFirma.Tag = "NOMULT"
        Me.lblAnreisenLastFirma.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAnreisenLfdFirma
        '
        Me.lblAnreisenLfdFirma.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAnreisenLfdFirma.Location = New System.Drawing.Point(268, 24)
        Me.lblAnreisenLfdFirma.Name = "lblAnreisenLfdFirma"
        Me.lblAnreisenLfdFirma.Size = New System.Drawing.Size(88, 16)
        Me.lblAnreisenLfdFirma.TabIndex = 44
        Me.lblAnreisenLfdFirma.Tag = "NOMULT"
        Me.lblAnreisenLfdFirma.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAnreisenTotalFirma
        '
        Me.lblAnreisenTotalFirma.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAnreisenTotalFirma.Location = New System.Drawing.Point(164, 24)
        Me.lblAnreisenTotalFirma.Name = "lblAnreisenTotalFirma"
        Me.lblAnreisenTotalFirma.Size = New System.Drawing.Size(88, 16)
        Me.lblAnreisenTotalFirma.TabIndex = 43
        Me.lblAnreisenTotalFirma.Tag = "NOMULT"
        Me.lblAnreisenTotalFirma.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label68
        '
        Me.Label68.Location = New System.Drawing.Point(0, 24)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(160, 16)
        Me.Label68.TabIndex = 42
        Me.Label68.Text = "Anreisen"
        Me.Label68.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUmsatzTotalLastFirma
        '
        Me.lblUmsatzTotalLastFirma.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUmsatzTotalLastFirma.Location = New System.Drawing.Point(368, 64)
        Me.lblUmsatzTotalLastFirma.Name = "lblUmsatzTotalLastFirma"
        Me.lblUmsatzTotalLastFirma.Size = New System.Drawing.Size(88, 16)
        Me.lblUmsatzTotalLastFirma.TabIndex = 41
        Me.lblUmsatzTotalLastFirma.Tag = "NOMULT"
        Me.lblUmsatzTotalLastFirma.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUmsatzTotalLfdFirma
        '
        Me.lblUmsatzTotalLfdFirma.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUmsatzTotalLfdFirma.Location = New System.Drawing.Point(268, 64)
        Me.lblUmsatzTotalLfdFirma.Name = "lblUmsatzTotalLfdFirma"
        Me.lblUmsatzTotalLfdFirma.Size = New System.Drawing.Size(88, 16)
        Me.lblUmsatzTotalLfdFirma.TabIndex = 40
        Me.lblUmsatzTotalLfdFirma.Tag = "NOMULT"
        Me.lblUmsatzTotalLfdFirma.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUmsatzTotalFirma
        '
        Me.lblUmsatzTotalFirma.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUmsatzTotalFirma.Location = New System.Drawing.Point(164, 64)
        Me.lblUmsatzTotalFirma.Name = "lblUmsatzTotalFirma"
        Me.lblUmsatzTotalFirma.Size = New System.Drawing.Size(88, 16)
        Me.lblUmsatzTotalFirma.TabIndex = 39
        Me.lblUmsatzTotalFirma.Tag = "NOMULT"
        Me.lblUmsatzTotalFirma.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label72
        '
        Me.Label72.Location = New System.Drawing.Point(0, 64)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(160, 16)
        Me.Label72.TabIndex = 38
        Me.Label72.Text = "Rechnungsausgang"
        Me.Label72.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label73
        '
        Me.Label73.Location = New System.Drawing.Point(372, 4)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(88, 16)
        Me.Label73.TabIndex = 37
        Me.Label73.Text = "Vorjahr"
        '
        'AnzOverLastFirma
        '
        Me.AnzOverLastFirma.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AnzOverLastFirma.Location = New System.Drawing.Point(368, 44)
        Me.AnzOverLastFirma.Name = "AnzOverLastFirma"
        Me.AnzOverLastFirma.Size = New System.Drawing.Size(88, 16)
        Me.AnzOverLastFirma.TabIndex = 36
        Me.AnzOverLastFirma.Tag = "NOMULT"
        Me.AnzOverLastFirma.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label75
        '
        Me.Label75.Location = New System.Drawing.Point(272, 4)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(92, 16)
        Me.Label75.TabIndex = 35
        Me.Label75.Text = "Lfd. Jahr"
        '
        'AnzOverLfdFirma
        '
        Me.AnzOverLfdFirma.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AnzOverLfdFirma.Location = New System.Drawing.Point(268, 44)
        Me.AnzOverLfdFirma.Name = "AnzOverLfdFirma"
        Me.AnzOverLfdFirma.Size = New System.Drawing.Size(88, 16)
        Me.AnzOverLfdFirma.TabIndex = 34
        Me.AnzOverLfdFirma.Tag = "NOMULT"
        Me.AnzOverLfdFirma.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label77
        '
        Me.Label77.Location = New System.Drawing.Point(168, 4)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(92, 16)
        Me.Label77.TabIndex = 33
        Me.Label77.Text = "Gesamt"
        '
        'AnzOverTotalFirma
        '
        Me.AnzOverTotalFirma.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AnzOverTotalFirma.Location = New System.Drawing.Point(164, 44)
        Me.AnzOverTotalFirma.Name = "AnzOverTotalFirma"
        Me.AnzOverTotalFirma.Size = New System.Drawing.Size(88, 16)
        Me.AnzOverTotalFirma.TabIndex = 32
        Me.AnzOverTotalFirma.Tag = "NOMULT"
        Me.AnzOverTotalFirma.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label79
        '
        Me.Label79.Location = New System.Drawing.Point(0, 44)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(160, 16)
        Me.Label79.TabIndex = 31
        Me.Label79.Text = "Übernachtungen"
        Me.Label79.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lvHistorieFirma
        '
        Me.lvHistorieFirma.HideSelection = False
        Me.lvHistorieFirma.Location = New System.Drawing.Point(4, 84)
        Me.lvHistorieFirma.Name = "lvHistorieFirma"
        Me.lvHistorieFirma.Size = New System.Drawing.Size(460, 196)
        Me.lvHistorieFirma.TabIndex = 0
        Me.lvHistorieFirma.UseCompatibleStateImageBehavior = False
        '
        'tcReservierung
        '
        Me.tcReservierung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcReservierung.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.tcReservierung.Controls.Add(Me.TabPage3)
        Me.tcReservierung.Controls.Add(Me.TabPage6)
        Me.tcReservierung.Location = New System.Drawing.Point(500, 57)
        Me.tcReservierung.Name = "tcReservierung"
        Me.tcReservierung.SelectedIndex = 0
        Me.tcReservierung.Size = New System.Drawing.Size(466, 348)
        Me.tcReservierung.TabIndex = 2
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lblRabatt)
        Me.TabPage3.Controls.Add(Me.lblAr4)
        Me.TabPage3.Controls.Add(Me.lblAr3)
        Me.TabPage3.Controls.Add(Me.lblAr2)
        Me.TabPage3.Controls.Add(Me.lblAr1)
        Me.TabPage3.Controls.Add(Me.lblAr0)
        Me.TabPage3.Controls.Add(Me.lblT4)
        Me.TabPage3.Controls.Add(Me.unEpreis4)
        Me.TabPage3.Controls.Add(Me.unAnzahl4)
        Me.TabPage3.Controls.Add(Me.lblEB4)
        Me.TabPage3.Controls.Add(Me.lblPP4)
        Me.TabPage3.Controls.Add(Me.tbTagesleistung4)
        Me.TabPage3.Controls.Add(Me.lblSchnittPreis4)
        Me.TabPage3.Controls.Add(Me.lblT3)
        Me.TabPage3.Controls.Add(Me.lblT2)
        Me.TabPage3.Controls.Add(Me.lblt1)
        Me.TabPage3.Controls.Add(Me.lblt0)
        Me.TabPage3.Controls.Add(Me.Label26)
        Me.TabPage3.Controls.Add(Me.unAnzKinder)
        Me.TabPage3.Controls.Add(Me.unNaechte)
        Me.TabPage3.Controls.Add(Me.unAnzZimmer)
        Me.TabPage3.Controls.Add(Me.unAnzPersonen)
        Me.TabPage3.Controls.Add(Me.unEpreis3)
        Me.TabPage3.Controls.Add(Me.unEpreis2)
        Me.TabPage3.Controls.Add(Me.unEpreis1)
        Me.TabPage3.Controls.Add(Me.unAnzahl3)
        Me.TabPage3.Controls.Add(Me.unAnzahl2)
        Me.TabPage3.Controls.Add(Me.unAnzahl1)
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Controls.Add(Me.lblSonderpreis)
        Me.TabPage3.Controls.Add(Me.lblEB3)
        Me.TabPage3.Controls.Add(Me.lblEB2)
        Me.TabPage3.Controls.Add(Me.lblEB1)
        Me.TabPage3.Controls.Add(Me.lblPP3)
        Me.TabPage3.Controls.Add(Me.lblPP2)
        Me.TabPage3.Controls.Add(Me.lblPP1)
        Me.TabPage3.Controls.Add(Me.lblEB0)
        Me.TabPage3.Controls.Add(Me.lblPP0)
        Me.TabPage3.Controls.Add(Me.tbTagesleistung3)
        Me.TabPage3.Controls.Add(Me.tbTagesleistung2)
        Me.TabPage3.Controls.Add(Me.tbTagesleistung1)
        Me.TabPage3.Controls.Add(Me.lblWotagAb)
        Me.TabPage3.Controls.Add(Me.lblWoTagAn)
        Me.TabPage3.Controls.Add(Me.dtpAbreise)
        Me.TabPage3.Controls.Add(Me.dtpAnreise)
        Me.TabPage3.Controls.Add(Me.Label20)
        Me.TabPage3.Controls.Add(Me.Label19)
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage3.Controls.Add(Me._2CheckBox1)
        Me.TabPage3.Controls.Add(Me.Label23)
        Me.TabPage3.Controls.Add(Me.lblSchnittPreis3)
        Me.TabPage3.Controls.Add(Me.lblZimmerNr)
        Me.TabPage3.Controls.Add(Me.rbKatRes)
        Me.TabPage3.Controls.Add(Me.rbZimRes)
        Me.TabPage3.Controls.Add(Me.lblSchnittPreis2)
        Me.TabPage3.Controls.Add(Me.lblSchnittPreis1)
        Me.TabPage3.Controls.Add(Me.Label30)
        Me.TabPage3.Controls.Add(Me.Label56)
        Me.TabPage3.Controls.Add(Me.Label55)
        Me.TabPage3.Controls.Add(Me._2cbPreisliste)
        Me.TabPage3.Controls.Add(Me.cbKategorie)
        Me.TabPage3.Controls.Add(Me.Label21)
        Me.TabPage3.Controls.Add(Me.tbZimmerNr)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(458, 319)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "Zimmer"
        '
        'lblRabatt
        '
        Me.lblRabatt.Location = New System.Drawing.Point(8, 185)
        Me.lblRabatt.Name = "lblRabatt"
        Me.lblRabatt.Size = New System.Drawing.Size(444, 16)
        Me.lblRabatt.TabIndex = 62
        Me.lblRabatt.Tag = "NOMULT"
        Me.lblRabatt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAr4
        '
        Me.lblAr4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAr4.Location = New System.Drawing.Point(8, 296)
        Me.lblAr4.Name = "lblAr4"
        Me.lblAr4.Size = New System.Drawing.Size(16, 16)
        Me.lblAr4.TabIndex = 61
        Me.lblAr4.Tag = "NOMULT"
        Me.lblAr4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAr3
        '
        Me.lblAr3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAr3.Location = New System.Drawing.Point(8, 272)
        Me.lblAr3.Name = "lblAr3"
        Me.lblAr3.Size = New System.Drawing.Size(16, 16)
        Me.lblAr3.TabIndex = 60
        Me.lblAr3.Tag = "NOMULT"
        Me.lblAr3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAr2
        '
        Me.lblAr2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAr2.Location = New System.Drawing.Point(8, 248)
        Me.lblAr2.Name = "lblAr2"
        Me.lblAr2.Size = New System.Drawing.Size(16, 16)
        Me.lblAr2.TabIndex = 59
        Me.lblAr2.Tag = "NOMULT"
        Me.lblAr2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAr1
        '
        Me.lblAr1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAr1.Location = New System.Drawing.Point(8, 224)
        Me.lblAr1.Name = "lblAr1"
        Me.lblAr1.Size = New System.Drawing.Size(16, 16)
        Me.lblAr1.TabIndex = 58
        Me.lblAr1.Tag = "NOMULT"
        Me.lblAr1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAr0
        '
        Me.lblAr0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAr0.Location = New System.Drawing.Point(8, 205)
        Me.lblAr0.Name = "lblAr0"
        Me.lblAr0.Size = New System.Drawing.Size(16, 12)
        Me.lblAr0.TabIndex = 57
        Me.lblAr0.Tag = "NOMULT"
        Me.lblAr0.Text = "A"
        Me.lblAr0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblT4
        '
        Me.lblT4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblT4.Location = New System.Drawing.Point(56, 296)
        Me.lblT4.Name = "lblT4"
        Me.lblT4.Size = New System.Drawing.Size(16, 16)
        Me.lblT4.TabIndex = 56
        Me.lblT4.Tag = "NOMULT"
        Me.lblT4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'unEpreis4
        '
        Me.unEpreis4.Location = New System.Drawing.Point(360, 296)
        Me.unEpreis4.MaxLength = 11
        Me.unEpreis4.Name = "unEpreis4"
        Me.unEpreis4.Size = New System.Drawing.Size(92, 20)
        Me.unEpreis4.TabIndex = 55
        Me.unEpreis4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'unAnzahl4
        '
        Me.unAnzahl4.Location = New System.Drawing.Point(200, 296)
        Me.unAnzahl4.MaxLength = 5
        Me.unAnzahl4.Name = "unAnzahl4"
        Me.unAnzahl4.Size = New System.Drawing.Size(40, 20)
        Me.unAnzahl4.TabIndex = 53
        Me.unAnzahl4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblEB4
        '
        Me.lblEB4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblEB4.Location = New System.Drawing.Point(40, 296)
        Me.lblEB4.Name = "lblEB4"
        Me.lblEB4.Size = New System.Drawing.Size(16, 16)
        Me.lblEB4.TabIndex = 51
        Me.lblEB4.Tag = "NOMULT"
        Me.lblEB4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPP4
        '
        Me.lblPP4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPP4.Location = New System.Drawing.Point(24, 296)
        Me.lblPP4.Name = "lblPP4"
        Me.lblPP4.Size = New System.Drawing.Size(16, 16)
        Me.lblPP4.TabIndex = 50
        Me.lblPP4.Tag = "NOMULT"
        Me.lblPP4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbTagesleistung4
        '
        Me.tbTagesleistung4.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbTagesleistung4.Location = New System.Drawing.Point(76, 296)
        Me.tbTagesleistung4.MaxLength = 10
        Me.tbTagesleistung4.Name = "tbTagesleistung4"
        Me.tbTagesleistung4.Size = New System.Drawing.Size(120, 20)
        Me.tbTagesleistung4.TabIndex = 52
        '
        'lblSchnittPreis4
        '
        Me.lblSchnittPreis4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnittPreis4.Location = New System.Drawing.Point(248, 296)
        Me.lblSchnittPreis4.Name = "lblSchnittPreis4"
        Me.lblSchnittPreis4.Size = New System.Drawing.Size(108, 20)
        Me.lblSchnittPreis4.TabIndex = 54
        Me.lblSchnittPreis4.Tag = "NOMULT"
        Me.lblSchnittPreis4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblT3
        '
        Me.lblT3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblT3.Location = New System.Drawing.Point(56, 272)
        Me.lblT3.Name = "lblT3"
        Me.lblT3.Size = New System.Drawing.Size(16, 16)
        Me.lblT3.TabIndex = 49
        Me.lblT3.Tag = "NOMULT"
        Me.lblT3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblT2
        '
        Me.lblT2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblT2.Location = New System.Drawing.Point(56, 248)
        Me.lblT2.Name = "lblT2"
        Me.lblT2.Size = New System.Drawing.Size(16, 16)
        Me.lblT2.TabIndex = 48
        Me.lblT2.Tag = "NOMULT"
        Me.lblT2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblt1
        '
        Me.lblt1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblt1.Location = New System.Drawing.Point(56, 224)
        Me.lblt1.Name = "lblt1"
        Me.lblt1.Size = New System.Drawing.Size(16, 16)
        Me.lblt1.TabIndex = 47
        Me.lblt1.Tag = "NOMULT"
        Me.lblt1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblt0
        '
        Me.lblt0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblt0.Location = New System.Drawing.Point(56, 205)
        Me.lblt0.Name = "lblt0"
        Me.lblt0.Size = New System.Drawing.Size(16, 12)
        Me.lblt0.TabIndex = 46
        Me.lblt0.Tag = "NOMULT"
        Me.lblt0.Text = "T"
        Me.lblt0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(308, 120)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(40, 16)
        Me.Label26.TabIndex = 13
        Me.Label26.Text = "Kinder"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label26.Visible = False
        '
        'unAnzKinder
        '
        Me.unAnzKinder.Location = New System.Drawing.Point(304, 132)
        Me.unAnzKinder.Name = "unAnzKinder"
        Me.unAnzKinder.Size = New System.Drawing.Size(44, 20)
        Me.unAnzKinder.TabIndex = 17
        Me.unAnzKinder.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.unAnzKinder.Visible = False
        '
        'unNaechte
        '
        Me.unNaechte.Location = New System.Drawing.Point(204, 96)
        Me.unNaechte.MaxLength = 5
        Me.unNaechte.Name = "unNaechte"
        Me.unNaechte.Size = New System.Drawing.Size(52, 20)
        Me.unNaechte.TabIndex = 8
        Me.unNaechte.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'unAnzZimmer
        '
        Me.unAnzZimmer.Location = New System.Drawing.Point(388, 136)
        Me.unAnzZimmer.Name = "unAnzZimmer"
        Me.unAnzZimmer.Size = New System.Drawing.Size(56, 20)
        Me.unAnzZimmer.TabIndex = 19
        Me.unAnzZimmer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'unAnzPersonen
        '
        Me.unAnzPersonen.Location = New System.Drawing.Point(244, 136)
        Me.unAnzPersonen.Name = "unAnzPersonen"
        Me.unAnzPersonen.Size = New System.Drawing.Size(52, 20)
        Me.unAnzPersonen.TabIndex = 16
        Me.unAnzPersonen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'unEpreis3
        '
        Me.unEpreis3.Location = New System.Drawing.Point(360, 272)
        Me.unEpreis3.MaxLength = 11
        Me.unEpreis3.Name = "unEpreis3"
        Me.unEpreis3.Size = New System.Drawing.Size(92, 20)
        Me.unEpreis3.TabIndex = 45
        Me.unEpreis3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'unEpreis2
        '
        Me.unEpreis2.Location = New System.Drawing.Point(360, 248)
        Me.unEpreis2.MaxLength = 11
        Me.unEpreis2.Name = "unEpreis2"
        Me.unEpreis2.Size = New System.Drawing.Size(92, 20)
        Me.unEpreis2.TabIndex = 39
        Me.unEpreis2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'unEpreis1
        '
        Me.unEpreis1.Location = New System.Drawing.Point(360, 224)
        Me.unEpreis1.MaxLength = 11
        Me.unEpreis1.Name = "unEpreis1"
        Me.unEpreis1.Size = New System.Drawing.Size(92, 20)
        Me.unEpreis1.TabIndex = 33
        Me.unEpreis1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'unAnzahl3
        '
        Me.unAnzahl3.Location = New System.Drawing.Point(200, 272)
        Me.unAnzahl3.MaxLength = 5
        Me.unAnzahl3.Name = "unAnzahl3"
        Me.unAnzahl3.Size = New System.Drawing.Size(40, 20)
        Me.unAnzahl3.TabIndex = 43
        Me.unAnzahl3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'unAnzahl2
        '
        Me.unAnzahl2.Location = New System.Drawing.Point(200, 248)
        Me.unAnzahl2.MaxLength = 5
        Me.unAnzahl2.Name = "unAnzahl2"
        Me.unAnzahl2.Size = New System.Drawing.Size(40, 20)
        Me.unAnzahl2.TabIndex = 37
        Me.unAnzahl2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'unAnzahl1
        '
        Me.unAnzahl1.Location = New System.Drawing.Point(200, 224)
        Me.unAnzahl1.MaxLength = 5
        Me.unAnzahl1.Name = "unAnzahl1"
        Me.unAnzahl1.Size = New System.Drawing.Size(40, 20)
        Me.unAnzahl1.TabIndex = 31
        Me.unAnzahl1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbExtras)
        Me.GroupBox3.Controls.Add(Me.rbFirma)
        Me.GroupBox3.Controls.Add(Me.rbGast)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 28)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(452, 48)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Zahlerstatus"
        '
        'rbExtras
        '
        Me.rbExtras.Location = New System.Drawing.Point(288, 16)
        Me.rbExtras.Name = "rbExtras"
        Me.rbExtras.Size = New System.Drawing.Size(160, 28)
        Me.rbExtras.TabIndex = 2
        Me.rbExtras.Text = "2 Extras selbst"
        '
        'rbFirma
        '
        Me.rbFirma.Location = New System.Drawing.Point(132, 16)
        Me.rbFirma.Name = "rbFirma"
        Me.rbFirma.Size = New System.Drawing.Size(152, 28)
        Me.rbFirma.TabIndex = 1
        Me.rbFirma.Text = "1 Firma zahlt alles"
        '
        'rbGast
        '
        Me.rbGast.Location = New System.Drawing.Point(8, 16)
        Me.rbGast.Name = "rbGast"
        Me.rbGast.Size = New System.Drawing.Size(120, 28)
        Me.rbGast.TabIndex = 0
        Me.rbGast.Text = "0 Gast zahlt"
        '
        'lblSonderpreis
        '
        Me.lblSonderpreis.Location = New System.Drawing.Point(360, 205)
        Me.lblSonderpreis.Name = "lblSonderpreis"
        Me.lblSonderpreis.Size = New System.Drawing.Size(92, 16)
        Me.lblSonderpreis.TabIndex = 27
        Me.lblSonderpreis.Text = "Sonderpreis"
        Me.lblSonderpreis.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEB3
        '
        Me.lblEB3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblEB3.Location = New System.Drawing.Point(40, 272)
        Me.lblEB3.Name = "lblEB3"
        Me.lblEB3.Size = New System.Drawing.Size(16, 16)
        Me.lblEB3.TabIndex = 41
        Me.lblEB3.Tag = "NOMULT"
        Me.lblEB3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEB2
        '
        Me.lblEB2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblEB2.Location = New System.Drawing.Point(40, 248)
        Me.lblEB2.Name = "lblEB2"
        Me.lblEB2.Size = New System.Drawing.Size(16, 16)
        Me.lblEB2.TabIndex = 35
        Me.lblEB2.Tag = "NOMULT"
        Me.lblEB2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEB1
        '
        Me.lblEB1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblEB1.Location = New System.Drawing.Point(40, 224)
        Me.lblEB1.Name = "lblEB1"
        Me.lblEB1.Size = New System.Drawing.Size(16, 16)
        Me.lblEB1.TabIndex = 29
        Me.lblEB1.Tag = "NOMULT"
        Me.lblEB1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPP3
        '
        Me.lblPP3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPP3.Location = New System.Drawing.Point(24, 272)
        Me.lblPP3.Name = "lblPP3"
        Me.lblPP3.Size = New System.Drawing.Size(16, 16)
        Me.lblPP3.TabIndex = 40
        Me.lblPP3.Tag = "NOMULT"
        Me.lblPP3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPP2
        '
        Me.lblPP2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPP2.Location = New System.Drawing.Point(24, 248)
        Me.lblPP2.Name = "lblPP2"
        Me.lblPP2.Size = New System.Drawing.Size(16, 16)
        Me.lblPP2.TabIndex = 34
        Me.lblPP2.Tag = "NOMULT"
        Me.lblPP2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPP1
        '
        Me.lblPP1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPP1.Location = New System.Drawing.Point(24, 224)
        Me.lblPP1.Name = "lblPP1"
        Me.lblPP1.Size = New System.Drawing.Size(16, 16)
        Me.lblPP1.TabIndex = 28
        Me.lblPP1.Tag = "NOMULT"
        Me.lblPP1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEB0
        '
        Me.lblEB0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEB0.Location = New System.Drawing.Point(40, 205)
        Me.lblEB0.Name = "lblEB0"
        Me.lblEB0.Size = New System.Drawing.Size(16, 12)
        Me.lblEB0.TabIndex = 23
        Me.lblEB0.Tag = "NOMULT"
        Me.lblEB0.Text = "E"
        Me.lblEB0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPP0
        '
        Me.lblPP0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPP0.Location = New System.Drawing.Point(24, 205)
        Me.lblPP0.Name = "lblPP0"
        Me.lblPP0.Size = New System.Drawing.Size(16, 12)
        Me.lblPP0.TabIndex = 22
        Me.lblPP0.Tag = "NOMULT"
        Me.lblPP0.Text = "P"
        Me.lblPP0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbTagesleistung3
        '
        Me.tbTagesleistung3.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbTagesleistung3.Location = New System.Drawing.Point(76, 272)
        Me.tbTagesleistung3.MaxLength = 10
        Me.tbTagesleistung3.Name = "tbTagesleistung3"
        Me.tbTagesleistung3.Size = New System.Drawing.Size(120, 20)
        Me.tbTagesleistung3.TabIndex = 42
        '
        'tbTagesleistung2
        '
        Me.tbTagesleistung2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbTagesleistung2.Location = New System.Drawing.Point(76, 248)
        Me.tbTagesleistung2.MaxLength = 10
        Me.tbTagesleistung2.Name = "tbTagesleistung2"
        Me.tbTagesleistung2.Size = New System.Drawing.Size(120, 20)
        Me.tbTagesleistung2.TabIndex = 36
        '
        'tbTagesleistung1
        '
        Me.tbTagesleistung1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbTagesleistung1.Location = New System.Drawing.Point(76, 224)
        Me.tbTagesleistung1.MaxLength = 10
        Me.tbTagesleistung1.Name = "tbTagesleistung1"
        Me.tbTagesleistung1.Size = New System.Drawing.Size(120, 20)
        Me.tbTagesleistung1.TabIndex = 30
        '
        'lblWotagAb
        '
        Me.lblWotagAb.Location = New System.Drawing.Point(396, 92)
        Me.lblWotagAb.Name = "lblWotagAb"
        Me.lblWotagAb.Size = New System.Drawing.Size(48, 20)
        Me.lblWotagAb.TabIndex = 10
        Me.lblWotagAb.Tag = "NOMULT"
        Me.lblWotagAb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblWoTagAn
        '
        Me.lblWoTagAn.Location = New System.Drawing.Point(100, 96)
        Me.lblWoTagAn.Name = "lblWoTagAn"
        Me.lblWoTagAn.Size = New System.Drawing.Size(52, 20)
        Me.lblWoTagAn.TabIndex = 7
        Me.lblWoTagAn.Tag = "NOMULT"
        Me.lblWoTagAn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtpAbreise
        '
        Me.dtpAbreise.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpAbreise.Location = New System.Drawing.Point(300, 92)
        Me.dtpAbreise.Name = "dtpAbreise"
        Me.dtpAbreise.Size = New System.Drawing.Size(92, 20)
        Me.dtpAbreise.TabIndex = 9
        '
        'dtpAnreise
        '
        Me.dtpAnreise.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpAnreise.Location = New System.Drawing.Point(4, 96)
        Me.dtpAnreise.Name = "dtpAnreise"
        Me.dtpAnreise.Size = New System.Drawing.Size(92, 20)
        Me.dtpAnreise.TabIndex = 6
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(152, 80)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(144, 16)
        Me.Label20.TabIndex = 4
        Me.Label20.Text = "Übernachtungen"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(300, 76)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(156, 16)
        Me.Label19.TabIndex = 5
        Me.Label19.Text = "Abreisedatum"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(8, 80)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(140, 16)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Anreisedatum"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_2CheckBox1
        '
        Me._2CheckBox1.Location = New System.Drawing.Point(8, 164)
        Me._2CheckBox1.Name = "_2CheckBox1"
        Me._2CheckBox1.Size = New System.Drawing.Size(232, 16)
        Me._2CheckBox1.TabIndex = 20
        Me._2CheckBox1.Text = "Preisliste erzwingen"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(220, 120)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(104, 16)
        Me.Label23.TabIndex = 12
        Me.Label23.Text = "Personenzahl"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSchnittPreis3
        '
        Me.lblSchnittPreis3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnittPreis3.Location = New System.Drawing.Point(248, 272)
        Me.lblSchnittPreis3.Name = "lblSchnittPreis3"
        Me.lblSchnittPreis3.Size = New System.Drawing.Size(108, 20)
        Me.lblSchnittPreis3.TabIndex = 44
        Me.lblSchnittPreis3.Tag = "NOMULT"
        Me.lblSchnittPreis3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblZimmerNr
        '
        Me.lblZimmerNr.Location = New System.Drawing.Point(336, 120)
        Me.lblZimmerNr.Name = "lblZimmerNr"
        Me.lblZimmerNr.Size = New System.Drawing.Size(116, 16)
        Me.lblZimmerNr.TabIndex = 14
        Me.lblZimmerNr.Tag = "NOMULT"
        Me.lblZimmerNr.Text = "Anzahl Zimmer"
        Me.lblZimmerNr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rbKatRes
        '
        Me.rbKatRes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbKatRes.Location = New System.Drawing.Point(236, 4)
        Me.rbKatRes.Name = "rbKatRes"
        Me.rbKatRes.Size = New System.Drawing.Size(220, 20)
        Me.rbKatRes.TabIndex = 1
        Me.rbKatRes.TabStop = True
        Me.rbKatRes.Text = "Kategorie Reservierung"
        '
        'rbZimRes
        '
        Me.rbZimRes.Checked = True
        Me.rbZimRes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbZimRes.Location = New System.Drawing.Point(8, 4)
        Me.rbZimRes.Name = "rbZimRes"
        Me.rbZimRes.Size = New System.Drawing.Size(224, 20)
        Me.rbZimRes.TabIndex = 0
        Me.rbZimRes.TabStop = True
        Me.rbZimRes.Text = "Zimmer Reservierung"
        '
        'lblSchnittPreis2
        '
        Me.lblSchnittPreis2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnittPreis2.Location = New System.Drawing.Point(248, 248)
        Me.lblSchnittPreis2.Name = "lblSchnittPreis2"
        Me.lblSchnittPreis2.Size = New System.Drawing.Size(108, 20)
        Me.lblSchnittPreis2.TabIndex = 38
        Me.lblSchnittPreis2.Tag = "NOMULT"
        Me.lblSchnittPreis2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSchnittPreis1
        '
        Me.lblSchnittPreis1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnittPreis1.Location = New System.Drawing.Point(248, 224)
        Me.lblSchnittPreis1.Name = "lblSchnittPreis1"
        Me.lblSchnittPreis1.Size = New System.Drawing.Size(108, 20)
        Me.lblSchnittPreis1.TabIndex = 32
        Me.lblSchnittPreis1.Tag = "NOMULT"
        Me.lblSchnittPreis1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(240, 205)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(112, 16)
        Me.Label30.TabIndex = 26
        Me.Label30.Text = "Listenpreis / Tag"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label56
        '
        Me.Label56.Location = New System.Drawing.Point(196, 205)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(48, 16)
        Me.Label56.TabIndex = 25
        Me.Label56.Text = "Anzahl"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label55
        '
        Me.Label55.Location = New System.Drawing.Point(76, 205)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(116, 16)
        Me.Label55.TabIndex = 24
        Me.Label55.Text = "Tagesleistungen"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_2cbPreisliste
        '
        Me._2cbPreisliste.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._2cbPreisliste.Location = New System.Drawing.Point(244, 160)
        Me._2cbPreisliste.MaxLength = 20
        Me._2cbPreisliste.Name = "_2cbPreisliste"
        Me._2cbPreisliste.Size = New System.Drawing.Size(208, 21)
        Me._2cbPreisliste.TabIndex = 21
        Me._2cbPreisliste.Visible = False
        '
        'cbKategorie
        '
        Me.cbKategorie.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cbKategorie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbKategorie.Location = New System.Drawing.Point(4, 136)
        Me.cbKategorie.Name = "cbKategorie"
        Me.cbKategorie.Size = New System.Drawing.Size(200, 21)
        Me.cbKategorie.TabIndex = 15
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(12, 120)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(188, 16)
        Me.Label21.TabIndex = 11
        Me.Label21.Text = "Zimmerkategorie"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbZimmerNr
        '
        Me.tbZimmerNr.Location = New System.Drawing.Point(352, 136)
        Me.tbZimmerNr.MaxLength = 5
        Me.tbZimmerNr.Name = "tbZimmerNr"
        Me.tbZimmerNr.Size = New System.Drawing.Size(92, 20)
        Me.tbZimmerNr.TabIndex = 18
        Me.tbZimmerNr.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me._2gbDeposit)
        Me.TabPage6.Controls.Add(Me.txtZeit)
        Me.TabPage6.Controls.Add(Me.chkVerankert)
        Me.TabPage6.Controls.Add(Me.Label24)
        Me.TabPage6.Controls.Add(Me.chkOption)
        Me.TabPage6.Controls.Add(Me.gbOption)
        Me.TabPage6.Location = New System.Drawing.Point(4, 25)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(297, 319)
        Me.TabPage6.TabIndex = 6
        Me.TabPage6.Text = "Optionen"
        Me.TabPage6.Visible = False
        '
        '_2gbDeposit
        '
        Me._2gbDeposit.Controls.Add(Me.unDepositBetrag)
        Me._2gbDeposit.Controls.Add(Me.unDepositProzent)
        Me._2gbDeposit.Controls.Add(Me.udDepositDatum)
        Me._2gbDeposit.Controls.Add(Me.lblDepositbetrag)
        Me._2gbDeposit.Controls.Add(Me.chkDepositProzentBerechnen)
        Me._2gbDeposit.Controls.Add(Me.lblProzent)
        Me._2gbDeposit.Controls.Add(Me.lblDepositDatum)
        Me._2gbDeposit.Controls.Add(Me.chkDeposit)
        Me._2gbDeposit.Location = New System.Drawing.Point(8, 152)
        Me._2gbDeposit.Name = "_2gbDeposit"
        Me._2gbDeposit.Size = New System.Drawing.Size(444, 104)
        Me._2gbDeposit.TabIndex = 32
        Me._2gbDeposit.TabStop = False
        Me._2gbDeposit.Text = "Depositzahlung"
        '
        'unDepositBetrag
        '
        Me.unDepositBetrag.Location = New System.Drawing.Point(248, 72)
        Me.unDepositBetrag.MaxLength = 12
        Me.unDepositBetrag.Name = "unDepositBetrag"
        Me.unDepositBetrag.Size = New System.Drawing.Size(100, 20)
        Me.unDepositBetrag.TabIndex = 24
        Me.unDepositBetrag.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'unDepositProzent
        '
        Me.unDepositProzent.Location = New System.Drawing.Point(248, 44)
        Me.unDepositProzent.MaxLength = 5
        Me.unDepositProzent.Name = "unDepositProzent"
        Me.unDepositProzent.Size = New System.Drawing.Size(44, 20)
        Me.unDepositProzent.TabIndex = 23
        Me.unDepositProzent.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'udDepositDatum
        '
        Me.udDepositDatum.Location = New System.Drawing.Point(360, 24)
        Me.udDepositDatum.MaxLength = 10
        Me.udDepositDatum.Name = "udDepositDatum"
        Me.udDepositDatum.Size = New System.Drawing.Size(76, 20)
        Me.udDepositDatum.TabIndex = 22
        '
        'lblDepositbetrag
        '
        Me.lblDepositbetrag.Location = New System.Drawing.Point(4, 76)
        Me.lblDepositbetrag.Name = "lblDepositbetrag"
        Me.lblDepositbetrag.Size = New System.Drawing.Size(236, 16)
        Me.lblDepositbetrag.TabIndex = 21
        Me.lblDepositbetrag.Text = "Depositbetrag"
        Me.lblDepositbetrag.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkDepositProzentBerechnen
        '
        Me.chkDepositProzentBerechnen.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDepositProzentBerechnen.Checked = True
        Me.chkDepositProzentBerechnen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDepositProzentBerechnen.Location = New System.Drawing.Point(8, 48)
        Me.chkDepositProzentBerechnen.Name = "chkDepositProzentBerechnen"
        Me.chkDepositProzentBerechnen.Size = New System.Drawing.Size(236, 16)
        Me.chkDepositProzentBerechnen.TabIndex = 18
        Me.chkDepositProzentBerechnen.Text = "In % vom Gesamtbetrag"
        Me.chkDepositProzentBerechnen.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblProzent
        '
        Me.lblProzent.Location = New System.Drawing.Point(300, 48)
        Me.lblProzent.Name = "lblProzent"
        Me.lblProzent.Size = New System.Drawing.Size(16, 16)
        Me.lblProzent.TabIndex = 20
        Me.lblProzent.Tag = "NOMULT"
        Me.lblProzent.Text = "%"
        Me.lblProzent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDepositDatum
        '
        Me.lblDepositDatum.Location = New System.Drawing.Point(252, 24)
        Me.lblDepositDatum.Name = "lblDepositDatum"
        Me.lblDepositDatum.Size = New System.Drawing.Size(104, 16)
        Me.lblDepositDatum.TabIndex = 15
        Me.lblDepositDatum.Text = "Depositdatum"
        Me.lblDepositDatum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkDeposit
        '
        Me.chkDeposit.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDeposit.Checked = True
        Me.chkDeposit.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDeposit.Location = New System.Drawing.Point(8, 24)
        Me.chkDeposit.Name = "chkDeposit"
        Me.chkDeposit.Size = New System.Drawing.Size(236, 16)
        Me.chkDeposit.TabIndex = 13
        Me.chkDeposit.Text = "Depositbetrag anfordern"
        Me.chkDeposit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtZeit
        '
        Me.txtZeit.Location = New System.Drawing.Point(368, 268)
        Me.txtZeit.MaxLength = 10
        Me.txtZeit.Name = "txtZeit"
        Me.txtZeit.Size = New System.Drawing.Size(84, 20)
        Me.txtZeit.TabIndex = 31
        '
        'chkVerankert
        '
        Me.chkVerankert.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkVerankert.Location = New System.Drawing.Point(12, 296)
        Me.chkVerankert.Name = "chkVerankert"
        Me.chkVerankert.Size = New System.Drawing.Size(440, 16)
        Me.chkVerankert.TabIndex = 30
        Me.chkVerankert.Text = "Soll der Gast auf dem Zimmer verankert werden? (kein Umzug)"
        Me.chkVerankert.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(12, 272)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(352, 16)
        Me.Label24.TabIndex = 28
        Me.Label24.Text = "Voraussichtliche  Ankunftszeit"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkOption
        '
        Me.chkOption.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkOption.Location = New System.Drawing.Point(8, 8)
        Me.chkOption.Name = "chkOption"
        Me.chkOption.Size = New System.Drawing.Size(440, 16)
        Me.chkOption.TabIndex = 27
        Me.chkOption.Text = "Die Reservierung für diesen Gast auf Option setzen?"
        '
        'gbOption
        '
        Me.gbOption.Controls.Add(Me.unOptionBisTage)
        Me.gbOption.Controls.Add(Me.udOptionsDatum)
        Me.gbOption.Controls.Add(Me.chkOptionDelete)
        Me.gbOption.Controls.Add(Me.Label35)
        Me.gbOption.Controls.Add(Me.Label34)
        Me.gbOption.Controls.Add(Me.Label33)
        Me.gbOption.Location = New System.Drawing.Point(8, 28)
        Me.gbOption.Name = "gbOption"
        Me.gbOption.Size = New System.Drawing.Size(444, 104)
        Me.gbOption.TabIndex = 26
        Me.gbOption.TabStop = False
        Me.gbOption.Text = "Optionstermin"
        Me.gbOption.Visible = False
        '
        'unOptionBisTage
        '
        Me.unOptionBisTage.Location = New System.Drawing.Point(192, 36)
        Me.unOptionBisTage.MaxLength = 3
        Me.unOptionBisTage.Name = "unOptionBisTage"
        Me.unOptionBisTage.Size = New System.Drawing.Size(36, 20)
        Me.unOptionBisTage.TabIndex = 7
        '
        'udOptionsDatum
        '
        Me.udOptionsDatum.Location = New System.Drawing.Point(344, 16)
        Me.udOptionsDatum.MaxLength = 10
        Me.udOptionsDatum.Name = "udOptionsDatum"
        Me.udOptionsDatum.Size = New System.Drawing.Size(88, 20)
        Me.udOptionsDatum.TabIndex = 6
        '
        'chkOptionDelete
        '
        Me.chkOptionDelete.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkOptionDelete.Location = New System.Drawing.Point(8, 64)
        Me.chkOptionDelete.Name = "chkOptionDelete"
        Me.chkOptionDelete.Size = New System.Drawing.Size(424, 32)
        Me.chkOptionDelete.TabIndex = 5
        Me.chkOptionDelete.Text = "Soll die Reservierung nach Ablauf der Option automatisch gelöscht werden?"
        Me.chkOptionDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(236, 40)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(200, 16)
        Me.Label35.TabIndex = 4
        Me.Label35.Text = "Tage vor Anreise"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(8, 40)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(180, 16)
        Me.Label34.TabIndex = 2
        Me.Label34.Text = "Bis"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(8, 16)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(332, 16)
        Me.Label33.TabIndex = 0
        Me.Label33.Text = "Ablaufatum der Option"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblGesamtTotalSonder)
        Me.Panel1.Controls.Add(Me.lblSchnittpreisSonder)
        Me.Panel1.Controls.Add(Me.lblGesamtTotal)
        Me.Panel1.Controls.Add(Me.Label32)
        Me.Panel1.Controls.Add(Me.lblSchnittpreis)
        Me.Panel1.Controls.Add(Me.Label28)
        Me.Panel1.Controls.Add(Me.udWiederVorlage)
        Me.Panel1.Controls.Add(Me.Label67)
        Me.Panel1.Controls.Add(Me.cbReservWie)
        Me.Panel1.Controls.Add(Me.Label52)
        Me.Panel1.Controls.Add(Me.tbReservDurch)
        Me.Panel1.Controls.Add(Me.Label47)
        Me.Panel1.Location = New System.Drawing.Point(0, 406)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(964, 48)
        Me.Panel1.TabIndex = 3
        '
        'lblGesamtTotalSonder
        '
        Me.lblGesamtTotalSonder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGesamtTotalSonder.Location = New System.Drawing.Point(864, 4)
        Me.lblGesamtTotalSonder.Name = "lblGesamtTotalSonder"
        Me.lblGesamtTotalSonder.Size = New System.Drawing.Size(96, 20)
        Me.lblGesamtTotalSonder.TabIndex = 71
        Me.lblGesamtTotalSonder.Tag = "NOMULT"
        Me.lblGesamtTotalSonder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSchnittpreisSonder
        '
        Me.lblSchnittpreisSonder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnittpreisSonder.Location = New System.Drawing.Point(864, 28)
        Me.lblSchnittpreisSonder.Name = "lblSchnittpreisSonder"
        Me.lblSchnittpreisSonder.Size = New System.Drawing.Size(96, 20)
        Me.lblSchnittpreisSonder.TabIndex = 74
        Me.lblSchnittpreisSonder.Tag = "NOMULT"
        Me.lblSchnittpreisSonder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblGesamtTotal
        '
        Me.lblGesamtTotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGesamtTotal.Location = New System.Drawing.Point(744, 4)
        Me.lblGesamtTotal.Name = "lblGesamtTotal"
        Me.lblGesamtTotal.Size = New System.Drawing.Size(116, 20)
        Me.lblGesamtTotal.TabIndex = 70
        Me.lblGesamtTotal.Tag = "NOMULT"
        Me.lblGesamtTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(512, 8)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(228, 16)
        Me.Label32.TabIndex = 69
        Me.Label32.Text = "Gesamtpreis für diesen Gast"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSchnittpreis
        '
        Me.lblSchnittpreis.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnittpreis.Location = New System.Drawing.Point(744, 28)
        Me.lblSchnittpreis.Name = "lblSchnittpreis"
        Me.lblSchnittpreis.Size = New System.Drawing.Size(116, 20)
        Me.lblSchnittpreis.TabIndex = 73
        Me.lblSchnittpreis.Tag = "NOMULT"
        Me.lblSchnittpreis.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(508, 32)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(228, 16)
        Me.Label28.TabIndex = 72
        Me.Label28.Text = "Durchschnittspreis je Tag"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'udWiederVorlage
        '
        Me.udWiederVorlage.Location = New System.Drawing.Point(416, 24)
        Me.udWiederVorlage.MaxLength = 10
        Me.udWiederVorlage.Name = "udWiederVorlage"
        Me.udWiederVorlage.Size = New System.Drawing.Size(72, 20)
        Me.udWiederVorlage.TabIndex = 5
        '
        'Label67
        '
        Me.Label67.Location = New System.Drawing.Point(300, 28)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(112, 16)
        Me.Label67.TabIndex = 4
        Me.Label67.Text = "Wiedervorlage"
        Me.Label67.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbReservWie
        '
        Me.cbReservWie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbReservWie.Location = New System.Drawing.Point(164, 24)
        Me.cbReservWie.MaxLength = 20
        Me.cbReservWie.Name = "cbReservWie"
        Me.cbReservWie.Size = New System.Drawing.Size(132, 21)
        Me.cbReservWie.TabIndex = 3
        '
        'Label52
        '
        Me.Label52.Location = New System.Drawing.Point(4, 28)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(156, 16)
        Me.Label52.TabIndex = 2
        Me.Label52.Text = "Reservierungsart"
        Me.Label52.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbReservDurch
        '
        Me.tbReservDurch.Location = New System.Drawing.Point(164, 4)
        Me.tbReservDurch.MaxLength = 50
        Me.tbReservDurch.Name = "tbReservDurch"
        Me.tbReservDurch.Size = New System.Drawing.Size(324, 20)
        Me.tbReservDurch.TabIndex = 1
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(4, 8)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(156, 16)
        Me.Label47.TabIndex = 0
        Me.Label47.Text = "Reserviert  durch"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'LvReszeile
        '
        Me.LvReszeile.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LvReszeile.HideSelection = False
        Me.LvReszeile.Location = New System.Drawing.Point(0, 460)
        Me.LvReszeile.Name = "LvReszeile"
        Me.LvReszeile.Size = New System.Drawing.Size(966, 146)
        Me.LvReszeile.TabIndex = 4
        Me.LvReszeile.UseCompatibleStateImageBehavior = False
        '
        'lblStatusText
        '
        Me.lblStatusText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatusText.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblStatusText.ForeColor = System.Drawing.Color.Black
        Me.lblStatusText.Location = New System.Drawing.Point(0, 606)
        Me.lblStatusText.Name = "lblStatusText"
        Me.lblStatusText.Size = New System.Drawing.Size(966, 20)
        Me.lblStatusText.TabIndex = 5
        Me.lblStatusText.Tag = "NOMULT"
        Me.lblStatusText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(966, 25)
        Me.ToolStrip1.TabIndex = 6
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'FrmReservKomplex
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(966, 625)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.lblStatusText)
        Me.Controls.Add(Me.LvReszeile)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.tcReservierung)
        Me.Controls.Add(Me.tcGastFirma)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmReservKomplex"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Reservierung "
        Me.TopMost = True
        Me.tcGastFirma.ResumeLayout(False)
        Me.tpGast.ResumeLayout(False)
        Me.tcGast.ResumeLayout(False)
        Me.tpAdresseGast.ResumeLayout(False)
        Me.tpAdresseGast.PerformLayout()
        Me.tpPersGast.ResumeLayout(False)
        Me.tpPersGast.PerformLayout()
        Me.tpTelGast.ResumeLayout(False)
        Me.tpTelGast.PerformLayout()
        Me._2tpHistorieGast.ResumeLayout(False)
        Me.tpFirma.ResumeLayout(False)
        Me.tcFirma.ResumeLayout(False)
        Me.tpAdresseFirma.ResumeLayout(False)
        Me.tpAdresseFirma.PerformLayout()
        Me.ptTelFirma.ResumeLayout(False)
        Me.ptTelFirma.PerformLayout()
        Me.tpPersFirma.ResumeLayout(False)
        Me.tpPersFirma.PerformLayout()
        Me._2tpHistorieFirma.ResumeLayout(False)
        Me.tcReservierung.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me._2gbDeposit.ResumeLayout(False)
        Me._2gbDeposit.PerformLayout()
        Me.gbOption.ResumeLayout(False)
        Me.gbOption.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
