Partial Class frmTSEMain
    Inherits System.Windows.Forms.Form

    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTSEMain))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.pnlMessage = New System.Windows.Forms.GroupBox
        Me.lblExportInfo = New System.Windows.Forms.Label
        Me.lblMessage = New System.Windows.Forms.Label
        Me.lblMessageLink = New System.Windows.Forms.LinkLabel
        Me.btnTSEChange = New System.Windows.Forms.Button
        Me.uConnection = New HGUniTextBox.cTextBoxNum
        Me.uProvider = New HGUniTextBox.cTextBoxNum
        Me.Panel13 = New System.Windows.Forms.Panel
        Me.txtbTSEDateFormat = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.txtbTSEAlgorithm = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.txtbTSESerial = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txtbTSEState = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.btnsave = New System.Windows.Forms.Button
        Me.btnregister = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnConPath = New System.Windows.Forms.Button
        Me.txtbConPath = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.txtbTSESecret = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.txtbTimeAdminPuk = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.txtbTimeAdminPin = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.txtbAdminPuk = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.txtbAdminPin = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.lblWorkstationCurrent = New System.Windows.Forms.Label
        Me.btnSigstart = New System.Windows.Forms.Button
        Me.btnWorkRefresh = New System.Windows.Forms.Button
        Me.btnWrokRegistration = New System.Windows.Forms.Button
        Me.Label50 = New System.Windows.Forms.Label
        Me.lvDevices = New System.Windows.Forms.ListView
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.pnlExportSingle = New System.Windows.Forms.Panel
        Me.Label20 = New System.Windows.Forms.Label
        Me.nudExportSingle = New System.Windows.Forms.NumericUpDown
        Me.pnlExportTransactions = New System.Windows.Forms.Panel
        Me.Label19 = New System.Windows.Forms.Label
        Me.nudExportBis = New System.Windows.Forms.NumericUpDown
        Me.Label18 = New System.Windows.Forms.Label
        Me.nudExportVon = New System.Windows.Forms.NumericUpDown
        Me.pnlExportDate = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.dtpExportDateVon = New System.Windows.Forms.DateTimePicker
        Me.Label2 = New System.Windows.Forms.Label
        Me.dtpExportDateBis = New System.Windows.Forms.DateTimePicker
        Me.pnlExportKomplett = New System.Windows.Forms.Panel
        Me.Label17 = New System.Windows.Forms.Label
        Me.cbExportDelete = New System.Windows.Forms.CheckBox
        Me.pnlExportAuswahl = New System.Windows.Forms.Panel
        Me.rbtnExportSingleTransaction = New System.Windows.Forms.RadioButton
        Me.rbtnExportTransactions = New System.Windows.Forms.RadioButton
        Me.rbtnExportDate = New System.Windows.Forms.RadioButton
        Me.rbtnExportComplete = New System.Windows.Forms.RadioButton
        Me.grbpExport = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtbExportPath = New System.Windows.Forms.TextBox
        Me.lblExport = New System.Windows.Forms.Label
        Me.btnExportStart = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.txtbFilename = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.pnlMessage.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.pnlExportSingle.SuspendLayout()
        CType(Me.nudExportSingle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExportTransactions.SuspendLayout()
        CType(Me.nudExportBis, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudExportVon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExportDate.SuspendLayout()
        Me.pnlExportKomplett.SuspendLayout()
        Me.pnlExportAuswahl.SuspendLayout()
        Me.grbpExport.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(676, 486)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.pnlMessage)
        Me.TabPage1.Controls.Add(Me.btnTSEChange)
        Me.TabPage1.Controls.Add(Me.uConnection)
        Me.TabPage1.Controls.Add(Me.uProvider)
        Me.TabPage1.Controls.Add(Me.Panel13)
        Me.TabPage1.Controls.Add(Me.Panel6)
        Me.TabPage1.Controls.Add(Me.Panel5)
        Me.TabPage1.Controls.Add(Me.Panel4)
        Me.TabPage1.Controls.Add(Me.Panel2)
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Controls.Add(Me.btnsave)
        Me.TabPage1.Controls.Add(Me.btnregister)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(668, 460)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Einstellungen"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'pnlMessage
        '
        Me.pnlMessage.Controls.Add(Me.lblExportInfo)
        Me.pnlMessage.Controls.Add(Me.lblMessage)
        Me.pnlMessage.Controls.Add(Me.lblMessageLink)
        Me.pnlMessage.Location = New System.Drawing.Point(120, 168)
        Me.pnlMessage.Name = "pnlMessage"
        Me.pnlMessage.Size = New System.Drawing.Size(448, 74)
        Me.pnlMessage.TabIndex = 216
        Me.pnlMessage.TabStop = False
        Me.pnlMessage.Visible = False
        '
        'lblExportInfo
        '
        Me.lblExportInfo.BackColor = System.Drawing.Color.Yellow
        Me.lblExportInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExportInfo.Location = New System.Drawing.Point(3, 9)
        Me.lblExportInfo.Name = "lblExportInfo"
        Me.lblExportInfo.Size = New System.Drawing.Size(442, 62)
        Me.lblExportInfo.TabIndex = 217
        Me.lblExportInfo.Text = "Status"
        Me.lblExportInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblExportInfo.Visible = False
        '
        'lblMessage
        '
        Me.lblMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(3, 16)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(442, 30)
        Me.lblMessage.TabIndex = 1
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblMessageLink
        '
        Me.lblMessageLink.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblMessageLink.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessageLink.Location = New System.Drawing.Point(3, 46)
        Me.lblMessageLink.Name = "lblMessageLink"
        Me.lblMessageLink.Size = New System.Drawing.Size(442, 25)
        Me.lblMessageLink.TabIndex = 0
        Me.lblMessageLink.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblMessageLink.Visible = False
        '
        'btnTSEChange
        '
        Me.btnTSEChange.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTSEChange.Location = New System.Drawing.Point(120, 248)
        Me.btnTSEChange.Name = "btnTSEChange"
        Me.btnTSEChange.Size = New System.Drawing.Size(448, 34)
        Me.btnTSEChange.TabIndex = 215
        Me.btnTSEChange.Text = "Austausch TSE"
        Me.btnTSEChange.UseVisualStyleBackColor = True
        Me.btnTSEChange.Visible = False
        '
        'uConnection
        '
        Me.uConnection.DigitOnly = True
        Me.uConnection.Location = New System.Drawing.Point(756, 15)
        Me.uConnection.LostFocusCancle = False
        Me.uConnection.MaxLength = 1
        Me.uConnection.MaxValue = 5
        Me.uConnection.MinValue = 0
        Me.uConnection.Name = "uConnection"
        Me.uConnection.Size = New System.Drawing.Size(21, 20)
        Me.uConnection.TabIndex = 214
        Me.uConnection.Tag = ""
        Me.uConnection.Text = "0"
        Me.uConnection.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.uConnection.TextFormat = ""
        Me.uConnection.ValueDec = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uConnection.ValueInt = 0
        Me.uConnection.Visible = False
        '
        'uProvider
        '
        Me.uProvider.DigitOnly = True
        Me.uProvider.Location = New System.Drawing.Point(724, 15)
        Me.uProvider.LostFocusCancle = False
        Me.uProvider.MaxLength = 1
        Me.uProvider.MaxValue = 5
        Me.uProvider.MinValue = 0
        Me.uProvider.Name = "uProvider"
        Me.uProvider.Size = New System.Drawing.Size(21, 20)
        Me.uProvider.TabIndex = 213
        Me.uProvider.Tag = ""
        Me.uProvider.Text = "0"
        Me.uProvider.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.uProvider.TextFormat = ""
        Me.uProvider.ValueDec = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uProvider.ValueInt = 0
        Me.uProvider.Visible = False
        '
        'Panel13
        '
        Me.Panel13.BackColor = System.Drawing.Color.Transparent
        Me.Panel13.Controls.Add(Me.txtbTSEDateFormat)
        Me.Panel13.Controls.Add(Me.Label13)
        Me.Panel13.Font = New System.Drawing.Font("Tahoma", 10.25!)
        Me.Panel13.Location = New System.Drawing.Point(120, 402)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(448, 32)
        Me.Panel13.TabIndex = 212
        '
        'txtbTSEDateFormat
        '
        Me.txtbTSEDateFormat.BackColor = System.Drawing.SystemColors.Window
        Me.txtbTSEDateFormat.Location = New System.Drawing.Point(176, 5)
        Me.txtbTSEDateFormat.Multiline = True
        Me.txtbTSEDateFormat.Name = "txtbTSEDateFormat"
        Me.txtbTSEDateFormat.ReadOnly = True
        Me.txtbTSEDateFormat.Size = New System.Drawing.Size(239, 24)
        Me.txtbTSEDateFormat.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(14, 5)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(156, 24)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Datumsformat"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.Transparent
        Me.Panel6.Controls.Add(Me.TextBox2)
        Me.Panel6.Controls.Add(Me.Label7)
        Me.Panel6.Font = New System.Drawing.Font("Tahoma", 10.25!)
        Me.Panel6.Location = New System.Drawing.Point(574, 332)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(448, 32)
        Me.Panel6.TabIndex = 211
        Me.Panel6.Visible = False
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox2.Location = New System.Drawing.Point(176, 5)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(239, 24)
        Me.TextBox2.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(14, 5)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(156, 24)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "certificateExpirationDate"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.Transparent
        Me.Panel5.Controls.Add(Me.TextBox1)
        Me.Panel5.Controls.Add(Me.Label8)
        Me.Panel5.Font = New System.Drawing.Font("Tahoma", 10.25!)
        Me.Panel5.Location = New System.Drawing.Point(574, 370)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(448, 32)
        Me.Panel5.TabIndex = 210
        Me.Panel5.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox1.Location = New System.Drawing.Point(176, 5)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(239, 24)
        Me.TextBox1.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(14, 5)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(156, 24)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "PublicKey"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Transparent
        Me.Panel4.Controls.Add(Me.txtbTSEAlgorithm)
        Me.Panel4.Controls.Add(Me.Label14)
        Me.Panel4.Font = New System.Drawing.Font("Tahoma", 10.25!)
        Me.Panel4.Location = New System.Drawing.Point(120, 328)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(448, 32)
        Me.Panel4.TabIndex = 209
        '
        'txtbTSEAlgorithm
        '
        Me.txtbTSEAlgorithm.BackColor = System.Drawing.SystemColors.Window
        Me.txtbTSEAlgorithm.Location = New System.Drawing.Point(176, 5)
        Me.txtbTSEAlgorithm.Name = "txtbTSEAlgorithm"
        Me.txtbTSEAlgorithm.ReadOnly = True
        Me.txtbTSEAlgorithm.Size = New System.Drawing.Size(239, 24)
        Me.txtbTSEAlgorithm.TabIndex = 1
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(14, 5)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(156, 24)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Signaturalgorithmus"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.txtbTSESerial)
        Me.Panel2.Controls.Add(Me.Label15)
        Me.Panel2.Font = New System.Drawing.Font("Tahoma", 10.25!)
        Me.Panel2.Location = New System.Drawing.Point(120, 364)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(448, 32)
        Me.Panel2.TabIndex = 208
        '
        'txtbTSESerial
        '
        Me.txtbTSESerial.BackColor = System.Drawing.SystemColors.Window
        Me.txtbTSESerial.Location = New System.Drawing.Point(176, 5)
        Me.txtbTSESerial.Multiline = True
        Me.txtbTSESerial.Name = "txtbTSESerial"
        Me.txtbTSESerial.ReadOnly = True
        Me.txtbTSESerial.Size = New System.Drawing.Size(239, 24)
        Me.txtbTSESerial.TabIndex = 1
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(14, 5)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(156, 24)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Serienummer"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.txtbTSEState)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Font = New System.Drawing.Font("Tahoma", 10.25!)
        Me.Panel1.Location = New System.Drawing.Point(120, 290)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(448, 32)
        Me.Panel1.TabIndex = 207
        '
        'txtbTSEState
        '
        Me.txtbTSEState.BackColor = System.Drawing.SystemColors.Window
        Me.txtbTSEState.Location = New System.Drawing.Point(176, 5)
        Me.txtbTSEState.Name = "txtbTSEState"
        Me.txtbTSEState.ReadOnly = True
        Me.txtbTSEState.Size = New System.Drawing.Size(239, 24)
        Me.txtbTSEState.TabIndex = 1
        Me.txtbTSEState.Text = "kein Zugriff zur TSE"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(14, 5)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(156, 24)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Status"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnsave
        '
        Me.btnsave.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnsave.Location = New System.Drawing.Point(347, 131)
        Me.btnsave.Name = "btnsave"
        Me.btnsave.Size = New System.Drawing.Size(221, 34)
        Me.btnsave.TabIndex = 132
        Me.btnsave.Text = "Speichern"
        Me.btnsave.UseVisualStyleBackColor = True
        '
        'btnregister
        '
        Me.btnregister.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnregister.Location = New System.Drawing.Point(120, 131)
        Me.btnregister.Name = "btnregister"
        Me.btnregister.Size = New System.Drawing.Size(221, 34)
        Me.btnregister.TabIndex = 131
        Me.btnregister.Text = "Initialisieren"
        Me.btnregister.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.btnConPath)
        Me.GroupBox2.Controls.Add(Me.txtbConPath)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 57)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(659, 56)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Provider"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(11, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(124, 26)
        Me.Label4.TabIndex = 346
        Me.Label4.Text = "TSE-Pfad"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnConPath
        '
        Me.btnConPath.Location = New System.Drawing.Point(605, 17)
        Me.btnConPath.Name = "btnConPath"
        Me.btnConPath.Size = New System.Drawing.Size(44, 24)
        Me.btnConPath.TabIndex = 345
        Me.btnConPath.Text = "..."
        Me.btnConPath.UseVisualStyleBackColor = True
        '
        'txtbConPath
        '
        Me.txtbConPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtbConPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtbConPath.Location = New System.Drawing.Point(141, 19)
        Me.txtbConPath.Name = "txtbConPath"
        Me.txtbConPath.Size = New System.Drawing.Size(448, 22)
        Me.txtbConPath.TabIndex = 344
        Me.txtbConPath.Tag = "0;BackupPath;$"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(654, 45)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Provider"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(22, 19)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(82, 17)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Cryptovision"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Panel12)
        Me.TabPage3.Controls.Add(Me.Panel11)
        Me.TabPage3.Controls.Add(Me.Panel10)
        Me.TabPage3.Controls.Add(Me.Panel9)
        Me.TabPage3.Controls.Add(Me.Panel3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(668, 460)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Passwörter"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.Color.Transparent
        Me.Panel12.Controls.Add(Me.txtbTSESecret)
        Me.Panel12.Controls.Add(Me.Label12)
        Me.Panel12.Font = New System.Drawing.Font("Tahoma", 10.25!)
        Me.Panel12.Location = New System.Drawing.Point(94, 281)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(471, 45)
        Me.Panel12.TabIndex = 210
        Me.Panel12.Visible = False
        '
        'txtbTSESecret
        '
        Me.txtbTSESecret.Location = New System.Drawing.Point(121, 11)
        Me.txtbTSESecret.MaxLength = 20
        Me.txtbTSESecret.Name = "txtbTSESecret"
        Me.txtbTSESecret.Size = New System.Drawing.Size(337, 24)
        Me.txtbTSESecret.TabIndex = 1
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(3, 11)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(112, 24)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Secret"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.Color.Transparent
        Me.Panel11.Controls.Add(Me.txtbTimeAdminPuk)
        Me.Panel11.Controls.Add(Me.Label11)
        Me.Panel11.Font = New System.Drawing.Font("Tahoma", 10.25!)
        Me.Panel11.Location = New System.Drawing.Point(94, 219)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(471, 45)
        Me.Panel11.TabIndex = 209
        '
        'txtbTimeAdminPuk
        '
        Me.txtbTimeAdminPuk.Location = New System.Drawing.Point(121, 11)
        Me.txtbTimeAdminPuk.MaxLength = 10
        Me.txtbTimeAdminPuk.Name = "txtbTimeAdminPuk"
        Me.txtbTimeAdminPuk.Size = New System.Drawing.Size(337, 24)
        Me.txtbTimeAdminPuk.TabIndex = 1
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(3, 11)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(112, 24)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "TimeAdminPuk"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.Color.Transparent
        Me.Panel10.Controls.Add(Me.txtbTimeAdminPin)
        Me.Panel10.Controls.Add(Me.Label10)
        Me.Panel10.Font = New System.Drawing.Font("Tahoma", 10.25!)
        Me.Panel10.Location = New System.Drawing.Point(94, 168)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(471, 45)
        Me.Panel10.TabIndex = 208
        '
        'txtbTimeAdminPin
        '
        Me.txtbTimeAdminPin.Location = New System.Drawing.Point(121, 11)
        Me.txtbTimeAdminPin.MaxLength = 8
        Me.txtbTimeAdminPin.Name = "txtbTimeAdminPin"
        Me.txtbTimeAdminPin.Size = New System.Drawing.Size(337, 24)
        Me.txtbTimeAdminPin.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(3, 11)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(112, 24)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "TimeAdminPin"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.Transparent
        Me.Panel9.Controls.Add(Me.txtbAdminPuk)
        Me.Panel9.Controls.Add(Me.Label9)
        Me.Panel9.Font = New System.Drawing.Font("Tahoma", 10.25!)
        Me.Panel9.Location = New System.Drawing.Point(94, 117)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(471, 45)
        Me.Panel9.TabIndex = 207
        '
        'txtbAdminPuk
        '
        Me.txtbAdminPuk.Location = New System.Drawing.Point(121, 11)
        Me.txtbAdminPuk.MaxLength = 10
        Me.txtbAdminPuk.Name = "txtbAdminPuk"
        Me.txtbAdminPuk.Size = New System.Drawing.Size(337, 24)
        Me.txtbAdminPuk.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(3, 11)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(112, 24)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "AdminPuk"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Controls.Add(Me.txtbAdminPin)
        Me.Panel3.Controls.Add(Me.Label6)
        Me.Panel3.Font = New System.Drawing.Font("Tahoma", 10.25!)
        Me.Panel3.Location = New System.Drawing.Point(94, 66)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(471, 45)
        Me.Panel3.TabIndex = 206
        '
        'txtbAdminPin
        '
        Me.txtbAdminPin.Location = New System.Drawing.Point(121, 11)
        Me.txtbAdminPin.MaxLength = 8
        Me.txtbAdminPin.Name = "txtbAdminPin"
        Me.txtbAdminPin.Size = New System.Drawing.Size(337, 24)
        Me.txtbAdminPin.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(3, 11)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 24)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "AdminPin"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.lblWorkstationCurrent)
        Me.TabPage4.Controls.Add(Me.btnSigstart)
        Me.TabPage4.Controls.Add(Me.btnWorkRefresh)
        Me.TabPage4.Controls.Add(Me.btnWrokRegistration)
        Me.TabPage4.Controls.Add(Me.Label50)
        Me.TabPage4.Controls.Add(Me.lvDevices)
        Me.TabPage4.Controls.Add(Me.Panel7)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(668, 460)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Arbeitsplätze"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'lblWorkstationCurrent
        '
        Me.lblWorkstationCurrent.BackColor = System.Drawing.Color.Transparent
        Me.lblWorkstationCurrent.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblWorkstationCurrent.Location = New System.Drawing.Point(81, 406)
        Me.lblWorkstationCurrent.Name = "lblWorkstationCurrent"
        Me.lblWorkstationCurrent.Size = New System.Drawing.Size(501, 43)
        Me.lblWorkstationCurrent.TabIndex = 37
        Me.lblWorkstationCurrent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSigstart
        '
        Me.btnSigstart.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSigstart.Location = New System.Drawing.Point(243, 360)
        Me.btnSigstart.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSigstart.Name = "btnSigstart"
        Me.btnSigstart.Size = New System.Drawing.Size(166, 38)
        Me.btnSigstart.TabIndex = 36
        Me.btnSigstart.Text = "Signatureinheit starten"
        Me.btnSigstart.UseVisualStyleBackColor = True
        '
        'btnWorkRefresh
        '
        Me.btnWorkRefresh.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWorkRefresh.Location = New System.Drawing.Point(413, 360)
        Me.btnWorkRefresh.Margin = New System.Windows.Forms.Padding(2)
        Me.btnWorkRefresh.Name = "btnWorkRefresh"
        Me.btnWorkRefresh.Size = New System.Drawing.Size(161, 38)
        Me.btnWorkRefresh.TabIndex = 0
        Me.btnWorkRefresh.Text = "Aktualisieren"
        Me.btnWorkRefresh.UseVisualStyleBackColor = True
        '
        'btnWrokRegistration
        '
        Me.btnWrokRegistration.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWrokRegistration.Location = New System.Drawing.Point(87, 360)
        Me.btnWrokRegistration.Margin = New System.Windows.Forms.Padding(2)
        Me.btnWrokRegistration.Name = "btnWrokRegistration"
        Me.btnWrokRegistration.Size = New System.Drawing.Size(152, 38)
        Me.btnWrokRegistration.TabIndex = 0
        Me.btnWrokRegistration.Text = "Registrieren"
        Me.btnWrokRegistration.UseVisualStyleBackColor = True
        '
        'Label50
        '
        Me.Label50.BackColor = System.Drawing.Color.Transparent
        Me.Label50.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold)
        Me.Label50.Location = New System.Drawing.Point(84, 9)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(497, 43)
        Me.Label50.TabIndex = 35
        Me.Label50.Text = "Stellen Sie sicher das beim Einrichten eines Arbeitsplatzes kein anderes Gerät mit" & _
            " der TSE verbunden ist"
        Me.Label50.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lvDevices
        '
        Me.lvDevices.HideSelection = False
        Me.lvDevices.Location = New System.Drawing.Point(84, 55)
        Me.lvDevices.Name = "lvDevices"
        Me.lvDevices.Size = New System.Drawing.Size(498, 300)
        Me.lvDevices.TabIndex = 34
        Me.lvDevices.UseCompatibleStateImageBehavior = False
        '
        'Panel7
        '
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel7.Location = New System.Drawing.Point(0, 452)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(668, 8)
        Me.Panel7.TabIndex = 33
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.grbpExport)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(668, 460)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Export"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.pnlExportSingle)
        Me.GroupBox3.Controls.Add(Me.pnlExportTransactions)
        Me.GroupBox3.Controls.Add(Me.pnlExportDate)
        Me.GroupBox3.Controls.Add(Me.pnlExportKomplett)
        Me.GroupBox3.Controls.Add(Me.pnlExportAuswahl)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 207)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(654, 523)
        Me.GroupBox3.TabIndex = 147
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Export Auswahl"
        '
        'pnlExportSingle
        '
        Me.pnlExportSingle.Controls.Add(Me.Label20)
        Me.pnlExportSingle.Controls.Add(Me.nudExportSingle)
        Me.pnlExportSingle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlExportSingle.Location = New System.Drawing.Point(3, 372)
        Me.pnlExportSingle.Name = "pnlExportSingle"
        Me.pnlExportSingle.Size = New System.Drawing.Size(648, 64)
        Me.pnlExportSingle.TabIndex = 4
        Me.pnlExportSingle.Visible = False
        '
        'Label20
        '
        Me.Label20.Enabled = False
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.25!)
        Me.Label20.Location = New System.Drawing.Point(12, 22)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(231, 24)
        Me.Label20.TabIndex = 143
        Me.Label20.Text = "Transaktionsnummer"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudExportSingle
        '
        Me.nudExportSingle.Location = New System.Drawing.Point(246, 24)
        Me.nudExportSingle.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudExportSingle.Name = "nudExportSingle"
        Me.nudExportSingle.Size = New System.Drawing.Size(109, 20)
        Me.nudExportSingle.TabIndex = 142
        '
        'pnlExportTransactions
        '
        Me.pnlExportTransactions.Controls.Add(Me.Label19)
        Me.pnlExportTransactions.Controls.Add(Me.nudExportBis)
        Me.pnlExportTransactions.Controls.Add(Me.Label18)
        Me.pnlExportTransactions.Controls.Add(Me.nudExportVon)
        Me.pnlExportTransactions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlExportTransactions.Location = New System.Drawing.Point(3, 277)
        Me.pnlExportTransactions.Name = "pnlExportTransactions"
        Me.pnlExportTransactions.Size = New System.Drawing.Size(648, 95)
        Me.pnlExportTransactions.TabIndex = 3
        Me.pnlExportTransactions.Visible = False
        '
        'Label19
        '
        Me.Label19.Enabled = False
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.25!)
        Me.Label19.Location = New System.Drawing.Point(12, 51)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(231, 24)
        Me.Label19.TabIndex = 143
        Me.Label19.Text = "bis Transaktionsnummer"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudExportBis
        '
        Me.nudExportBis.Location = New System.Drawing.Point(246, 53)
        Me.nudExportBis.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudExportBis.Name = "nudExportBis"
        Me.nudExportBis.Size = New System.Drawing.Size(109, 20)
        Me.nudExportBis.TabIndex = 142
        '
        'Label18
        '
        Me.Label18.Enabled = False
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.25!)
        Me.Label18.Location = New System.Drawing.Point(12, 20)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(231, 24)
        Me.Label18.TabIndex = 141
        Me.Label18.Text = "von Transaktionsnummer"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudExportVon
        '
        Me.nudExportVon.Location = New System.Drawing.Point(246, 22)
        Me.nudExportVon.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudExportVon.Name = "nudExportVon"
        Me.nudExportVon.Size = New System.Drawing.Size(109, 20)
        Me.nudExportVon.TabIndex = 0
        '
        'pnlExportDate
        '
        Me.pnlExportDate.Controls.Add(Me.Label1)
        Me.pnlExportDate.Controls.Add(Me.dtpExportDateVon)
        Me.pnlExportDate.Controls.Add(Me.Label2)
        Me.pnlExportDate.Controls.Add(Me.dtpExportDateBis)
        Me.pnlExportDate.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlExportDate.Location = New System.Drawing.Point(3, 181)
        Me.pnlExportDate.Name = "pnlExportDate"
        Me.pnlExportDate.Size = New System.Drawing.Size(648, 96)
        Me.pnlExportDate.TabIndex = 2
        Me.pnlExportDate.Visible = False
        '
        'Label1
        '
        Me.Label1.Enabled = False
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.25!)
        Me.Label1.Location = New System.Drawing.Point(87, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(156, 24)
        Me.Label1.TabIndex = 140
        Me.Label1.Text = "Von Datum"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpExportDateVon
        '
        Me.dtpExportDateVon.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpExportDateVon.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpExportDateVon.Location = New System.Drawing.Point(246, 18)
        Me.dtpExportDateVon.Name = "dtpExportDateVon"
        Me.dtpExportDateVon.Size = New System.Drawing.Size(109, 22)
        Me.dtpExportDateVon.TabIndex = 139
        '
        'Label2
        '
        Me.Label2.Enabled = False
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.25!)
        Me.Label2.Location = New System.Drawing.Point(84, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(159, 24)
        Me.Label2.TabIndex = 142
        Me.Label2.Text = "Bis Datum"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpExportDateBis
        '
        Me.dtpExportDateBis.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpExportDateBis.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpExportDateBis.Location = New System.Drawing.Point(246, 54)
        Me.dtpExportDateBis.Name = "dtpExportDateBis"
        Me.dtpExportDateBis.Size = New System.Drawing.Size(109, 22)
        Me.dtpExportDateBis.TabIndex = 141
        '
        'pnlExportKomplett
        '
        Me.pnlExportKomplett.Controls.Add(Me.Label17)
        Me.pnlExportKomplett.Controls.Add(Me.cbExportDelete)
        Me.pnlExportKomplett.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlExportKomplett.Location = New System.Drawing.Point(3, 59)
        Me.pnlExportKomplett.Name = "pnlExportKomplett"
        Me.pnlExportKomplett.Size = New System.Drawing.Size(648, 122)
        Me.pnlExportKomplett.TabIndex = 1
        Me.pnlExportKomplett.Visible = False
        '
        'Label17
        '
        Me.Label17.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label17.Location = New System.Drawing.Point(0, 43)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(648, 79)
        Me.Label17.TabIndex = 1
        Me.Label17.Text = resources.GetString("Label17.Text")
        Me.Label17.Visible = False
        '
        'cbExportDelete
        '
        Me.cbExportDelete.AutoSize = True
        Me.cbExportDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbExportDelete.Location = New System.Drawing.Point(28, 15)
        Me.cbExportDelete.Name = "cbExportDelete"
        Me.cbExportDelete.Size = New System.Drawing.Size(207, 17)
        Me.cbExportDelete.TabIndex = 0
        Me.cbExportDelete.TabStop = False
        Me.cbExportDelete.Text = "Daten nach dem Export löschen"
        Me.cbExportDelete.UseVisualStyleBackColor = True
        Me.cbExportDelete.Visible = False
        '
        'pnlExportAuswahl
        '
        Me.pnlExportAuswahl.Controls.Add(Me.rbtnExportSingleTransaction)
        Me.pnlExportAuswahl.Controls.Add(Me.rbtnExportTransactions)
        Me.pnlExportAuswahl.Controls.Add(Me.rbtnExportDate)
        Me.pnlExportAuswahl.Controls.Add(Me.rbtnExportComplete)
        Me.pnlExportAuswahl.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlExportAuswahl.Location = New System.Drawing.Point(3, 16)
        Me.pnlExportAuswahl.Name = "pnlExportAuswahl"
        Me.pnlExportAuswahl.Size = New System.Drawing.Size(648, 43)
        Me.pnlExportAuswahl.TabIndex = 0
        '
        'rbtnExportSingleTransaction
        '
        Me.rbtnExportSingleTransaction.AutoSize = True
        Me.rbtnExportSingleTransaction.Location = New System.Drawing.Point(498, 13)
        Me.rbtnExportSingleTransaction.Name = "rbtnExportSingleTransaction"
        Me.rbtnExportSingleTransaction.Size = New System.Drawing.Size(104, 17)
        Me.rbtnExportSingleTransaction.TabIndex = 3
        Me.rbtnExportSingleTransaction.Text = "eine Transaktion"
        Me.rbtnExportSingleTransaction.UseVisualStyleBackColor = True
        '
        'rbtnExportTransactions
        '
        Me.rbtnExportTransactions.AutoSize = True
        Me.rbtnExportTransactions.Location = New System.Drawing.Point(318, 13)
        Me.rbtnExportTransactions.Name = "rbtnExportTransactions"
        Me.rbtnExportTransactions.Size = New System.Drawing.Size(118, 17)
        Me.rbtnExportTransactions.TabIndex = 2
        Me.rbtnExportTransactions.Text = "Transacktionummer"
        Me.rbtnExportTransactions.UseVisualStyleBackColor = True
        '
        'rbtnExportDate
        '
        Me.rbtnExportDate.AutoSize = True
        Me.rbtnExportDate.Location = New System.Drawing.Point(192, 13)
        Me.rbtnExportDate.Name = "rbtnExportDate"
        Me.rbtnExportDate.Size = New System.Drawing.Size(66, 17)
        Me.rbtnExportDate.TabIndex = 1
        Me.rbtnExportDate.Text = "Zeitraum"
        Me.rbtnExportDate.UseVisualStyleBackColor = True
        '
        'rbtnExportComplete
        '
        Me.rbtnExportComplete.AutoSize = True
        Me.rbtnExportComplete.Checked = True
        Me.rbtnExportComplete.Location = New System.Drawing.Point(28, 13)
        Me.rbtnExportComplete.Name = "rbtnExportComplete"
        Me.rbtnExportComplete.Size = New System.Drawing.Size(76, 17)
        Me.rbtnExportComplete.TabIndex = 0
        Me.rbtnExportComplete.TabStop = True
        Me.rbtnExportComplete.Text = "Vollständig"
        Me.rbtnExportComplete.UseVisualStyleBackColor = True
        '
        'grbpExport
        '
        Me.grbpExport.Controls.Add(Me.Label3)
        Me.grbpExport.Controls.Add(Me.txtbExportPath)
        Me.grbpExport.Controls.Add(Me.lblExport)
        Me.grbpExport.Controls.Add(Me.btnExportStart)
        Me.grbpExport.Controls.Add(Me.Button1)
        Me.grbpExport.Controls.Add(Me.txtbFilename)
        Me.grbpExport.Controls.Add(Me.Label5)
        Me.grbpExport.Location = New System.Drawing.Point(6, 6)
        Me.grbpExport.Name = "grbpExport"
        Me.grbpExport.Size = New System.Drawing.Size(654, 159)
        Me.grbpExport.TabIndex = 146
        Me.grbpExport.TabStop = False
        Me.grbpExport.Text = "Export"
        '
        'Label3
        '
        Me.Label3.Enabled = False
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.25!)
        Me.Label3.Location = New System.Drawing.Point(2, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(178, 24)
        Me.Label3.TabIndex = 137
        Me.Label3.Text = "Dateiname"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtbExportPath
        '
        Me.txtbExportPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtbExportPath.Location = New System.Drawing.Point(186, 55)
        Me.txtbExportPath.Name = "txtbExportPath"
        Me.txtbExportPath.Size = New System.Drawing.Size(405, 22)
        Me.txtbExportPath.TabIndex = 134
        '
        'lblExport
        '
        Me.lblExport.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblExport.Location = New System.Drawing.Point(3, 88)
        Me.lblExport.Name = "lblExport"
        Me.lblExport.Size = New System.Drawing.Size(648, 24)
        Me.lblExport.TabIndex = 143
        Me.lblExport.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblExport.Visible = False
        '
        'btnExportStart
        '
        Me.btnExportStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportStart.Location = New System.Drawing.Point(223, 119)
        Me.btnExportStart.Name = "btnExportStart"
        Me.btnExportStart.Size = New System.Drawing.Size(221, 34)
        Me.btnExportStart.TabIndex = 144
        Me.btnExportStart.Text = "Export starten"
        Me.btnExportStart.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(597, 54)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(44, 24)
        Me.Button1.TabIndex = 135
        Me.Button1.Text = "..."
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtbFilename
        '
        Me.txtbFilename.CharacterCasing = System.Windows.Forms.CharacterCasing.Lower
        Me.txtbFilename.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.25!)
        Me.txtbFilename.Location = New System.Drawing.Point(186, 17)
        Me.txtbFilename.MaxLength = 50
        Me.txtbFilename.Name = "txtbFilename"
        Me.txtbFilename.Size = New System.Drawing.Size(405, 23)
        Me.txtbFilename.TabIndex = 136
        '
        'Label5
        '
        Me.Label5.Enabled = False
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.25!)
        Me.Label5.Location = New System.Drawing.Point(2, 55)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(178, 24)
        Me.Label5.TabIndex = 138
        Me.Label5.Text = "Laufwerk und Pfad"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmTSEMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(676, 486)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmTSEMain"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TSE Einstellungen"
        Me.TopMost = True
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.pnlMessage.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.pnlExportSingle.ResumeLayout(False)
        CType(Me.nudExportSingle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExportTransactions.ResumeLayout(False)
        CType(Me.nudExportBis, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudExportVon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExportDate.ResumeLayout(False)
        Me.pnlExportKomplett.ResumeLayout(False)
        Me.pnlExportKomplett.PerformLayout()
        Me.pnlExportAuswahl.ResumeLayout(False)
        Me.pnlExportAuswahl.PerformLayout()
        Me.grbpExport.ResumeLayout(False)
        Me.grbpExport.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
