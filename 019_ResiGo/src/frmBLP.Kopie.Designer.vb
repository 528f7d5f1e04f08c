Partial Class frmBLP
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBLP))
        Me.PicDatum = New System.Windows.Forms.PictureBox()
        Me.PicEreignis = New System.Windows.Forms.PictureBox()
        Me.PicFreieZimmer = New System.Windows.Forms.PictureBox()
        Me.btmSortzimmer = New System.Windows.Forms.Button()
        Me.btmSortkategorie = New System.Windows.Forms.Button()
        Me.btmSortmerkmal = New System.Windows.Forms.Button()
        Me.btmUmschaltNameMekmal = New System.Windows.Forms.Button()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.Splitter = New System.Windows.Forms.Splitter()
        Me.PicZimTag = New System.Windows.Forms.PictureBox()
        Me.picZimmer = New System.Windows.Forms.PictureBox()
        Me.TimerRubberBox = New System.Windows.Forms.Timer(Me.components)
        Me.PnlKalender = New System.Windows.Forms.Panel()
        Me.CalendarNavigate1 = New Kalender.CalendarNavigate()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblSchnittpreis = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblGeburtstag = New System.Windows.Forms.Label()
        Me.lblSaldoFirma = New System.Windows.Forms.Label()
        Me.lblSaldoGast = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblTelefon = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblVerankert = New System.Windows.Forms.Label()
        Me.lblZeit = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblBemerkung = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblOption = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblBesteller = New System.Windows.Forms.Label()
        Me.label = New System.Windows.Forms.Label()
        Me.lblAbreise = New System.Windows.Forms.Label()
        Me.lblAnreise = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblResNr = New System.Windows.Forms.Label()
        Me.lblInfoZeile = New System.Windows.Forms.Label()
        Me.lblKurzname = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.BlinkTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblGesamt4 = New System.Windows.Forms.Label()
        Me.lblGesamt3 = New System.Windows.Forms.Label()
        Me.lblGesamt2 = New System.Windows.Forms.Label()
        Me.lblGesamt1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblProPerson = New System.Windows.Forms.Label()
        Me.lblSonder4 = New System.Windows.Forms.Label()
        Me.lblSonder3 = New System.Windows.Forms.Label()
        Me.lblSonder2 = New System.Windows.Forms.Label()
        Me.lblSonder1 = New System.Windows.Forms.Label()
        Me.lblSonder = New System.Windows.Forms.Label()
        Me.lblKategorie = New System.Windows.Forms.Label()
        Me.lblKatInfo = New System.Windows.Forms.Label()
        Me.lblSchnitt4 = New System.Windows.Forms.Label()
        Me.lblSchnitt3 = New System.Windows.Forms.Label()
        Me.lblSchnitt2 = New System.Windows.Forms.Label()
        Me.lblSchnitt1 = New System.Windows.Forms.Label()
        Me.lblp4 = New System.Windows.Forms.Label()
        Me.lblp3 = New System.Windows.Forms.Label()
        Me.lblp2 = New System.Windows.Forms.Label()
        Me.lblp1 = New System.Windows.Forms.Label()
        Me.btmPrint = New System.Windows.Forms.Button()
        Me.btmSuchGast = New System.Windows.Forms.Button()
        Me.btmClose = New System.Windows.Forms.Button()
        Me.btmWarteliste = New System.Windows.Forms.Button()
        Me.btmWochekleiner = New System.Windows.Forms.Button()
        Me.btmWochemehr = New System.Windows.Forms.Button()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lblToolbox = New System.Windows.Forms.Label()
        Me.ImListSymbole = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.PicDatum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicEreignis, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicFreieZimmer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel.SuspendLayout()
        CType(Me.PicZimTag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picZimmer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlKalender.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PicDatum
        '
        Me.PicDatum.BackColor = System.Drawing.Color.Gainsboro
        Me.PicDatum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicDatum.Location = New System.Drawing.Point(284, 84)
        Me.PicDatum.Name = "PicDatum"
        Me.PicDatum.Size = New System.Drawing.Size(744, 32)
        Me.PicDatum.TabIndex = 2
        Me.PicDatum.TabStop = False
        Me.PicDatum.Tag = "NOMULT"
        '
        'PicEreignis
        '
        Me.PicEreignis.BackColor = System.Drawing.Color.Transparent
        Me.PicEreignis.Location = New System.Drawing.Point(284, 24)
        Me.PicEreignis.Name = "PicEreignis"
        Me.PicEreignis.Size = New System.Drawing.Size(744, 44)
        Me.PicEreignis.TabIndex = 3
        Me.PicEreignis.TabStop = False
        Me.PicEreignis.Tag = "NOMULT"
        '
        'PicFreieZimmer
        '
        Me.PicFreieZimmer.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PicFreieZimmer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicFreieZimmer.Location = New System.Drawing.Point(284, 68)
        Me.PicFreieZimmer.Name = "PicFreieZimmer"
        Me.PicFreieZimmer.Size = New System.Drawing.Size(744, 20)
        Me.PicFreieZimmer.TabIndex = 14
        Me.PicFreieZimmer.TabStop = False
        Me.PicFreieZimmer.Tag = "NOMULT"
        '
        'btmSortzimmer
        '
        Me.btmSortzimmer.BackColor = System.Drawing.Color.Transparent
        Me.btmSortzimmer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btmSortzimmer.Font = New System.Drawing.Font("Wingdings 2", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btmSortzimmer.Location = New System.Drawing.Point(4, 92)
        Me.btmSortzimmer.Name = "btmSortzimmer"
        Me.btmSortzimmer.Size = New System.Drawing.Size(28, 24)
        Me.btmSortzimmer.TabIndex = 10
        Me.btmSortzimmer.Tag = "NOMULT"
        Me.btmSortzimmer.Text = "K"
        Me.btmSortzimmer.UseVisualStyleBackColor = False
        '
        'btmSortkategorie
        '
        Me.btmSortkategorie.BackColor = System.Drawing.Color.Transparent
        Me.btmSortkategorie.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btmSortkategorie.Font = New System.Drawing.Font("Wingdings 2", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btmSortkategorie.Location = New System.Drawing.Point(31, 92)
        Me.btmSortkategorie.Name = "btmSortkategorie"
        Me.btmSortkategorie.Size = New System.Drawing.Size(28, 24)
        Me.btmSortkategorie.TabIndex = 11
        Me.btmSortkategorie.Tag = "NOMULT"
        Me.btmSortkategorie.UseVisualStyleBackColor = False
        '
        'btmSortmerkmal
        '
        Me.btmSortmerkmal.BackColor = System.Drawing.Color.Transparent
        Me.btmSortmerkmal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btmSortmerkmal.Font = New System.Drawing.Font("Wingdings 2", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btmSortmerkmal.Location = New System.Drawing.Point(56, 92)
        Me.btmSortmerkmal.Name = "btmSortmerkmal"
        Me.btmSortmerkmal.Size = New System.Drawing.Size(28, 24)
        Me.btmSortmerkmal.TabIndex = 12
        Me.btmSortmerkmal.Tag = "NOMULT"
        Me.btmSortmerkmal.UseVisualStyleBackColor = False
        '
        'btmUmschaltNameMekmal
        '
        Me.btmUmschaltNameMekmal.BackColor = System.Drawing.Color.Transparent
        Me.btmUmschaltNameMekmal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btmUmschaltNameMekmal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btmUmschaltNameMekmal.Location = New System.Drawing.Point(92, 92)
        Me.btmUmschaltNameMekmal.Name = "btmUmschaltNameMekmal"
        Me.btmUmschaltNameMekmal.Size = New System.Drawing.Size(124, 24)
        Me.btmUmschaltNameMekmal.TabIndex = 13
        Me.btmUmschaltNameMekmal.Tag = "NOMULT"
        Me.btmUmschaltNameMekmal.UseVisualStyleBackColor = False
        '
        'Panel
        '
        Me.Panel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel.BackColor = System.Drawing.Color.Transparent
        Me.Panel.Controls.Add(Me.Splitter)
        Me.Panel.Controls.Add(Me.PicZimTag)
        Me.Panel.Controls.Add(Me.picZimmer)
        Me.Panel.Location = New System.Drawing.Point(0, 119)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(1196, 487)
        Me.Panel.TabIndex = 0
        '
        'Splitter
        '
        Me.Splitter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter.Location = New System.Drawing.Point(224, 0)
        Me.Splitter.MinSize = 100
        Me.Splitter.Name = "Splitter"
        Me.Splitter.Size = New System.Drawing.Size(8, 487)
        Me.Splitter.TabIndex = 0
        Me.Splitter.TabStop = False
        '
        'PicZimTag
        '
        Me.PicZimTag.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PicZimTag.BackColor = System.Drawing.Color.Transparent
        Me.PicZimTag.Location = New System.Drawing.Point(690, 31)
        Me.PicZimTag.Name = "PicZimTag"
        Me.PicZimTag.Size = New System.Drawing.Size(416, 344)
        Me.PicZimTag.TabIndex = 31
        Me.PicZimTag.TabStop = False
        Me.PicZimTag.Tag = "NOMULT"
        '
        'picZimmer
        '
        Me.picZimmer.BackColor = System.Drawing.Color.Transparent
        Me.picZimmer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picZimmer.Dock = System.Windows.Forms.DockStyle.Left
        Me.picZimmer.Location = New System.Drawing.Point(0, 0)
        Me.picZimmer.Name = "picZimmer"
        Me.picZimmer.Size = New System.Drawing.Size(224, 487)
        Me.picZimmer.TabIndex = 28
        Me.picZimmer.TabStop = False
        Me.picZimmer.Tag = "NOMULT"
        '
        'TimerRubberBox
        '
        Me.TimerRubberBox.Interval = 500
        '
        'PnlKalender
        '
        Me.PnlKalender.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlKalender.Controls.Add(Me.CalendarNavigate1)
        Me.PnlKalender.Controls.Add(Me.Panel1)
        Me.PnlKalender.Location = New System.Drawing.Point(0, 606)
        Me.PnlKalender.Name = "PnlKalender"
        Me.PnlKalender.Size = New System.Drawing.Size(1192, 112)
        Me.PnlKalender.TabIndex = 35
        '
        'CalendarNavigate1
        '
        Me.CalendarNavigate1.BackColor = System.Drawing.SystemColors.Control
        Me.CalendarNavigate1.ButtonAreaWidth = 148
        Me.CalendarNavigate1.CurrentDate = New Date(2006, 1, 17, 0, 0, 0, 0)
        Me.CalendarNavigate1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CalendarNavigate1.ForeColor = System.Drawing.Color.Black
        Me.CalendarNavigate1.JahrMinusText = "< Jahr"
        Me.CalendarNavigate1.JahrPlusText = "Jahr >"
        Me.CalendarNavigate1.Location = New System.Drawing.Point(0, 0)
        Me.CalendarNavigate1.MaxDate = New Date(2070, 12, 31, 0, 0, 0, 0)
        Me.CalendarNavigate1.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.CalendarNavigate1.Name = "CalendarNavigate1"
        Me.CalendarNavigate1.Size = New System.Drawing.Size(1192, 40)
        Me.CalendarNavigate1.TabIndex = 0
        Me.CalendarNavigate1.Value = New Date(2006, 1, 11, 0, 0, 0, 0)
        Me.CalendarNavigate1.VerlaufColor1 = System.Drawing.Color.Gray
        Me.CalendarNavigate1.VerlaufColor2 = System.Drawing.Color.White
        Me.CalendarNavigate1.VerlaufColorAktiv1 = System.Drawing.Color.Yellow
        Me.CalendarNavigate1.VerlaufColorAktiv2 = System.Drawing.Color.Green
        Me.CalendarNavigate1.VerlaufMonate = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.CalendarNavigate1.VerlaufTage = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.lblSchnittpreis)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.lblGeburtstag)
        Me.Panel1.Controls.Add(Me.lblSaldoFirma)
        Me.Panel1.Controls.Add(Me.lblSaldoGast)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Controls.Add(Me.lblTelefon)
        Me.Panel1.Controls.Add(Me.Label14)
        Me.Panel1.Controls.Add(Me.lblVerankert)
        Me.Panel1.Controls.Add(Me.lblZeit)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.lblBemerkung)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.lblOption)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.lblBesteller)
        Me.Panel1.Controls.Add(Me.label)
        Me.Panel1.Controls.Add(Me.lblAbreise)
        Me.Panel1.Controls.Add(Me.lblAnreise)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.lblResNr)
        Me.Panel1.Controls.Add(Me.lblInfoZeile)
        Me.Panel1.Controls.Add(Me.lblKurzname)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Location = New System.Drawing.Point(0, 40)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1196, 72)
        Me.Panel1.TabIndex = 22
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(4, 52)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(132, 16)
        Me.Label9.TabIndex = 31
        Me.Label9.Text = "Tagespreis"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSchnittpreis
        '
        Me.lblSchnittpreis.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSchnittpreis.Location = New System.Drawing.Point(140, 52)
        Me.lblSchnittpreis.Name = "lblSchnittpreis"
        Me.lblSchnittpreis.Size = New System.Drawing.Size(100, 16)
        Me.lblSchnittpreis.TabIndex = 30
        Me.lblSchnittpreis.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(484, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(124, 16)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Saldo  Firma"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblGeburtstag
        '
        Me.lblGeburtstag.BackColor = System.Drawing.Color.Gold
        Me.lblGeburtstag.ForeColor = System.Drawing.Color.Black
        Me.lblGeburtstag.Location = New System.Drawing.Point(928, 36)
        Me.lblGeburtstag.Name = "lblGeburtstag"
        Me.lblGeburtstag.Size = New System.Drawing.Size(92, 16)
        Me.lblGeburtstag.TabIndex = 28
        Me.lblGeburtstag.Text = "GEBURTSTAG"
        Me.lblGeburtstag.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblGeburtstag.Visible = False
        '
        'lblSaldoFirma
        '
        Me.lblSaldoFirma.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSaldoFirma.Location = New System.Drawing.Point(612, 52)
        Me.lblSaldoFirma.Name = "lblSaldoFirma"
        Me.lblSaldoFirma.Size = New System.Drawing.Size(104, 16)
        Me.lblSaldoFirma.TabIndex = 27
        Me.lblSaldoFirma.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSaldoGast
        '
        Me.lblSaldoGast.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSaldoGast.Location = New System.Drawing.Point(376, 52)
        Me.lblSaldoGast.Name = "lblSaldoGast"
        Me.lblSaldoGast.Size = New System.Drawing.Size(100, 16)
        Me.lblSaldoGast.TabIndex = 26
        Me.lblSaldoGast.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(244, 52)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(128, 16)
        Me.Label16.TabIndex = 25
        Me.Label16.Text = "Saldo Gast"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTelefon
        '
        Me.lblTelefon.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTelefon.Location = New System.Drawing.Point(868, 52)
        Me.lblTelefon.Name = "lblTelefon"
        Me.lblTelefon.Size = New System.Drawing.Size(200, 16)
        Me.lblTelefon.TabIndex = 24
        Me.lblTelefon.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(728, 52)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(136, 16)
        Me.Label14.TabIndex = 23
        Me.Label14.Text = "Telefon Gast"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVerankert
        '
        Me.lblVerankert.BackColor = System.Drawing.Color.Gold
        Me.lblVerankert.ForeColor = System.Drawing.Color.Black
        Me.lblVerankert.Location = New System.Drawing.Point(928, 4)
        Me.lblVerankert.Name = "lblVerankert"
        Me.lblVerankert.Size = New System.Drawing.Size(92, 16)
        Me.lblVerankert.TabIndex = 22
        Me.lblVerankert.Text = "VERANKERT"
        Me.lblVerankert.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblVerankert.Visible = False
        '
        'lblZeit
        '
        Me.lblZeit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblZeit.Location = New System.Drawing.Point(868, 4)
        Me.lblZeit.Name = "lblZeit"
        Me.lblZeit.Size = New System.Drawing.Size(56, 16)
        Me.lblZeit.TabIndex = 19
        Me.lblZeit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(728, 4)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(136, 16)
        Me.Label12.TabIndex = 18
        Me.Label12.Text = "Ankunftzeit"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBemerkung
        '
        Me.lblBemerkung.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBemerkung.Location = New System.Drawing.Point(140, 36)
        Me.lblBemerkung.Name = "lblBemerkung"
        Me.lblBemerkung.Size = New System.Drawing.Size(576, 16)
        Me.lblBemerkung.TabIndex = 17
        Me.lblBemerkung.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(4, 36)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(132, 16)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Bemerkung"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblOption
        '
        Me.lblOption.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOption.Location = New System.Drawing.Point(648, 4)
        Me.lblOption.Name = "lblOption"
        Me.lblOption.Size = New System.Drawing.Size(68, 16)
        Me.lblOption.TabIndex = 15
        Me.lblOption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(566, 4)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(78, 16)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Option"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBesteller
        '
        Me.lblBesteller.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBesteller.Location = New System.Drawing.Point(868, 20)
        Me.lblBesteller.Name = "lblBesteller"
        Me.lblBesteller.Size = New System.Drawing.Size(152, 16)
        Me.lblBesteller.TabIndex = 11
        Me.lblBesteller.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label
        '
        Me.label.Location = New System.Drawing.Point(728, 20)
        Me.label.Name = "label"
        Me.label.Size = New System.Drawing.Size(136, 16)
        Me.label.TabIndex = 10
        Me.label.Text = "Besteller /  Firma"
        Me.label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAbreise
        '
        Me.lblAbreise.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbreise.Location = New System.Drawing.Point(492, 4)
        Me.lblAbreise.Name = "lblAbreise"
        Me.lblAbreise.Size = New System.Drawing.Size(68, 16)
        Me.lblAbreise.TabIndex = 9
        Me.lblAbreise.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAnreise
        '
        Me.lblAnreise.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAnreise.Location = New System.Drawing.Point(344, 4)
        Me.lblAnreise.Name = "lblAnreise"
        Me.lblAnreise.Size = New System.Drawing.Size(72, 16)
        Me.lblAnreise.TabIndex = 8
        Me.lblAnreise.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(420, 4)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(68, 16)
        Me.Label11.TabIndex = 7
        Me.Label11.Text = "Abreise"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(272, 4)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(68, 16)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "Anreise"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblResNr
        '
        Me.lblResNr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblResNr.Location = New System.Drawing.Point(868, 36)
        Me.lblResNr.Name = "lblResNr"
        Me.lblResNr.Size = New System.Drawing.Size(56, 16)
        Me.lblResNr.TabIndex = 5
        Me.lblResNr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblInfoZeile
        '
        Me.lblInfoZeile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblInfoZeile.Location = New System.Drawing.Point(140, 20)
        Me.lblInfoZeile.Name = "lblInfoZeile"
        Me.lblInfoZeile.Size = New System.Drawing.Size(576, 16)
        Me.lblInfoZeile.TabIndex = 4
        Me.lblInfoZeile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblKurzname
        '
        Me.lblKurzname.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblKurzname.Location = New System.Drawing.Point(140, 4)
        Me.lblKurzname.Name = "lblKurzname"
        Me.lblKurzname.Size = New System.Drawing.Size(128, 16)
        Me.lblKurzname.TabIndex = 3
        Me.lblKurzname.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(728, 36)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(136, 16)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Reserv.- Nr."
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(4, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(132, 16)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Gast Infozeile"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(4, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(132, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Gast Kurzname"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Location = New System.Drawing.Point(0, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(216, 21)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Freie Zimmer und Betten >"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'BlinkTimer
        '
        Me.BlinkTimer.Interval = 500
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.lblGesamt4)
        Me.Panel2.Controls.Add(Me.lblGesamt3)
        Me.Panel2.Controls.Add(Me.lblGesamt2)
        Me.Panel2.Controls.Add(Me.lblGesamt1)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.lblProPerson)
        Me.Panel2.Controls.Add(Me.lblSonder4)
        Me.Panel2.Controls.Add(Me.lblSonder3)
        Me.Panel2.Controls.Add(Me.lblSonder2)
        Me.Panel2.Controls.Add(Me.lblSonder1)
        Me.Panel2.Controls.Add(Me.lblSonder)
        Me.Panel2.Controls.Add(Me.lblKategorie)
        Me.Panel2.Controls.Add(Me.lblKatInfo)
        Me.Panel2.Controls.Add(Me.lblSchnitt4)
        Me.Panel2.Controls.Add(Me.lblSchnitt3)
        Me.Panel2.Controls.Add(Me.lblSchnitt2)
        Me.Panel2.Controls.Add(Me.lblSchnitt1)
        Me.Panel2.Controls.Add(Me.lblp4)
        Me.Panel2.Controls.Add(Me.lblp3)
        Me.Panel2.Controls.Add(Me.lblp2)
        Me.Panel2.Controls.Add(Me.lblp1)
        Me.Panel2.Location = New System.Drawing.Point(240, 312)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(800, 72)
        Me.Panel2.TabIndex = 37
        Me.Panel2.Visible = False
        '
        'lblGesamt4
        '
        Me.lblGesamt4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGesamt4.Location = New System.Drawing.Point(716, 52)
        Me.lblGesamt4.Name = "lblGesamt4"
        Me.lblGesamt4.Size = New System.Drawing.Size(76, 16)
        Me.lblGesamt4.TabIndex = 23
        Me.lblGesamt4.Tag = "NOMULT"
        Me.lblGesamt4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblGesamt3
        '
        Me.lblGesamt3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGesamt3.Location = New System.Drawing.Point(716, 36)
        Me.lblGesamt3.Name = "lblGesamt3"
        Me.lblGesamt3.Size = New System.Drawing.Size(76, 16)
        Me.lblGesamt3.TabIndex = 22
        Me.lblGesamt3.Tag = "NOMULT"
        Me.lblGesamt3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblGesamt2
        '
        Me.lblGesamt2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGesamt2.Location = New System.Drawing.Point(716, 20)
        Me.lblGesamt2.Name = "lblGesamt2"
        Me.lblGesamt2.Size = New System.Drawing.Size(76, 16)
        Me.lblGesamt2.TabIndex = 21
        Me.lblGesamt2.Tag = "NOMULT"
        Me.lblGesamt2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblGesamt1
        '
        Me.lblGesamt1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGesamt1.Location = New System.Drawing.Point(716, 4)
        Me.lblGesamt1.Name = "lblGesamt1"
        Me.lblGesamt1.Size = New System.Drawing.Size(76, 16)
        Me.lblGesamt1.TabIndex = 20
        Me.lblGesamt1.Tag = "NOMULT"
        Me.lblGesamt1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(636, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 60)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Gesamtpreis je Zimmer"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblProPerson
        '
        Me.lblProPerson.Location = New System.Drawing.Point(448, 28)
        Me.lblProPerson.Name = "lblProPerson"
        Me.lblProPerson.Size = New System.Drawing.Size(92, 16)
        Me.lblProPerson.TabIndex = 18
        Me.lblProPerson.Text = "Pro Person"
        Me.lblProPerson.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSonder4
        '
        Me.lblSonder4.BackColor = System.Drawing.Color.Yellow
        Me.lblSonder4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSonder4.Location = New System.Drawing.Point(548, 52)
        Me.lblSonder4.Name = "lblSonder4"
        Me.lblSonder4.Size = New System.Drawing.Size(84, 16)
        Me.lblSonder4.TabIndex = 17
        Me.lblSonder4.Tag = "NOMULT"
        Me.lblSonder4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSonder4.Visible = False
        '
        'lblSonder3
        '
        Me.lblSonder3.BackColor = System.Drawing.Color.Yellow
        Me.lblSonder3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSonder3.Location = New System.Drawing.Point(548, 36)
        Me.lblSonder3.Name = "lblSonder3"
        Me.lblSonder3.Size = New System.Drawing.Size(84, 16)
        Me.lblSonder3.TabIndex = 16
        Me.lblSonder3.Tag = "NOMULT"
        Me.lblSonder3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSonder3.Visible = False
        '
        'lblSonder2
        '
        Me.lblSonder2.BackColor = System.Drawing.Color.Yellow
        Me.lblSonder2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSonder2.Location = New System.Drawing.Point(548, 20)
        Me.lblSonder2.Name = "lblSonder2"
        Me.lblSonder2.Size = New System.Drawing.Size(84, 16)
        Me.lblSonder2.TabIndex = 15
        Me.lblSonder2.Tag = "NOMULT"
        Me.lblSonder2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSonder2.Visible = False
        '
        'lblSonder1
        '
        Me.lblSonder1.BackColor = System.Drawing.Color.Yellow
        Me.lblSonder1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSonder1.Location = New System.Drawing.Point(548, 4)
        Me.lblSonder1.Name = "lblSonder1"
        Me.lblSonder1.Size = New System.Drawing.Size(84, 16)
        Me.lblSonder1.TabIndex = 14
        Me.lblSonder1.Tag = "NOMULT"
        Me.lblSonder1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSonder1.Visible = False
        '
        'lblSonder
        '
        Me.lblSonder.ForeColor = System.Drawing.Color.Red
        Me.lblSonder.Location = New System.Drawing.Point(448, 8)
        Me.lblSonder.Name = "lblSonder"
        Me.lblSonder.Size = New System.Drawing.Size(92, 16)
        Me.lblSonder.TabIndex = 13
        Me.lblSonder.Text = "Sonderpreis"
        Me.lblSonder.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSonder.Visible = False
        '
        'lblKategorie
        '
        Me.lblKategorie.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKategorie.Location = New System.Drawing.Point(4, 44)
        Me.lblKategorie.Name = "lblKategorie"
        Me.lblKategorie.Size = New System.Drawing.Size(192, 24)
        Me.lblKategorie.TabIndex = 12
        Me.lblKategorie.Tag = "NOMULT"
        Me.lblKategorie.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblKatInfo
        '
        Me.lblKatInfo.Location = New System.Drawing.Point(4, 6)
        Me.lblKatInfo.Name = "lblKatInfo"
        Me.lblKatInfo.Size = New System.Drawing.Size(192, 34)
        Me.lblKatInfo.TabIndex = 11
        Me.lblKatInfo.Tag = "NOMULT"
        Me.lblKatInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSchnitt4
        '
        Me.lblSchnitt4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnitt4.Location = New System.Drawing.Point(356, 52)
        Me.lblSchnitt4.Name = "lblSchnitt4"
        Me.lblSchnitt4.Size = New System.Drawing.Size(88, 16)
        Me.lblSchnitt4.TabIndex = 8
        Me.lblSchnitt4.Tag = "NOMULT"
        Me.lblSchnitt4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSchnitt3
        '
        Me.lblSchnitt3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnitt3.Location = New System.Drawing.Point(356, 36)
        Me.lblSchnitt3.Name = "lblSchnitt3"
        Me.lblSchnitt3.Size = New System.Drawing.Size(88, 16)
        Me.lblSchnitt3.TabIndex = 7
        Me.lblSchnitt3.Tag = "NOMULT"
        Me.lblSchnitt3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSchnitt2
        '
        Me.lblSchnitt2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnitt2.Location = New System.Drawing.Point(356, 20)
        Me.lblSchnitt2.Name = "lblSchnitt2"
        Me.lblSchnitt2.Size = New System.Drawing.Size(88, 16)
        Me.lblSchnitt2.TabIndex = 6
        Me.lblSchnitt2.Tag = "NOMULT"
        Me.lblSchnitt2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSchnitt1
        '
        Me.lblSchnitt1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnitt1.Location = New System.Drawing.Point(356, 4)
        Me.lblSchnitt1.Name = "lblSchnitt1"
        Me.lblSchnitt1.Size = New System.Drawing.Size(88, 16)
        Me.lblSchnitt1.TabIndex = 5
        Me.lblSchnitt1.Tag = "NOMULT"
        Me.lblSchnitt1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblp4
        '
        Me.lblp4.Location = New System.Drawing.Point(200, 52)
        Me.lblp4.Name = "lblp4"
        Me.lblp4.Size = New System.Drawing.Size(152, 16)
        Me.lblp4.TabIndex = 4
        Me.lblp4.Text = "vier und mehr Personen"
        Me.lblp4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblp3
        '
        Me.lblp3.Location = New System.Drawing.Point(200, 36)
        Me.lblp3.Name = "lblp3"
        Me.lblp3.Size = New System.Drawing.Size(152, 16)
        Me.lblp3.TabIndex = 3
        Me.lblp3.Text = "drei Personen"
        Me.lblp3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblp2
        '
        Me.lblp2.Location = New System.Drawing.Point(200, 20)
        Me.lblp2.Name = "lblp2"
        Me.lblp2.Size = New System.Drawing.Size(152, 16)
        Me.lblp2.TabIndex = 2
        Me.lblp2.Text = "zwei Personen"
        Me.lblp2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblp1
        '
        Me.lblp1.Location = New System.Drawing.Point(200, 4)
        Me.lblp1.Name = "lblp1"
        Me.lblp1.Size = New System.Drawing.Size(152, 16)
        Me.lblp1.TabIndex = 1
        Me.lblp1.Text = "eine Person"
        Me.lblp1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btmPrint
        '
        Me.btmPrint.BackColor = System.Drawing.Color.Transparent
        Me.btmPrint.BackgroundImage = CType(resources.GetObject("btmPrint.BackgroundImage"), System.Drawing.Image)
        Me.btmPrint.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btmPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btmPrint.Location = New System.Drawing.Point(104, 30)
        Me.btmPrint.Name = "btmPrint"
        Me.btmPrint.Size = New System.Drawing.Size(30, 30)
        Me.btmPrint.TabIndex = 38
        Me.btmPrint.Tag = "NOMULT"
        Me.btmPrint.UseVisualStyleBackColor = False
        '
        'btmSuchGast
        '
        Me.btmSuchGast.BackColor = System.Drawing.Color.Transparent
        Me.btmSuchGast.BackgroundImage = CType(resources.GetObject("btmSuchGast.BackgroundImage"), System.Drawing.Image)
        Me.btmSuchGast.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btmSuchGast.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btmSuchGast.Location = New System.Drawing.Point(141, 30)
        Me.btmSuchGast.Name = "btmSuchGast"
        Me.btmSuchGast.Size = New System.Drawing.Size(30, 30)
        Me.btmSuchGast.TabIndex = 39
        Me.btmSuchGast.Tag = "NOMULT"
        Me.btmSuchGast.UseVisualStyleBackColor = False
        '
        'btmClose
        '
        Me.btmClose.BackColor = System.Drawing.Color.Transparent
        Me.btmClose.BackgroundImage = CType(resources.GetObject("btmClose.BackgroundImage"), System.Drawing.Image)
        Me.btmClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btmClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btmClose.Location = New System.Drawing.Point(178, 30)
        Me.btmClose.Name = "btmClose"
        Me.btmClose.Size = New System.Drawing.Size(30, 30)
        Me.btmClose.TabIndex = 40
        Me.btmClose.Tag = "NOMULT"
        Me.btmClose.UseVisualStyleBackColor = False
        '
        'btmWarteliste
        '
        Me.btmWarteliste.BackColor = System.Drawing.Color.Transparent
        Me.btmWarteliste.BackgroundImage = CType(resources.GetObject("btmWarteliste.BackgroundImage"), System.Drawing.Image)
        Me.btmWarteliste.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btmWarteliste.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btmWarteliste.Location = New System.Drawing.Point(2, 30)
        Me.btmWarteliste.Name = "btmWarteliste"
        Me.btmWarteliste.Size = New System.Drawing.Size(30, 30)
        Me.btmWarteliste.TabIndex = 41
        Me.btmWarteliste.Tag = "NOMULT"
        Me.btmWarteliste.UseVisualStyleBackColor = False
        '
        'btmWochekleiner
        '
        Me.btmWochekleiner.BackColor = System.Drawing.Color.Transparent
        Me.btmWochekleiner.BackgroundImage = CType(resources.GetObject("btmWochekleiner.BackgroundImage"), System.Drawing.Image)
        Me.btmWochekleiner.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btmWochekleiner.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btmWochekleiner.Location = New System.Drawing.Point(70, 30)
        Me.btmWochekleiner.Name = "btmWochekleiner"
        Me.btmWochekleiner.Size = New System.Drawing.Size(30, 30)
        Me.btmWochekleiner.TabIndex = 43
        Me.btmWochekleiner.Tag = "NOMULT"
        Me.btmWochekleiner.UseVisualStyleBackColor = False
        '
        'btmWochemehr
        '
        Me.btmWochemehr.BackColor = System.Drawing.Color.Transparent
        Me.btmWochemehr.BackgroundImage = CType(resources.GetObject("btmWochemehr.BackgroundImage"), System.Drawing.Image)
        Me.btmWochemehr.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btmWochemehr.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btmWochemehr.Location = New System.Drawing.Point(36, 30)
        Me.btmWochemehr.Name = "btmWochemehr"
        Me.btmWochemehr.Size = New System.Drawing.Size(30, 30)
        Me.btmWochemehr.TabIndex = 44
        Me.btmWochemehr.Tag = "NOMULT"
        Me.btmWochemehr.UseVisualStyleBackColor = False
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(1, 1)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(1195, 22)
        Me.lblInfo.TabIndex = 45
        Me.lblInfo.Tag = "NOMULT"
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblToolbox
        '
        Me.lblToolbox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblToolbox.BackColor = System.Drawing.Color.Transparent
        Me.lblToolbox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblToolbox.Location = New System.Drawing.Point(1049, 44)
        Me.lblToolbox.Name = "lblToolbox"
        Me.lblToolbox.Size = New System.Drawing.Size(126, 40)
        Me.lblToolbox.TabIndex = 46
        Me.lblToolbox.Tag = "NOMULT"
        Me.lblToolbox.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImListSymbole
        '
        Try
            Me.ImListSymbole.ImageStream = CType(resources.GetObject("ImListSymbole.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.ImListSymbole.TransparentColor = System.Drawing.Color.Transparent
            Me.ImListSymbole.Images.SetKeyName(0, "Dollar2.png")
            Me.ImListSymbole.Images.SetKeyName(1, "Dollar.png")
            Me.ImListSymbole.Images.SetKeyName(2, "Doppelkopf.png")
            Me.ImListSymbole.Images.SetKeyName(3, "Glocke.png")
            Me.ImListSymbole.Images.SetKeyName(4, "Key.png")
            Me.ImListSymbole.Images.SetKeyName(5, "Klammer.png")
            Me.ImListSymbole.Images.SetKeyName(6, "Kuchen.png")
            Me.ImListSymbole.Images.SetKeyName(7, "Umzug.png")
        Catch
            gbl_ErrorBehandelt = True
        End Try
        '
        'frmBLP
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1196, 715)
        Me.Controls.Add(Me.lblToolbox)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.btmWochemehr)
        Me.Controls.Add(Me.btmWochekleiner)
        Me.Controls.Add(Me.btmWarteliste)
        Me.Controls.Add(Me.btmClose)
        Me.Controls.Add(Me.btmSuchGast)
        Me.Controls.Add(Me.btmPrint)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PnlKalender)
        Me.Controls.Add(Me.btmUmschaltNameMekmal)
        Me.Controls.Add(Me.btmSortmerkmal)
        Me.Controls.Add(Me.btmSortkategorie)
        Me.Controls.Add(Me.btmSortzimmer)
        Me.Controls.Add(Me.PicFreieZimmer)
        Me.Controls.Add(Me.PicEreignis)
        Me.Controls.Add(Me.PicDatum)
        Me.Controls.Add(Me.Panel)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 280)
        Me.Name = "frmBLP"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.PicDatum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicEreignis, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicFreieZimmer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel.ResumeLayout(False)
        CType(Me.PicZimTag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picZimmer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlKalender.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
