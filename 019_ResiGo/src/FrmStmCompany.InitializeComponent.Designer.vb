Partial Class FrmStmCompany
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmStmCompany))
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.tpFirmenadresse = New System.Windows.Forms.TabPage
        Me.Label31 = New System.Windows.Forms.Label
        Me.TextBox34 = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.TextBox14 = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.TextBox13 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.TextBox12 = New System.Windows.Forms.TextBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.lblWarn = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.txtBundeslandKurz = New System.Windows.Forms.TextBox
        Me.txtNationKurz = New System.Windows.Forms.TextBox
        Me.lblLandKurz = New System.Windows.Forms.Label
        Me.lblNationKurz = New System.Windows.Forms.Label
        Me.Label38 = New System.Windows.Forms.Label
        Me.CombLand = New System.Windows.Forms.ComboBox
        Me.CombNation = New System.Windows.Forms.ComboBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtOrt = New System.Windows.Forms.TextBox
        Me.txtPlz = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.TXTIndex = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.TextBox11 = New System.Windows.Forms.TextBox
        Me.tpSteuer = New System.Windows.Forms.TabPage
        Me.Label37 = New System.Windows.Forms.Label
        Me.TextBox28 = New System.Windows.Forms.TextBox
        Me.TextBox29 = New System.Windows.Forms.TextBox
        Me.TextBox30 = New System.Windows.Forms.TextBox
        Me.TextBox31 = New System.Windows.Forms.TextBox
        Me.TextBox32 = New System.Windows.Forms.TextBox
        Me.cbJaherwechsel = New System.Windows.Forms.CheckBox
        Me.Label73 = New System.Windows.Forms.Label
        Me.TextBox21 = New System.Windows.Forms.TextBox
        Me.Label45 = New System.Windows.Forms.Label
        Me.TextBox20 = New System.Windows.Forms.TextBox
        Me.Label44 = New System.Windows.Forms.Label
        Me.cbDoppelterSteuersatz = New System.Windows.Forms.CheckBox
        Me.tbPrivatNr = New System.Windows.Forms.TextBox
        Me.tbFirmenNr = New System.Windows.Forms.TextBox
        Me.lblPrivatNr = New System.Windows.Forms.Label
        Me.lblFirmenrechnung = New System.Windows.Forms.Label
        Me.cbDoppelKreis = New System.Windows.Forms.CheckBox
        Me._2PnlZukunft = New System.Windows.Forms.Panel
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label47 = New System.Windows.Forms.Label
        Me.UniDate5 = New UniNum.UniDate
        Me.UniNum13 = New UniNum.UniNum
        Me.UniDate4 = New UniNum.UniDate
        Me.UniDate3 = New UniNum.UniDate
        Me.UniDate2 = New UniNum.UniDate
        Me.UniDate1 = New UniNum.UniDate
        Me.UniNum4 = New UniNum.UniNum
        Me.UniNum3 = New UniNum.UniNum
        Me.UniNum2 = New UniNum.UniNum
        Me.UniNum1 = New UniNum.UniNum
        Me.lblZusatz = New System.Windows.Forms.Label
        Me.PnlZusatz = New System.Windows.Forms.Panel
        Me.Zusatz5 = New System.Windows.Forms.CheckBox
        Me.Zusatz4 = New System.Windows.Forms.CheckBox
        Me.Zusatz3 = New System.Windows.Forms.CheckBox
        Me.Zusatz2 = New System.Windows.Forms.CheckBox
        Me.Zusatz1 = New System.Windows.Forms.CheckBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.MwstName5 = New System.Windows.Forms.TextBox
        Me.MwstName4 = New System.Windows.Forms.TextBox
        Me.MwstName3 = New System.Windows.Forms.TextBox
        Me.MwstName2 = New System.Windows.Forms.TextBox
        Me.MwstName1 = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.Label46 = New System.Windows.Forms.Label
        Me.unMwSt4 = New UniNum.UniNum
        Me.Label39 = New System.Windows.Forms.Label
        Me.unMwSt3 = New UniNum.UniNum
        Me.unMwSt2 = New UniNum.UniNum
        Me.unMwSt1 = New UniNum.UniNum
        Me.unMwSt0 = New UniNum.UniNum
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.tbSonder = New System.Windows.Forms.TabPage
        Me.pnlVorauszahlung = New System.Windows.Forms.Panel
        Me.TxbMwstVorauszahlung = New UniNum.UniNum
        Me.Label93 = New System.Windows.Forms.Label
        Me.Label90 = New System.Windows.Forms.Label
        Me.LblMwstVorauszahlung = New System.Windows.Forms.Label
        Me.Label91 = New System.Windows.Forms.Label
        Me.pnlTip = New System.Windows.Forms.Panel
        Me.TxbMwstTip = New UniNum.UniNum
        Me.Label89 = New System.Windows.Forms.Label
        Me.LblMwstTip = New System.Windows.Forms.Label
        Me.Label88 = New System.Windows.Forms.Label
        Me.Label87 = New System.Windows.Forms.Label
        Me.cbxSonderVorauszahlung = New System.Windows.Forms.CheckBox
        Me.cbxSonderTip = New System.Windows.Forms.CheckBox
        Me.tpEinstellungen = New System.Windows.Forms.TabPage
        Me.CheckBox8 = New System.Windows.Forms.CheckBox
        Me.cbRappenrundung = New System.Windows.Forms.CheckBox
        Me.cbStornoNachAbschluss = New System.Windows.Forms.CheckBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.Label52 = New System.Windows.Forms.Label
        Me.UniNum8 = New UniNum.UniNum
        Me.Label53 = New System.Windows.Forms.Label
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.UniNum11 = New UniNum.UniNum
        Me.UniNum10 = New UniNum.UniNum
        Me.UnDepositProzent = New UniNum.UniNum
        Me.gbZahlerstatus = New System.Windows.Forms.GroupBox
        Me.DummySZ = New System.Windows.Forms.TextBox
        Me.rbExtras = New System.Windows.Forms.RadioButton
        Me.rbFirma = New System.Windows.Forms.RadioButton
        Me.rbGast = New System.Windows.Forms.RadioButton
        Me.Label30 = New System.Windows.Forms.Label
        Me.txtZeit = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.tpBank = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.TextBox17 = New System.Windows.Forms.TextBox
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label40 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.tbBank1 = New System.Windows.Forms.TextBox
        Me._2gbBank2 = New System.Windows.Forms.GroupBox
        Me.TextBox18 = New System.Windows.Forms.TextBox
        Me.TextBox19 = New System.Windows.Forms.TextBox
        Me.Label42 = New System.Windows.Forms.Label
        Me.Label43 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.TextBox16 = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.tbBank2 = New System.Windows.Forms.TextBox
        Me.tpProxy = New System.Windows.Forms.TabPage
        Me.cbxAutoUpdate = New System.Windows.Forms.CheckBox
        Me.gbGlobal = New System.Windows.Forms.GroupBox
        Me.TextBox24 = New System.Windows.Forms.TextBox
        Me.Label64 = New System.Windows.Forms.Label
        Me.Label60 = New System.Windows.Forms.Label
        Me.cbValutaGlobal = New System.Windows.Forms.ComboBox
        Me.cbPreiseGlobal = New System.Windows.Forms.CheckBox
        Me.UniNum15 = New UniNum.UniNum
        Me.cbIntervallGlobal = New System.Windows.Forms.ComboBox
        Me.Label61 = New System.Windows.Forms.Label
        Me.UniNum16 = New UniNum.UniNum
        Me.Label62 = New System.Windows.Forms.Label
        Me.UniNum17 = New UniNum.UniNum
        Me.Label63 = New System.Windows.Forms.Label
        Me.gbWebres = New System.Windows.Forms.GroupBox
        Me.Label51 = New System.Windows.Forms.Label
        Me.cbValuta = New System.Windows.Forms.ComboBox
        Me.cbPreise = New System.Windows.Forms.CheckBox
        Me.UniNum7 = New UniNum.UniNum
        Me.cbIntervall = New System.Windows.Forms.ComboBox
        Me.Label50 = New System.Windows.Forms.Label
        Me.UniNum6 = New UniNum.UniNum
        Me.Label49 = New System.Windows.Forms.Label
        Me.UniNum5 = New UniNum.UniNum
        Me.Label48 = New System.Windows.Forms.Label
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.gbProxy = New System.Windows.Forms.GroupBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.TextBox10 = New System.Windows.Forms.TextBox
        Me.TextBox9 = New System.Windows.Forms.TextBox
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.txtProxyPort = New System.Windows.Forms.TextBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.txtProxyAdresse = New System.Windows.Forms.TextBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.tpIstat = New System.Windows.Forms.TabPage
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.TextBox23 = New System.Windows.Forms.TextBox
        Me.Label59 = New System.Windows.Forms.Label
        Me.UniNum14 = New UniNum.UniNum
        Me.Label58 = New System.Windows.Forms.Label
        Me.TextBox22 = New System.Windows.Forms.TextBox
        Me.Label57 = New System.Windows.Forms.Label
        Me.Label56 = New System.Windows.Forms.Label
        Me.UniNum12 = New UniNum.UniNum
        Me.TextBox15 = New System.Windows.Forms.TextBox
        Me.Label55 = New System.Windows.Forms.Label
        Me.UniNum9 = New UniNum.UniNum
        Me.Label54 = New System.Windows.Forms.Label
        Me.email = New System.Windows.Forms.TabPage
        Me.CTextBoxNum3 = New HGUniTextBox.cTextBoxNum
        Me.CheckBox9 = New System.Windows.Forms.CheckBox
        Me.Label81 = New System.Windows.Forms.Label
        Me.lblsmtpMail = New System.Windows.Forms.Label
        Me.Label72 = New System.Windows.Forms.Label
        Me.Label71 = New System.Windows.Forms.Label
        Me.cbSchluss = New System.Windows.Forms.CheckBox
        Me.cbEinleitung = New System.Windows.Forms.CheckBox
        Me.btnTextblockschluss = New System.Windows.Forms.Button
        Me.tbxBlockSchluss = New System.Windows.Forms.TextBox
        Me.btnTextblocEinleitung = New System.Windows.Forms.Button
        Me.tbxBloxkEinleitung = New System.Windows.Forms.TextBox
        Me.tbxSchluss = New System.Windows.Forms.TextBox
        Me.tbxEinleitung = New System.Windows.Forms.TextBox
        Me.Label69 = New System.Windows.Forms.Label
        Me.Label70 = New System.Windows.Forms.Label
        Me.TextBox27 = New System.Windows.Forms.TextBox
        Me.TextBox26 = New System.Windows.Forms.TextBox
        Me.TextBox25 = New System.Windows.Forms.TextBox
        Me.Label68 = New System.Windows.Forms.Label
        Me.Label67 = New System.Windows.Forms.Label
        Me.Label66 = New System.Windows.Forms.Label
        Me.Label65 = New System.Windows.Forms.Label
        Me.tpBettensteuer = New System.Windows.Forms.TabPage
        Me.cbxReferenzArtikelBettensteuer = New System.Windows.Forms.ComboBox
        Me.Label76 = New System.Windows.Forms.Label
        Me.unBettenStrTyp = New UniNum.UniNum
        Me.gbProzent = New System.Windows.Forms.GroupBox
        Me.Label74 = New System.Windows.Forms.Label
        Me.unProzent = New UniNum.UniNum
        Me.Label75 = New System.Windows.Forms.Label
        Me.gbFestbetrag = New System.Windows.Forms.GroupBox
        Me.lblFest = New System.Windows.Forms.Label
        Me.unFestPreis = New UniNum.UniNum
        Me.lblBettensteuersatz = New System.Windows.Forms.Label
        Me.lblInfo = New System.Windows.Forms.Label
        Me.gbxBerechnung = New System.Windows.Forms.GroupBox
        Me.pnlStaffel = New System.Windows.Forms.Panel
        Me.lblWeitere = New System.Windows.Forms.Label
        Me.unBis4 = New UniNum.UniNum
        Me.unSt4 = New UniNum.UniNum
        Me.unBis3 = New UniNum.UniNum
        Me.unSt3 = New UniNum.UniNum
        Me.unBis2 = New UniNum.UniNum
        Me.unSt2 = New UniNum.UniNum
        Me.lblSteuer = New System.Windows.Forms.Label
        Me.lblAbLogis = New System.Windows.Forms.Label
        Me.unBis1 = New UniNum.UniNum
        Me.unSt1 = New UniNum.UniNum
        Me.rbUmsatzStaffel = New System.Windows.Forms.RadioButton
        Me.rbManual = New System.Windows.Forms.RadioButton
        Me.NupAnz = New UniNum.UniNum
        Me.lblAnzahlNächte = New System.Windows.Forms.Label
        Me.rbFixPerson = New System.Windows.Forms.RadioButton
        Me.rbFixZimmer = New System.Windows.Forms.RadioButton
        Me.rbProzentVomBrutto = New System.Windows.Forms.RadioButton
        Me.rbProzentVomNetto = New System.Windows.Forms.RadioButton
        Me.rbKeine = New System.Windows.Forms.RadioButton
        Me.tpKurtaxe = New System.Windows.Forms.TabPage
        Me.pnlKurtaxe = New System.Windows.Forms.Panel
        Me.pnlSaison = New System.Windows.Forms.Panel
        Me.btnNeu = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnInListe = New System.Windows.Forms.Button
        Me.unSatzEdit4 = New UniNum.UniNum
        Me.unSatzEdit3 = New UniNum.UniNum
        Me.unSatzEdit2 = New UniNum.UniNum
        Me.unSatzEdit1 = New UniNum.UniNum
        Me.UniDateBis = New UniNum.UniDate
        Me.UniDateVon = New UniNum.UniDate
        Me.lvSaison = New System.Windows.Forms.ListView
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.cbxSaison = New System.Windows.Forms.CheckBox
        Me.gbxPreisgruppen = New System.Windows.Forms.GroupBox
        Me.tbxBez4 = New System.Windows.Forms.TextBox
        Me.unSatz4 = New UniNum.UniNum
        Me.Label84 = New System.Windows.Forms.Label
        Me.tbxBez3 = New System.Windows.Forms.TextBox
        Me.unSatz3 = New UniNum.UniNum
        Me.Label83 = New System.Windows.Forms.Label
        Me.tbxBez2 = New System.Windows.Forms.TextBox
        Me.unSatz2 = New UniNum.UniNum
        Me.Label82 = New System.Windows.Forms.Label
        Me.lblPersonNacht = New System.Windows.Forms.Label
        Me.Label80 = New System.Windows.Forms.Label
        Me.Label79 = New System.Windows.Forms.Label
        Me.tbxBez1 = New System.Windows.Forms.TextBox
        Me.unSatz1 = New UniNum.UniNum
        Me.lblSatz1 = New System.Windows.Forms.Label
        Me.unAnz = New UniNum.UniNum
        Me.Label77 = New System.Windows.Forms.Label
        Me.cbxReferenzArtikelKurtaxe = New System.Windows.Forms.ComboBox
        Me.Label78 = New System.Windows.Forms.Label
        Me.cbxNoKurtaxe = New System.Windows.Forms.CheckBox
        Me.lblKurtaxInfo = New System.Windows.Forms.Label
        Me.tbtripadvisor = New System.Windows.Forms.TabPage
        Me.txttripadPartner = New System.Windows.Forms.TextBox
        Me.lbltripadPartner = New System.Windows.Forms.Label
        Me.txttripadLocation = New System.Windows.Forms.TextBox
        Me.lbltripadLocation = New System.Windows.Forms.Label
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TabControl.SuspendLayout()
        Me.tpFirmenadresse.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tpSteuer.SuspendLayout()
        Me._2PnlZukunft.SuspendLayout()
        Me.PnlZusatz.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tbSonder.SuspendLayout()
        Me.pnlVorauszahlung.SuspendLayout()
        Me.pnlTip.SuspendLayout()
        Me.tpEinstellungen.SuspendLayout()
        Me.gbZahlerstatus.SuspendLayout()
        Me.tpBank.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me._2gbBank2.SuspendLayout()
        Me.tpProxy.SuspendLayout()
        Me.gbGlobal.SuspendLayout()
        Me.gbWebres.SuspendLayout()
        Me.gbProxy.SuspendLayout()
        Me.tpIstat.SuspendLayout()
        Me.email.SuspendLayout()
        Me.tpBettensteuer.SuspendLayout()
        Me.gbProzent.SuspendLayout()
        Me.gbFestbetrag.SuspendLayout()
        Me.gbxBerechnung.SuspendLayout()
        Me.pnlStaffel.SuspendLayout()
        Me.tpKurtaxe.SuspendLayout()
        Me.pnlKurtaxe.SuspendLayout()
        Me.pnlSaison.SuspendLayout()
        Me.gbxPreisgruppen.SuspendLayout()
        Me.tbtripadvisor.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'TabControl
        Me.TabControl.Controls.Add(Me.tpFirmenadresse)
        Me.TabControl.Controls.Add(Me.tpSteuer)
        Me.TabControl.Controls.Add(Me.tbSonder)
        Me.TabControl.Controls.Add(Me.tpEinstellungen)
        Me.TabControl.Controls.Add(Me.tpBank)
        Me.TabControl.Controls.Add(Me.tpProxy)
        Me.TabControl.Controls.Add(Me.tpIstat)
        Me.TabControl.Controls.Add(Me.email)
        Me.TabControl.Controls.Add(Me.tpBettensteuer)
        Me.TabControl.Controls.Add(Me.tpKurtaxe)
        Me.TabControl.Controls.Add(Me.tbtripadvisor)
        Me.TabControl.Location = New System.Drawing.Point(0, 8)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(644, 449)
        Me.TabControl.TabIndex = 0
        'tpFirmenadresse
        Me.tpFirmenadresse.Controls.Add(Me.Label31)
        Me.tpFirmenadresse.Controls.Add(Me.TextBox34)
        Me.tpFirmenadresse.Controls.Add(Me.Label16)
        Me.tpFirmenadresse.Controls.Add(Me.TextBox14)
        Me.tpFirmenadresse.Controls.Add(Me.Label15)
        Me.tpFirmenadresse.Controls.Add(Me.TextBox13)
        Me.tpFirmenadresse.Controls.Add(Me.Label9)
        Me.tpFirmenadresse.Controls.Add(Me.TextBox12)
        Me.tpFirmenadresse.Controls.Add(Me.TextBox1)
        Me.tpFirmenadresse.Controls.Add(Me.lblWarn)
        Me.tpFirmenadresse.Controls.Add(Me.GroupBox2)
        Me.tpFirmenadresse.Controls.Add(Me.TXTIndex)
        Me.tpFirmenadresse.Controls.Add(Me.Label2)
        Me.tpFirmenadresse.Controls.Add(Me.Label14)
        Me.tpFirmenadresse.Controls.Add(Me.TextBox11)
        Me.tpFirmenadresse.Location = New System.Drawing.Point(4, 22)
        Me.tpFirmenadresse.Name = "tpFirmenadresse"
        Me.tpFirmenadresse.Size = New System.Drawing.Size(636, 423)
        Me.tpFirmenadresse.TabIndex = 0
        Me.tpFirmenadresse.Tag = "Firmenadresse"
        Me.tpFirmenadresse.Text = "Firmenadresse"
        Me.tpFirmenadresse.UseVisualStyleBackColor = True
        'Label31
        Me.Label31.Location = New System.Drawing.Point(88, 404)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(140, 16)
        Me.Label31.TabIndex = 13
        Me.Label31.Text = "Internet"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox34
        Me.TextBox34.Location = New System.Drawing.Point(232, 400)
        Me.TextBox34.MaxLength = 100
        Me.TextBox34.Name = "TextBox34"
        Me.TextBox34.Size = New System.Drawing.Size(240, 20)
        Me.TextBox34.TabIndex = 14
        Me.TextBox34.Tag = "0;URL;$"
        'Label16
        Me.Label16.Location = New System.Drawing.Point(84, 384)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(144, 16)
        Me.Label16.TabIndex = 11
        Me.Label16.Text = "Handy"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox14
        Me.TextBox14.Location = New System.Drawing.Point(232, 380)
        Me.TextBox14.MaxLength = 50
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(240, 20)
        Me.TextBox14.TabIndex = 12
        Me.TextBox14.Tag = "0;Handy;$"
        'Label15
        Me.Label15.Location = New System.Drawing.Point(88, 364)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(140, 16)
        Me.Label15.TabIndex = 9
        Me.Label15.Text = "Telefax"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox13
        Me.TextBox13.Location = New System.Drawing.Point(232, 360)
        Me.TextBox13.MaxLength = 50
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(240, 20)
        Me.TextBox13.TabIndex = 10
        Me.TextBox13.Tag = "0;Telefax;$"
        'Label9
        Me.Label9.Location = New System.Drawing.Point(84, 344)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(144, 16)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "Telefon"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox12
        Me.TextBox12.Location = New System.Drawing.Point(232, 340)
        Me.TextBox12.MaxLength = 50
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(240, 20)
        Me.TextBox12.TabIndex = 8
        Me.TextBox12.Tag = "0;Telefon;$"
        'TextBox1
        Me.TextBox1.Location = New System.Drawing.Point(484, 16)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(40, 20)
        Me.TextBox1.TabIndex = 2
        Me.TextBox1.Tag = "0;CID;$"
        Me.TextBox1.Visible = False
        'lblWarn
        Me.lblWarn.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarn.ForeColor = System.Drawing.Color.Red
        Me.lblWarn.Location = New System.Drawing.Point(8, 260)
        Me.lblWarn.Name = "lblWarn"
        Me.lblWarn.Size = New System.Drawing.Size(624, 48)
        Me.lblWarn.TabIndex = 4
        Me.lblWarn.Text = "ACHTUNG! Ihre Anwendung ist mit dieser Adresse lizenziert. Wenn Sie die Adresse ä" & _
            "ndern müssen Sie innerhalb von 15 Tagen eine neue Lizenzierung durchführen."
        Me.lblWarn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblWarn.Visible = False
        'GroupBox2
        Me.GroupBox2.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.txtEmail)
        Me.GroupBox2.Controls.Add(Me.txtBundeslandKurz)
        Me.GroupBox2.Controls.Add(Me.txtNationKurz)
        Me.GroupBox2.Controls.Add(Me.lblLandKurz)
        Me.GroupBox2.Controls.Add(Me.lblNationKurz)
        Me.GroupBox2.Controls.Add(Me.Label38)
        Me.GroupBox2.Controls.Add(Me.CombLand)
        Me.GroupBox2.Controls.Add(Me.CombNation)
        Me.GroupBox2.Controls.Add(Me.Label24)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.txtOrt)
        Me.GroupBox2.Controls.Add(Me.txtPlz)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.TextBox8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.TextBox7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.TextBox6)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 40)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(580, 212)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Adresse für die Lizenzierung"
        'Label17
        Me.Label17.Location = New System.Drawing.Point(20, 188)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(180, 16)
        Me.Label17.TabIndex = 18
        Me.Label17.Text = "E-Mail"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'txtEmail
        Me.txtEmail.CharacterCasing = System.Windows.Forms.CharacterCasing.Lower
        Me.txtEmail.Location = New System.Drawing.Point(204, 184)
        Me.txtEmail.MaxLength = 100
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(360, 20)
        Me.txtEmail.TabIndex = 19
        Me.txtEmail.Tag = "0;Email;$"
        'txtBundeslandKurz
        Me.txtBundeslandKurz.Location = New System.Drawing.Point(424, 76)
        Me.txtBundeslandKurz.Name = "txtBundeslandKurz"
        Me.txtBundeslandKurz.Size = New System.Drawing.Size(32, 20)
        Me.txtBundeslandKurz.TabIndex = 11
        Me.txtBundeslandKurz.Tag = "0;LandKurz;$"
        Me.txtBundeslandKurz.Visible = False
        'txtNationKurz
        Me.txtNationKurz.Location = New System.Drawing.Point(424, 56)
        Me.txtNationKurz.Name = "txtNationKurz"
        Me.txtNationKurz.Size = New System.Drawing.Size(32, 20)
        Me.txtNationKurz.TabIndex = 7
        Me.txtNationKurz.Tag = "0;NationKurz;$"
        Me.txtNationKurz.Visible = False
        'lblLandKurz
        Me.lblLandKurz.Location = New System.Drawing.Point(364, 80)
        Me.lblLandKurz.Name = "lblLandKurz"
        Me.lblLandKurz.Size = New System.Drawing.Size(36, 16)
        Me.lblLandKurz.TabIndex = 10
        Me.lblLandKurz.Tag = "NOMULT"
        Me.lblLandKurz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'lblNationKurz
        Me.lblNationKurz.Location = New System.Drawing.Point(364, 56)
        Me.lblNationKurz.Name = "lblNationKurz"
        Me.lblNationKurz.Size = New System.Drawing.Size(36, 20)
        Me.lblNationKurz.TabIndex = 6
        Me.lblNationKurz.Tag = "NOMULT"
        Me.lblNationKurz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Label38
        Me.Label38.Location = New System.Drawing.Point(24, 80)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(176, 16)
        Me.Label38.TabIndex = 8
        Me.Label38.Text = "Bundesland"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'CombLand
        Me.CombLand.Location = New System.Drawing.Point(204, 76)
        Me.CombLand.MaxLength = 50
        Me.CombLand.Name = "CombLand"
        Me.CombLand.Size = New System.Drawing.Size(160, 21)
        Me.CombLand.TabIndex = 9
        Me.CombLand.Tag = "0;Land;$"
        'CombNation
        Me.CombNation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CombNation.Location = New System.Drawing.Point(204, 56)
        Me.CombNation.MaxLength = 50
        Me.CombNation.Name = "CombNation"
        Me.CombNation.Size = New System.Drawing.Size(160, 21)
        Me.CombNation.TabIndex = 5
        Me.CombNation.Tag = "0;Nation;$"
        'Label24
        Me.Label24.Location = New System.Drawing.Point(20, 60)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(176, 16)
        Me.Label24.TabIndex = 4
        Me.Label24.Text = "Nation"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label1
        Me.Label1.Location = New System.Drawing.Point(20, 164)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(176, 16)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Ort"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label13
        Me.Label13.Location = New System.Drawing.Point(20, 144)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(176, 16)
        Me.Label13.TabIndex = 14
        Me.Label13.Text = "Plz"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'txtOrt
        Me.txtOrt.Location = New System.Drawing.Point(204, 160)
        Me.txtOrt.MaxLength = 50
        Me.txtOrt.Name = "txtOrt"
        Me.txtOrt.Size = New System.Drawing.Size(360, 20)
        Me.txtOrt.TabIndex = 17
        Me.txtOrt.Tag = "0;Ort;$"
        'txtPlz
        Me.txtPlz.Location = New System.Drawing.Point(204, 140)
        Me.txtPlz.MaxLength = 10
        Me.txtPlz.Name = "txtPlz"
        Me.txtPlz.Size = New System.Drawing.Size(89, 20)
        Me.txtPlz.TabIndex = 15
        Me.txtPlz.Tag = "0;PLZ;$"
        'Label8
        Me.Label8.Location = New System.Drawing.Point(20, 104)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(176, 36)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Strasse"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox8
        Me.TextBox8.Location = New System.Drawing.Point(204, 96)
        Me.TextBox8.MaxLength = 200
        Me.TextBox8.Multiline = True
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(360, 44)
        Me.TextBox8.TabIndex = 13
        Me.TextBox8.Tag = "0;StrasseNr;$"
        'Label7
        Me.Label7.Location = New System.Drawing.Point(20, 40)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(176, 16)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Name 2"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox7
        Me.TextBox7.Location = New System.Drawing.Point(204, 32)
        Me.TextBox7.MaxLength = 50
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(360, 20)
        Me.TextBox7.TabIndex = 3
        Me.TextBox7.Tag = "0;Name2;$"
        'Label6
        Me.Label6.Location = New System.Drawing.Point(20, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(176, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Name 1"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox6
        Me.TextBox6.Location = New System.Drawing.Point(204, 12)
        Me.TextBox6.MaxLength = 50
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(360, 20)
        Me.TextBox6.TabIndex = 1
        Me.TextBox6.Tag = "0;Name1;$"
        'TXTIndex
        Me.TXTIndex.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TXTIndex.Location = New System.Drawing.Point(220, 12)
        Me.TXTIndex.MaxLength = 20
        Me.TXTIndex.Name = "TXTIndex"
        Me.TXTIndex.Size = New System.Drawing.Size(168, 20)
        Me.TXTIndex.TabIndex = 1
        Me.TXTIndex.Tag = "1;Companys_ID;$"
        'Label2
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(8, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(208, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Firmenkennung"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label14
        Me.Label14.Location = New System.Drawing.Point(12, 320)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(216, 16)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "Absenderzeile für Fenstercouvert"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox11
        Me.TextBox11.Location = New System.Drawing.Point(232, 316)
        Me.TextBox11.MaxLength = 100
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(384, 20)
        Me.TextBox11.TabIndex = 6
        Me.TextBox11.Tag = "0;Absender;$"
        'tpSteuer
        Me.tpSteuer.Controls.Add(Me.Label37)
        Me.tpSteuer.Controls.Add(Me.TextBox28)
        Me.tpSteuer.Controls.Add(Me.TextBox29)
        Me.tpSteuer.Controls.Add(Me.TextBox30)
        Me.tpSteuer.Controls.Add(Me.TextBox31)
        Me.tpSteuer.Controls.Add(Me.TextBox32)
        Me.tpSteuer.Controls.Add(Me.cbJaherwechsel)
        Me.tpSteuer.Controls.Add(Me.Label73)
        Me.tpSteuer.Controls.Add(Me.TextBox21)
        Me.tpSteuer.Controls.Add(Me.Label45)
        Me.tpSteuer.Controls.Add(Me.TextBox20)
        Me.tpSteuer.Controls.Add(Me.Label44)
        Me.tpSteuer.Controls.Add(Me.cbDoppelterSteuersatz)
        Me.tpSteuer.Controls.Add(Me.tbPrivatNr)
        Me.tpSteuer.Controls.Add(Me.tbFirmenNr)
        Me.tpSteuer.Controls.Add(Me.lblPrivatNr)
        Me.tpSteuer.Controls.Add(Me.lblFirmenrechnung)
        Me.tpSteuer.Controls.Add(Me.cbDoppelKreis)
        Me.tpSteuer.Controls.Add(Me._2PnlZukunft)
        Me.tpSteuer.Controls.Add(Me.lblZusatz)
        Me.tpSteuer.Controls.Add(Me.PnlZusatz)
        Me.tpSteuer.Controls.Add(Me.GroupBox1)
        Me.tpSteuer.Controls.Add(Me.Label46)
        Me.tpSteuer.Controls.Add(Me.unMwSt4)
        Me.tpSteuer.Controls.Add(Me.Label39)
        Me.tpSteuer.Controls.Add(Me.unMwSt3)
        Me.tpSteuer.Controls.Add(Me.unMwSt2)
        Me.tpSteuer.Controls.Add(Me.unMwSt1)
        Me.tpSteuer.Controls.Add(Me.unMwSt0)
        Me.tpSteuer.Controls.Add(Me.Label26)
        Me.tpSteuer.Controls.Add(Me.Label23)
        Me.tpSteuer.Controls.Add(Me.Label25)
        Me.tpSteuer.Controls.Add(Me.Label21)
        Me.tpSteuer.Controls.Add(Me.Label18)
        Me.tpSteuer.Location = New System.Drawing.Point(4, 22)
        Me.tpSteuer.Name = "tpSteuer"
        Me.tpSteuer.Size = New System.Drawing.Size(636, 423)
        Me.tpSteuer.TabIndex = 4
        Me.tpSteuer.Text = "Mehrwert Steuer"
        Me.tpSteuer.UseVisualStyleBackColor = True
        'Label37
        Me.Label37.Location = New System.Drawing.Point(529, 127)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(105, 30)
        Me.Label37.TabIndex = 44
        Me.Label37.Text = "Kennung oder Konto für die Fibu"
        'TextBox28
        Me.TextBox28.Location = New System.Drawing.Point(529, 240)
        Me.TextBox28.MaxLength = 4
        Me.TextBox28.Name = "TextBox28"
        Me.TextBox28.Size = New System.Drawing.Size(54, 20)
        Me.TextBox28.TabIndex = 43
        Me.TextBox28.Tag = "0;FiBu5;$"
        'TextBox29
        Me.TextBox29.Location = New System.Drawing.Point(529, 220)
        Me.TextBox29.MaxLength = 4
        Me.TextBox29.Name = "TextBox29"
        Me.TextBox29.Size = New System.Drawing.Size(54, 20)
        Me.TextBox29.TabIndex = 42
        Me.TextBox29.Tag = "0;FiBu4;$"
        'TextBox30
        Me.TextBox30.Location = New System.Drawing.Point(529, 200)
        Me.TextBox30.MaxLength = 4
        Me.TextBox30.Name = "TextBox30"
        Me.TextBox30.Size = New System.Drawing.Size(54, 20)
        Me.TextBox30.TabIndex = 41
        Me.TextBox30.Tag = "0;FiBu3;$"
        'TextBox31
        Me.TextBox31.Location = New System.Drawing.Point(529, 180)
        Me.TextBox31.MaxLength = 4
        Me.TextBox31.Name = "TextBox31"
        Me.TextBox31.Size = New System.Drawing.Size(54, 20)
        Me.TextBox31.TabIndex = 40
        Me.TextBox31.Tag = "0;FiBu2;$"
        'TextBox32
        Me.TextBox32.Location = New System.Drawing.Point(529, 160)
        Me.TextBox32.MaxLength = 4
        Me.TextBox32.Name = "TextBox32"
        Me.TextBox32.Size = New System.Drawing.Size(54, 20)
        Me.TextBox32.TabIndex = 39
        Me.TextBox32.Tag = "0;FiBu1;$"
        'cbJaherwechsel
        Me.cbJaherwechsel.Location = New System.Drawing.Point(9, 343)
        Me.cbJaherwechsel.Name = "cbJaherwechsel"
        Me.cbJaherwechsel.Size = New System.Drawing.Size(234, 16)
        Me.cbJaherwechsel.TabIndex = 28
        Me.cbJaherwechsel.Tag = "0;NeueNRBeiJahreswechsel;!"
        Me.cbJaherwechsel.Text = "Neue Startnummer bei Jahreswechsel"
        Me.cbJaherwechsel.UseVisualStyleBackColor = True
        'Label73
        Me.Label73.Location = New System.Drawing.Point(490, 392)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(130, 19)
        Me.Label73.TabIndex = 27
        Me.Label73.Text = "USt-IdNr."
        Me.Label73.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'TextBox21
        Me.TextBox21.Location = New System.Drawing.Point(352, 392)
        Me.TextBox21.MaxLength = 20
        Me.TextBox21.Name = "TextBox21"
        Me.TextBox21.Size = New System.Drawing.Size(132, 20)
        Me.TextBox21.TabIndex = 26
        Me.TextBox21.Tag = "0;UmsatzsteuerID;$"
        'Label45
        Me.Label45.Location = New System.Drawing.Point(16, 392)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(332, 20)
        Me.Label45.TabIndex = 25
        Me.Label45.Text = "Umsatzsteuer-Identifikationsnummer"
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox20
        Me.TextBox20.Location = New System.Drawing.Point(352, 368)
        Me.TextBox20.MaxLength = 20
        Me.TextBox20.Name = "TextBox20"
        Me.TextBox20.Size = New System.Drawing.Size(132, 20)
        Me.TextBox20.TabIndex = 24
        Me.TextBox20.Tag = "0;Steuernr;$"
        'Label44
        Me.Label44.Location = New System.Drawing.Point(12, 372)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(332, 16)
        Me.Label44.TabIndex = 23
        Me.Label44.Text = "Steuernummer"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'cbDoppelterSteuersatz
        Me.cbDoppelterSteuersatz.Location = New System.Drawing.Point(4, 108)
        Me.cbDoppelterSteuersatz.Name = "cbDoppelterSteuersatz"
        Me.cbDoppelterSteuersatz.Size = New System.Drawing.Size(620, 20)
        Me.cbDoppelterSteuersatz.TabIndex = 2
        Me.cbDoppelterSteuersatz.Tag = "0;DoppelterSteuersatz;!"
        Me.cbDoppelterSteuersatz.Text = "Für einige oder alle Artikel gibt es doppelte Steuersätze."
        'tbPrivatNr
        Me.tbPrivatNr.Location = New System.Drawing.Point(560, 340)
        Me.tbPrivatNr.MaxLength = 5
        Me.tbPrivatNr.Name = "tbPrivatNr"
        Me.tbPrivatNr.Size = New System.Drawing.Size(64, 20)
        Me.tbPrivatNr.TabIndex = 1
        Me.tbPrivatNr.Tag = "0;StartNr2;$"
        Me.tbPrivatNr.Visible = False
        'tbFirmenNr
        Me.tbFirmenNr.Location = New System.Drawing.Point(352, 340)
        Me.tbFirmenNr.MaxLength = 5
        Me.tbFirmenNr.Name = "tbFirmenNr"
        Me.tbFirmenNr.Size = New System.Drawing.Size(64, 20)
        Me.tbFirmenNr.TabIndex = 22
        Me.tbFirmenNr.Tag = "0;StartNr1;$"
        'lblPrivatNr
        Me.lblPrivatNr.Location = New System.Drawing.Point(430, 341)
        Me.lblPrivatNr.Name = "lblPrivatNr"
        Me.lblPrivatNr.Size = New System.Drawing.Size(124, 16)
        Me.lblPrivatNr.TabIndex = 0
        Me.lblPrivatNr.Text = "Privatrechnung"
        Me.lblPrivatNr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPrivatNr.Visible = False
        'lblFirmenrechnung
        Me.lblFirmenrechnung.Location = New System.Drawing.Point(240, 344)
        Me.lblFirmenrechnung.Name = "lblFirmenrechnung"
        Me.lblFirmenrechnung.Size = New System.Drawing.Size(108, 16)
        Me.lblFirmenrechnung.TabIndex = 21
        Me.lblFirmenrechnung.Text = "Rechnung"
        Me.lblFirmenrechnung.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'cbDoppelKreis
        Me.cbDoppelKreis.Location = New System.Drawing.Point(8, 316)
        Me.cbDoppelKreis.Name = "cbDoppelKreis"
        Me.cbDoppelKreis.Size = New System.Drawing.Size(616, 20)
        Me.cbDoppelKreis.TabIndex = 19
        Me.cbDoppelKreis.Tag = "0;DoppelterNummernKreis;!"
        Me.cbDoppelKreis.Text = "Mit getrennten Rechnungs Nr. für Firmen- und Privatgäste arbeiten."
        '_2PnlZukunft
        Me._2PnlZukunft.Controls.Add(Me.Label19)
        Me._2PnlZukunft.Controls.Add(Me.Label47)
        Me._2PnlZukunft.Controls.Add(Me.UniDate5)
        Me._2PnlZukunft.Controls.Add(Me.UniNum13)
        Me._2PnlZukunft.Controls.Add(Me.UniDate4)
        Me._2PnlZukunft.Controls.Add(Me.UniDate3)
        Me._2PnlZukunft.Controls.Add(Me.UniDate2)
        Me._2PnlZukunft.Controls.Add(Me.UniDate1)
        Me._2PnlZukunft.Controls.Add(Me.UniNum4)
        Me._2PnlZukunft.Controls.Add(Me.UniNum3)
        Me._2PnlZukunft.Controls.Add(Me.UniNum2)
        Me._2PnlZukunft.Controls.Add(Me.UniNum1)
        Me._2PnlZukunft.Location = New System.Drawing.Point(142, 132)
        Me._2PnlZukunft.Name = "_2PnlZukunft"
        Me._2PnlZukunft.Size = New System.Drawing.Size(170, 136)
        Me._2PnlZukunft.TabIndex = 4
        Me._2PnlZukunft.Tag = "NOMULT"
        'Label19
        Me.Label19.Location = New System.Drawing.Point(96, 8)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(72, 16)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "Neuer % Satz"
        'Label47
        Me.Label47.Location = New System.Drawing.Point(12, 8)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(76, 16)
        Me.Label47.TabIndex = 0
        Me.Label47.Text = "Änderung ab"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'UniDate5
        Me.UniDate5.CursorPosition = UniNum.UniDate.CursorPositionen.Mitte
        Me.UniDate5.FormatString = Nothing
        Me.UniDate5.Location = New System.Drawing.Point(8, 108)
        Me.UniDate5.MaxLength = 32767
        Me.UniDate5.Name = "UniDate5"
        Me.UniDate5.Size = New System.Drawing.Size(80, 20)
        Me.UniDate5.TabIndex = 10
        Me.UniDate5.Tag = "0;Ab5;@"
        Me.UniDate5.Value = New Date(1900, 1, 1, 0, 0, 0, 0)
        'UniNum13
        Me.UniNum13.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum13.FormatString = Nothing
        Me.UniNum13.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.UniNum13.Location = New System.Drawing.Point(100, 108)
        Me.UniNum13.MaxLength = 32767
        Me.UniNum13.Name = "UniNum13"
        Me.UniNum13.Size = New System.Drawing.Size(45, 20)
        Me.UniNum13.TabIndex = 11
        Me.UniNum13.Tag = "0;AMwSt5;%"
        Me.UniNum13.Value = 0
        'UniDate4
        Me.UniDate4.CursorPosition = UniNum.UniDate.CursorPositionen.Mitte
        Me.UniDate4.FormatString = Nothing
        Me.UniDate4.Location = New System.Drawing.Point(8, 88)
        Me.UniDate4.MaxLength = 32767
        Me.UniDate4.Name = "UniDate4"
        Me.UniDate4.Size = New System.Drawing.Size(80, 20)
        Me.UniDate4.TabIndex = 8
        Me.UniDate4.Tag = "0;Ab4;@"
        Me.UniDate4.Value = New Date(1900, 1, 1, 0, 0, 0, 0)
        'UniDate3
        Me.UniDate3.CursorPosition = UniNum.UniDate.CursorPositionen.Mitte
        Me.UniDate3.FormatString = Nothing
        Me.UniDate3.Location = New System.Drawing.Point(8, 68)
        Me.UniDate3.MaxLength = 32767
        Me.UniDate3.Name = "UniDate3"
        Me.UniDate3.Size = New System.Drawing.Size(80, 20)
        Me.UniDate3.TabIndex = 6
        Me.UniDate3.Tag = "0;Ab3;@"
        Me.UniDate3.Value = New Date(1900, 1, 1, 0, 0, 0, 0)
        'UniDate2
        Me.UniDate2.CursorPosition = UniNum.UniDate.CursorPositionen.Mitte
        Me.UniDate2.FormatString = Nothing
        Me.UniDate2.Location = New System.Drawing.Point(8, 48)
        Me.UniDate2.MaxLength = 32767
        Me.UniDate2.Name = "UniDate2"
        Me.UniDate2.Size = New System.Drawing.Size(80, 20)
        Me.UniDate2.TabIndex = 4
        Me.UniDate2.Tag = "0;Ab2;@"
        Me.UniDate2.Value = New Date(1900, 1, 1, 0, 0, 0, 0)
        'UniDate1
        Me.UniDate1.CursorPosition = UniNum.UniDate.CursorPositionen.Mitte
        Me.UniDate1.FormatString = Nothing
        Me.UniDate1.Location = New System.Drawing.Point(8, 28)
        Me.UniDate1.MaxLength = 32767
        Me.UniDate1.Name = "UniDate1"
        Me.UniDate1.Size = New System.Drawing.Size(80, 20)
        Me.UniDate1.TabIndex = 2
        Me.UniDate1.Tag = "0;Ab1;@"
        Me.UniDate1.Value = New Date(1900, 1, 1, 0, 0, 0, 0)
        'UniNum4
        Me.UniNum4.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum4.FormatString = Nothing
        Me.UniNum4.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.UniNum4.Location = New System.Drawing.Point(100, 88)
        Me.UniNum4.MaxLength = 32767
        Me.UniNum4.Name = "UniNum4"
        Me.UniNum4.Size = New System.Drawing.Size(45, 20)
        Me.UniNum4.TabIndex = 9
        Me.UniNum4.Tag = "0;AMwSt4;%"
        Me.UniNum4.Value = 0
        'UniNum3
        Me.UniNum3.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum3.FormatString = Nothing
        Me.UniNum3.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.UniNum3.Location = New System.Drawing.Point(100, 68)
        Me.UniNum3.MaxLength = 32767
        Me.UniNum3.Name = "UniNum3"
        Me.UniNum3.Size = New System.Drawing.Size(45, 20)
        Me.UniNum3.TabIndex = 7
        Me.UniNum3.Tag = "0;AMwSt3;%"
        Me.UniNum3.Value = 0
        'UniNum2
        Me.UniNum2.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum2.FormatString = Nothing
        Me.UniNum2.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.UniNum2.Location = New System.Drawing.Point(100, 48)
        Me.UniNum2.MaxLength = 32767
        Me.UniNum2.Name = "UniNum2"
        Me.UniNum2.Size = New System.Drawing.Size(45, 20)
        Me.UniNum2.TabIndex = 5
        Me.UniNum2.Tag = "0;AMwSt2;%"
        Me.UniNum2.Value = 0
        'UniNum1
        Me.UniNum1.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum1.FormatString = Nothing
        Me.UniNum1.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.UniNum1.Location = New System.Drawing.Point(100, 28)
        Me.UniNum1.MaxLength = 32767
        Me.UniNum1.Name = "UniNum1"
        Me.UniNum1.Size = New System.Drawing.Size(45, 20)
        Me.UniNum1.TabIndex = 3
        Me.UniNum1.Tag = "0;AMwSt1;%"
        Me.UniNum1.Value = 0
        'lblZusatz
        Me.lblZusatz.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZusatz.Location = New System.Drawing.Point(8, 276)
        Me.lblZusatz.Name = "lblZusatz"
        Me.lblZusatz.Size = New System.Drawing.Size(620, 32)
        Me.lblZusatz.TabIndex = 18
        Me.lblZusatz.Text = "Mit der Auswahlbox 'Zusatzsteuer' bestimmen Sie, ob diese Steuer zusätzlich zu de" & _
            "n Artikelabhängigen Steuern berechnet werden soll."
        'PnlZusatz
        Me.PnlZusatz.Controls.Add(Me.Zusatz5)
        Me.PnlZusatz.Controls.Add(Me.Zusatz4)
        Me.PnlZusatz.Controls.Add(Me.Zusatz3)
        Me.PnlZusatz.Controls.Add(Me.Zusatz2)
        Me.PnlZusatz.Controls.Add(Me.Zusatz1)
        Me.PnlZusatz.Controls.Add(Me.Label22)
        Me.PnlZusatz.Controls.Add(Me.MwstName5)
        Me.PnlZusatz.Controls.Add(Me.MwstName4)
        Me.PnlZusatz.Controls.Add(Me.MwstName3)
        Me.PnlZusatz.Controls.Add(Me.MwstName2)
        Me.PnlZusatz.Controls.Add(Me.MwstName1)
        Me.PnlZusatz.Controls.Add(Me.Label20)
        Me.PnlZusatz.Location = New System.Drawing.Point(318, 132)
        Me.PnlZusatz.Name = "PnlZusatz"
        Me.PnlZusatz.Size = New System.Drawing.Size(205, 136)
        Me.PnlZusatz.TabIndex = 7
        Me.PnlZusatz.Tag = "NOMULT"
        'Zusatz5
        Me.Zusatz5.Location = New System.Drawing.Point(146, 112)
        Me.Zusatz5.Name = "Zusatz5"
        Me.Zusatz5.Size = New System.Drawing.Size(16, 16)
        Me.Zusatz5.TabIndex = 11
        Me.Zusatz5.Tag = "0;Zusatz5;!"
        'Zusatz4
        Me.Zusatz4.Location = New System.Drawing.Point(146, 92)
        Me.Zusatz4.Name = "Zusatz4"
        Me.Zusatz4.Size = New System.Drawing.Size(16, 16)
        Me.Zusatz4.TabIndex = 9
        Me.Zusatz4.Tag = "0;Zusatz4;!"
        'Zusatz3
        Me.Zusatz3.Location = New System.Drawing.Point(146, 72)
        Me.Zusatz3.Name = "Zusatz3"
        Me.Zusatz3.Size = New System.Drawing.Size(16, 16)
        Me.Zusatz3.TabIndex = 7
        Me.Zusatz3.Tag = "0;Zusatz3;!"
        'Zusatz2
        Me.Zusatz2.Location = New System.Drawing.Point(146, 52)
        Me.Zusatz2.Name = "Zusatz2"
        Me.Zusatz2.Size = New System.Drawing.Size(16, 16)
        Me.Zusatz2.TabIndex = 5
        Me.Zusatz2.Tag = "0;Zusatz2;!"
        'Zusatz1
        Me.Zusatz1.Location = New System.Drawing.Point(146, 32)
        Me.Zusatz1.Name = "Zusatz1"
        Me.Zusatz1.Size = New System.Drawing.Size(16, 16)
        Me.Zusatz1.TabIndex = 3
        Me.Zusatz1.Tag = "0;Zusatz1;!"
        'Label22
        Me.Label22.Location = New System.Drawing.Point(130, 8)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(72, 16)
        Me.Label22.TabIndex = 1
        Me.Label22.Text = "Zusatzsteuer"
        'MwstName5
        Me.MwstName5.Location = New System.Drawing.Point(6, 108)
        Me.MwstName5.MaxLength = 20
        Me.MwstName5.Name = "MwstName5"
        Me.MwstName5.Size = New System.Drawing.Size(116, 20)
        Me.MwstName5.TabIndex = 10
        Me.MwstName5.Tag = "0;VatName5;$"
        'MwstName4
        Me.MwstName4.Location = New System.Drawing.Point(6, 88)
        Me.MwstName4.MaxLength = 20
        Me.MwstName4.Name = "MwstName4"
        Me.MwstName4.Size = New System.Drawing.Size(116, 20)
        Me.MwstName4.TabIndex = 8
        Me.MwstName4.Tag = "0;VatName4;$"
        'MwstName3
        Me.MwstName3.Location = New System.Drawing.Point(6, 68)
        Me.MwstName3.MaxLength = 20
        Me.MwstName3.Name = "MwstName3"
        Me.MwstName3.Size = New System.Drawing.Size(116, 20)
        Me.MwstName3.TabIndex = 6
        Me.MwstName3.Tag = "0;VatName3;$"
        'MwstName2
        Me.MwstName2.Location = New System.Drawing.Point(6, 48)
        Me.MwstName2.MaxLength = 20
        Me.MwstName2.Name = "MwstName2"
        Me.MwstName2.Size = New System.Drawing.Size(116, 20)
        Me.MwstName2.TabIndex = 4
        Me.MwstName2.Tag = "0;VatName2;$"
        'MwstName1
        Me.MwstName1.Location = New System.Drawing.Point(6, 28)
        Me.MwstName1.MaxLength = 20
        Me.MwstName1.Name = "MwstName1"
        Me.MwstName1.Size = New System.Drawing.Size(116, 20)
        Me.MwstName1.TabIndex = 2
        Me.MwstName1.Tag = "0;VatName1;$"
        'Label20
        Me.Label20.Location = New System.Drawing.Point(6, 8)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(116, 16)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = "Optional Name"
        'GroupBox1
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(624, 67)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Berechnungsweise der Steuer"
        'RadioButton2
        Me.RadioButton2.Checked = True
        Me.RadioButton2.Location = New System.Drawing.Point(20, 43)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(600, 22)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Tag = ""
        Me.RadioButton2.Text = "Die Artikelpreise sind inklusiv der Steuer. ( Brutto)"
        'RadioButton1
        Me.RadioButton1.Location = New System.Drawing.Point(20, 18)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(596, 19)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Tag = "0;Netto;!"
        Me.RadioButton1.Text = "Die Preise der Artikel werden ohne Steuer angegeben (Netto)"
        'Label46
        Me.Label46.Location = New System.Drawing.Point(4, 160)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(80, 20)
        Me.Label46.TabIndex = 8
        Me.Label46.Text = "Schlüssel 1"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'unMwSt4
        Me.unMwSt4.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unMwSt4.FormatString = Nothing
        Me.unMwSt4.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unMwSt4.Location = New System.Drawing.Point(92, 240)
        Me.unMwSt4.MaxLength = 5
        Me.unMwSt4.Name = "unMwSt4"
        Me.unMwSt4.Size = New System.Drawing.Size(45, 20)
        Me.unMwSt4.TabIndex = 17
        Me.unMwSt4.Tag = "0;MwSt5;%"
        Me.unMwSt4.Value = 0
        'Label39
        Me.Label39.Location = New System.Drawing.Point(4, 240)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(80, 20)
        Me.Label39.TabIndex = 16
        Me.Label39.Text = "Schlüssel 5"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'unMwSt3
        Me.unMwSt3.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unMwSt3.FormatString = Nothing
        Me.unMwSt3.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unMwSt3.Location = New System.Drawing.Point(92, 220)
        Me.unMwSt3.MaxLength = 5
        Me.unMwSt3.Name = "unMwSt3"
        Me.unMwSt3.Size = New System.Drawing.Size(45, 20)
        Me.unMwSt3.TabIndex = 15
        Me.unMwSt3.Tag = "0;MwSt4;%"
        Me.unMwSt3.Value = 0
        'unMwSt2
        Me.unMwSt2.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unMwSt2.FormatString = Nothing
        Me.unMwSt2.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unMwSt2.Location = New System.Drawing.Point(92, 200)
        Me.unMwSt2.MaxLength = 5
        Me.unMwSt2.Name = "unMwSt2"
        Me.unMwSt2.Size = New System.Drawing.Size(45, 20)
        Me.unMwSt2.TabIndex = 13
        Me.unMwSt2.Tag = "0;MwSt3;%"
        Me.unMwSt2.Value = 0
        'unMwSt1
        Me.unMwSt1.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unMwSt1.FormatString = Nothing
        Me.unMwSt1.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unMwSt1.Location = New System.Drawing.Point(92, 180)
        Me.unMwSt1.MaxLength = 5
        Me.unMwSt1.Name = "unMwSt1"
        Me.unMwSt1.Size = New System.Drawing.Size(45, 20)
        Me.unMwSt1.TabIndex = 11
        Me.unMwSt1.Tag = "0;MwSt2;%"
        Me.unMwSt1.Value = 0
        'unMwSt0
        Me.unMwSt0.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unMwSt0.FormatString = Nothing
        Me.unMwSt0.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unMwSt0.Location = New System.Drawing.Point(92, 160)
        Me.unMwSt0.MaxLength = 5
        Me.unMwSt0.Name = "unMwSt0"
        Me.unMwSt0.Size = New System.Drawing.Size(45, 20)
        Me.unMwSt0.TabIndex = 9
        Me.unMwSt0.Tag = "0;MwSt1;%"
        Me.unMwSt0.Value = 0
        'Label26
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(10, 76)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(618, 28)
        Me.Label26.TabIndex = 1
        Me.Label26.Text = "Der MwSt-Schlüssel 0 ist immer 0 %. In den 'Ab:' Feldern können Sie, im Fall eine" & _
            "r bevorstehenden MwSt-Änderung, die dann gültigen Prozentsätze eintragen."
        'Label23
        Me.Label23.Location = New System.Drawing.Point(4, 220)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(80, 20)
        Me.Label23.TabIndex = 14
        Me.Label23.Text = "Schlüssel 4"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label25
        Me.Label25.Location = New System.Drawing.Point(4, 200)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(80, 20)
        Me.Label25.TabIndex = 12
        Me.Label25.Text = "Schlüssel 3"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label21
        Me.Label21.Location = New System.Drawing.Point(4, 180)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(80, 20)
        Me.Label21.TabIndex = 10
        Me.Label21.Text = "Schlüssel 2"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label18
        Me.Label18.Location = New System.Drawing.Point(12, 136)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(124, 19)
        Me.Label18.TabIndex = 3
        Me.Label18.Text = "MwSt % für Schlüssel"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'tbSonder
        Me.tbSonder.Controls.Add(Me.pnlVorauszahlung)
        Me.tbSonder.Controls.Add(Me.pnlTip)
        Me.tbSonder.Controls.Add(Me.cbxSonderVorauszahlung)
        Me.tbSonder.Controls.Add(Me.cbxSonderTip)
        Me.tbSonder.Location = New System.Drawing.Point(4, 22)
        Me.tbSonder.Name = "tbSonder"
        Me.tbSonder.Size = New System.Drawing.Size(636, 423)
        Me.tbSonder.TabIndex = 10
        Me.tbSonder.Text = "Sonder MwSt"
        Me.tbSonder.UseVisualStyleBackColor = True
        'pnlVorauszahlung
        Me.pnlVorauszahlung.Controls.Add(Me.TxbMwstVorauszahlung)
        Me.pnlVorauszahlung.Controls.Add(Me.Label93)
        Me.pnlVorauszahlung.Controls.Add(Me.Label90)
        Me.pnlVorauszahlung.Controls.Add(Me.LblMwstVorauszahlung)
        Me.pnlVorauszahlung.Controls.Add(Me.Label91)
        Me.pnlVorauszahlung.Location = New System.Drawing.Point(5, 97)
        Me.pnlVorauszahlung.Name = "pnlVorauszahlung"
        Me.pnlVorauszahlung.Size = New System.Drawing.Size(543, 27)
        Me.pnlVorauszahlung.TabIndex = 26
        'TxbMwstVorauszahlung
        Me.TxbMwstVorauszahlung.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.TxbMwstVorauszahlung.FormatString = Nothing
        Me.TxbMwstVorauszahlung.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.TxbMwstVorauszahlung.Location = New System.Drawing.Point(214, 4)
        Me.TxbMwstVorauszahlung.MaxLength = 1
        Me.TxbMwstVorauszahlung.Name = "TxbMwstVorauszahlung"
        Me.TxbMwstVorauszahlung.Size = New System.Drawing.Size(20, 20)
        Me.TxbMwstVorauszahlung.TabIndex = 33
        Me.TxbMwstVorauszahlung.Tag = ""
        Me.TxbMwstVorauszahlung.Value = 0
        'Label93
        Me.Label93.Location = New System.Drawing.Point(3, 6)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(208, 16)
        Me.Label93.TabIndex = 32
        Me.Label93.Text = "MwSt Schlüssel für Vorauszahlung"
        Me.Label93.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label90
        Me.Label90.Location = New System.Drawing.Point(297, 6)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(16, 16)
        Me.Label90.TabIndex = 36
        Me.Label90.Tag = "NOMULT"
        Me.Label90.Text = "%"
        Me.Label90.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'LblMwstVorauszahlung
        Me.LblMwstVorauszahlung.Location = New System.Drawing.Point(257, 6)
        Me.LblMwstVorauszahlung.Name = "LblMwstVorauszahlung"
        Me.LblMwstVorauszahlung.Size = New System.Drawing.Size(36, 16)
        Me.LblMwstVorauszahlung.TabIndex = 35
        Me.LblMwstVorauszahlung.Tag = "NOMULT"
        Me.LblMwstVorauszahlung.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'Label91
        Me.Label91.Location = New System.Drawing.Point(237, 6)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(16, 16)
        Me.Label91.TabIndex = 34
        Me.Label91.Tag = "NOMULT"
        Me.Label91.Text = "="
        Me.Label91.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'pnlTip
        Me.pnlTip.Controls.Add(Me.TxbMwstTip)
        Me.pnlTip.Controls.Add(Me.Label89)
        Me.pnlTip.Controls.Add(Me.LblMwstTip)
        Me.pnlTip.Controls.Add(Me.Label88)
        Me.pnlTip.Controls.Add(Me.Label87)
        Me.pnlTip.Location = New System.Drawing.Point(9, 31)
        Me.pnlTip.Name = "pnlTip"
        Me.pnlTip.Size = New System.Drawing.Size(539, 27)
        Me.pnlTip.TabIndex = 25
        'TxbMwstTip
        Me.TxbMwstTip.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.TxbMwstTip.FormatString = Nothing
        Me.TxbMwstTip.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.TxbMwstTip.Location = New System.Drawing.Point(210, 4)
        Me.TxbMwstTip.MaxLength = 1
        Me.TxbMwstTip.Name = "TxbMwstTip"
        Me.TxbMwstTip.Size = New System.Drawing.Size(20, 20)
        Me.TxbMwstTip.TabIndex = 28
        Me.TxbMwstTip.Tag = ""
        Me.TxbMwstTip.Value = 0
        'Label89
        Me.Label89.Location = New System.Drawing.Point(3, 6)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(204, 16)
        Me.Label89.TabIndex = 27
        Me.Label89.Text = "MwSt Schlüssel für Tip"
        Me.Label89.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'LblMwstTip
        Me.LblMwstTip.Location = New System.Drawing.Point(253, 6)
        Me.LblMwstTip.Name = "LblMwstTip"
        Me.LblMwstTip.Size = New System.Drawing.Size(36, 16)
        Me.LblMwstTip.TabIndex = 30
        Me.LblMwstTip.Tag = "NOMULT"
        Me.LblMwstTip.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'Label88
        Me.Label88.Location = New System.Drawing.Point(233, 6)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(16, 16)
        Me.Label88.TabIndex = 29
        Me.Label88.Tag = "NOMULT"
        Me.Label88.Text = "="
        Me.Label88.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'Label87
        Me.Label87.Location = New System.Drawing.Point(293, 6)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(16, 16)
        Me.Label87.TabIndex = 31
        Me.Label87.Tag = "NOMULT"
        Me.Label87.Text = "%"
        Me.Label87.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'cbxSonderVorauszahlung
        Me.cbxSonderVorauszahlung.AutoSize = True
        Me.cbxSonderVorauszahlung.Location = New System.Drawing.Point(20, 78)
        Me.cbxSonderVorauszahlung.Name = "cbxSonderVorauszahlung"
        Me.cbxSonderVorauszahlung.Size = New System.Drawing.Size(264, 17)
        Me.cbxSonderVorauszahlung.TabIndex = 23
        Me.cbxSonderVorauszahlung.Text = "Sonderbehandlung der MwSt für Vorauszahlungen"
        Me.cbxSonderVorauszahlung.UseVisualStyleBackColor = True
        'cbxSonderTip
        Me.cbxSonderTip.AutoSize = True
        Me.cbxSonderTip.Location = New System.Drawing.Point(20, 12)
        Me.cbxSonderTip.Name = "cbxSonderTip"
        Me.cbxSonderTip.Size = New System.Drawing.Size(197, 17)
        Me.cbxSonderTip.TabIndex = 24
        Me.cbxSonderTip.Text = "Sonderbehandlung der MwSt für Tip"
        Me.cbxSonderTip.UseVisualStyleBackColor = True
        'tpEinstellungen
        Me.tpEinstellungen.Controls.Add(Me.CheckBox8)
        Me.tpEinstellungen.Controls.Add(Me.cbRappenrundung)
        Me.tpEinstellungen.Controls.Add(Me.cbStornoNachAbschluss)
        Me.tpEinstellungen.Controls.Add(Me.CheckBox4)
        Me.tpEinstellungen.Controls.Add(Me.Label52)
        Me.tpEinstellungen.Controls.Add(Me.UniNum8)
        Me.tpEinstellungen.Controls.Add(Me.Label53)
        Me.tpEinstellungen.Controls.Add(Me.CheckBox2)
        Me.tpEinstellungen.Controls.Add(Me.CheckBox1)
        Me.tpEinstellungen.Controls.Add(Me.UniNum11)
        Me.tpEinstellungen.Controls.Add(Me.UniNum10)
        Me.tpEinstellungen.Controls.Add(Me.UnDepositProzent)
        Me.tpEinstellungen.Controls.Add(Me.gbZahlerstatus)
        Me.tpEinstellungen.Controls.Add(Me.Label30)
        Me.tpEinstellungen.Controls.Add(Me.txtZeit)
        Me.tpEinstellungen.Controls.Add(Me.Label28)
        Me.tpEinstellungen.Controls.Add(Me.Label29)
        Me.tpEinstellungen.Controls.Add(Me.Label27)
        Me.tpEinstellungen.Location = New System.Drawing.Point(4, 22)
        Me.tpEinstellungen.Name = "tpEinstellungen"
        Me.tpEinstellungen.Size = New System.Drawing.Size(636, 423)
        Me.tpEinstellungen.TabIndex = 2
        Me.tpEinstellungen.Tag = "Einstellungen"
        Me.tpEinstellungen.Text = "Einstellungen"
        Me.tpEinstellungen.UseVisualStyleBackColor = True
        'CheckBox8
        Me.CheckBox8.Location = New System.Drawing.Point(8, 324)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(620, 16)
        Me.CheckBox8.TabIndex = 16
        Me.CheckBox8.Tag = "0;GruppenMarkierung;!"
        Me.CheckBox8.Text = "Markierung mehrerer unterschiedlicher Zimmer für Reservierung zulassen."
        'cbRappenrundung
        Me.cbRappenrundung.Location = New System.Drawing.Point(8, 204)
        Me.cbRappenrundung.Name = "cbRappenrundung"
        Me.cbRappenrundung.Size = New System.Drawing.Size(620, 16)
        Me.cbRappenrundung.TabIndex = 11
        Me.cbRappenrundung.Tag = "0;Rappenrundung;!"
        Me.cbRappenrundung.Text = "Die Schweizer Rappenrundung soll angewendet werden."
        Me.cbRappenrundung.Visible = False
        'cbStornoNachAbschluss
        Me.cbStornoNachAbschluss.Location = New System.Drawing.Point(8, 228)
        Me.cbStornoNachAbschluss.Name = "cbStornoNachAbschluss"
        Me.cbStornoNachAbschluss.Size = New System.Drawing.Size(620, 16)
        Me.cbStornoNachAbschluss.TabIndex = 12
        Me.cbStornoNachAbschluss.Tag = "0;StornoNachAbschluss;!"
        Me.cbStornoNachAbschluss.Text = "Dürfen Rechnungen nach Tagesabschluss storniert werden?"
        'CheckBox4
        Me.CheckBox4.Location = New System.Drawing.Point(8, 252)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(620, 16)
        Me.CheckBox4.TabIndex = 13
        Me.CheckBox4.Tag = "0;Kassenbuch;!"
        Me.CheckBox4.Text = "Soll ein Kassenbuch geführt werden?"
        'Label52
        Me.Label52.Location = New System.Drawing.Point(224, 168)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(400, 20)
        Me.Label52.TabIndex = 10
        Me.Label52.Text = "Bei 0 Tagen keine Stornofrist"
        'UniNum8
        Me.UniNum8.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum8.FormatString = Nothing
        Me.UniNum8.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.UniNum8.Location = New System.Drawing.Point(184, 164)
        Me.UniNum8.MaxLength = 3
        Me.UniNum8.Name = "UniNum8"
        Me.UniNum8.Size = New System.Drawing.Size(32, 20)
        Me.UniNum8.TabIndex = 9
        Me.UniNum8.Tag = "0;StornoFrist;#"
        Me.UniNum8.Value = 0
        'Label53
        Me.Label53.Location = New System.Drawing.Point(4, 168)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(176, 16)
        Me.Label53.TabIndex = 8
        Me.Label53.Text = "Stornofrist"
        Me.Label53.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'CheckBox2
        Me.CheckBox2.Location = New System.Drawing.Point(8, 300)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(620, 16)
        Me.CheckBox2.TabIndex = 15
        Me.CheckBox2.Tag = "0;SichernVorTagesabschluss;!"
        Me.CheckBox2.Text = "Vor jedem Tagesabschluss soll eine Datensicherung durchgeführt werden"
        'CheckBox1
        Me.CheckBox1.Location = New System.Drawing.Point(8, 276)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(620, 16)
        Me.CheckBox1.TabIndex = 14
        Me.CheckBox1.Tag = "0;Zimmerspiegel;!"
        Me.CheckBox1.Text = "Soll bei Programmstart der Zimmerspiegel sofort geöffnet werden?"
        'UniNum11
        Me.UniNum11.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum11.FormatString = Nothing
        Me.UniNum11.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.UniNum11.Location = New System.Drawing.Point(588, 88)
        Me.UniNum11.MaxLength = 3
        Me.UniNum11.Name = "UniNum11"
        Me.UniNum11.Size = New System.Drawing.Size(40, 20)
        Me.UniNum11.TabIndex = 5
        Me.UniNum11.Tag = "0;NoShowLoeschen;#"
        Me.UniNum11.Value = 0
        'UniNum10
        Me.UniNum10.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum10.FormatString = Nothing
        Me.UniNum10.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.UniNum10.Location = New System.Drawing.Point(588, 44)
        Me.UniNum10.MaxLength = 3
        Me.UniNum10.Name = "UniNum10"
        Me.UniNum10.Size = New System.Drawing.Size(40, 20)
        Me.UniNum10.TabIndex = 3
        Me.UniNum10.Tag = "0;DepositVorAnreise;#"
        Me.UniNum10.Value = 0
        'UnDepositProzent
        Me.UnDepositProzent.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UnDepositProzent.FormatString = Nothing
        Me.UnDepositProzent.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.UnDepositProzent.Location = New System.Drawing.Point(588, 8)
        Me.UnDepositProzent.MaxLength = 6
        Me.UnDepositProzent.Name = "UnDepositProzent"
        Me.UnDepositProzent.Size = New System.Drawing.Size(40, 20)
        Me.UnDepositProzent.TabIndex = 1
        Me.UnDepositProzent.Tag = "0;DepositProzent;#"
        Me.UnDepositProzent.Value = 0
        'gbZahlerstatus
        Me.gbZahlerstatus.Controls.Add(Me.DummySZ)
        Me.gbZahlerstatus.Controls.Add(Me.rbExtras)
        Me.gbZahlerstatus.Controls.Add(Me.rbFirma)
        Me.gbZahlerstatus.Controls.Add(Me.rbGast)
        Me.gbZahlerstatus.Location = New System.Drawing.Point(8, 348)
        Me.gbZahlerstatus.Name = "gbZahlerstatus"
        Me.gbZahlerstatus.Size = New System.Drawing.Size(620, 68)
        Me.gbZahlerstatus.TabIndex = 17
        Me.gbZahlerstatus.TabStop = False
        Me.gbZahlerstatus.Text = "Wecher Zahlerstatus soll bei einer Reservierung als Vorgabe eingetragen werden?"
        'DummySZ
        Me.DummySZ.Location = New System.Drawing.Point(148, 20)
        Me.DummySZ.Name = "DummySZ"
        Me.DummySZ.Size = New System.Drawing.Size(24, 20)
        Me.DummySZ.TabIndex = 1
        Me.DummySZ.TabStop = False
        Me.DummySZ.Tag = "0;SZStatus;#"
        Me.DummySZ.Visible = False
        'rbExtras
        Me.rbExtras.Location = New System.Drawing.Point(412, 24)
        Me.rbExtras.Name = "rbExtras"
        Me.rbExtras.Size = New System.Drawing.Size(196, 36)
        Me.rbExtras.TabIndex = 3
        Me.rbExtras.Text = "Gast zahlt Extras selbst"
        'rbFirma
        Me.rbFirma.Location = New System.Drawing.Point(208, 21)
        Me.rbFirma.Name = "rbFirma"
        Me.rbFirma.Size = New System.Drawing.Size(196, 39)
        Me.rbFirma.TabIndex = 2
        Me.rbFirma.Text = "Firma zahlt alles"
        'rbGast
        Me.rbGast.Location = New System.Drawing.Point(8, 24)
        Me.rbGast.Name = "rbGast"
        Me.rbGast.Size = New System.Drawing.Size(196, 36)
        Me.rbGast.TabIndex = 0
        Me.rbGast.Text = "Gast zahlt alles selbst"
        'Label30
        Me.Label30.Location = New System.Drawing.Point(8, 88)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(572, 32)
        Me.Label30.TabIndex = 4
        Me.Label30.Text = "Nach wieviel Tagen sollen Reservierungen von Gästen die nicht angereist sind (NoS" & _
            "hows) automatisch gelöscht werden?"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'txtZeit
        Me.txtZeit.Location = New System.Drawing.Point(548, 136)
        Me.txtZeit.MaxLength = 10
        Me.txtZeit.Name = "txtZeit"
        Me.txtZeit.Size = New System.Drawing.Size(80, 20)
        Me.txtZeit.TabIndex = 7
        Me.txtZeit.Tag = "0;AnkunftZeitNeu;$"
        'Label28
        Me.Label28.Location = New System.Drawing.Point(4, 136)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(536, 20)
        Me.Label28.TabIndex = 6
        Me.Label28.Text = "Welche Ankunftszeit soll als Vorgabe eingetragen werden?"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label29
        Me.Label29.Location = New System.Drawing.Point(8, 48)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(576, 32)
        Me.Label29.TabIndex = 2
        Me.Label29.Text = "Wieviel Tage vor Anreise des ersten Gastes der Reservierung muss die Depositzahlu" & _
            "ng eingegangen sein."
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label27
        Me.Label27.Location = New System.Drawing.Point(8, 12)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(576, 28)
        Me.Label27.TabIndex = 0
        Me.Label27.Text = "Soll bei allen Reservierungen immer ein Depositbetrag in Höhe eines festen Prozen" & _
            "tsatzes angefordert werden?"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'tpBank
        Me.tpBank.Controls.Add(Me.GroupBox3)
        Me.tpBank.Controls.Add(Me._2gbBank2)
        Me.tpBank.Location = New System.Drawing.Point(4, 22)
        Me.tpBank.Name = "tpBank"
        Me.tpBank.Size = New System.Drawing.Size(636, 423)
        Me.tpBank.TabIndex = 1
        Me.tpBank.Tag = "Bank"
        Me.tpBank.Text = "Bankverbindung"
        Me.tpBank.UseVisualStyleBackColor = True
        'GroupBox3
        Me.GroupBox3.Controls.Add(Me.TextBox17)
        Me.GroupBox3.Controls.Add(Me.TextBox5)
        Me.GroupBox3.Controls.Add(Me.Label41)
        Me.GroupBox3.Controls.Add(Me.Label40)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.TextBox3)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.TextBox4)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.tbBank1)
        Me.GroupBox3.Location = New System.Drawing.Point(44, 20)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(548, 104)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Bankverbindung 1"
        'TextBox17
        Me.TextBox17.Location = New System.Drawing.Point(412, 70)
        Me.TextBox17.MaxLength = 50
        Me.TextBox17.Name = "TextBox17"
        Me.TextBox17.Size = New System.Drawing.Size(116, 20)
        Me.TextBox17.TabIndex = 9
        Me.TextBox17.Tag = "0;BIC1;$"
        'TextBox5
        Me.TextBox5.Location = New System.Drawing.Point(144, 70)
        Me.TextBox5.MaxLength = 50
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(173, 20)
        Me.TextBox5.TabIndex = 7
        Me.TextBox5.Tag = "0;IBAN1;$"
        'Label41
        Me.Label41.Location = New System.Drawing.Point(326, 74)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(82, 16)
        Me.Label41.TabIndex = 8
        Me.Label41.Text = "BIC"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label40
        Me.Label40.Location = New System.Drawing.Point(12, 74)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(128, 16)
        Me.Label40.TabIndex = 6
        Me.Label40.Text = "IBAN"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label4
        Me.Label4.Location = New System.Drawing.Point(284, 54)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(124, 16)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "BLZ"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox3
        Me.TextBox3.Location = New System.Drawing.Point(412, 50)
        Me.TextBox3.MaxLength = 20
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(116, 20)
        Me.TextBox3.TabIndex = 5
        Me.TextBox3.Tag = "0;BLZ1;$"
        'Label5
        Me.Label5.Location = New System.Drawing.Point(12, 54)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(128, 16)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Konto Nr."
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox4
        Me.TextBox4.Location = New System.Drawing.Point(144, 50)
        Me.TextBox4.MaxLength = 20
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(132, 20)
        Me.TextBox4.TabIndex = 3
        Me.TextBox4.Tag = "0;Konto1;$"
        'Label10
        Me.Label10.Location = New System.Drawing.Point(12, 26)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(128, 16)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Name der Bank"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'tbBank1
        Me.tbBank1.Location = New System.Drawing.Point(144, 22)
        Me.tbBank1.MaxLength = 100
        Me.tbBank1.Multiline = True
        Me.tbBank1.Name = "tbBank1"
        Me.tbBank1.Size = New System.Drawing.Size(384, 28)
        Me.tbBank1.TabIndex = 1
        Me.tbBank1.Tag = "0;Bank1;$"
        '_2gbBank2
        Me._2gbBank2.Controls.Add(Me.TextBox18)
        Me._2gbBank2.Controls.Add(Me.TextBox19)
        Me._2gbBank2.Controls.Add(Me.Label42)
        Me._2gbBank2.Controls.Add(Me.Label43)
        Me._2gbBank2.Controls.Add(Me.Label3)
        Me._2gbBank2.Controls.Add(Me.TextBox2)
        Me._2gbBank2.Controls.Add(Me.Label11)
        Me._2gbBank2.Controls.Add(Me.TextBox16)
        Me._2gbBank2.Controls.Add(Me.Label12)
        Me._2gbBank2.Controls.Add(Me.tbBank2)
        Me._2gbBank2.Location = New System.Drawing.Point(44, 144)
        Me._2gbBank2.Name = "_2gbBank2"
        Me._2gbBank2.Size = New System.Drawing.Size(548, 104)
        Me._2gbBank2.TabIndex = 1
        Me._2gbBank2.TabStop = False
        Me._2gbBank2.Text = "Bankverbindung 2"
        'TextBox18
        Me.TextBox18.Location = New System.Drawing.Point(408, 72)
        Me.TextBox18.MaxLength = 50
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(120, 20)
        Me.TextBox18.TabIndex = 9
        Me.TextBox18.Tag = "0;BIC2;$"
        'TextBox19
        Me.TextBox19.Location = New System.Drawing.Point(144, 72)
        Me.TextBox19.MaxLength = 50
        Me.TextBox19.Name = "TextBox19"
        Me.TextBox19.Size = New System.Drawing.Size(173, 20)
        Me.TextBox19.TabIndex = 7
        Me.TextBox19.Tag = "0;IBAN2;$"
        'Label42
        Me.Label42.Location = New System.Drawing.Point(323, 76)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(81, 16)
        Me.Label42.TabIndex = 8
        Me.Label42.Text = "BIC"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label43
        Me.Label43.Location = New System.Drawing.Point(12, 76)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(128, 16)
        Me.Label43.TabIndex = 6
        Me.Label43.Text = "IBAN"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label3
        Me.Label3.Location = New System.Drawing.Point(284, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "BLZ"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox2
        Me.TextBox2.Location = New System.Drawing.Point(408, 52)
        Me.TextBox2.MaxLength = 20
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(120, 20)
        Me.TextBox2.TabIndex = 5
        Me.TextBox2.Tag = "0;BLZ2;$"
        'Label11
        Me.Label11.Location = New System.Drawing.Point(12, 56)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(128, 16)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Konto Nr."
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox16
        Me.TextBox16.Location = New System.Drawing.Point(144, 52)
        Me.TextBox16.MaxLength = 20
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.Size = New System.Drawing.Size(132, 20)
        Me.TextBox16.TabIndex = 3
        Me.TextBox16.Tag = "0;Konto2;$"
        'Label12
        Me.Label12.Location = New System.Drawing.Point(12, 28)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(128, 16)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Name der Bank"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'tbBank2
        Me.tbBank2.Location = New System.Drawing.Point(144, 24)
        Me.tbBank2.MaxLength = 100
        Me.tbBank2.Multiline = True
        Me.tbBank2.Name = "tbBank2"
        Me.tbBank2.Size = New System.Drawing.Size(384, 28)
        Me.tbBank2.TabIndex = 1
        Me.tbBank2.Tag = "0;Bank2;$"
        'tpProxy
        Me.tpProxy.Controls.Add(Me.cbxAutoUpdate)
        Me.tpProxy.Controls.Add(Me.gbGlobal)
        Me.tpProxy.Controls.Add(Me.gbWebres)
        Me.tpProxy.Controls.Add(Me.CheckBox3)
        Me.tpProxy.Controls.Add(Me.gbProxy)
        Me.tpProxy.Location = New System.Drawing.Point(4, 22)
        Me.tpProxy.Name = "tpProxy"
        Me.tpProxy.Size = New System.Drawing.Size(636, 423)
        Me.tpProxy.TabIndex = 3
        Me.tpProxy.Text = "Internet"
        Me.tpProxy.UseVisualStyleBackColor = True
        'cbxAutoUpdate
        Me.cbxAutoUpdate.AutoSize = True
        Me.cbxAutoUpdate.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxAutoUpdate.Location = New System.Drawing.Point(280, 14)
        Me.cbxAutoUpdate.Name = "cbxAutoUpdate"
        Me.cbxAutoUpdate.Size = New System.Drawing.Size(340, 17)
        Me.cbxAutoUpdate.TabIndex = 4
        Me.cbxAutoUpdate.Tag = "0;AutoUpdateAktiv;!"
        Me.cbxAutoUpdate.Text = "Soll beim Systemstart automatisch nach Updates gesucht werden?"
        Me.cbxAutoUpdate.UseVisualStyleBackColor = True
        Me.cbxAutoUpdate.Visible = False
        'gbGlobal
        Me.gbGlobal.Controls.Add(Me.TextBox24)
        Me.gbGlobal.Controls.Add(Me.Label64)
        Me.gbGlobal.Controls.Add(Me.Label60)
        Me.gbGlobal.Controls.Add(Me.cbValutaGlobal)
        Me.gbGlobal.Controls.Add(Me.cbPreiseGlobal)
        Me.gbGlobal.Controls.Add(Me.UniNum15)
        Me.gbGlobal.Controls.Add(Me.cbIntervallGlobal)
        Me.gbGlobal.Controls.Add(Me.Label61)
        Me.gbGlobal.Controls.Add(Me.UniNum16)
        Me.gbGlobal.Controls.Add(Me.Label62)
        Me.gbGlobal.Controls.Add(Me.UniNum17)
        Me.gbGlobal.Controls.Add(Me.Label63)
        Me.gbGlobal.Location = New System.Drawing.Point(8, 296)
        Me.gbGlobal.Name = "gbGlobal"
        Me.gbGlobal.Size = New System.Drawing.Size(620, 120)
        Me.gbGlobal.TabIndex = 0
        Me.gbGlobal.TabStop = False
        Me.gbGlobal.Text = "ResiGo Global Schnittstelle"
        Me.gbGlobal.Visible = False
        'TextBox24
        Me.TextBox24.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TextBox24.Location = New System.Drawing.Point(380, 40)
        Me.TextBox24.MaxLength = 10
        Me.TextBox24.Name = "TextBox24"
        Me.TextBox24.Size = New System.Drawing.Size(164, 20)
        Me.TextBox24.TabIndex = 5
        Me.TextBox24.Tag = "0;GlobalPasswort;$"
        'Label64
        Me.Label64.Location = New System.Drawing.Point(246, 44)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(128, 16)
        Me.Label64.TabIndex = 4
        Me.Label64.Text = "Passwort"
        Me.Label64.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label60
        Me.Label60.Location = New System.Drawing.Point(256, 96)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(120, 16)
        Me.Label60.TabIndex = 10
        Me.Label60.Text = "Währung"
        Me.Label60.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'cbValutaGlobal
        Me.cbValutaGlobal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbValutaGlobal.Items.AddRange(New Object() {"EUR", "USD", "GBP", "CAD", "AUD"})
        Me.cbValutaGlobal.Location = New System.Drawing.Point(380, 92)
        Me.cbValutaGlobal.Name = "cbValutaGlobal"
        Me.cbValutaGlobal.Size = New System.Drawing.Size(60, 21)
        Me.cbValutaGlobal.TabIndex = 11
        Me.cbValutaGlobal.Tag = "0;GlobalValuta;$"
        'cbPreiseGlobal
        Me.cbPreiseGlobal.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbPreiseGlobal.Location = New System.Drawing.Point(8, 92)
        Me.cbPreiseGlobal.Name = "cbPreiseGlobal"
        Me.cbPreiseGlobal.Size = New System.Drawing.Size(220, 20)
        Me.cbPreiseGlobal.TabIndex = 9
        Me.cbPreiseGlobal.Tag = "0;GlobalMitPreise;!"
        Me.cbPreiseGlobal.Text = "Zimmerpreise mit übertragen."
        Me.cbPreiseGlobal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'UniNum15
        Me.UniNum15.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum15.FormatString = Nothing
        Me.UniNum15.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.UniNum15.Location = New System.Drawing.Point(564, 64)
        Me.UniNum15.MaxLength = 32767
        Me.UniNum15.Name = "UniNum15"
        Me.UniNum15.Size = New System.Drawing.Size(24, 20)
        Me.UniNum15.TabIndex = 8
        Me.UniNum15.Tag = "0;GlobalIntervall;#"
        Me.UniNum15.Value = 0
        Me.UniNum15.Visible = False
        'cbIntervallGlobal
        Me.cbIntervallGlobal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIntervallGlobal.Location = New System.Drawing.Point(380, 64)
        Me.cbIntervallGlobal.Name = "cbIntervallGlobal"
        Me.cbIntervallGlobal.Size = New System.Drawing.Size(168, 21)
        Me.cbIntervallGlobal.TabIndex = 7
        'Label61
        Me.Label61.Location = New System.Drawing.Point(8, 68)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(368, 16)
        Me.Label61.TabIndex = 6
        Me.Label61.Text = "In welchen Intervallen soll die Aktualisierung erfolgen"
        Me.Label61.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'UniNum16
        Me.UniNum16.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum16.FormatString = Nothing
        Me.UniNum16.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.UniNum16.Location = New System.Drawing.Point(380, 20)
        Me.UniNum16.MaxLength = 4
        Me.UniNum16.Name = "UniNum16"
        Me.UniNum16.Size = New System.Drawing.Size(36, 20)
        Me.UniNum16.TabIndex = 3
        Me.UniNum16.Tag = "0;GlobalID;#"
        Me.UniNum16.Value = 1
        'Label62
        Me.Label62.Location = New System.Drawing.Point(248, 24)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(128, 16)
        Me.Label62.TabIndex = 2
        Me.Label62.Text = "HotelID"
        Me.Label62.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'UniNum17
        Me.UniNum17.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum17.FormatString = Nothing
        Me.UniNum17.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.UniNum17.Location = New System.Drawing.Point(192, 20)
        Me.UniNum17.MaxLength = 2
        Me.UniNum17.Name = "UniNum17"
        Me.UniNum17.Size = New System.Drawing.Size(36, 20)
        Me.UniNum17.TabIndex = 1
        Me.UniNum17.Tag = "0;GlobalMonate;#"
        Me.UniNum17.Value = 1
        'Label63
        Me.Label63.Location = New System.Drawing.Point(8, 24)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(180, 20)
        Me.Label63.TabIndex = 0
        Me.Label63.Text = "Zeitrahmen in Monate"
        Me.Label63.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'gbWebres
        Me.gbWebres.Controls.Add(Me.Label51)
        Me.gbWebres.Controls.Add(Me.cbValuta)
        Me.gbWebres.Controls.Add(Me.cbPreise)
        Me.gbWebres.Controls.Add(Me.UniNum7)
        Me.gbWebres.Controls.Add(Me.cbIntervall)
        Me.gbWebres.Controls.Add(Me.Label50)
        Me.gbWebres.Controls.Add(Me.UniNum6)
        Me.gbWebres.Controls.Add(Me.Label49)
        Me.gbWebres.Controls.Add(Me.UniNum5)
        Me.gbWebres.Controls.Add(Me.Label48)
        Me.gbWebres.Location = New System.Drawing.Point(8, 188)
        Me.gbWebres.Name = "gbWebres"
        Me.gbWebres.Size = New System.Drawing.Size(620, 96)
        Me.gbWebres.TabIndex = 3
        Me.gbWebres.TabStop = False
        Me.gbWebres.Text = "Webres Schnittstelle"
        'Label51
        Me.Label51.Location = New System.Drawing.Point(256, 76)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(120, 16)
        Me.Label51.TabIndex = 8
        Me.Label51.Text = "Währung"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'cbValuta
        Me.cbValuta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbValuta.Items.AddRange(New Object() {"EUR", "USD", "GBP", "CAD", "AUD"})
        Me.cbValuta.Location = New System.Drawing.Point(380, 72)
        Me.cbValuta.Name = "cbValuta"
        Me.cbValuta.Size = New System.Drawing.Size(60, 21)
        Me.cbValuta.TabIndex = 9
        Me.cbValuta.Tag = "0;WebresValuta;$"
        'cbPreise
        Me.cbPreise.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbPreise.Location = New System.Drawing.Point(8, 72)
        Me.cbPreise.Name = "cbPreise"
        Me.cbPreise.Size = New System.Drawing.Size(220, 20)
        Me.cbPreise.TabIndex = 7
        Me.cbPreise.Tag = "0;WebresMitPreise;!"
        Me.cbPreise.Text = "Zimmerpreise mit übertragen."
        Me.cbPreise.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'UniNum7
        Me.UniNum7.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum7.FormatString = Nothing
        Me.UniNum7.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.UniNum7.Location = New System.Drawing.Point(564, 44)
        Me.UniNum7.MaxLength = 32767
        Me.UniNum7.Name = "UniNum7"
        Me.UniNum7.Size = New System.Drawing.Size(24, 20)
        Me.UniNum7.TabIndex = 6
        Me.UniNum7.Tag = "0;WebresIntervall;#"
        Me.UniNum7.Value = 0
        Me.UniNum7.Visible = False
        'cbIntervall
        Me.cbIntervall.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIntervall.Location = New System.Drawing.Point(380, 44)
        Me.cbIntervall.Name = "cbIntervall"
        Me.cbIntervall.Size = New System.Drawing.Size(168, 21)
        Me.cbIntervall.TabIndex = 5
        'Label50
        Me.Label50.Location = New System.Drawing.Point(8, 48)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(368, 16)
        Me.Label50.TabIndex = 4
        Me.Label50.Text = "In welchen Intervallen soll die Aktualisierung erfolgen"
        Me.Label50.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'UniNum6
        Me.UniNum6.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum6.FormatString = Nothing
        Me.UniNum6.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.UniNum6.Location = New System.Drawing.Point(380, 20)
        Me.UniNum6.MaxLength = 4
        Me.UniNum6.Name = "UniNum6"
        Me.UniNum6.Size = New System.Drawing.Size(36, 20)
        Me.UniNum6.TabIndex = 3
        Me.UniNum6.Tag = "0;WebresID;#"
        Me.UniNum6.Value = 1
        'Label49
        Me.Label49.Location = New System.Drawing.Point(248, 24)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(128, 16)
        Me.Label49.TabIndex = 2
        Me.Label49.Text = "Webres HotelID"
        Me.Label49.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'UniNum5
        Me.UniNum5.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum5.FormatString = Nothing
        Me.UniNum5.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.UniNum5.Location = New System.Drawing.Point(192, 20)
        Me.UniNum5.MaxLength = 2
        Me.UniNum5.Name = "UniNum5"
        Me.UniNum5.Size = New System.Drawing.Size(36, 20)
        Me.UniNum5.TabIndex = 1
        Me.UniNum5.Tag = "0;WebresMonate;#"
        Me.UniNum5.Value = 1
        'Label48
        Me.Label48.Location = New System.Drawing.Point(8, 24)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(180, 20)
        Me.Label48.TabIndex = 0
        Me.Label48.Text = "Zeitrahmen in Monate"
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'CheckBox3
        Me.CheckBox3.Location = New System.Drawing.Point(12, 12)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(262, 20)
        Me.CheckBox3.TabIndex = 0
        Me.CheckBox3.Tag = "0;Proxy;!"
        Me.CheckBox3.Text = "Ein Proxyserver wird nicht verwendet."
        'gbProxy
        Me.gbProxy.Controls.Add(Me.Label32)
        Me.gbProxy.Controls.Add(Me.TextBox10)
        Me.gbProxy.Controls.Add(Me.TextBox9)
        Me.gbProxy.Controls.Add(Me.Label36)
        Me.gbProxy.Controls.Add(Me.Label35)
        Me.gbProxy.Controls.Add(Me.txtProxyPort)
        Me.gbProxy.Controls.Add(Me.Label34)
        Me.gbProxy.Controls.Add(Me.txtProxyAdresse)
        Me.gbProxy.Controls.Add(Me.Label33)
        Me.gbProxy.Location = New System.Drawing.Point(8, 32)
        Me.gbProxy.Name = "gbProxy"
        Me.gbProxy.Size = New System.Drawing.Size(616, 144)
        Me.gbProxy.TabIndex = 1
        Me.gbProxy.TabStop = False
        Me.gbProxy.Text = "Proxyserver"
        'Label32
        Me.Label32.Location = New System.Drawing.Point(4, 24)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(604, 28)
        Me.Label32.TabIndex = 0
        Me.Label32.Text = "Falls Sie für den Internetzugang einen Proxyserver benutzen, tragen Sie bitte die" & _
            " Zugangsdaten hier ein."
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'TextBox10
        Me.TextBox10.Location = New System.Drawing.Point(188, 112)
        Me.TextBox10.MaxLength = 20
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox10.Size = New System.Drawing.Size(172, 20)
        Me.TextBox10.TabIndex = 8
        Me.TextBox10.Tag = "0;ProxyPasswort;$"
        'TextBox9
        Me.TextBox9.Location = New System.Drawing.Point(188, 88)
        Me.TextBox9.MaxLength = 50
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(172, 20)
        Me.TextBox9.TabIndex = 6
        Me.TextBox9.Tag = "0;ProxyUser;$"
        'Label36
        Me.Label36.Location = New System.Drawing.Point(7, 112)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(177, 20)
        Me.Label36.TabIndex = 7
        Me.Label36.Text = "Kennwort"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label35
        Me.Label35.Location = New System.Drawing.Point(7, 92)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(177, 16)
        Me.Label35.TabIndex = 5
        Me.Label35.Text = "Anmeldename:"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'txtProxyPort
        Me.txtProxyPort.Location = New System.Drawing.Point(480, 64)
        Me.txtProxyPort.MaxLength = 5
        Me.txtProxyPort.Name = "txtProxyPort"
        Me.txtProxyPort.Size = New System.Drawing.Size(40, 20)
        Me.txtProxyPort.TabIndex = 4
        Me.txtProxyPort.Tag = "0;ProxyPort;$"
        Me.txtProxyPort.Text = "8080"
        'Label34
        Me.Label34.Location = New System.Drawing.Point(376, 64)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(100, 20)
        Me.Label34.TabIndex = 3
        Me.Label34.Text = "Port:"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'txtProxyAdresse
        Me.txtProxyAdresse.CharacterCasing = System.Windows.Forms.CharacterCasing.Lower
        Me.txtProxyAdresse.Location = New System.Drawing.Point(188, 60)
        Me.txtProxyAdresse.MaxLength = 100
        Me.txtProxyAdresse.Name = "txtProxyAdresse"
        Me.txtProxyAdresse.Size = New System.Drawing.Size(172, 20)
        Me.txtProxyAdresse.TabIndex = 2
        Me.txtProxyAdresse.Tag = "0;ProxyName;$"
        'Label33
        Me.Label33.Location = New System.Drawing.Point(11, 64)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(173, 20)
        Me.Label33.TabIndex = 1
        Me.Label33.Text = "Adresse:"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'tpIstat
        Me.tpIstat.Controls.Add(Me.CheckBox7)
        Me.tpIstat.Controls.Add(Me.CheckBox6)
        Me.tpIstat.Controls.Add(Me.TextBox23)
        Me.tpIstat.Controls.Add(Me.Label59)
        Me.tpIstat.Controls.Add(Me.UniNum14)
        Me.tpIstat.Controls.Add(Me.Label58)
        Me.tpIstat.Controls.Add(Me.TextBox22)
        Me.tpIstat.Controls.Add(Me.Label57)
        Me.tpIstat.Controls.Add(Me.Label56)
        Me.tpIstat.Controls.Add(Me.UniNum12)
        Me.tpIstat.Controls.Add(Me.TextBox15)
        Me.tpIstat.Controls.Add(Me.Label55)
        Me.tpIstat.Controls.Add(Me.UniNum9)
        Me.tpIstat.Controls.Add(Me.Label54)
        Me.tpIstat.Location = New System.Drawing.Point(4, 22)
        Me.tpIstat.Name = "tpIstat"
        Me.tpIstat.Size = New System.Drawing.Size(636, 423)
        Me.tpIstat.TabIndex = 5
        Me.tpIstat.Text = "ISTAT"
        Me.tpIstat.UseVisualStyleBackColor = True
        'CheckBox7
        Me.CheckBox7.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox7.Location = New System.Drawing.Point(8, 40)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(408, 16)
        Me.CheckBox7.TabIndex = 13
        Me.CheckBox7.Tag = "0;ISTATPrint;!"
        Me.CheckBox7.Text = "ISTAT beim Tageswechsel auswerten und drucken"
        Me.CheckBox7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox7.Visible = False
        'CheckBox6
        Me.CheckBox6.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox6.Location = New System.Drawing.Point(8, 12)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(408, 16)
        Me.CheckBox6.TabIndex = 0
        Me.CheckBox6.Tag = "0;ISTAT;!"
        Me.CheckBox6.Text = "ISTAT beim Tageswechsel auswerten und speichern"
        Me.CheckBox6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox23
        Me.TextBox23.Location = New System.Drawing.Point(240, 168)
        Me.TextBox23.MaxLength = 1
        Me.TextBox23.Name = "TextBox23"
        Me.TextBox23.Size = New System.Drawing.Size(20, 20)
        Me.TextBox23.TabIndex = 10
        Me.TextBox23.Tag = "0;IstatTrenner;$"
        Me.TextBox23.Text = ";"
        'Label59
        Me.Label59.Location = New System.Drawing.Point(16, 168)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(220, 20)
        Me.Label59.TabIndex = 9
        Me.Label59.Text = "Feldtrennzeichen"
        Me.Label59.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'UniNum14
        Me.UniNum14.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum14.FormatString = Nothing
        Me.UniNum14.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.UniNum14.Location = New System.Drawing.Point(240, 92)
        Me.UniNum14.MaxLength = 3
        Me.UniNum14.Name = "UniNum14"
        Me.UniNum14.Size = New System.Drawing.Size(48, 20)
        Me.UniNum14.TabIndex = 4
        Me.UniNum14.Tag = "0;IstatLastTotal;#"
        Me.UniNum14.Value = 0
        'Label58
        Me.Label58.Location = New System.Drawing.Point(16, 96)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(220, 20)
        Me.Label58.TabIndex = 3
        Me.Label58.Text = "Gästezahl Vordokument"
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox22
        Me.TextBox22.Location = New System.Drawing.Point(8, 224)
        Me.TextBox22.MaxLength = 255
        Me.TextBox22.Name = "TextBox22"
        Me.TextBox22.Size = New System.Drawing.Size(624, 20)
        Me.TextBox22.TabIndex = 12
        Me.TextBox22.Tag = "0;IstatPfad;$"
        'Label57
        Me.Label57.Location = New System.Drawing.Point(12, 200)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(620, 20)
        Me.Label57.TabIndex = 11
        Me.Label57.Text = "Optional, Pfad für Dokumentenspeicherung"
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'Label56
        Me.Label56.Location = New System.Drawing.Point(16, 144)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(220, 20)
        Me.Label56.TabIndex = 7
        Me.Label56.Text = "Sterne"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'UniNum12
        Me.UniNum12.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum12.FormatString = Nothing
        Me.UniNum12.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.UniNum12.Location = New System.Drawing.Point(240, 144)
        Me.UniNum12.MaxLength = 3
        Me.UniNum12.Name = "UniNum12"
        Me.UniNum12.Size = New System.Drawing.Size(48, 20)
        Me.UniNum12.TabIndex = 8
        Me.UniNum12.Tag = "0;IstatSterne;#"
        Me.UniNum12.Value = 0
        'TextBox15
        Me.TextBox15.Location = New System.Drawing.Point(240, 116)
        Me.TextBox15.MaxLength = 50
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(176, 20)
        Me.TextBox15.TabIndex = 6
        Me.TextBox15.Tag = "0;IstatFirmenart;$"
        'Label55
        Me.Label55.Location = New System.Drawing.Point(16, 120)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(220, 20)
        Me.Label55.TabIndex = 5
        Me.Label55.Text = "Firmenart"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'UniNum9
        Me.UniNum9.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.UniNum9.FormatString = Nothing
        Me.UniNum9.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.UniNum9.Location = New System.Drawing.Point(240, 68)
        Me.UniNum9.MaxLength = 3
        Me.UniNum9.Name = "UniNum9"
        Me.UniNum9.Size = New System.Drawing.Size(48, 20)
        Me.UniNum9.TabIndex = 2
        Me.UniNum9.Tag = "0;IstatLastNum;#"
        Me.UniNum9.Value = 0
        'Label54
        Me.Label54.Location = New System.Drawing.Point(16, 72)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(220, 20)
        Me.Label54.TabIndex = 1
        Me.Label54.Text = "Nummer Vordokument"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'email
        Me.email.Controls.Add(Me.CTextBoxNum3)
        Me.email.Controls.Add(Me.CheckBox9)
        Me.email.Controls.Add(Me.Label81)
        Me.email.Controls.Add(Me.lblsmtpMail)
        Me.email.Controls.Add(Me.Label72)
        Me.email.Controls.Add(Me.Label71)
        Me.email.Controls.Add(Me.cbSchluss)
        Me.email.Controls.Add(Me.cbEinleitung)
        Me.email.Controls.Add(Me.btnTextblockschluss)
        Me.email.Controls.Add(Me.tbxBlockSchluss)
        Me.email.Controls.Add(Me.btnTextblocEinleitung)
        Me.email.Controls.Add(Me.tbxBloxkEinleitung)
        Me.email.Controls.Add(Me.tbxSchluss)
        Me.email.Controls.Add(Me.tbxEinleitung)
        Me.email.Controls.Add(Me.Label69)
        Me.email.Controls.Add(Me.Label70)
        Me.email.Controls.Add(Me.TextBox27)
        Me.email.Controls.Add(Me.TextBox26)
        Me.email.Controls.Add(Me.TextBox25)
        Me.email.Controls.Add(Me.Label68)
        Me.email.Controls.Add(Me.Label67)
        Me.email.Controls.Add(Me.Label66)
        Me.email.Controls.Add(Me.Label65)
        Me.email.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.email.ForeColor = System.Drawing.SystemColors.ControlText
        Me.email.Location = New System.Drawing.Point(4, 22)
        Me.email.Name = "email"
        Me.email.Size = New System.Drawing.Size(636, 423)
        Me.email.TabIndex = 6
        Me.email.Text = "E-Mail"
        Me.email.UseVisualStyleBackColor = True
        'CTextBoxNum3
        Me.CTextBoxNum3.DigitOnly = True
        Me.CTextBoxNum3.Location = New System.Drawing.Point(455, 110)
        Me.CTextBoxNum3.LostFocusCancle = False
        Me.CTextBoxNum3.MaxLength = 6
        Me.CTextBoxNum3.MaxValue = 999999.0R
        Me.CTextBoxNum3.MinValue = 0.0R
        Me.CTextBoxNum3.Name = "CTextBoxNum3"
        Me.CTextBoxNum3.Size = New System.Drawing.Size(41, 20)
        Me.CTextBoxNum3.TabIndex = 163
        Me.CTextBoxNum3.Tag = ""
        Me.CTextBoxNum3.Text = "0"
        Me.CTextBoxNum3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.CTextBoxNum3.TextFormat = ""
        Me.CTextBoxNum3.ValueDec = New Decimal(New Integer() {0, 0, 0, 0})
        Me.CTextBoxNum3.ValueInt = 0
        'CheckBox9
        Me.CheckBox9.Location = New System.Drawing.Point(507, 104)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(123, 31)
        Me.CheckBox9.TabIndex = 162
        Me.CheckBox9.Tag = ""
        Me.CheckBox9.Text = "Verschlüsselung"
        Me.CheckBox9.UseVisualStyleBackColor = True
        'Label81
        Me.Label81.Location = New System.Drawing.Point(413, 110)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(36, 20)
        Me.Label81.TabIndex = 161
        Me.Label81.Text = "Port"
        Me.Label81.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'lblsmtpMail
        Me.lblsmtpMail.Location = New System.Drawing.Point(180, 52)
        Me.lblsmtpMail.Name = "lblsmtpMail"
        Me.lblsmtpMail.Size = New System.Drawing.Size(420, 16)
        Me.lblsmtpMail.TabIndex = 160
        Me.lblsmtpMail.Tag = "NOMULT"
        Me.lblsmtpMail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Label72
        Me.Label72.Location = New System.Drawing.Point(8, 52)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(166, 16)
        Me.Label72.TabIndex = 159
        Me.Label72.Text = "E-Mail"
        Me.Label72.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label71
        Me.Label71.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label71.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label71.Location = New System.Drawing.Point(4, 156)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(628, 32)
        Me.Label71.TabIndex = 158
        Me.Label71.Text = "Beachten Sie bitte, dass ein Festtext nur 255 Zeichen enthalten kann. Ein Textblo" & _
            "ck kann bis zu 5000 Zeichen aufnehmen."
        Me.Label71.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'cbSchluss
        Me.cbSchluss.Location = New System.Drawing.Point(16, 312)
        Me.cbSchluss.Name = "cbSchluss"
        Me.cbSchluss.Size = New System.Drawing.Size(612, 16)
        Me.cbSchluss.TabIndex = 157
        Me.cbSchluss.Tag = "0;BlockEnd;!"
        Me.cbSchluss.Text = "Für den Schlusstext einen vorbereiteten Textblock verwenden."
        'cbEinleitung
        Me.cbEinleitung.Location = New System.Drawing.Point(16, 196)
        Me.cbEinleitung.Name = "cbEinleitung"
        Me.cbEinleitung.Size = New System.Drawing.Size(608, 16)
        Me.cbEinleitung.TabIndex = 156
        Me.cbEinleitung.Tag = "0;BlockStart;!"
        Me.cbEinleitung.Text = "Für den Einleitungstext einen vorbereiteten Textblock verwenden."
        'btnTextblockschluss
        Me.btnTextblockschluss.Location = New System.Drawing.Point(472, 332)
        Me.btnTextblockschluss.Name = "btnTextblockschluss"
        Me.btnTextblockschluss.Size = New System.Drawing.Size(156, 24)
        Me.btnTextblockschluss.TabIndex = 155
        Me.btnTextblockschluss.Text = "Suche Textblock"
        Me.btnTextblockschluss.Visible = False
        'tbxBlockSchluss
        Me.tbxBlockSchluss.Location = New System.Drawing.Point(216, 332)
        Me.tbxBlockSchluss.Name = "tbxBlockSchluss"
        Me.tbxBlockSchluss.ReadOnly = True
        Me.tbxBlockSchluss.Size = New System.Drawing.Size(252, 20)
        Me.tbxBlockSchluss.TabIndex = 154
        Me.tbxBlockSchluss.Tag = "0;BlockEndName;$"
        Me.tbxBlockSchluss.Visible = False
        'btnTextblocEinleitung
        Me.btnTextblocEinleitung.Location = New System.Drawing.Point(472, 216)
        Me.btnTextblocEinleitung.Name = "btnTextblocEinleitung"
        Me.btnTextblocEinleitung.Size = New System.Drawing.Size(156, 24)
        Me.btnTextblocEinleitung.TabIndex = 153
        Me.btnTextblocEinleitung.Text = "Suche Textblock"
        Me.btnTextblocEinleitung.Visible = False
        'tbxBloxkEinleitung
        Me.tbxBloxkEinleitung.Location = New System.Drawing.Point(220, 216)
        Me.tbxBloxkEinleitung.Name = "tbxBloxkEinleitung"
        Me.tbxBloxkEinleitung.ReadOnly = True
        Me.tbxBloxkEinleitung.Size = New System.Drawing.Size(248, 20)
        Me.tbxBloxkEinleitung.TabIndex = 150
        Me.tbxBloxkEinleitung.Tag = "0;BlockStartName;$"
        Me.tbxBloxkEinleitung.Visible = False
        'tbxSchluss
        Me.tbxSchluss.Location = New System.Drawing.Point(12, 360)
        Me.tbxSchluss.MaxLength = 255
        Me.tbxSchluss.Multiline = True
        Me.tbxSchluss.Name = "tbxSchluss"
        Me.tbxSchluss.Size = New System.Drawing.Size(616, 60)
        Me.tbxSchluss.TabIndex = 149
        Me.tbxSchluss.Tag = "0;EndText;$"
        'tbxEinleitung
        Me.tbxEinleitung.Location = New System.Drawing.Point(12, 244)
        Me.tbxEinleitung.MaxLength = 255
        Me.tbxEinleitung.Multiline = True
        Me.tbxEinleitung.Name = "tbxEinleitung"
        Me.tbxEinleitung.Size = New System.Drawing.Size(616, 60)
        Me.tbxEinleitung.TabIndex = 148
        Me.tbxEinleitung.Tag = "0;StartText;$"
        'Label69
        Me.Label69.Location = New System.Drawing.Point(16, 336)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(168, 16)
        Me.Label69.TabIndex = 146
        Me.Label69.Text = "Schlusstext"
        Me.Label69.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Label70
        Me.Label70.Location = New System.Drawing.Point(16, 220)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(184, 16)
        Me.Label70.TabIndex = 145
        Me.Label70.Text = "Einleitungstext"
        Me.Label70.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'TextBox27
        Me.TextBox27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox27.Location = New System.Drawing.Point(176, 124)
        Me.TextBox27.MaxLength = 30
        Me.TextBox27.Name = "TextBox27"
        Me.TextBox27.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox27.Size = New System.Drawing.Size(224, 20)
        Me.TextBox27.TabIndex = 6
        Me.TextBox27.Tag = "0;SMTPPasswort;$"
        'TextBox26
        Me.TextBox26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox26.Location = New System.Drawing.Point(176, 100)
        Me.TextBox26.MaxLength = 30
        Me.TextBox26.Name = "TextBox26"
        Me.TextBox26.Size = New System.Drawing.Size(224, 20)
        Me.TextBox26.TabIndex = 5
        Me.TextBox26.Tag = "0;SMTPUser;$"
        'TextBox25
        Me.TextBox25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox25.Location = New System.Drawing.Point(176, 76)
        Me.TextBox25.MaxLength = 100
        Me.TextBox25.Name = "TextBox25"
        Me.TextBox25.Size = New System.Drawing.Size(424, 20)
        Me.TextBox25.TabIndex = 4
        Me.TextBox25.Tag = "0;SMTPServer;$"
        'Label68
        Me.Label68.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label68.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label68.Location = New System.Drawing.Point(4, 124)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(170, 20)
        Me.Label68.TabIndex = 3
        Me.Label68.Text = "Passwort"
        Me.Label68.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label67
        Me.Label67.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label67.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label67.Location = New System.Drawing.Point(4, 100)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(170, 20)
        Me.Label67.TabIndex = 2
        Me.Label67.Text = "Benutzername"
        Me.Label67.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label66
        Me.Label66.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label66.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label66.Location = New System.Drawing.Point(4, 76)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(170, 20)
        Me.Label66.TabIndex = 1
        Me.Label66.Text = "Postausgangsserver (SMTP)"
        Me.Label66.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label65
        Me.Label65.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label65.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label65.Location = New System.Drawing.Point(4, 4)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(628, 40)
        Me.Label65.TabIndex = 0
        Me.Label65.Text = "Hier kann ein SMTP Zugang eingerichtet werden, zum direkten Versand der Reservier" & _
            "ungsbestätigungen per E-Mail."
        Me.Label65.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'tpBettensteuer
        Me.tpBettensteuer.Controls.Add(Me.cbxReferenzArtikelBettensteuer)
        Me.tpBettensteuer.Controls.Add(Me.Label76)
        Me.tpBettensteuer.Controls.Add(Me.unBettenStrTyp)
        Me.tpBettensteuer.Controls.Add(Me.gbProzent)
        Me.tpBettensteuer.Controls.Add(Me.gbFestbetrag)
        Me.tpBettensteuer.Controls.Add(Me.lblInfo)
        Me.tpBettensteuer.Controls.Add(Me.gbxBerechnung)
        Me.tpBettensteuer.Location = New System.Drawing.Point(4, 22)
        Me.tpBettensteuer.Name = "tpBettensteuer"
        Me.tpBettensteuer.Size = New System.Drawing.Size(636, 423)
        Me.tpBettensteuer.TabIndex = 7
        Me.tpBettensteuer.Text = "Bettensteuer"
        Me.tpBettensteuer.UseVisualStyleBackColor = True
        'cbxReferenzArtikelBettensteuer
        Me.cbxReferenzArtikelBettensteuer.FormattingEnabled = True
        Me.cbxReferenzArtikelBettensteuer.Location = New System.Drawing.Point(309, 300)
        Me.cbxReferenzArtikelBettensteuer.Name = "cbxReferenzArtikelBettensteuer"
        Me.cbxReferenzArtikelBettensteuer.Size = New System.Drawing.Size(152, 21)
        Me.cbxReferenzArtikelBettensteuer.TabIndex = 12
        Me.cbxReferenzArtikelBettensteuer.Tag = "0;BettensteuerReferenzArtikelID;$"
        'Label76
        Me.Label76.Location = New System.Drawing.Point(11, 300)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(290, 16)
        Me.Label76.TabIndex = 11
        Me.Label76.Text = "Referenzartikel für die Buchung der Bettensteuer"
        Me.Label76.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'unBettenStrTyp
        Me.unBettenStrTyp.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unBettenStrTyp.FormatString = ""
        Me.unBettenStrTyp.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.unBettenStrTyp.Location = New System.Drawing.Point(595, 300)
        Me.unBettenStrTyp.MaxLength = 3
        Me.unBettenStrTyp.Name = "unBettenStrTyp"
        Me.unBettenStrTyp.Size = New System.Drawing.Size(21, 20)
        Me.unBettenStrTyp.TabIndex = 10
        Me.unBettenStrTyp.Tag = "0;BettensteuerTyp;#"
        Me.unBettenStrTyp.Value = 0
        Me.unBettenStrTyp.Visible = False
        'gbProzent
        Me.gbProzent.Controls.Add(Me.Label74)
        Me.gbProzent.Controls.Add(Me.unProzent)
        Me.gbProzent.Controls.Add(Me.Label75)
        Me.gbProzent.Location = New System.Drawing.Point(11, 373)
        Me.gbProzent.Name = "gbProzent"
        Me.gbProzent.Size = New System.Drawing.Size(619, 46)
        Me.gbProzent.TabIndex = 7
        Me.gbProzent.TabStop = False
        Me.gbProzent.Text = "Prozentual"
        Me.gbProzent.Visible = False
        'Label74
        Me.Label74.Location = New System.Drawing.Point(222, 18)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(346, 16)
        Me.Label74.TabIndex = 10
        Me.Label74.Text = "In Prozent von Logispreis"
        Me.Label74.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'unProzent
        Me.unProzent.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unProzent.FormatString = ""
        Me.unProzent.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unProzent.Location = New System.Drawing.Point(164, 18)
        Me.unProzent.MaxLength = 5
        Me.unProzent.Name = "unProzent"
        Me.unProzent.Size = New System.Drawing.Size(52, 20)
        Me.unProzent.TabIndex = 9
        Me.unProzent.Tag = "0;BettensteuerProzent;%"
        Me.unProzent.Value = 0
        'Label75
        Me.Label75.Location = New System.Drawing.Point(11, 18)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(147, 16)
        Me.Label75.TabIndex = 0
        Me.Label75.Text = "Bettensteuersatz"
        Me.Label75.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'gbFestbetrag
        Me.gbFestbetrag.Controls.Add(Me.lblFest)
        Me.gbFestbetrag.Controls.Add(Me.unFestPreis)
        Me.gbFestbetrag.Controls.Add(Me.lblBettensteuersatz)
        Me.gbFestbetrag.Location = New System.Drawing.Point(11, 331)
        Me.gbFestbetrag.Name = "gbFestbetrag"
        Me.gbFestbetrag.Size = New System.Drawing.Size(619, 40)
        Me.gbFestbetrag.TabIndex = 6
        Me.gbFestbetrag.TabStop = False
        Me.gbFestbetrag.Text = "Festbetrag"
        Me.gbFestbetrag.Visible = False
        'lblFest
        Me.lblFest.Location = New System.Drawing.Point(222, 16)
        Me.lblFest.Name = "lblFest"
        Me.lblFest.Size = New System.Drawing.Size(346, 16)
        Me.lblFest.TabIndex = 10
        Me.lblFest.Text = "Festbetrag pro Zimmer oder Gast"
        Me.lblFest.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'unFestPreis
        Me.unFestPreis.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unFestPreis.FormatString = "currency"
        Me.unFestPreis.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unFestPreis.Location = New System.Drawing.Point(164, 16)
        Me.unFestPreis.MaxLength = 10
        Me.unFestPreis.Name = "unFestPreis"
        Me.unFestPreis.Size = New System.Drawing.Size(52, 20)
        Me.unFestPreis.TabIndex = 9
        Me.unFestPreis.Tag = "0;BettensteuerBetrag;€"
        Me.unFestPreis.Value = 0
        'lblBettensteuersatz
        Me.lblBettensteuersatz.Location = New System.Drawing.Point(11, 16)
        Me.lblBettensteuersatz.Name = "lblBettensteuersatz"
        Me.lblBettensteuersatz.Size = New System.Drawing.Size(147, 16)
        Me.lblBettensteuersatz.TabIndex = 0
        Me.lblBettensteuersatz.Text = "Bettensteuersatz"
        Me.lblBettensteuersatz.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'lblInfo
        Me.lblInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(8, 4)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(622, 37)
        Me.lblInfo.TabIndex = 5
        Me.lblInfo.Text = "Die Bettensteuer ist nicht im Zimmerpreis enthalten. Sie wird als Zusatzleistung g" & _
            "ebucht und auf der Rechnung gesondert ausgewiesen."
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'gbxBerechnung
        Me.gbxBerechnung.Controls.Add(Me.pnlStaffel)
        Me.gbxBerechnung.Controls.Add(Me.rbUmsatzStaffel)
        Me.gbxBerechnung.Controls.Add(Me.rbManual)
        Me.gbxBerechnung.Controls.Add(Me.NupAnz)
        Me.gbxBerechnung.Controls.Add(Me.lblAnzahlNächte)
        Me.gbxBerechnung.Controls.Add(Me.rbFixPerson)
        Me.gbxBerechnung.Controls.Add(Me.rbFixZimmer)
        Me.gbxBerechnung.Controls.Add(Me.rbProzentVomBrutto)
        Me.gbxBerechnung.Controls.Add(Me.rbProzentVomNetto)
        Me.gbxBerechnung.Controls.Add(Me.rbKeine)
        Me.gbxBerechnung.Location = New System.Drawing.Point(8, 49)
        Me.gbxBerechnung.Name = "gbxBerechnung"
        Me.gbxBerechnung.Size = New System.Drawing.Size(622, 236)
        Me.gbxBerechnung.TabIndex = 4
        Me.gbxBerechnung.TabStop = False
        Me.gbxBerechnung.Text = "Wie soll die Bettensteuer berechnet werden?"
        'pnlStaffel
        Me.pnlStaffel.Controls.Add(Me.lblWeitere)
        Me.pnlStaffel.Controls.Add(Me.unBis4)
        Me.pnlStaffel.Controls.Add(Me.unSt4)
        Me.pnlStaffel.Controls.Add(Me.unBis3)
        Me.pnlStaffel.Controls.Add(Me.unSt3)
        Me.pnlStaffel.Controls.Add(Me.unBis2)
        Me.pnlStaffel.Controls.Add(Me.unSt2)
        Me.pnlStaffel.Controls.Add(Me.lblSteuer)
        Me.pnlStaffel.Controls.Add(Me.lblAbLogis)
        Me.pnlStaffel.Controls.Add(Me.unBis1)
        Me.pnlStaffel.Controls.Add(Me.unSt1)
        Me.pnlStaffel.Location = New System.Drawing.Point(452, 11)
        Me.pnlStaffel.Name = "pnlStaffel"
        Me.pnlStaffel.Size = New System.Drawing.Size(165, 165)
        Me.pnlStaffel.TabIndex = 13
        'lblWeitere
        Me.lblWeitere.Location = New System.Drawing.Point(3, 102)
        Me.lblWeitere.Name = "lblWeitere"
        Me.lblWeitere.Size = New System.Drawing.Size(155, 28)
        Me.lblWeitere.TabIndex = 21
        Me.lblWeitere.Text = "Je weitere angefangene "
        Me.lblWeitere.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'unBis4
        Me.unBis4.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unBis4.FormatString = "currency"
        Me.unBis4.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unBis4.Location = New System.Drawing.Point(3, 138)
        Me.unBis4.MaxLength = 10
        Me.unBis4.Name = "unBis4"
        Me.unBis4.Size = New System.Drawing.Size(81, 20)
        Me.unBis4.TabIndex = 20
        Me.unBis4.Tag = "0;sBis4;€"
        Me.unBis4.Value = 50
        'unSt4
        Me.unSt4.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unSt4.FormatString = "currency"
        Me.unSt4.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unSt4.Location = New System.Drawing.Point(90, 138)
        Me.unSt4.MaxLength = 10
        Me.unSt4.Name = "unSt4"
        Me.unSt4.Size = New System.Drawing.Size(65, 20)
        Me.unSt4.TabIndex = 19
        Me.unSt4.Tag = "0;sSt4;€"
        Me.unSt4.Value = 1
        'unBis3
        Me.unBis3.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unBis3.FormatString = "currency"
        Me.unBis3.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unBis3.Location = New System.Drawing.Point(6, 79)
        Me.unBis3.MaxLength = 10
        Me.unBis3.Name = "unBis3"
        Me.unBis3.Size = New System.Drawing.Size(81, 20)
        Me.unBis3.TabIndex = 18
        Me.unBis3.Tag = "0;sBis3;€"
        Me.unBis3.Value = 50
        'unSt3
        Me.unSt3.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unSt3.FormatString = "currency"
        Me.unSt3.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unSt3.Location = New System.Drawing.Point(93, 79)
        Me.unSt3.MaxLength = 10
        Me.unSt3.Name = "unSt3"
        Me.unSt3.Size = New System.Drawing.Size(65, 20)
        Me.unSt3.TabIndex = 17
        Me.unSt3.Tag = "0;sSt3;€"
        Me.unSt3.Value = 1
        'unBis2
        Me.unBis2.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unBis2.FormatString = "currency"
        Me.unBis2.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unBis2.Location = New System.Drawing.Point(6, 55)
        Me.unBis2.MaxLength = 10
        Me.unBis2.Name = "unBis2"
        Me.unBis2.Size = New System.Drawing.Size(81, 20)
        Me.unBis2.TabIndex = 16
        Me.unBis2.Tag = "0;sBis2;€"
        Me.unBis2.Value = 25
        'unSt2
        Me.unSt2.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unSt2.FormatString = "currency"
        Me.unSt2.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unSt2.Location = New System.Drawing.Point(93, 55)
        Me.unSt2.MaxLength = 10
        Me.unSt2.Name = "unSt2"
        Me.unSt2.Size = New System.Drawing.Size(65, 20)
        Me.unSt2.TabIndex = 15
        Me.unSt2.Tag = "0;sSt2;€"
        Me.unSt2.Value = 0.5
        'lblSteuer
        Me.lblSteuer.Location = New System.Drawing.Point(104, 3)
        Me.lblSteuer.Name = "lblSteuer"
        Me.lblSteuer.Size = New System.Drawing.Size(58, 28)
        Me.lblSteuer.TabIndex = 14
        Me.lblSteuer.Text = "Steuer"
        Me.lblSteuer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lblAbLogis
        Me.lblAbLogis.Location = New System.Drawing.Point(3, 3)
        Me.lblAbLogis.Name = "lblAbLogis"
        Me.lblAbLogis.Size = New System.Drawing.Size(95, 28)
        Me.lblAbLogis.TabIndex = 13
        Me.lblAbLogis.Text = "Bis Logisbetrag"
        Me.lblAbLogis.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'unBis1
        Me.unBis1.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unBis1.FormatString = "currency"
        Me.unBis1.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unBis1.Location = New System.Drawing.Point(5, 34)
        Me.unBis1.MaxLength = 10
        Me.unBis1.Name = "unBis1"
        Me.unBis1.Size = New System.Drawing.Size(81, 20)
        Me.unBis1.TabIndex = 12
        Me.unBis1.Tag = "0;sBis1;€"
        Me.unBis1.Value = 10
        'unSt1
        Me.unSt1.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unSt1.FormatString = "currency"
        Me.unSt1.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unSt1.Location = New System.Drawing.Point(92, 34)
        Me.unSt1.MaxLength = 10
        Me.unSt1.Name = "unSt1"
        Me.unSt1.Size = New System.Drawing.Size(65, 20)
        Me.unSt1.TabIndex = 11
        Me.unSt1.Tag = "0;sSt1;€"
        Me.unSt1.Value = 0
        'rbUmsatzStaffel
        Me.rbUmsatzStaffel.Location = New System.Drawing.Point(17, 149)
        Me.rbUmsatzStaffel.Name = "rbUmsatzStaffel"
        Me.rbUmsatzStaffel.Size = New System.Drawing.Size(426, 20)
        Me.rbUmsatzStaffel.TabIndex = 12
        Me.rbUmsatzStaffel.Text = "Gestaffelt nach Netto-Logisumsatz"
        Me.rbUmsatzStaffel.UseVisualStyleBackColor = True
        'rbManual
        Me.rbManual.Location = New System.Drawing.Point(17, 178)
        Me.rbManual.Name = "rbManual"
        Me.rbManual.Size = New System.Drawing.Size(426, 20)
        Me.rbManual.TabIndex = 11
        Me.rbManual.Text = "Die Bettensteuer wird manuell errechnet und erfasst."
        Me.rbManual.UseVisualStyleBackColor = True
        'NupAnz
        Me.NupAnz.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.NupAnz.FormatString = ""
        Me.NupAnz.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.NupAnz.Location = New System.Drawing.Point(17, 206)
        Me.NupAnz.MaxLength = 4
        Me.NupAnz.Name = "NupAnz"
        Me.NupAnz.Size = New System.Drawing.Size(39, 20)
        Me.NupAnz.TabIndex = 10
        Me.NupAnz.Tag = "0;BettensteuerAnz;#"
        Me.NupAnz.Value = 0
        'lblAnzahlNächte
        Me.lblAnzahlNächte.Location = New System.Drawing.Point(69, 207)
        Me.lblAnzahlNächte.Name = "lblAnzahlNächte"
        Me.lblAnzahlNächte.Size = New System.Drawing.Size(538, 16)
        Me.lblAnzahlNächte.TabIndex = 6
        Me.lblAnzahlNächte.Text = "Die Bettensteuer ist auf eine maximale Anzahl Übernachtunen begrenzt. 0 = unbegre" & _
            "nzt."
        Me.lblAnzahlNächte.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblAnzahlNächte.Visible = False
        'rbFixPerson
        Me.rbFixPerson.Location = New System.Drawing.Point(17, 123)
        Me.rbFixPerson.Name = "rbFixPerson"
        Me.rbFixPerson.Size = New System.Drawing.Size(426, 20)
        Me.rbFixPerson.TabIndex = 4
        Me.rbFixPerson.Text = "Festbetrag pro Gast und Übernachtung"
        Me.rbFixPerson.UseVisualStyleBackColor = True
        'rbFixZimmer
        Me.rbFixZimmer.Location = New System.Drawing.Point(17, 97)
        Me.rbFixZimmer.Name = "rbFixZimmer"
        Me.rbFixZimmer.Size = New System.Drawing.Size(426, 20)
        Me.rbFixZimmer.TabIndex = 3
        Me.rbFixZimmer.Text = "Festbetrag pro Zimmer und Übernachtung"
        Me.rbFixZimmer.UseVisualStyleBackColor = True
        'rbProzentVomBrutto
        Me.rbProzentVomBrutto.Location = New System.Drawing.Point(17, 71)
        Me.rbProzentVomBrutto.Name = "rbProzentVomBrutto"
        Me.rbProzentVomBrutto.Size = New System.Drawing.Size(426, 20)
        Me.rbProzentVomBrutto.TabIndex = 2
        Me.rbProzentVomBrutto.Text = " Prozentualer Anteil von Bruttobetrag (incl. MwSt.) des Logispreises"
        Me.rbProzentVomBrutto.UseVisualStyleBackColor = True
        'rbProzentVomNetto
        Me.rbProzentVomNetto.Location = New System.Drawing.Point(17, 45)
        Me.rbProzentVomNetto.Name = "rbProzentVomNetto"
        Me.rbProzentVomNetto.Size = New System.Drawing.Size(426, 20)
        Me.rbProzentVomNetto.TabIndex = 1
        Me.rbProzentVomNetto.Text = "Prozentualer Anteil von Nettobetrag (ohne MwSt.) des Logispreises"
        Me.rbProzentVomNetto.UseVisualStyleBackColor = True
        'rbKeine
        Me.rbKeine.Checked = True
        Me.rbKeine.Location = New System.Drawing.Point(17, 19)
        Me.rbKeine.Name = "rbKeine"
        Me.rbKeine.Size = New System.Drawing.Size(426, 20)
        Me.rbKeine.TabIndex = 0
        Me.rbKeine.TabStop = True
        Me.rbKeine.Text = "Es wird keine Bettensteuer berechnet"
        Me.rbKeine.UseVisualStyleBackColor = True
        'tpKurtaxe
        Me.tpKurtaxe.Controls.Add(Me.pnlKurtaxe)
        Me.tpKurtaxe.Controls.Add(Me.cbxNoKurtaxe)
        Me.tpKurtaxe.Controls.Add(Me.lblKurtaxInfo)
        Me.tpKurtaxe.Location = New System.Drawing.Point(4, 22)
        Me.tpKurtaxe.Name = "tpKurtaxe"
        Me.tpKurtaxe.Size = New System.Drawing.Size(636, 423)
        Me.tpKurtaxe.TabIndex = 8
        Me.tpKurtaxe.Text = "Kurtaxe"
        Me.tpKurtaxe.UseVisualStyleBackColor = True
        'pnlKurtaxe
        Me.pnlKurtaxe.Controls.Add(Me.pnlSaison)
        Me.pnlKurtaxe.Controls.Add(Me.CheckBox5)
        Me.pnlKurtaxe.Controls.Add(Me.cbxSaison)
        Me.pnlKurtaxe.Controls.Add(Me.gbxPreisgruppen)
        Me.pnlKurtaxe.Controls.Add(Me.unAnz)
        Me.pnlKurtaxe.Controls.Add(Me.Label77)
        Me.pnlKurtaxe.Controls.Add(Me.cbxReferenzArtikelKurtaxe)
        Me.pnlKurtaxe.Controls.Add(Me.Label78)
        Me.pnlKurtaxe.Location = New System.Drawing.Point(6, 65)
        Me.pnlKurtaxe.Name = "pnlKurtaxe"
        Me.pnlKurtaxe.Size = New System.Drawing.Size(627, 357)
        Me.pnlKurtaxe.TabIndex = 8
        Me.pnlKurtaxe.Visible = False
        'pnlSaison
        Me.pnlSaison.Controls.Add(Me.btnNeu)
        Me.pnlSaison.Controls.Add(Me.btnDelete)
        Me.pnlSaison.Controls.Add(Me.btnInListe)
        Me.pnlSaison.Controls.Add(Me.unSatzEdit4)
        Me.pnlSaison.Controls.Add(Me.unSatzEdit3)
        Me.pnlSaison.Controls.Add(Me.unSatzEdit2)
        Me.pnlSaison.Controls.Add(Me.unSatzEdit1)
        Me.pnlSaison.Controls.Add(Me.UniDateBis)
        Me.pnlSaison.Controls.Add(Me.UniDateVon)
        Me.pnlSaison.Controls.Add(Me.lvSaison)
        Me.pnlSaison.Location = New System.Drawing.Point(3, 203)
        Me.pnlSaison.Name = "pnlSaison"
        Me.pnlSaison.Size = New System.Drawing.Size(621, 151)
        Me.pnlSaison.TabIndex = 27
        Me.pnlSaison.Visible = False
        'btnNeu
        Me.btnNeu.Location = New System.Drawing.Point(494, 58)
        Me.btnNeu.Name = "btnNeu"
        Me.btnNeu.Size = New System.Drawing.Size(119, 32)
        Me.btnNeu.TabIndex = 36
        Me.btnNeu.Text = "neuer Listeneintrag"
        Me.btnNeu.UseVisualStyleBackColor = True
        'btnDelete
        Me.btnDelete.Location = New System.Drawing.Point(494, 6)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(119, 32)
        Me.btnDelete.TabIndex = 35
        Me.btnDelete.Text = "aus Liste löschen"
        Me.btnDelete.UseVisualStyleBackColor = True
        Me.btnDelete.Visible = False
        'btnInListe
        Me.btnInListe.Location = New System.Drawing.Point(494, 114)
        Me.btnInListe.Name = "btnInListe"
        Me.btnInListe.Size = New System.Drawing.Size(119, 29)
        Me.btnInListe.TabIndex = 34
        Me.btnInListe.Text = "in Liste speichern"
        Me.btnInListe.UseVisualStyleBackColor = True
        'unSatzEdit4
        Me.unSatzEdit4.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unSatzEdit4.FormatString = "currency"
        Me.unSatzEdit4.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unSatzEdit4.Location = New System.Drawing.Point(409, 124)
        Me.unSatzEdit4.MaxLength = 10
        Me.unSatzEdit4.Name = "unSatzEdit4"
        Me.unSatzEdit4.Size = New System.Drawing.Size(60, 20)
        Me.unSatzEdit4.TabIndex = 33
        Me.unSatzEdit4.Tag = ""
        Me.unSatzEdit4.Value = 0
        'unSatzEdit3
        Me.unSatzEdit3.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unSatzEdit3.FormatString = "currency"
        Me.unSatzEdit3.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unSatzEdit3.Location = New System.Drawing.Point(340, 124)
        Me.unSatzEdit3.MaxLength = 10
        Me.unSatzEdit3.Name = "unSatzEdit3"
        Me.unSatzEdit3.Size = New System.Drawing.Size(60, 20)
        Me.unSatzEdit3.TabIndex = 32
        Me.unSatzEdit3.Tag = ""
        Me.unSatzEdit3.Value = 0
        'unSatzEdit2
        Me.unSatzEdit2.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unSatzEdit2.FormatString = "currency"
        Me.unSatzEdit2.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unSatzEdit2.Location = New System.Drawing.Point(268, 123)
        Me.unSatzEdit2.MaxLength = 10
        Me.unSatzEdit2.Name = "unSatzEdit2"
        Me.unSatzEdit2.Size = New System.Drawing.Size(60, 20)
        Me.unSatzEdit2.TabIndex = 31
        Me.unSatzEdit2.Tag = ""
        Me.unSatzEdit2.Value = 0
        'unSatzEdit1
        Me.unSatzEdit1.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unSatzEdit1.FormatString = "currency"
        Me.unSatzEdit1.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unSatzEdit1.Location = New System.Drawing.Point(199, 124)
        Me.unSatzEdit1.MaxLength = 10
        Me.unSatzEdit1.Name = "unSatzEdit1"
        Me.unSatzEdit1.Size = New System.Drawing.Size(60, 20)
        Me.unSatzEdit1.TabIndex = 30
        Me.unSatzEdit1.Tag = ""
        Me.unSatzEdit1.Value = 0
        'UniDateBis
        Me.UniDateBis.CursorPosition = UniNum.UniDate.CursorPositionen.Mitte
        Me.UniDateBis.FormatString = Nothing
        Me.UniDateBis.Location = New System.Drawing.Point(104, 123)
        Me.UniDateBis.MaxLength = 14
        Me.UniDateBis.Name = "UniDateBis"
        Me.UniDateBis.Size = New System.Drawing.Size(90, 20)
        Me.UniDateBis.TabIndex = 29
        Me.UniDateBis.Tag = ""
        Me.UniDateBis.Value = New Date(1900, 1, 1, 0, 0, 0, 0)
        'UniDateVon
        Me.UniDateVon.CursorPosition = UniNum.UniDate.CursorPositionen.Mitte
        Me.UniDateVon.FormatString = Nothing
        Me.UniDateVon.Location = New System.Drawing.Point(8, 124)
        Me.UniDateVon.MaxLength = 14
        Me.UniDateVon.Name = "UniDateVon"
        Me.UniDateVon.Size = New System.Drawing.Size(90, 20)
        Me.UniDateVon.TabIndex = 28
        Me.UniDateVon.Tag = ""
        Me.UniDateVon.Value = New Date(1900, 1, 1, 0, 0, 0, 0)
        'lvSaison
        Me.lvSaison.Location = New System.Drawing.Point(8, 6)
        Me.lvSaison.Name = "lvSaison"
        Me.lvSaison.Size = New System.Drawing.Size(480, 112)
        Me.lvSaison.TabIndex = 27
        Me.lvSaison.UseCompatibleStateImageBehavior = False
        'CheckBox5
        Me.CheckBox5.Location = New System.Drawing.Point(372, 151)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(246, 19)
        Me.CheckBox5.TabIndex = 18
        Me.CheckBox5.Tag = "0;KTMitAbreisetag;!"
        Me.CheckBox5.Text = "Abreisetag mit berechnen"
        Me.CheckBox5.UseVisualStyleBackColor = True
        'cbxSaison
        Me.cbxSaison.Location = New System.Drawing.Point(372, 174)
        Me.cbxSaison.Name = "cbxSaison"
        Me.cbxSaison.Size = New System.Drawing.Size(246, 19)
        Me.cbxSaison.TabIndex = 18
        Me.cbxSaison.Text = "Die Kurtaxe ist Saisonabhängig"
        Me.cbxSaison.UseVisualStyleBackColor = True
        'gbxPreisgruppen
        Me.gbxPreisgruppen.Controls.Add(Me.tbxBez4)
        Me.gbxPreisgruppen.Controls.Add(Me.unSatz4)
        Me.gbxPreisgruppen.Controls.Add(Me.Label84)
        Me.gbxPreisgruppen.Controls.Add(Me.tbxBez3)
        Me.gbxPreisgruppen.Controls.Add(Me.unSatz3)
        Me.gbxPreisgruppen.Controls.Add(Me.Label83)
        Me.gbxPreisgruppen.Controls.Add(Me.tbxBez2)
        Me.gbxPreisgruppen.Controls.Add(Me.unSatz2)
        Me.gbxPreisgruppen.Controls.Add(Me.Label82)
        Me.gbxPreisgruppen.Controls.Add(Me.lblPersonNacht)
        Me.gbxPreisgruppen.Controls.Add(Me.Label80)
        Me.gbxPreisgruppen.Controls.Add(Me.Label79)
        Me.gbxPreisgruppen.Controls.Add(Me.tbxBez1)
        Me.gbxPreisgruppen.Controls.Add(Me.unSatz1)
        Me.gbxPreisgruppen.Controls.Add(Me.lblSatz1)
        Me.gbxPreisgruppen.Location = New System.Drawing.Point(12, 68)
        Me.gbxPreisgruppen.Name = "gbxPreisgruppen"
        Me.gbxPreisgruppen.Size = New System.Drawing.Size(354, 133)
        Me.gbxPreisgruppen.TabIndex = 17
        Me.gbxPreisgruppen.TabStop = False
        Me.gbxPreisgruppen.Text = "Preisgruppen. Z.B Erwachsene, Kinder, Rentner, Behinderte, usw."
        'tbxBez4
        Me.tbxBez4.Location = New System.Drawing.Point(82, 104)
        Me.tbxBez4.MaxLength = 30
        Me.tbxBez4.Name = "tbxBez4"
        Me.tbxBez4.Size = New System.Drawing.Size(200, 20)
        Me.tbxBez4.TabIndex = 24
        'unSatz4
        Me.unSatz4.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unSatz4.FormatString = "currency"
        Me.unSatz4.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unSatz4.Location = New System.Drawing.Point(288, 105)
        Me.unSatz4.MaxLength = 10
        Me.unSatz4.Name = "unSatz4"
        Me.unSatz4.Size = New System.Drawing.Size(52, 20)
        Me.unSatz4.TabIndex = 23
        Me.unSatz4.Tag = ""
        Me.unSatz4.Value = 0
        'Label84
        Me.Label84.Location = New System.Drawing.Point(9, 105)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(64, 16)
        Me.Label84.TabIndex = 22
        Me.Label84.Text = "Satz 4"
        Me.Label84.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'tbxBez3
        Me.tbxBez3.Location = New System.Drawing.Point(82, 81)
        Me.tbxBez3.MaxLength = 30
        Me.tbxBez3.Name = "tbxBez3"
        Me.tbxBez3.Size = New System.Drawing.Size(200, 20)
        Me.tbxBez3.TabIndex = 21
        'unSatz3
        Me.unSatz3.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unSatz3.FormatString = "currency"
        Me.unSatz3.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unSatz3.Location = New System.Drawing.Point(288, 82)
        Me.unSatz3.MaxLength = 10
        Me.unSatz3.Name = "unSatz3"
        Me.unSatz3.Size = New System.Drawing.Size(52, 20)
        Me.unSatz3.TabIndex = 20
        Me.unSatz3.Tag = ""
        Me.unSatz3.Value = 0
        'Label83
        Me.Label83.Location = New System.Drawing.Point(9, 82)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(64, 16)
        Me.Label83.TabIndex = 19
        Me.Label83.Text = "Satz 3"
        Me.Label83.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'tbxBez2
        Me.tbxBez2.Location = New System.Drawing.Point(82, 58)
        Me.tbxBez2.MaxLength = 30
        Me.tbxBez2.Name = "tbxBez2"
        Me.tbxBez2.Size = New System.Drawing.Size(200, 20)
        Me.tbxBez2.TabIndex = 18
        'unSatz2
        Me.unSatz2.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unSatz2.FormatString = "currency"
        Me.unSatz2.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unSatz2.Location = New System.Drawing.Point(288, 59)
        Me.unSatz2.MaxLength = 10
        Me.unSatz2.Name = "unSatz2"
        Me.unSatz2.Size = New System.Drawing.Size(52, 20)
        Me.unSatz2.TabIndex = 17
        Me.unSatz2.Tag = ""
        Me.unSatz2.Value = 0
        'Label82
        Me.Label82.Location = New System.Drawing.Point(9, 59)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(64, 16)
        Me.Label82.TabIndex = 16
        Me.Label82.Text = "Satz 2"
        Me.Label82.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'lblPersonNacht
        Me.lblPersonNacht.Location = New System.Drawing.Point(223, 16)
        Me.lblPersonNacht.Name = "lblPersonNacht"
        Me.lblPersonNacht.Size = New System.Drawing.Size(120, 16)
        Me.lblPersonNacht.TabIndex = 15
        Me.lblPersonNacht.Text = "pro Person / Nacht"
        Me.lblPersonNacht.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label80
        Me.Label80.Location = New System.Drawing.Point(79, 16)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(138, 16)
        Me.Label80.TabIndex = 14
        Me.Label80.Text = "Bezeichnung"
        Me.Label80.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Label79
        Me.Label79.Location = New System.Drawing.Point(-9, 16)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(82, 16)
        Me.Label79.TabIndex = 13
        Me.Label79.Text = "Preisgruppe"
        Me.Label79.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'tbxBez1
        Me.tbxBez1.Location = New System.Drawing.Point(82, 36)
        Me.tbxBez1.MaxLength = 30
        Me.tbxBez1.Name = "tbxBez1"
        Me.tbxBez1.Size = New System.Drawing.Size(200, 20)
        Me.tbxBez1.TabIndex = 12
        'unSatz1
        Me.unSatz1.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unSatz1.FormatString = "currency"
        Me.unSatz1.Inputstyl = UniNum.UniNum.Inputstyls.Dezimal
        Me.unSatz1.Location = New System.Drawing.Point(288, 35)
        Me.unSatz1.MaxLength = 10
        Me.unSatz1.Name = "unSatz1"
        Me.unSatz1.Size = New System.Drawing.Size(52, 20)
        Me.unSatz1.TabIndex = 11
        Me.unSatz1.Tag = ""
        Me.unSatz1.Value = 0
        'lblSatz1
        Me.lblSatz1.Location = New System.Drawing.Point(9, 36)
        Me.lblSatz1.Name = "lblSatz1"
        Me.lblSatz1.Size = New System.Drawing.Size(64, 16)
        Me.lblSatz1.TabIndex = 10
        Me.lblSatz1.Text = "Satz 1"
        Me.lblSatz1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'unAnz
        Me.unAnz.CursorPosition = UniNum.UniNum.CursorPositionen.Mitte
        Me.unAnz.FormatString = ""
        Me.unAnz.Inputstyl = UniNum.UniNum.Inputstyls.Ganz
        Me.unAnz.Location = New System.Drawing.Point(12, 40)
        Me.unAnz.MaxLength = 4
        Me.unAnz.Name = "unAnz"
        Me.unAnz.Size = New System.Drawing.Size(39, 20)
        Me.unAnz.TabIndex = 16
        Me.unAnz.Tag = ""
        Me.unAnz.Value = 0
        'Label77
        Me.Label77.Location = New System.Drawing.Point(57, 40)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(561, 16)
        Me.Label77.TabIndex = 15
        Me.Label77.Text = "Die Kurtaxe ist auf eine maximale Anzahl Übernachtunen begrenzt. 0 = unbegrenzt."
        Me.Label77.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'cbxReferenzArtikelKurtaxe
        Me.cbxReferenzArtikelKurtaxe.FormattingEnabled = True
        Me.cbxReferenzArtikelKurtaxe.Location = New System.Drawing.Point(12, 13)
        Me.cbxReferenzArtikelKurtaxe.Name = "cbxReferenzArtikelKurtaxe"
        Me.cbxReferenzArtikelKurtaxe.Size = New System.Drawing.Size(152, 21)
        Me.cbxReferenzArtikelKurtaxe.TabIndex = 14
        Me.cbxReferenzArtikelKurtaxe.Tag = ""
        'Label78
        Me.Label78.Location = New System.Drawing.Point(170, 14)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(448, 16)
        Me.Label78.TabIndex = 13
        Me.Label78.Text = "Referenzartikel für die Buchung der Kurtaxe"
        Me.Label78.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'cbxNoKurtaxe
        Me.cbxNoKurtaxe.Checked = True
        Me.cbxNoKurtaxe.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxNoKurtaxe.Location = New System.Drawing.Point(18, 40)
        Me.cbxNoKurtaxe.Name = "cbxNoKurtaxe"
        Me.cbxNoKurtaxe.Size = New System.Drawing.Size(612, 19)
        Me.cbxNoKurtaxe.TabIndex = 7
        Me.cbxNoKurtaxe.Tag = "0;Kurtaxe;!"
        Me.cbxNoKurtaxe.Text = "Es wird keine Orts- oder Kurtaxe berechnet"
        Me.cbxNoKurtaxe.UseVisualStyleBackColor = True
        'lblKurtaxInfo
        Me.lblKurtaxInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKurtaxInfo.Location = New System.Drawing.Point(3, 0)
        Me.lblKurtaxInfo.Name = "lblKurtaxInfo"
        Me.lblKurtaxInfo.Size = New System.Drawing.Size(630, 37)
        Me.lblKurtaxInfo.TabIndex = 6
        Me.lblKurtaxInfo.Text = "Die Kurtaxe ist nicht im Zimmerpreis enthalten. Sie wird als Zusatzleistung gebuch" & _
            "t und auf der Rechnung gesondert ausgewiesen. Die Berechnungsgrundlage ist je Pe" & _
            "rson und Nacht"
        Me.lblKurtaxInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'tbtripadvisor
        Me.tbtripadvisor.Controls.Add(Me.txttripadPartner)
        Me.tbtripadvisor.Controls.Add(Me.lbltripadPartner)
        Me.tbtripadvisor.Controls.Add(Me.txttripadLocation)
        Me.tbtripadvisor.Controls.Add(Me.lbltripadLocation)
        Me.tbtripadvisor.Location = New System.Drawing.Point(4, 22)
        Me.tbtripadvisor.Name = "tbtripadvisor"
        Me.tbtripadvisor.Padding = New System.Windows.Forms.Padding(3)
        Me.tbtripadvisor.Size = New System.Drawing.Size(636, 423)
        Me.tbtripadvisor.TabIndex = 9
        Me.tbtripadvisor.Text = "Tripadvisor"
        Me.tbtripadvisor.UseVisualStyleBackColor = True
        'txttripadPartner
        Me.txttripadPartner.Location = New System.Drawing.Point(242, 87)
        Me.txttripadPartner.MaxLength = 30
        Me.txttripadPartner.Name = "txttripadPartner"
        Me.txttripadPartner.Size = New System.Drawing.Size(200, 20)
        Me.txttripadPartner.TabIndex = 16
        'lbltripadPartner
        Me.lbltripadPartner.Location = New System.Drawing.Point(101, 87)
        Me.lbltripadPartner.Name = "lbltripadPartner"
        Me.lbltripadPartner.Size = New System.Drawing.Size(132, 16)
        Me.lbltripadPartner.TabIndex = 15
        Me.lbltripadPartner.Text = "Partnernummer :"
        Me.lbltripadPartner.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'txttripadLocation
        Me.txttripadLocation.Location = New System.Drawing.Point(242, 47)
        Me.txttripadLocation.MaxLength = 30
        Me.txttripadLocation.Name = "txttripadLocation"
        Me.txttripadLocation.Size = New System.Drawing.Size(200, 20)
        Me.txttripadLocation.TabIndex = 14
        'lbltripadLocation
        Me.lbltripadLocation.Location = New System.Drawing.Point(169, 47)
        Me.lbltripadLocation.Name = "lbltripadLocation"
        Me.lbltripadLocation.Size = New System.Drawing.Size(64, 16)
        Me.lbltripadLocation.TabIndex = 13
        Me.lbltripadLocation.Text = "Hotel ID:"
        Me.lbltripadLocation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'ErrorProvider1
        Me.ErrorProvider1.ContainerControl = Me
        'FrmStmCompany
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(646, 459)
        Me.Controls.Add(Me.TabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmStmCompany"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Firmendaten"
        Me.TopMost = True
        Me.TabControl.ResumeLayout(False)
        Me.tpFirmenadresse.ResumeLayout(False)
        Me.tpFirmenadresse.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.tpSteuer.ResumeLayout(False)
        Me.tpSteuer.PerformLayout()
        Me._2PnlZukunft.ResumeLayout(False)
        Me.PnlZusatz.ResumeLayout(False)
        Me.PnlZusatz.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.tbSonder.ResumeLayout(False)
        Me.tbSonder.PerformLayout()
        Me.pnlVorauszahlung.ResumeLayout(False)
        Me.pnlTip.ResumeLayout(False)
        Me.tpEinstellungen.ResumeLayout(False)
        Me.tpEinstellungen.PerformLayout()
        Me.gbZahlerstatus.ResumeLayout(False)
        Me.gbZahlerstatus.PerformLayout()
        Me.tpBank.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me._2gbBank2.ResumeLayout(False)
        Me._2gbBank2.PerformLayout()
        Me.tpProxy.ResumeLayout(False)
        Me.tpProxy.PerformLayout()
        Me.gbGlobal.ResumeLayout(False)
        Me.gbGlobal.PerformLayout()
        Me.gbWebres.ResumeLayout(False)
        Me.gbProxy.ResumeLayout(False)
        Me.gbProxy.PerformLayout()
        Me.tpIstat.ResumeLayout(False)
        Me.tpIstat.PerformLayout()
        Me.email.ResumeLayout(False)
        Me.email.PerformLayout()
        Me.tpBettensteuer.ResumeLayout(False)
        Me.gbProzent.ResumeLayout(False)
        Me.gbFestbetrag.ResumeLayout(False)
        Me.gbxBerechnung.ResumeLayout(False)
        Me.pnlStaffel.ResumeLayout(False)
        Me.tpKurtaxe.ResumeLayout(False)
        Me.pnlKurtaxe.ResumeLayout(False)
        Me.pnlSaison.ResumeLayout(False)
        Me.gbxPreisgruppen.ResumeLayout(False)
        Me.gbxPreisgruppen.PerformLayout()
        Me.tbtripadvisor.ResumeLayout(False)
        Me.tbtripadvisor.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
