Friend Partial Class FrmErststart
    Inherits System.Windows.Forms.Form

#Region "Vom Windows Form Designer generierter Code"

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmErststart))
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpStart = New System.Windows.Forms.TabPage()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.lblPasswortText2 = New System.Windows.Forms.Label()
        Me.LblPasswort = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbPasswort = New System.Windows.Forms.TextBox()
        Me.lblStart2 = New System.Windows.Forms.Label()
        Me.lblStart1 = New System.Windows.Forms.Label()
        Me.tpKatego = New System.Windows.Forms.TabPage()
        Me.unPers4_7 = New UniNum.UniNum()
        Me.unPers4_6 = New UniNum.UniNum()
        Me.unPers4_5 = New UniNum.UniNum()
        Me.unPers4_1 = New UniNum.UniNum()
        Me.unPers4_2 = New UniNum.UniNum()
        Me.unPers4_3 = New UniNum.UniNum()
        Me.unPers4_4 = New UniNum.UniNum()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.unBett7 = New UniNum.UniNum()
        Me.unPers1_7 = New UniNum.UniNum()
        Me.unPers2_7 = New UniNum.UniNum()
        Me.unPers3_7 = New UniNum.UniNum()
        Me.tbKat7 = New System.Windows.Forms.TextBox()
        Me.unBett6 = New UniNum.UniNum()
        Me.unPers1_6 = New UniNum.UniNum()
        Me.unPers2_6 = New UniNum.UniNum()
        Me.unPers3_6 = New UniNum.UniNum()
        Me.tbKat6 = New System.Windows.Forms.TextBox()
        Me.unBett5 = New UniNum.UniNum()
        Me.unPers1_5 = New UniNum.UniNum()
        Me.unPers2_5 = New UniNum.UniNum()
        Me.unPers3_5 = New UniNum.UniNum()
        Me.tbKat5 = New System.Windows.Forms.TextBox()
        Me.lblKattext4 = New System.Windows.Forms.Label()
        Me.unBett1 = New UniNum.UniNum()
        Me.unBett2 = New UniNum.UniNum()
        Me.unBett3 = New UniNum.UniNum()
        Me.unBett4 = New UniNum.UniNum()
        Me.unPers1_1 = New UniNum.UniNum()
        Me.unPers1_2 = New UniNum.UniNum()
        Me.unPers1_3 = New UniNum.UniNum()
        Me.unPers1_4 = New UniNum.UniNum()
        Me.unPers2_1 = New UniNum.UniNum()
        Me.unPers2_2 = New UniNum.UniNum()
        Me.unPers2_3 = New UniNum.UniNum()
        Me.unPers2_4 = New UniNum.UniNum()
        Me.unPers3_1 = New UniNum.UniNum()
        Me.unPers3_2 = New UniNum.UniNum()
        Me.unPers3_3 = New UniNum.UniNum()
        Me.unPers3_4 = New UniNum.UniNum()
        Me.lblKattext3 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblKattext2 = New System.Windows.Forms.Label()
        Me.lblKatText1 = New System.Windows.Forms.Label()
        Me.tbKat4 = New System.Windows.Forms.TextBox()
        Me.tbKat3 = New System.Windows.Forms.TextBox()
        Me.tbKat2 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.tbKat1 = New System.Windows.Forms.TextBox()
        Me.tpFirma = New System.Windows.Forms.TabPage()
        Me.cbNummernkeis = New System.Windows.Forms.CheckBox()
        Me.lblPrivatRechnung = New System.Windows.Forms.Label()
        Me.txtRechNr1 = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.txtMeldeNr = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.txtBestNr = New System.Windows.Forms.TextBox()
        Me.lblRechnung = New System.Windows.Forms.Label()
        Me.txtRechNr = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.tbFaxFirma = New System.Windows.Forms.TextBox()
        Me.tbTelefonFirma = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.lblLizenz = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.tbEmailFirma = New System.Windows.Forms.TextBox()
        Me.lblLandKurz = New System.Windows.Forms.Label()
        Me.lblNationKurz = New System.Windows.Forms.Label()
        Me.combLand = New System.Windows.Forms.ComboBox()
        Me.combNation = New System.Windows.Forms.ComboBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.tbOrt = New System.Windows.Forms.TextBox()
        Me.tbPlz = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tbStrasse = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tbZusatz = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbFirmenname = New System.Windows.Forms.TextBox()
        Me.lblFirenText = New System.Windows.Forms.Label()
        Me.tbFirma = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tpMwst = New System.Windows.Forms.TabPage()
        Me.cbDoppelterSteuersatz = New System.Windows.Forms.CheckBox()
        Me.pnlZusatz = New System.Windows.Forms.Panel()
        Me.lblZusatz5 = New System.Windows.Forms.Label()
        Me.lblZusatz4 = New System.Windows.Forms.Label()
        Me.lblZusatz3 = New System.Windows.Forms.Label()
        Me.lblZusatz2 = New System.Windows.Forms.Label()
        Me.lblZusatz1 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Zusatz5 = New System.Windows.Forms.CheckBox()
        Me.Zusatz4 = New System.Windows.Forms.CheckBox()
        Me.Zusatz3 = New System.Windows.Forms.CheckBox()
        Me.Zusatz2 = New System.Windows.Forms.CheckBox()
        Me.Zusatz1 = New System.Windows.Forms.CheckBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.tbVatName5 = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.tbVatName4 = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.tbVatName3 = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.tbVatName2 = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.tbVatName1 = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbBrutto = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.unMwst5 = New UniNum.UniNum()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.unMwst4 = New UniNum.UniNum()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.unMwst3 = New UniNum.UniNum()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.tbSteuerNr = New System.Windows.Forms.TextBox()
        Me.tbSteuerID = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.unMwst2 = New UniNum.UniNum()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.unMwSt1 = New UniNum.UniNum()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.tpUser = New System.Windows.Forms.TabPage()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.cbSprache = New System.Windows.Forms.ComboBox()
        Me.tbKurzzeichen = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.tbUserVorname = New System.Windows.Forms.TextBox()
        Me.lblUserText = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbUserName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbUser = New System.Windows.Forms.TextBox()
        Me.tpZimmer = New System.Windows.Forms.TabPage()
        Me.unBetten = New UniNum.UniNum()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.tbTelefon = New System.Windows.Forms.TextBox()
        Me.tbZimmer = New System.Windows.Forms.TextBox()
        Me.tbMerkmal = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.tbZimmerName = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.lblZimmerText = New System.Windows.Forms.Label()
        Me.btmAbbruch = New System.Windows.Forms.Button()
        Me.btnZurueck = New System.Windows.Forms.Button()
        Me.btmWeiter = New System.Windows.Forms.Button()
        Me.btmFertig = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.tpStart.SuspendLayout()
        Me.tpKatego.SuspendLayout()
        Me.tpFirma.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tpMwst.SuspendLayout()
        Me.pnlZusatz.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tpUser.SuspendLayout()
        Me.tpZimmer.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpStart)
        Me.TabControl1.Controls.Add(Me.tpKatego)
        Me.TabControl1.Controls.Add(Me.tpFirma)
        Me.TabControl1.Controls.Add(Me.tpMwst)
        Me.TabControl1.Controls.Add(Me.tpUser)
        Me.TabControl1.Controls.Add(Me.tpZimmer)
        Me.TabControl1.Location = New System.Drawing.Point(0, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(588, 400)
        Me.TabControl1.TabIndex = 1
        '
        'tpStart
        '
        Me.tpStart.Controls.Add(Me.Label57)
        Me.tpStart.Controls.Add(Me.Label56)
        Me.tpStart.Controls.Add(Me.Label55)
        Me.tpStart.Controls.Add(Me.Label54)
        Me.tpStart.Controls.Add(Me.lblPasswortText2)
        Me.tpStart.Controls.Add(Me.LblPasswort)
        Me.tpStart.Controls.Add(Me.Label1)
        Me.tpStart.Controls.Add(Me.Label3)
        Me.tpStart.Controls.Add(Me.tbPasswort)
        Me.tpStart.Controls.Add(Me.lblStart2)
        Me.tpStart.Controls.Add(Me.lblStart1)
        Me.tpStart.Location = New System.Drawing.Point(4, 22)
        Me.tpStart.Name = "tpStart"
        Me.tpStart.Size = New System.Drawing.Size(580, 374)
        Me.tpStart.TabIndex = 3
        Me.tpStart.Text = "Bemerkung"
        '
        'Label57
        '
        Me.Label57.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label57.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label57.Location = New System.Drawing.Point(8, 352)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(464, 16)
        Me.Label57.TabIndex = 10
        Me.Label57.Text = " Start/Einstellungen/Systemsteuerung/Regions- und Sprachoptionen "
        '
        'Label56
        '
        Me.Label56.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label56.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label56.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.ForeColor = System.Drawing.Color.Red
        Me.Label56.Location = New System.Drawing.Point(500, 340)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(52, 32)
        Me.Label56.TabIndex = 9
        Me.Label56.Tag = "NOMULT"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label55
        '
        Me.Label55.Location = New System.Drawing.Point(476, 320)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(100, 16)
        Me.Label55.TabIndex = 8
        Me.Label55.Text = "Währung"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label54
        '
        Me.Label54.Location = New System.Drawing.Point(8, 316)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(464, 28)
        Me.Label54.TabIndex = 7
        Me.Label54.Text = "ResiGo richtet sich nach den Systemeinstellungen Ihres Computers. Die Einstellung" & _
            "en können Sie über den unten angegebenen Weg ändern: "
        '
        'lblPasswortText2
        '
        Me.lblPasswortText2.Location = New System.Drawing.Point(8, 272)
        Me.lblPasswortText2.Name = "lblPasswortText2"
        Me.lblPasswortText2.Size = New System.Drawing.Size(568, 40)
        Me.lblPasswortText2.TabIndex = 6
        Me.lblPasswortText2.Tag = "NOMULT"
        '
        'LblPasswort
        '
        Me.LblPasswort.BackColor = System.Drawing.Color.Gold
        Me.LblPasswort.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LblPasswort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPasswort.ForeColor = System.Drawing.Color.Red
        Me.LblPasswort.Location = New System.Drawing.Point(4, 156)
        Me.LblPasswort.Name = "LblPasswort"
        Me.LblPasswort.Size = New System.Drawing.Size(572, 80)
        Me.LblPasswort.TabIndex = 2
        Me.LblPasswort.Tag = "NOMULT"
        Me.LblPasswort.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(328, 244)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(244, 20)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "NICHT VERGESSEN !"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(4, 244)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(140, 20)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Passwort"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbPasswort
        '
        Me.tbPasswort.BackColor = System.Drawing.Color.Gold
        Me.tbPasswort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbPasswort.Location = New System.Drawing.Point(148, 240)
        Me.tbPasswort.MaxLength = 10
        Me.tbPasswort.Name = "tbPasswort"
        Me.tbPasswort.Size = New System.Drawing.Size(172, 22)
        Me.tbPasswort.TabIndex = 4
        Me.tbPasswort.Tag = "0;Passwort;$"
        '
        'lblStart2
        '
        Me.lblStart2.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStart2.Location = New System.Drawing.Point(8, 84)
        Me.lblStart2.Name = "lblStart2"
        Me.lblStart2.Size = New System.Drawing.Size(568, 68)
        Me.lblStart2.TabIndex = 1
        Me.lblStart2.Tag = "NOMULT"
        Me.lblStart2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStart1
        '
        Me.lblStart1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStart1.Location = New System.Drawing.Point(8, 8)
        Me.lblStart1.Name = "lblStart1"
        Me.lblStart1.Size = New System.Drawing.Size(568, 72)
        Me.lblStart1.TabIndex = 0
        Me.lblStart1.Tag = "NOMULT"
        Me.lblStart1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tpKatego
        '
        Me.tpKatego.Controls.Add(Me.unPers4_7)
        Me.tpKatego.Controls.Add(Me.unPers4_6)
        Me.tpKatego.Controls.Add(Me.unPers4_5)
        Me.tpKatego.Controls.Add(Me.unPers4_1)
        Me.tpKatego.Controls.Add(Me.unPers4_2)
        Me.tpKatego.Controls.Add(Me.unPers4_3)
        Me.tpKatego.Controls.Add(Me.unPers4_4)
        Me.tpKatego.Controls.Add(Me.Label53)
        Me.tpKatego.Controls.Add(Me.unBett7)
        Me.tpKatego.Controls.Add(Me.unPers1_7)
        Me.tpKatego.Controls.Add(Me.unPers2_7)
        Me.tpKatego.Controls.Add(Me.unPers3_7)
        Me.tpKatego.Controls.Add(Me.tbKat7)
        Me.tpKatego.Controls.Add(Me.unBett6)
        Me.tpKatego.Controls.Add(Me.unPers1_6)
        Me.tpKatego.Controls.Add(Me.unPers2_6)
        Me.tpKatego.Controls.Add(Me.unPers3_6)
        Me.tpKatego.Controls.Add(Me.tbKat6)
        Me.tpKatego.Controls.Add(Me.unBett5)
        Me.tpKatego.Controls.Add(Me.unPers1_5)
        Me.tpKatego.Controls.Add(Me.unPers2_5)
        Me.tpKatego.Controls.Add(Me.unPers3_5)
        Me.tpKatego.Controls.Add(Me.tbKat5)
        Me.tpKatego.Controls.Add(Me.lblKattext4)
        Me.tpKatego.Controls.Add(Me.unBett1)
        Me.tpKatego.Controls.Add(Me.unBett2)
        Me.tpKatego.Controls.Add(Me.unBett3)
        Me.tpKatego.Controls.Add(Me.unBett4)
        Me.tpKatego.Controls.Add(Me.unPers1_1)
        Me.tpKatego.Controls.Add(Me.unPers1_2)
        Me.tpKatego.Controls.Add(Me.unPers1_3)
        Me.tpKatego.Controls.Add(Me.unPers1_4)
        Me.tpKatego.Controls.Add(Me.unPers2_1)
        Me.tpKatego.Controls.Add(Me.unPers2_2)
        Me.tpKatego.Controls.Add(Me.unPers2_3)
        Me.tpKatego.Controls.Add(Me.unPers2_4)
        Me.tpKatego.Controls.Add(Me.unPers3_1)
        Me.tpKatego.Controls.Add(Me.unPers3_2)
        Me.tpKatego.Controls.Add(Me.unPers3_3)
        Me.tpKatego.Controls.Add(Me.unPers3_4)
        Me.tpKatego.Controls.Add(Me.lblKattext3)
        Me.tpKatego.Controls.Add(Me.Label12)
        Me.tpKatego.Controls.Add(Me.lblKattext2)
        Me.tpKatego.Controls.Add(Me.lblKatText1)
        Me.tpKatego.Controls.Add(Me.tbKat4)
        Me.tpKatego.Controls.Add(Me.tbKat3)
        Me.tpKatego.Controls.Add(Me.tbKat2)
        Me.tpKatego.Controls.Add(Me.Label11)
        Me.tpKatego.Controls.Add(Me.Label16)
        Me.tpKatego.Controls.Add(Me.Label15)
        Me.tpKatego.Controls.Add(Me.Label9)
        Me.tpKatego.Controls.Add(Me.Label10)
        Me.tpKatego.Controls.Add(Me.tbKat1)
        Me.tpKatego.Location = New System.Drawing.Point(4, 22)
        Me.tpKatego.Name = "tpKatego"
        Me.tpKatego.Size = New System.Drawing.Size(580, 374)
        Me.tpKatego.TabIndex = 1
        Me.tpKatego.Text = "Kategorien"
        '
        'unPers4_7
        '
        Me.unPers4_7.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers4_7.FormatString = CType("currency", String)
        Me.unPers4_7.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers4_7.Location = New System.Drawing.Point(484, 336)
        Me.unPers4_7.MaxLength = 9
        Me.unPers4_7.Name = "unPers4_7"
        Me.unPers4_7.Size = New System.Drawing.Size(80, 20)
        Me.unPers4_7.TabIndex = 52
        Me.unPers4_7.Value = 0.0R
        '
        'unPers4_6
        '
        Me.unPers4_6.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers4_6.FormatString = CType("currency", String)
        Me.unPers4_6.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers4_6.Location = New System.Drawing.Point(484, 316)
        Me.unPers4_6.MaxLength = 9
        Me.unPers4_6.Name = "unPers4_6"
        Me.unPers4_6.Size = New System.Drawing.Size(80, 20)
        Me.unPers4_6.TabIndex = 46
        Me.unPers4_6.Value = 0.0R
        '
        'unPers4_5
        '
        Me.unPers4_5.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers4_5.FormatString = CType("currency", String)
        Me.unPers4_5.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers4_5.Location = New System.Drawing.Point(484, 296)
        Me.unPers4_5.MaxLength = 9
        Me.unPers4_5.Name = "unPers4_5"
        Me.unPers4_5.Size = New System.Drawing.Size(80, 20)
        Me.unPers4_5.TabIndex = 40
        Me.unPers4_5.Value = 0.0R
        '
        'unPers4_1
        '
        Me.unPers4_1.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers4_1.FormatString = CType("currency", String)
        Me.unPers4_1.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers4_1.Location = New System.Drawing.Point(484, 216)
        Me.unPers4_1.MaxLength = 9
        Me.unPers4_1.Name = "unPers4_1"
        Me.unPers4_1.Size = New System.Drawing.Size(80, 20)
        Me.unPers4_1.TabIndex = 16
        Me.unPers4_1.Value = 0.0R
        '
        'unPers4_2
        '
        Me.unPers4_2.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers4_2.FormatString = CType("currency", String)
        Me.unPers4_2.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers4_2.Location = New System.Drawing.Point(484, 236)
        Me.unPers4_2.MaxLength = 9
        Me.unPers4_2.Name = "unPers4_2"
        Me.unPers4_2.Size = New System.Drawing.Size(80, 20)
        Me.unPers4_2.TabIndex = 22
        Me.unPers4_2.Value = 0.0R
        '
        'unPers4_3
        '
        Me.unPers4_3.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers4_3.FormatString = CType("currency", String)
        Me.unPers4_3.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers4_3.Location = New System.Drawing.Point(484, 256)
        Me.unPers4_3.MaxLength = 9
        Me.unPers4_3.Name = "unPers4_3"
        Me.unPers4_3.Size = New System.Drawing.Size(80, 20)
        Me.unPers4_3.TabIndex = 28
        Me.unPers4_3.Value = 0.0R
        '
        'unPers4_4
        '
        Me.unPers4_4.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers4_4.FormatString = CType("currency", String)
        Me.unPers4_4.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers4_4.Location = New System.Drawing.Point(484, 276)
        Me.unPers4_4.MaxLength = 9
        Me.unPers4_4.Name = "unPers4_4"
        Me.unPers4_4.Size = New System.Drawing.Size(80, 20)
        Me.unPers4_4.TabIndex = 34
        Me.unPers4_4.Value = 0.0R
        '
        'Label53
        '
        Me.Label53.Location = New System.Drawing.Point(488, 196)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(88, 12)
        Me.Label53.TabIndex = 10
        Me.Label53.Text = "4 Personen"
        Me.Label53.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'unBett7
        '
        Me.unBett7.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unBett7.FormatString = Nothing
        Me.unBett7.Inputstyl = UniNum.UniNum.Inputstyls.Masken_eingabe
        Me.unBett7.Location = New System.Drawing.Point(152, 336)
        Me.unBett7.MaxLength = 1
        Me.unBett7.Name = "unBett7"
        Me.unBett7.Size = New System.Drawing.Size(44, 20)
        Me.unBett7.TabIndex = 48
        Me.unBett7.Value = 1.0R
        '
        'unPers1_7
        '
        Me.unPers1_7.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers1_7.FormatString = CType("currency", String)
        Me.unPers1_7.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers1_7.Location = New System.Drawing.Point(216, 336)
        Me.unPers1_7.MaxLength = 9
        Me.unPers1_7.Name = "unPers1_7"
        Me.unPers1_7.Size = New System.Drawing.Size(76, 20)
        Me.unPers1_7.TabIndex = 49
        Me.unPers1_7.Value = 0.0R
        '
        'unPers2_7
        '
        Me.unPers2_7.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers2_7.FormatString = CType("currency", String)
        Me.unPers2_7.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers2_7.Location = New System.Drawing.Point(304, 336)
        Me.unPers2_7.MaxLength = 9
        Me.unPers2_7.Name = "unPers2_7"
        Me.unPers2_7.Size = New System.Drawing.Size(76, 20)
        Me.unPers2_7.TabIndex = 50
        Me.unPers2_7.Value = 0.0R
        '
        'unPers3_7
        '
        Me.unPers3_7.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers3_7.FormatString = CType("currency", String)
        Me.unPers3_7.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers3_7.Location = New System.Drawing.Point(392, 336)
        Me.unPers3_7.MaxLength = 9
        Me.unPers3_7.Name = "unPers3_7"
        Me.unPers3_7.Size = New System.Drawing.Size(80, 20)
        Me.unPers3_7.TabIndex = 51
        Me.unPers3_7.Value = 0.0R
        '
        'tbKat7
        '
        Me.tbKat7.BackColor = System.Drawing.SystemColors.Window
        Me.tbKat7.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbKat7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbKat7.Location = New System.Drawing.Point(8, 336)
        Me.tbKat7.MaxLength = 8
        Me.tbKat7.Name = "tbKat7"
        Me.tbKat7.Size = New System.Drawing.Size(132, 20)
        Me.tbKat7.TabIndex = 47
        Me.tbKat7.Tag = "1;Categorys_ID;$"
        '
        'unBett6
        '
        Me.unBett6.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unBett6.FormatString = Nothing
        Me.unBett6.Inputstyl = UniNum.UniNum.Inputstyls.Masken_eingabe
        Me.unBett6.Location = New System.Drawing.Point(152, 316)
        Me.unBett6.MaxLength = 1
        Me.unBett6.Name = "unBett6"
        Me.unBett6.Size = New System.Drawing.Size(44, 20)
        Me.unBett6.TabIndex = 42
        Me.unBett6.Value = 1.0R
        '
        'unPers1_6
        '
        Me.unPers1_6.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers1_6.FormatString = CType("currency", String)
        Me.unPers1_6.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers1_6.Location = New System.Drawing.Point(216, 316)
        Me.unPers1_6.MaxLength = 9
        Me.unPers1_6.Name = "unPers1_6"
        Me.unPers1_6.Size = New System.Drawing.Size(76, 20)
        Me.unPers1_6.TabIndex = 43
        Me.unPers1_6.Value = 0.0R
        '
        'unPers2_6
        '
        Me.unPers2_6.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers2_6.FormatString = CType("currency", String)
        Me.unPers2_6.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers2_6.Location = New System.Drawing.Point(304, 316)
        Me.unPers2_6.MaxLength = 9
        Me.unPers2_6.Name = "unPers2_6"
        Me.unPers2_6.Size = New System.Drawing.Size(76, 20)
        Me.unPers2_6.TabIndex = 44
        Me.unPers2_6.Value = 0.0R
        '
        'unPers3_6
        '
        Me.unPers3_6.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers3_6.FormatString = CType("currency", String)
        Me.unPers3_6.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers3_6.Location = New System.Drawing.Point(392, 316)
        Me.unPers3_6.MaxLength = 9
        Me.unPers3_6.Name = "unPers3_6"
        Me.unPers3_6.Size = New System.Drawing.Size(80, 20)
        Me.unPers3_6.TabIndex = 45
        Me.unPers3_6.Value = 0.0R
        '
        'tbKat6
        '
        Me.tbKat6.BackColor = System.Drawing.SystemColors.Window
        Me.tbKat6.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbKat6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbKat6.Location = New System.Drawing.Point(8, 316)
        Me.tbKat6.MaxLength = 8
        Me.tbKat6.Name = "tbKat6"
        Me.tbKat6.Size = New System.Drawing.Size(132, 20)
        Me.tbKat6.TabIndex = 41
        Me.tbKat6.Tag = "1;Categorys_ID;$"
        '
        'unBett5
        '
        Me.unBett5.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unBett5.FormatString = Nothing
        Me.unBett5.Inputstyl = UniNum.UniNum.Inputstyls.Masken_eingabe
        Me.unBett5.Location = New System.Drawing.Point(152, 296)
        Me.unBett5.MaxLength = 1
        Me.unBett5.Name = "unBett5"
        Me.unBett5.Size = New System.Drawing.Size(44, 20)
        Me.unBett5.TabIndex = 36
        Me.unBett5.Value = 1.0R
        '
        'unPers1_5
        '
        Me.unPers1_5.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers1_5.FormatString = CType("currency", String)
        Me.unPers1_5.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers1_5.Location = New System.Drawing.Point(216, 296)
        Me.unPers1_5.MaxLength = 9
        Me.unPers1_5.Name = "unPers1_5"
        Me.unPers1_5.Size = New System.Drawing.Size(76, 20)
        Me.unPers1_5.TabIndex = 37
        Me.unPers1_5.Value = 0.0R
        '
        'unPers2_5
        '
        Me.unPers2_5.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers2_5.FormatString = CType("currency", String)
        Me.unPers2_5.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers2_5.Location = New System.Drawing.Point(304, 296)
        Me.unPers2_5.MaxLength = 9
        Me.unPers2_5.Name = "unPers2_5"
        Me.unPers2_5.Size = New System.Drawing.Size(76, 20)
        Me.unPers2_5.TabIndex = 38
        Me.unPers2_5.Value = 0.0R
        '
        'unPers3_5
        '
        Me.unPers3_5.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers3_5.FormatString = CType("currency", String)
        Me.unPers3_5.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers3_5.Location = New System.Drawing.Point(392, 296)
        Me.unPers3_5.MaxLength = 9
        Me.unPers3_5.Name = "unPers3_5"
        Me.unPers3_5.Size = New System.Drawing.Size(80, 20)
        Me.unPers3_5.TabIndex = 39
        Me.unPers3_5.Value = 0.0R
        '
        'tbKat5
        '
        Me.tbKat5.BackColor = System.Drawing.SystemColors.Window
        Me.tbKat5.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbKat5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbKat5.Location = New System.Drawing.Point(8, 296)
        Me.tbKat5.MaxLength = 8
        Me.tbKat5.Name = "tbKat5"
        Me.tbKat5.Size = New System.Drawing.Size(132, 20)
        Me.tbKat5.TabIndex = 35
        Me.tbKat5.Tag = "1;Categorys_ID;$"
        '
        'lblKattext4
        '
        Me.lblKattext4.Location = New System.Drawing.Point(8, 136)
        Me.lblKattext4.Name = "lblKattext4"
        Me.lblKattext4.Size = New System.Drawing.Size(568, 32)
        Me.lblKattext4.TabIndex = 3
        Me.lblKattext4.Tag = "NOMULT"
        '
        'unBett1
        '
        Me.unBett1.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unBett1.FormatString = Nothing
        Me.unBett1.Inputstyl = UniNum.UniNum.Inputstyls.Masken_eingabe
        Me.unBett1.Location = New System.Drawing.Point(152, 216)
        Me.unBett1.MaxLength = 1
        Me.unBett1.Name = "unBett1"
        Me.unBett1.Size = New System.Drawing.Size(44, 20)
        Me.unBett1.TabIndex = 12
        Me.unBett1.Value = 1.0R
        '
        'unBett2
        '
        Me.unBett2.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unBett2.FormatString = Nothing
        Me.unBett2.Inputstyl = UniNum.UniNum.Inputstyls.Masken_eingabe
        Me.unBett2.Location = New System.Drawing.Point(152, 236)
        Me.unBett2.MaxLength = 1
        Me.unBett2.Name = "unBett2"
        Me.unBett2.Size = New System.Drawing.Size(44, 20)
        Me.unBett2.TabIndex = 18
        Me.unBett2.Value = 1.0R
        '
        'unBett3
        '
        Me.unBett3.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unBett3.FormatString = Nothing
        Me.unBett3.Inputstyl = UniNum.UniNum.Inputstyls.Masken_eingabe
        Me.unBett3.Location = New System.Drawing.Point(152, 256)
        Me.unBett3.MaxLength = 1
        Me.unBett3.Name = "unBett3"
        Me.unBett3.Size = New System.Drawing.Size(44, 20)
        Me.unBett3.TabIndex = 24
        Me.unBett3.Value = 1.0R
        '
        'unBett4
        '
        Me.unBett4.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unBett4.FormatString = Nothing
        Me.unBett4.Inputstyl = UniNum.UniNum.Inputstyls.Masken_eingabe
        Me.unBett4.Location = New System.Drawing.Point(152, 276)
        Me.unBett4.MaxLength = 1
        Me.unBett4.Name = "unBett4"
        Me.unBett4.Size = New System.Drawing.Size(44, 20)
        Me.unBett4.TabIndex = 30
        Me.unBett4.Value = 1.0R
        '
        'unPers1_1
        '
        Me.unPers1_1.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers1_1.FormatString = CType("currency", String)
        Me.unPers1_1.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers1_1.Location = New System.Drawing.Point(216, 216)
        Me.unPers1_1.MaxLength = 9
        Me.unPers1_1.Name = "unPers1_1"
        Me.unPers1_1.Size = New System.Drawing.Size(76, 20)
        Me.unPers1_1.TabIndex = 13
        Me.unPers1_1.Value = 0.0R
        '
        'unPers1_2
        '
        Me.unPers1_2.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers1_2.FormatString = CType("currency", String)
        Me.unPers1_2.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers1_2.Location = New System.Drawing.Point(216, 236)
        Me.unPers1_2.MaxLength = 9
        Me.unPers1_2.Name = "unPers1_2"
        Me.unPers1_2.Size = New System.Drawing.Size(76, 20)
        Me.unPers1_2.TabIndex = 19
        Me.unPers1_2.Value = 0.0R
        '
        'unPers1_3
        '
        Me.unPers1_3.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers1_3.FormatString = CType("currency", String)
        Me.unPers1_3.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers1_3.Location = New System.Drawing.Point(216, 256)
        Me.unPers1_3.MaxLength = 9
        Me.unPers1_3.Name = "unPers1_3"
        Me.unPers1_3.Size = New System.Drawing.Size(76, 20)
        Me.unPers1_3.TabIndex = 25
        Me.unPers1_3.Value = 0.0R
        '
        'unPers1_4
        '
        Me.unPers1_4.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers1_4.FormatString = CType("currency", String)
        Me.unPers1_4.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers1_4.Location = New System.Drawing.Point(216, 276)
        Me.unPers1_4.MaxLength = 9
        Me.unPers1_4.Name = "unPers1_4"
        Me.unPers1_4.Size = New System.Drawing.Size(76, 20)
        Me.unPers1_4.TabIndex = 31
        Me.unPers1_4.Value = 0.0R
        '
        'unPers2_1
        '
        Me.unPers2_1.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers2_1.FormatString = CType("currency", String)
        Me.unPers2_1.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers2_1.Location = New System.Drawing.Point(304, 216)
        Me.unPers2_1.MaxLength = 9
        Me.unPers2_1.Name = "unPers2_1"
        Me.unPers2_1.Size = New System.Drawing.Size(76, 20)
        Me.unPers2_1.TabIndex = 14
        Me.unPers2_1.Value = 0.0R
        '
        'unPers2_2
        '
        Me.unPers2_2.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers2_2.FormatString = CType("currency", String)
        Me.unPers2_2.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers2_2.Location = New System.Drawing.Point(304, 236)
        Me.unPers2_2.MaxLength = 9
        Me.unPers2_2.Name = "unPers2_2"
        Me.unPers2_2.Size = New System.Drawing.Size(76, 20)
        Me.unPers2_2.TabIndex = 20
        Me.unPers2_2.Value = 0.0R
        '
        'unPers2_3
        '
        Me.unPers2_3.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers2_3.FormatString = CType("currency", String)
        Me.unPers2_3.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers2_3.Location = New System.Drawing.Point(304, 256)
        Me.unPers2_3.MaxLength = 9
        Me.unPers2_3.Name = "unPers2_3"
        Me.unPers2_3.Size = New System.Drawing.Size(76, 20)
        Me.unPers2_3.TabIndex = 26
        Me.unPers2_3.Value = 0.0R
        '
        'unPers2_4
        '
        Me.unPers2_4.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers2_4.FormatString = CType("currency", String)
        Me.unPers2_4.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers2_4.Location = New System.Drawing.Point(304, 276)
        Me.unPers2_4.MaxLength = 9
        Me.unPers2_4.Name = "unPers2_4"
        Me.unPers2_4.Size = New System.Drawing.Size(76, 20)
        Me.unPers2_4.TabIndex = 32
        Me.unPers2_4.Value = 0.0R
        '
        'unPers3_1
        '
        Me.unPers3_1.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers3_1.FormatString = CType("currency", String)
        Me.unPers3_1.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers3_1.Location = New System.Drawing.Point(392, 216)
        Me.unPers3_1.MaxLength = 9
        Me.unPers3_1.Name = "unPers3_1"
        Me.unPers3_1.Size = New System.Drawing.Size(80, 20)
        Me.unPers3_1.TabIndex = 15
        Me.unPers3_1.Value = 0.0R
        '
        'unPers3_2
        '
        Me.unPers3_2.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers3_2.FormatString = CType("currency", String)
        Me.unPers3_2.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers3_2.Location = New System.Drawing.Point(392, 236)
        Me.unPers3_2.MaxLength = 9
        Me.unPers3_2.Name = "unPers3_2"
        Me.unPers3_2.Size = New System.Drawing.Size(80, 20)
        Me.unPers3_2.TabIndex = 21
        Me.unPers3_2.Value = 0.0R
        '
        'unPers3_3
        '
        Me.unPers3_3.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers3_3.FormatString = CType("currency", String)
        Me.unPers3_3.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers3_3.Location = New System.Drawing.Point(392, 256)
        Me.unPers3_3.MaxLength = 9
        Me.unPers3_3.Name = "unPers3_3"
        Me.unPers3_3.Size = New System.Drawing.Size(80, 20)
        Me.unPers3_3.TabIndex = 27
        Me.unPers3_3.Value = 0.0R
        '
        'unPers3_4
        '
        Me.unPers3_4.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unPers3_4.FormatString = CType("currency", String)
        Me.unPers3_4.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unPers3_4.Location = New System.Drawing.Point(392, 276)
        Me.unPers3_4.MaxLength = 9
        Me.unPers3_4.Name = "unPers3_4"
        Me.unPers3_4.Size = New System.Drawing.Size(80, 20)
        Me.unPers3_4.TabIndex = 33
        Me.unPers3_4.Value = 0.0R
        '
        'lblKattext3
        '
        Me.lblKattext3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKattext3.Location = New System.Drawing.Point(8, 92)
        Me.lblKattext3.Name = "lblKattext3"
        Me.lblKattext3.Size = New System.Drawing.Size(568, 40)
        Me.lblKattext3.TabIndex = 2
        Me.lblKattext3.Tag = "NOMULT"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(396, 196)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 12)
        Me.Label12.TabIndex = 9
        Me.Label12.Text = "3 Personen"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblKattext2
        '
        Me.lblKattext2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKattext2.Location = New System.Drawing.Point(8, 48)
        Me.lblKattext2.Name = "lblKattext2"
        Me.lblKattext2.Size = New System.Drawing.Size(568, 40)
        Me.lblKattext2.TabIndex = 1
        Me.lblKattext2.Tag = "NOMULT"
        '
        'lblKatText1
        '
        Me.lblKatText1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKatText1.Location = New System.Drawing.Point(8, 4)
        Me.lblKatText1.Name = "lblKatText1"
        Me.lblKatText1.Size = New System.Drawing.Size(568, 40)
        Me.lblKatText1.TabIndex = 0
        Me.lblKatText1.Tag = "NOMULT"
        '
        'tbKat4
        '
        Me.tbKat4.BackColor = System.Drawing.SystemColors.Window
        Me.tbKat4.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbKat4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbKat4.Location = New System.Drawing.Point(8, 276)
        Me.tbKat4.MaxLength = 8
        Me.tbKat4.Name = "tbKat4"
        Me.tbKat4.Size = New System.Drawing.Size(132, 20)
        Me.tbKat4.TabIndex = 29
        Me.tbKat4.Tag = "1;Categorys_ID;$"
        '
        'tbKat3
        '
        Me.tbKat3.BackColor = System.Drawing.SystemColors.Window
        Me.tbKat3.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbKat3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbKat3.Location = New System.Drawing.Point(8, 256)
        Me.tbKat3.MaxLength = 8
        Me.tbKat3.Name = "tbKat3"
        Me.tbKat3.Size = New System.Drawing.Size(132, 20)
        Me.tbKat3.TabIndex = 23
        Me.tbKat3.Tag = "1;Categorys_ID;$"
        '
        'tbKat2
        '
        Me.tbKat2.BackColor = System.Drawing.SystemColors.Window
        Me.tbKat2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbKat2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbKat2.Location = New System.Drawing.Point(8, 236)
        Me.tbKat2.MaxLength = 8
        Me.tbKat2.Name = "tbKat2"
        Me.tbKat2.Size = New System.Drawing.Size(132, 20)
        Me.tbKat2.TabIndex = 17
        Me.tbKat2.Tag = "1;Categorys_ID;$"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(308, 196)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 12)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "2 Personen"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(220, 196)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(88, 12)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "1. Person"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(220, 176)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(356, 16)
        Me.Label15.TabIndex = 6
        Me.Label15.Text = "Normalpreis bei Belegung mit:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(152, 176)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 16)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Betten"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Blue
        Me.Label10.Location = New System.Drawing.Point(4, 172)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(144, 32)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "Kategorie-Kennung "
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'tbKat1
        '
        Me.tbKat1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tbKat1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbKat1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbKat1.Location = New System.Drawing.Point(8, 216)
        Me.tbKat1.MaxLength = 8
        Me.tbKat1.Name = "tbKat1"
        Me.tbKat1.Size = New System.Drawing.Size(132, 20)
        Me.tbKat1.TabIndex = 11
        Me.tbKat1.Tag = "1;Categorys_ID;$"
        '
        'tpFirma
        '
        Me.tpFirma.Controls.Add(Me.cbNummernkeis)
        Me.tpFirma.Controls.Add(Me.lblPrivatRechnung)
        Me.tpFirma.Controls.Add(Me.txtRechNr1)
        Me.tpFirma.Controls.Add(Me.Label52)
        Me.tpFirma.Controls.Add(Me.txtMeldeNr)
        Me.tpFirma.Controls.Add(Me.Label51)
        Me.tpFirma.Controls.Add(Me.txtBestNr)
        Me.tpFirma.Controls.Add(Me.lblRechnung)
        Me.tpFirma.Controls.Add(Me.txtRechNr)
        Me.tpFirma.Controls.Add(Me.Label49)
        Me.tpFirma.Controls.Add(Me.Label47)
        Me.tpFirma.Controls.Add(Me.tbFaxFirma)
        Me.tpFirma.Controls.Add(Me.tbTelefonFirma)
        Me.tpFirma.Controls.Add(Me.Label28)
        Me.tpFirma.Controls.Add(Me.lblLizenz)
        Me.tpFirma.Controls.Add(Me.GroupBox1)
        Me.tpFirma.Controls.Add(Me.lblFirenText)
        Me.tpFirma.Controls.Add(Me.tbFirma)
        Me.tpFirma.Controls.Add(Me.Label2)
        Me.tpFirma.Location = New System.Drawing.Point(4, 22)
        Me.tpFirma.Name = "tpFirma"
        Me.tpFirma.Size = New System.Drawing.Size(580, 374)
        Me.tpFirma.TabIndex = 4
        Me.tpFirma.Text = "Firmendaten"
        '
        'cbNummernkeis
        '
        Me.cbNummernkeis.Location = New System.Drawing.Point(152, 308)
        Me.cbNummernkeis.Name = "cbNummernkeis"
        Me.cbNummernkeis.Size = New System.Drawing.Size(420, 16)
        Me.cbNummernkeis.TabIndex = 18
        Me.cbNummernkeis.Text = "Mit getrennten Rechnungs Nr. für Firmen- und Privatgäste arbeiten."
        '
        'lblPrivatRechnung
        '
        Me.lblPrivatRechnung.Location = New System.Drawing.Point(156, 332)
        Me.lblPrivatRechnung.Name = "lblPrivatRechnung"
        Me.lblPrivatRechnung.Size = New System.Drawing.Size(136, 16)
        Me.lblPrivatRechnung.TabIndex = 16
        Me.lblPrivatRechnung.Text = "Privatrechnung"
        Me.lblPrivatRechnung.Visible = False
        '
        'txtRechNr1
        '
        Me.txtRechNr1.Location = New System.Drawing.Point(156, 348)
        Me.txtRechNr1.MaxLength = 5
        Me.txtRechNr1.Name = "txtRechNr1"
        Me.txtRechNr1.Size = New System.Drawing.Size(52, 20)
        Me.txtRechNr1.TabIndex = 17
        Me.txtRechNr1.Text = "1"
        Me.txtRechNr1.Visible = False
        '
        'Label52
        '
        Me.Label52.Location = New System.Drawing.Point(436, 332)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(140, 16)
        Me.Label52.TabIndex = 12
        Me.Label52.Text = "Meldeschein"
        '
        'txtMeldeNr
        '
        Me.txtMeldeNr.Location = New System.Drawing.Point(436, 348)
        Me.txtMeldeNr.MaxLength = 5
        Me.txtMeldeNr.Name = "txtMeldeNr"
        Me.txtMeldeNr.Size = New System.Drawing.Size(88, 20)
        Me.txtMeldeNr.TabIndex = 15
        Me.txtMeldeNr.Text = "1"
        '
        'Label51
        '
        Me.Label51.Location = New System.Drawing.Point(296, 332)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(132, 16)
        Me.Label51.TabIndex = 11
        Me.Label51.Text = "Bestätigung"
        '
        'txtBestNr
        '
        Me.txtBestNr.Location = New System.Drawing.Point(296, 348)
        Me.txtBestNr.MaxLength = 5
        Me.txtBestNr.Name = "txtBestNr"
        Me.txtBestNr.Size = New System.Drawing.Size(88, 20)
        Me.txtBestNr.TabIndex = 14
        Me.txtBestNr.Text = "1"
        '
        'lblRechnung
        '
        Me.lblRechnung.Location = New System.Drawing.Point(16, 332)
        Me.lblRechnung.Name = "lblRechnung"
        Me.lblRechnung.Size = New System.Drawing.Size(136, 16)
        Me.lblRechnung.TabIndex = 10
        Me.lblRechnung.Text = "Rechnung"
        '
        'txtRechNr
        '
        Me.txtRechNr.Location = New System.Drawing.Point(16, 348)
        Me.txtRechNr.MaxLength = 5
        Me.txtRechNr.Name = "txtRechNr"
        Me.txtRechNr.Size = New System.Drawing.Size(56, 20)
        Me.txtRechNr.TabIndex = 13
        Me.txtRechNr.Text = "1"
        '
        'Label49
        '
        Me.Label49.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.Location = New System.Drawing.Point(16, 308)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(128, 20)
        Me.Label49.TabIndex = 9
        Me.Label49.Text = "Startnummern für:"
        Me.Label49.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(300, 284)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(68, 16)
        Me.Label47.TabIndex = 7
        Me.Label47.Text = "Fax"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbFaxFirma
        '
        Me.tbFaxFirma.Location = New System.Drawing.Point(376, 280)
        Me.tbFaxFirma.MaxLength = 50
        Me.tbFaxFirma.Name = "tbFaxFirma"
        Me.tbFaxFirma.Size = New System.Drawing.Size(176, 20)
        Me.tbFaxFirma.TabIndex = 8
        '
        'tbTelefonFirma
        '
        Me.tbTelefonFirma.Location = New System.Drawing.Point(124, 280)
        Me.tbTelefonFirma.MaxLength = 50
        Me.tbTelefonFirma.Name = "tbTelefonFirma"
        Me.tbTelefonFirma.Size = New System.Drawing.Size(168, 20)
        Me.tbTelefonFirma.TabIndex = 6
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(20, 284)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(100, 16)
        Me.Label28.TabIndex = 5
        Me.Label28.Text = "Telefon"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLizenz
        '
        Me.lblLizenz.Location = New System.Drawing.Point(4, 64)
        Me.lblLizenz.Name = "lblLizenz"
        Me.lblLizenz.Size = New System.Drawing.Size(568, 44)
        Me.lblLizenz.TabIndex = 3
        Me.lblLizenz.Tag = "NOMULT"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Salmon
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.tbEmailFirma)
        Me.GroupBox1.Controls.Add(Me.lblLandKurz)
        Me.GroupBox1.Controls.Add(Me.lblNationKurz)
        Me.GroupBox1.Controls.Add(Me.combLand)
        Me.GroupBox1.Controls.Add(Me.combNation)
        Me.GroupBox1.Controls.Add(Me.Label46)
        Me.GroupBox1.Controls.Add(Me.Label31)
        Me.GroupBox1.Controls.Add(Me.tbOrt)
        Me.GroupBox1.Controls.Add(Me.tbPlz)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.tbStrasse)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.tbZusatz)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.tbFirmenname)
        Me.GroupBox1.Location = New System.Drawing.Point(28, 112)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(528, 168)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "WICHTIG für spätere Lizenzierung !"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(16, 144)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(148, 16)
        Me.Label13.TabIndex = 14
        Me.Label13.Text = "E-Mail"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbEmailFirma
        '
        Me.tbEmailFirma.CharacterCasing = System.Windows.Forms.CharacterCasing.Lower
        Me.tbEmailFirma.Location = New System.Drawing.Point(168, 140)
        Me.tbEmailFirma.MaxLength = 100
        Me.tbEmailFirma.Name = "tbEmailFirma"
        Me.tbEmailFirma.Size = New System.Drawing.Size(280, 20)
        Me.tbEmailFirma.TabIndex = 15
        '
        'lblLandKurz
        '
        Me.lblLandKurz.Location = New System.Drawing.Point(492, 104)
        Me.lblLandKurz.Name = "lblLandKurz"
        Me.lblLandKurz.Size = New System.Drawing.Size(24, 16)
        Me.lblLandKurz.TabIndex = 10
        Me.lblLandKurz.Tag = "NOMULT"
        Me.lblLandKurz.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNationKurz
        '
        Me.lblNationKurz.Location = New System.Drawing.Point(320, 104)
        Me.lblNationKurz.Name = "lblNationKurz"
        Me.lblNationKurz.Size = New System.Drawing.Size(24, 16)
        Me.lblNationKurz.TabIndex = 8
        Me.lblNationKurz.Tag = "NOMULT"
        Me.lblNationKurz.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'combLand
        '
        Me.combLand.Location = New System.Drawing.Point(344, 100)
        Me.combLand.MaxLength = 50
        Me.combLand.Name = "combLand"
        Me.combLand.Size = New System.Drawing.Size(148, 21)
        Me.combLand.TabIndex = 9
        Me.combLand.Tag = ""
        '
        'combNation
        '
        Me.combNation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combNation.Location = New System.Drawing.Point(168, 100)
        Me.combNation.MaxLength = 50
        Me.combNation.Name = "combNation"
        Me.combNation.Size = New System.Drawing.Size(148, 21)
        Me.combNation.TabIndex = 7
        Me.combNation.Tag = ""
        '
        'Label46
        '
        Me.Label46.Location = New System.Drawing.Point(8, 104)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(156, 16)
        Me.Label46.TabIndex = 6
        Me.Label46.Text = "Nation / Bundesland"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(8, 124)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(156, 16)
        Me.Label31.TabIndex = 11
        Me.Label31.Text = "PLZ / Ort"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbOrt
        '
        Me.tbOrt.Location = New System.Drawing.Point(244, 120)
        Me.tbOrt.MaxLength = 50
        Me.tbOrt.Name = "tbOrt"
        Me.tbOrt.Size = New System.Drawing.Size(272, 20)
        Me.tbOrt.TabIndex = 13
        Me.tbOrt.Tag = "0;Ort;$"
        '
        'tbPlz
        '
        Me.tbPlz.Location = New System.Drawing.Point(168, 120)
        Me.tbPlz.MaxLength = 10
        Me.tbPlz.Name = "tbPlz"
        Me.tbPlz.Size = New System.Drawing.Size(76, 20)
        Me.tbPlz.TabIndex = 12
        Me.tbPlz.Tag = "0;PLZ;$"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 64)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(156, 16)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Strasse"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbStrasse
        '
        Me.tbStrasse.Location = New System.Drawing.Point(168, 60)
        Me.tbStrasse.MaxLength = 200
        Me.tbStrasse.Multiline = True
        Me.tbStrasse.Name = "tbStrasse"
        Me.tbStrasse.Size = New System.Drawing.Size(348, 40)
        Me.tbStrasse.TabIndex = 5
        Me.tbStrasse.Tag = "0;StrasseNr;$"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 44)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(156, 16)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Name 2"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbZusatz
        '
        Me.tbZusatz.Location = New System.Drawing.Point(168, 40)
        Me.tbZusatz.MaxLength = 50
        Me.tbZusatz.Name = "tbZusatz"
        Me.tbZusatz.Size = New System.Drawing.Size(348, 20)
        Me.tbZusatz.TabIndex = 3
        Me.tbZusatz.Tag = "0;Name2;$"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(156, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Name 1"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbFirmenname
        '
        Me.tbFirmenname.Location = New System.Drawing.Point(168, 20)
        Me.tbFirmenname.MaxLength = 50
        Me.tbFirmenname.Name = "tbFirmenname"
        Me.tbFirmenname.Size = New System.Drawing.Size(348, 20)
        Me.tbFirmenname.TabIndex = 1
        Me.tbFirmenname.Tag = "0;Name1;$"
        '
        'lblFirenText
        '
        Me.lblFirenText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFirenText.Location = New System.Drawing.Point(4, 4)
        Me.lblFirenText.Name = "lblFirenText"
        Me.lblFirenText.Size = New System.Drawing.Size(572, 32)
        Me.lblFirenText.TabIndex = 0
        Me.lblFirenText.Tag = "NOMULT"
        '
        'tbFirma
        '
        Me.tbFirma.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tbFirma.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbFirma.Location = New System.Drawing.Point(260, 40)
        Me.tbFirma.MaxLength = 20
        Me.tbFirma.Name = "tbFirma"
        Me.tbFirma.Size = New System.Drawing.Size(144, 20)
        Me.tbFirma.TabIndex = 2
        Me.tbFirma.Tag = "1;Companys_ID;$"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(4, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(252, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Kurzzeichen der Firma"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tpMwst
        '
        Me.tpMwst.Controls.Add(Me.cbDoppelterSteuersatz)
        Me.tpMwst.Controls.Add(Me.pnlZusatz)
        Me.tpMwst.Controls.Add(Me.GroupBox2)
        Me.tpMwst.Controls.Add(Me.Label37)
        Me.tpMwst.Controls.Add(Me.unMwst5)
        Me.tpMwst.Controls.Add(Me.Label35)
        Me.tpMwst.Controls.Add(Me.Label36)
        Me.tpMwst.Controls.Add(Me.unMwst4)
        Me.tpMwst.Controls.Add(Me.Label33)
        Me.tpMwst.Controls.Add(Me.Label34)
        Me.tpMwst.Controls.Add(Me.unMwst3)
        Me.tpMwst.Controls.Add(Me.Label27)
        Me.tpMwst.Controls.Add(Me.Label32)
        Me.tpMwst.Controls.Add(Me.tbSteuerNr)
        Me.tpMwst.Controls.Add(Me.tbSteuerID)
        Me.tpMwst.Controls.Add(Me.Label45)
        Me.tpMwst.Controls.Add(Me.Label44)
        Me.tpMwst.Controls.Add(Me.unMwst2)
        Me.tpMwst.Controls.Add(Me.Label26)
        Me.tpMwst.Controls.Add(Me.Label25)
        Me.tpMwst.Controls.Add(Me.unMwSt1)
        Me.tpMwst.Controls.Add(Me.Label22)
        Me.tpMwst.Controls.Add(Me.Label21)
        Me.tpMwst.Location = New System.Drawing.Point(4, 22)
        Me.tpMwst.Name = "tpMwst"
        Me.tpMwst.Size = New System.Drawing.Size(580, 374)
        Me.tpMwst.TabIndex = 5
        Me.tpMwst.Text = "Mehrwert Steuer"
        '
        'cbDoppelterSteuersatz
        '
        Me.cbDoppelterSteuersatz.Location = New System.Drawing.Point(12, 156)
        Me.cbDoppelterSteuersatz.Name = "cbDoppelterSteuersatz"
        Me.cbDoppelterSteuersatz.Size = New System.Drawing.Size(560, 20)
        Me.cbDoppelterSteuersatz.TabIndex = 22
        Me.cbDoppelterSteuersatz.Text = "Für einige oder alle Artikel gibt es doppelte Steuersätze."
        '
        'pnlZusatz
        '
        Me.pnlZusatz.Controls.Add(Me.lblZusatz5)
        Me.pnlZusatz.Controls.Add(Me.lblZusatz4)
        Me.pnlZusatz.Controls.Add(Me.lblZusatz3)
        Me.pnlZusatz.Controls.Add(Me.lblZusatz2)
        Me.pnlZusatz.Controls.Add(Me.lblZusatz1)
        Me.pnlZusatz.Controls.Add(Me.Label48)
        Me.pnlZusatz.Controls.Add(Me.Zusatz5)
        Me.pnlZusatz.Controls.Add(Me.Zusatz4)
        Me.pnlZusatz.Controls.Add(Me.Zusatz3)
        Me.pnlZusatz.Controls.Add(Me.Zusatz2)
        Me.pnlZusatz.Controls.Add(Me.Zusatz1)
        Me.pnlZusatz.Controls.Add(Me.Label43)
        Me.pnlZusatz.Controls.Add(Me.Label42)
        Me.pnlZusatz.Controls.Add(Me.tbVatName5)
        Me.pnlZusatz.Controls.Add(Me.Label41)
        Me.pnlZusatz.Controls.Add(Me.tbVatName4)
        Me.pnlZusatz.Controls.Add(Me.Label40)
        Me.pnlZusatz.Controls.Add(Me.tbVatName3)
        Me.pnlZusatz.Controls.Add(Me.Label39)
        Me.pnlZusatz.Controls.Add(Me.tbVatName2)
        Me.pnlZusatz.Controls.Add(Me.Label38)
        Me.pnlZusatz.Controls.Add(Me.tbVatName1)
        Me.pnlZusatz.Location = New System.Drawing.Point(212, 176)
        Me.pnlZusatz.Name = "pnlZusatz"
        Me.pnlZusatz.Size = New System.Drawing.Size(360, 184)
        Me.pnlZusatz.TabIndex = 6
        '
        'lblZusatz5
        '
        Me.lblZusatz5.Location = New System.Drawing.Point(260, 160)
        Me.lblZusatz5.Name = "lblZusatz5"
        Me.lblZusatz5.Size = New System.Drawing.Size(48, 16)
        Me.lblZusatz5.TabIndex = 21
        Me.lblZusatz5.Text = "Nein"
        '
        'lblZusatz4
        '
        Me.lblZusatz4.Location = New System.Drawing.Point(260, 136)
        Me.lblZusatz4.Name = "lblZusatz4"
        Me.lblZusatz4.Size = New System.Drawing.Size(48, 16)
        Me.lblZusatz4.TabIndex = 17
        Me.lblZusatz4.Text = "Nein"
        '
        'lblZusatz3
        '
        Me.lblZusatz3.Location = New System.Drawing.Point(260, 112)
        Me.lblZusatz3.Name = "lblZusatz3"
        Me.lblZusatz3.Size = New System.Drawing.Size(48, 16)
        Me.lblZusatz3.TabIndex = 13
        Me.lblZusatz3.Text = "Nein"
        '
        'lblZusatz2
        '
        Me.lblZusatz2.Location = New System.Drawing.Point(260, 88)
        Me.lblZusatz2.Name = "lblZusatz2"
        Me.lblZusatz2.Size = New System.Drawing.Size(48, 16)
        Me.lblZusatz2.TabIndex = 9
        Me.lblZusatz2.Text = "Nein"
        '
        'lblZusatz1
        '
        Me.lblZusatz1.Location = New System.Drawing.Point(260, 64)
        Me.lblZusatz1.Name = "lblZusatz1"
        Me.lblZusatz1.Size = New System.Drawing.Size(48, 16)
        Me.lblZusatz1.TabIndex = 5
        Me.lblZusatz1.Text = "Nein"
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(8, 4)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(204, 52)
        Me.Label48.TabIndex = 0
        Me.Label48.Text = "Sie können den Steuersätzen einen Namen geben. Der Name kann bei der Rechnungen" & _
            " mit gedruckt werden."
        '
        'Zusatz5
        '
        Me.Zusatz5.Location = New System.Drawing.Point(236, 160)
        Me.Zusatz5.Name = "Zusatz5"
        Me.Zusatz5.Size = New System.Drawing.Size(16, 16)
        Me.Zusatz5.TabIndex = 20
        Me.Zusatz5.Tag = ""
        '
        'Zusatz4
        '
        Me.Zusatz4.Location = New System.Drawing.Point(236, 136)
        Me.Zusatz4.Name = "Zusatz4"
        Me.Zusatz4.Size = New System.Drawing.Size(16, 16)
        Me.Zusatz4.TabIndex = 16
        Me.Zusatz4.Tag = ""
        '
        'Zusatz3
        '
        Me.Zusatz3.Location = New System.Drawing.Point(236, 112)
        Me.Zusatz3.Name = "Zusatz3"
        Me.Zusatz3.Size = New System.Drawing.Size(16, 16)
        Me.Zusatz3.TabIndex = 12
        Me.Zusatz3.Tag = ""
        '
        'Zusatz2
        '
        Me.Zusatz2.Location = New System.Drawing.Point(236, 88)
        Me.Zusatz2.Name = "Zusatz2"
        Me.Zusatz2.Size = New System.Drawing.Size(16, 16)
        Me.Zusatz2.TabIndex = 8
        Me.Zusatz2.Tag = ""
        '
        'Zusatz1
        '
        Me.Zusatz1.Location = New System.Drawing.Point(236, 64)
        Me.Zusatz1.Name = "Zusatz1"
        Me.Zusatz1.Size = New System.Drawing.Size(16, 16)
        Me.Zusatz1.TabIndex = 4
        Me.Zusatz1.Tag = ""
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(224, 4)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(128, 52)
        Me.Label43.TabIndex = 1
        Me.Label43.Text = "Ist der Steuersatz eine Zusatzsteuer?"
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(8, 160)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(72, 16)
        Me.Label42.TabIndex = 18
        Me.Label42.Text = "Name 5"
        '
        'tbVatName5
        '
        Me.tbVatName5.Location = New System.Drawing.Point(84, 156)
        Me.tbVatName5.MaxLength = 20
        Me.tbVatName5.Name = "tbVatName5"
        Me.tbVatName5.Size = New System.Drawing.Size(104, 20)
        Me.tbVatName5.TabIndex = 19
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(8, 136)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(72, 16)
        Me.Label41.TabIndex = 14
        Me.Label41.Text = "Name 4"
        '
        'tbVatName4
        '
        Me.tbVatName4.Location = New System.Drawing.Point(84, 132)
        Me.tbVatName4.MaxLength = 20
        Me.tbVatName4.Name = "tbVatName4"
        Me.tbVatName4.Size = New System.Drawing.Size(104, 20)
        Me.tbVatName4.TabIndex = 15
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(8, 112)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(72, 16)
        Me.Label40.TabIndex = 10
        Me.Label40.Text = "Name 3"
        '
        'tbVatName3
        '
        Me.tbVatName3.Location = New System.Drawing.Point(84, 108)
        Me.tbVatName3.MaxLength = 20
        Me.tbVatName3.Name = "tbVatName3"
        Me.tbVatName3.Size = New System.Drawing.Size(104, 20)
        Me.tbVatName3.TabIndex = 11
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(8, 88)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(72, 16)
        Me.Label39.TabIndex = 6
        Me.Label39.Text = "Name 2"
        '
        'tbVatName2
        '
        Me.tbVatName2.Location = New System.Drawing.Point(84, 84)
        Me.tbVatName2.MaxLength = 20
        Me.tbVatName2.Name = "tbVatName2"
        Me.tbVatName2.Size = New System.Drawing.Size(104, 20)
        Me.tbVatName2.TabIndex = 7
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(8, 64)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(72, 16)
        Me.Label38.TabIndex = 2
        Me.Label38.Text = "Name 1"
        '
        'tbVatName1
        '
        Me.tbVatName1.Location = New System.Drawing.Point(84, 60)
        Me.tbVatName1.MaxLength = 20
        Me.tbVatName1.Name = "tbVatName1"
        Me.tbVatName1.Size = New System.Drawing.Size(104, 20)
        Me.tbVatName1.TabIndex = 3
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbBrutto)
        Me.GroupBox2.Controls.Add(Me.RadioButton1)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(572, 68)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Berechnungsweise der Steuer"
        '
        'rbBrutto
        '
        Me.rbBrutto.Checked = True
        Me.rbBrutto.Location = New System.Drawing.Point(12, 44)
        Me.rbBrutto.Name = "rbBrutto"
        Me.rbBrutto.Size = New System.Drawing.Size(548, 16)
        Me.rbBrutto.TabIndex = 1
        Me.rbBrutto.TabStop = True
        Me.rbBrutto.Tag = ""
        Me.rbBrutto.Text = "Die Artikelpreise sind inklusiv der Steuer. ( Brutto)"
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(12, 24)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(552, 16)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Tag = ""
        Me.RadioButton1.Text = "Die Preise der Artikel werden ohne Steuer angegeben (Netto)"
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(4, 120)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(572, 32)
        Me.Label37.TabIndex = 5
        Me.Label37.Text = "Geben Sie bitte die Prozentsätze für die benötigten Steuersätze ein. Nicht gebrau" & _
            "chte Positionen lassen Sie auf 0 stehen. "
        '
        'unMwst5
        '
        Me.unMwst5.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unMwst5.FormatString = Nothing
        Me.unMwst5.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unMwst5.Location = New System.Drawing.Point(120, 332)
        Me.unMwst5.MaxLength = 5
        Me.unMwst5.Name = "unMwst5"
        Me.unMwst5.Size = New System.Drawing.Size(36, 20)
        Me.unMwst5.TabIndex = 20
        Me.unMwst5.Value = 0.0R
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(164, 336)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(20, 16)
        Me.Label35.TabIndex = 21
        Me.Label35.Tag = "NOMULT"
        Me.Label35.Text = "%"
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(12, 336)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(104, 16)
        Me.Label36.TabIndex = 19
        Me.Label36.Text = "MwSt Satz 5"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'unMwst4
        '
        Me.unMwst4.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unMwst4.FormatString = Nothing
        Me.unMwst4.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unMwst4.Location = New System.Drawing.Point(120, 308)
        Me.unMwst4.MaxLength = 5
        Me.unMwst4.Name = "unMwst4"
        Me.unMwst4.Size = New System.Drawing.Size(36, 20)
        Me.unMwst4.TabIndex = 17
        Me.unMwst4.Value = 0.0R
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(164, 312)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(20, 16)
        Me.Label33.TabIndex = 18
        Me.Label33.Tag = "NOMULT"
        Me.Label33.Text = "%"
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(12, 312)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(104, 16)
        Me.Label34.TabIndex = 16
        Me.Label34.Text = "MwSt Satz 4"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'unMwst3
        '
        Me.unMwst3.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unMwst3.FormatString = Nothing
        Me.unMwst3.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unMwst3.Location = New System.Drawing.Point(120, 284)
        Me.unMwst3.MaxLength = 5
        Me.unMwst3.Name = "unMwst3"
        Me.unMwst3.Size = New System.Drawing.Size(36, 20)
        Me.unMwst3.TabIndex = 14
        Me.unMwst3.Value = 0.0R
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(164, 288)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(20, 16)
        Me.Label27.TabIndex = 15
        Me.Label27.Tag = "NOMULT"
        Me.Label27.Text = "%"
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(12, 288)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(104, 16)
        Me.Label32.TabIndex = 13
        Me.Label32.Text = "MwSt Satz 3"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbSteuerNr
        '
        Me.tbSteuerNr.Location = New System.Drawing.Point(156, 80)
        Me.tbSteuerNr.MaxLength = 20
        Me.tbSteuerNr.Name = "tbSteuerNr"
        Me.tbSteuerNr.Size = New System.Drawing.Size(144, 20)
        Me.tbSteuerNr.TabIndex = 2
        '
        'tbSteuerID
        '
        Me.tbSteuerID.Location = New System.Drawing.Point(428, 80)
        Me.tbSteuerID.MaxLength = 20
        Me.tbSteuerID.Name = "tbSteuerID"
        Me.tbSteuerID.Size = New System.Drawing.Size(144, 20)
        Me.tbSteuerID.TabIndex = 4
        Me.tbSteuerID.Tag = "0;UmsatzsteuerID;$"
        '
        'Label45
        '
        Me.Label45.Location = New System.Drawing.Point(304, 76)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(120, 28)
        Me.Label45.TabIndex = 3
        Me.Label45.Text = "Umsatzsteuer ID"
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(12, 76)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(136, 28)
        Me.Label44.TabIndex = 1
        Me.Label44.Text = "Steuernummer"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'unMwst2
        '
        Me.unMwst2.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unMwst2.FormatString = Nothing
        Me.unMwst2.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unMwst2.Location = New System.Drawing.Point(120, 260)
        Me.unMwst2.MaxLength = 5
        Me.unMwst2.Name = "unMwst2"
        Me.unMwst2.Size = New System.Drawing.Size(36, 20)
        Me.unMwst2.TabIndex = 11
        Me.unMwst2.Value = 7.0R
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(164, 264)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(20, 16)
        Me.Label26.TabIndex = 12
        Me.Label26.Tag = "NOMULT"
        Me.Label26.Text = "%"
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(12, 264)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(104, 16)
        Me.Label25.TabIndex = 10
        Me.Label25.Text = "MwSt Satz 2"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'unMwSt1
        '
        Me.unMwSt1.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unMwSt1.FormatString = Nothing
        Me.unMwSt1.Inputstyl = UniNum.UniNum.Inputstyls.ganze_Zahl
        Me.unMwSt1.Location = New System.Drawing.Point(120, 236)
        Me.unMwSt1.MaxLength = 5
        Me.unMwSt1.Name = "unMwSt1"
        Me.unMwSt1.Size = New System.Drawing.Size(36, 20)
        Me.unMwSt1.TabIndex = 8
        Me.unMwSt1.Value = 16.0R
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(164, 240)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(20, 16)
        Me.Label22.TabIndex = 9
        Me.Label22.Tag = "NOMULT"
        Me.Label22.Text = "%"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(12, 240)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(104, 16)
        Me.Label21.TabIndex = 7
        Me.Label21.Text = "MwSt Satz 1"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tpUser
        '
        Me.tpUser.Controls.Add(Me.Label30)
        Me.tpUser.Controls.Add(Me.cbSprache)
        Me.tpUser.Controls.Add(Me.tbKurzzeichen)
        Me.tpUser.Controls.Add(Me.Label29)
        Me.tpUser.Controls.Add(Me.Label24)
        Me.tpUser.Controls.Add(Me.tbUserVorname)
        Me.tpUser.Controls.Add(Me.lblUserText)
        Me.tpUser.Controls.Add(Me.Label4)
        Me.tpUser.Controls.Add(Me.tbUserName)
        Me.tpUser.Controls.Add(Me.Label5)
        Me.tpUser.Controls.Add(Me.tbUser)
        Me.tpUser.Location = New System.Drawing.Point(4, 22)
        Me.tpUser.Name = "tpUser"
        Me.tpUser.Size = New System.Drawing.Size(580, 374)
        Me.tpUser.TabIndex = 0
        Me.tpUser.Text = "Anwender"
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(24, 180)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(196, 20)
        Me.Label30.TabIndex = 9
        Me.Label30.Text = "Bevorzugte Sprache"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbSprache
        '
        Me.cbSprache.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSprache.Location = New System.Drawing.Point(228, 176)
        Me.cbSprache.Name = "cbSprache"
        Me.cbSprache.Size = New System.Drawing.Size(156, 21)
        Me.cbSprache.TabIndex = 10
        '
        'tbKurzzeichen
        '
        Me.tbKurzzeichen.Location = New System.Drawing.Point(228, 152)
        Me.tbKurzzeichen.MaxLength = 4
        Me.tbKurzzeichen.Name = "tbKurzzeichen"
        Me.tbKurzzeichen.Size = New System.Drawing.Size(44, 20)
        Me.tbKurzzeichen.TabIndex = 8
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(24, 152)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(196, 20)
        Me.Label29.TabIndex = 7
        Me.Label29.Text = "Kurzzeichen für Korrespondenz"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(24, 108)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(196, 16)
        Me.Label24.TabIndex = 3
        Me.Label24.Text = "Vorname"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbUserVorname
        '
        Me.tbUserVorname.Location = New System.Drawing.Point(228, 104)
        Me.tbUserVorname.MaxLength = 30
        Me.tbUserVorname.Name = "tbUserVorname"
        Me.tbUserVorname.Size = New System.Drawing.Size(256, 20)
        Me.tbUserVorname.TabIndex = 4
        Me.tbUserVorname.Tag = "0;Kurzzeichen;$"
        '
        'lblUserText
        '
        Me.lblUserText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserText.Location = New System.Drawing.Point(4, 4)
        Me.lblUserText.Name = "lblUserText"
        Me.lblUserText.Size = New System.Drawing.Size(568, 60)
        Me.lblUserText.TabIndex = 0
        Me.lblUserText.Tag = "NUMULT"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(24, 132)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(196, 12)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Familienname"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbUserName
        '
        Me.tbUserName.Location = New System.Drawing.Point(228, 128)
        Me.tbUserName.MaxLength = 30
        Me.tbUserName.Name = "tbUserName"
        Me.tbUserName.Size = New System.Drawing.Size(256, 20)
        Me.tbUserName.TabIndex = 6
        Me.tbUserName.Tag = "0;Kurzzeichen;$"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(20, 80)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(200, 20)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Kurzzeichen des Mitarbeiters"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbUser
        '
        Me.tbUser.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tbUser.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbUser.Location = New System.Drawing.Point(228, 80)
        Me.tbUser.MaxLength = 20
        Me.tbUser.Name = "tbUser"
        Me.tbUser.Size = New System.Drawing.Size(148, 20)
        Me.tbUser.TabIndex = 2
        Me.tbUser.Tag = "1;Users_ID;$"
        '
        'tpZimmer
        '
        Me.tpZimmer.Controls.Add(Me.unBetten)
        Me.tpZimmer.Controls.Add(Me.Label23)
        Me.tpZimmer.Controls.Add(Me.tbTelefon)
        Me.tpZimmer.Controls.Add(Me.tbZimmer)
        Me.tpZimmer.Controls.Add(Me.tbMerkmal)
        Me.tpZimmer.Controls.Add(Me.Button2)
        Me.tpZimmer.Controls.Add(Me.Button1)
        Me.tpZimmer.Controls.Add(Me.Label20)
        Me.tpZimmer.Controls.Add(Me.Label19)
        Me.tpZimmer.Controls.Add(Me.tbZimmerName)
        Me.tpZimmer.Controls.Add(Me.Label18)
        Me.tpZimmer.Controls.Add(Me.Label17)
        Me.tpZimmer.Controls.Add(Me.ComboBox1)
        Me.tpZimmer.Controls.Add(Me.Label14)
        Me.tpZimmer.Controls.Add(Me.ListView1)
        Me.tpZimmer.Controls.Add(Me.lblZimmerText)
        Me.tpZimmer.Location = New System.Drawing.Point(4, 22)
        Me.tpZimmer.Name = "tpZimmer"
        Me.tpZimmer.Size = New System.Drawing.Size(580, 374)
        Me.tpZimmer.TabIndex = 2
        Me.tpZimmer.Text = "Zimmer"
        '
        'unBetten
        '
        Me.unBetten.CursorPosition = UniNum.UniNum.CursorPositionen.Folgeziffer
        Me.unBetten.FormatString = Nothing
        Me.unBetten.Inputstyl = UniNum.UniNum.Inputstyls.Masken_eingabe
        Me.unBetten.Location = New System.Drawing.Point(400, 344)
        Me.unBetten.MaxLength = 32767
        Me.unBetten.Name = "unBetten"
        Me.unBetten.Size = New System.Drawing.Size(28, 20)
        Me.unBetten.TabIndex = 13
        Me.unBetten.Value = 0.0R
        Me.unBetten.Visible = False
        '
        'Label23
        '
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(172, 336)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(236, 32)
        Me.Label23.TabIndex = 14
        Me.Label23.Text = "Mit Doppelklick in Liste, Zeile ändern oder löschen."
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbTelefon
        '
        Me.tbTelefon.Location = New System.Drawing.Point(500, 304)
        Me.tbTelefon.MaxLength = 5
        Me.tbTelefon.Name = "tbTelefon"
        Me.tbTelefon.Size = New System.Drawing.Size(64, 20)
        Me.tbTelefon.TabIndex = 11
        '
        'tbZimmer
        '
        Me.tbZimmer.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tbZimmer.Location = New System.Drawing.Point(4, 304)
        Me.tbZimmer.MaxLength = 4
        Me.tbZimmer.Name = "tbZimmer"
        Me.tbZimmer.Size = New System.Drawing.Size(48, 20)
        Me.tbZimmer.TabIndex = 7
        '
        'tbMerkmal
        '
        Me.tbMerkmal.Location = New System.Drawing.Point(360, 304)
        Me.tbMerkmal.MaxLength = 20
        Me.tbMerkmal.Name = "tbMerkmal"
        Me.tbMerkmal.Size = New System.Drawing.Size(132, 20)
        Me.tbMerkmal.TabIndex = 10
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(416, 332)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(156, 36)
        Me.Button2.TabIndex = 15
        Me.Button2.Text = "Zeile aus Liste löschen"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button1.Location = New System.Drawing.Point(4, 332)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(160, 36)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "Zimmer anlegen"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(504, 284)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(64, 16)
        Me.Label20.TabIndex = 6
        Me.Label20.Text = "Telefon"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(364, 284)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(128, 16)
        Me.Label19.TabIndex = 5
        Me.Label19.Text = "Merkmal"
        '
        'tbZimmerName
        '
        Me.tbZimmerName.Location = New System.Drawing.Point(224, 304)
        Me.tbZimmerName.MaxLength = 20
        Me.tbZimmerName.Name = "tbZimmerName"
        Me.tbZimmerName.Size = New System.Drawing.Size(128, 20)
        Me.tbZimmerName.TabIndex = 9
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(228, 284)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(124, 16)
        Me.Label18.TabIndex = 4
        Me.Label18.Text = "Zimmename"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(80, 284)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(128, 16)
        Me.Label17.TabIndex = 3
        Me.Label17.Text = "Kategorie"
        '
        'ComboBox1
        '
        Me.ComboBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(76, 304)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(140, 21)
        Me.ComboBox1.TabIndex = 8
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 284)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(64, 16)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Zimmer"
        '
        'ListView1
        '
        Me.ListView1.Location = New System.Drawing.Point(4, 40)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(568, 236)
        Me.ListView1.TabIndex = 1
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'lblZimmerText
        '
        Me.lblZimmerText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZimmerText.Location = New System.Drawing.Point(4, 4)
        Me.lblZimmerText.Name = "lblZimmerText"
        Me.lblZimmerText.Size = New System.Drawing.Size(568, 32)
        Me.lblZimmerText.TabIndex = 0
        Me.lblZimmerText.Tag = "NOMULT"
        '
        'btmAbbruch
        '
        Me.btmAbbruch.Location = New System.Drawing.Point(4, 412)
        Me.btmAbbruch.Name = "btmAbbruch"
        Me.btmAbbruch.Size = New System.Drawing.Size(112, 24)
        Me.btmAbbruch.TabIndex = 0
        Me.btmAbbruch.Text = "Abbrechen"
        '
        'btnZurueck
        '
        Me.btnZurueck.Location = New System.Drawing.Point(180, 412)
        Me.btnZurueck.Name = "btnZurueck"
        Me.btnZurueck.Size = New System.Drawing.Size(112, 24)
        Me.btnZurueck.TabIndex = 1
        Me.btnZurueck.Text = "<- Zurück"
        '
        'btmWeiter
        '
        Me.btmWeiter.Location = New System.Drawing.Point(296, 412)
        Me.btmWeiter.Name = "btmWeiter"
        Me.btmWeiter.Size = New System.Drawing.Size(112, 24)
        Me.btmWeiter.TabIndex = 2
        Me.btmWeiter.Text = "Weiter ->"
        '
        'btmFertig
        '
        Me.btmFertig.Location = New System.Drawing.Point(468, 412)
        Me.btmFertig.Name = "btmFertig"
        Me.btmFertig.Size = New System.Drawing.Size(112, 24)
        Me.btmFertig.TabIndex = 3
        Me.btmFertig.Text = "Fertigstellen"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'FrmErststart
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(590, 442)
        Me.Controls.Add(Me.btmFertig)
        Me.Controls.Add(Me.btmWeiter)
        Me.Controls.Add(Me.btnZurueck)
        Me.Controls.Add(Me.btmAbbruch)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmErststart"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Assistent für den ersten Start."
        Me.TopMost = True
        Me.TabControl1.ResumeLayout(False)
        Me.tpStart.ResumeLayout(False)
        Me.tpStart.PerformLayout()
        Me.tpKatego.ResumeLayout(False)
        Me.tpKatego.PerformLayout()
        Me.tpFirma.ResumeLayout(False)
        Me.tpFirma.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tpMwst.ResumeLayout(False)
        Me.tpMwst.PerformLayout()
        Me.pnlZusatz.ResumeLayout(False)
        Me.pnlZusatz.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.tpUser.ResumeLayout(False)
        Me.tpUser.PerformLayout()
        Me.tpZimmer.ResumeLayout(False)
        Me.tpZimmer.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
