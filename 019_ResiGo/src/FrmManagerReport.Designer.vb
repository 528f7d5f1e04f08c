Partial Class FrmManagerReport
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmManagerReport))
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblFLDTag = New System.Windows.Forms.Label
        Me.lblLUebernD = New System.Windows.Forms.Label
        Me.lblVUebernD = New System.Windows.Forms.Label
        Me.lblVorJahr2 = New System.Windows.Forms.Label
        Me.lblLfdJahr2 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.lblVBelegtD = New System.Windows.Forms.Label
        Me.lblLBelegtD = New System.Windows.Forms.Label
        Me.lblVFreiD = New System.Windows.Forms.Label
        Me.lblLFreiD = New System.Windows.Forms.Label
        Me.lblVAuslastungD = New System.Windows.Forms.Label
        Me.lblLAuslastungD = New System.Windows.Forms.Label
        Me.lblVAuslastungM = New System.Windows.Forms.Label
        Me.lblLAuslastungM = New System.Windows.Forms.Label
        Me.lblVFreiM = New System.Windows.Forms.Label
        Me.lblLFreiM = New System.Windows.Forms.Label
        Me.lblVBelegtM = New System.Windows.Forms.Label
        Me.lblLBelegtM = New System.Windows.Forms.Label
        Me.lblvUebernM = New System.Windows.Forms.Label
        Me.lblLUebernM = New System.Windows.Forms.Label
        Me.lblFLDMonat = New System.Windows.Forms.Label
        Me.lblVAuslastungY = New System.Windows.Forms.Label
        Me.lblLAuslastungY = New System.Windows.Forms.Label
        Me.lblVFreiY = New System.Windows.Forms.Label
        Me.lblLFreiY = New System.Windows.Forms.Label
        Me.lblVBelegtY = New System.Windows.Forms.Label
        Me.lblLBelegtY = New System.Windows.Forms.Label
        Me.lblVUebernY = New System.Windows.Forms.Label
        Me.lblLUebernY = New System.Windows.Forms.Label
        Me.lblFLDJahr = New System.Windows.Forms.Label
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.LineShape7 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.LineShape6 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.LineShape5 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.LineShape4 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.LineShape2 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.PrintForm1 = New Microsoft.VisualBasic.PowerPacks.Printing.PrintForm(Me.components)
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.lblVorJahr3 = New System.Windows.Forms.Label
        Me.lblLfdJahr3 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.lblVAnreiseZimmerD = New System.Windows.Forms.Label
        Me.lblLAnreiseZimmerD = New System.Windows.Forms.Label
        Me.lblVAbreiseZimmerD = New System.Windows.Forms.Label
        Me.lblLAbreiseZimmerD = New System.Windows.Forms.Label
        Me.lblVAnreisePersD = New System.Windows.Forms.Label
        Me.lblLAnreisePersD = New System.Windows.Forms.Label
        Me.lblVAbreisePersD = New System.Windows.Forms.Label
        Me.lblLAbreisePersD = New System.Windows.Forms.Label
        Me.lblVAbreisePersM = New System.Windows.Forms.Label
        Me.lblLAbreisePersM = New System.Windows.Forms.Label
        Me.lblVAnreisePersM = New System.Windows.Forms.Label
        Me.lblLAnreisePersM = New System.Windows.Forms.Label
        Me.lblVAbreiseZimmerM = New System.Windows.Forms.Label
        Me.lblLAbreiseZimmerM = New System.Windows.Forms.Label
        Me.lblVAnreiseZimmerM = New System.Windows.Forms.Label
        Me.lblLAnreiseZimmerM = New System.Windows.Forms.Label
        Me.lblVAbreisePersY = New System.Windows.Forms.Label
        Me.lblLAbreisePersY = New System.Windows.Forms.Label
        Me.lblVAnreisePersY = New System.Windows.Forms.Label
        Me.lblLAnreisePersY = New System.Windows.Forms.Label
        Me.lblVAbreiseZimmerY = New System.Windows.Forms.Label
        Me.lblLAbreiseZimmerY = New System.Windows.Forms.Label
        Me.lblVAnreiseZimmerY = New System.Windows.Forms.Label
        Me.lblLAnreiseZimmerY = New System.Windows.Forms.Label
        Me.lblVorJahr4 = New System.Windows.Forms.Label
        Me.lblLfdJahr4 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.VBerechnetTotalD = New System.Windows.Forms.Label
        Me.LBerechnetTotalD = New System.Windows.Forms.Label
        Me.VBerechnetSonstD = New System.Windows.Forms.Label
        Me.LBerechnetSonstD = New System.Windows.Forms.Label
        Me.VBerechnetLogisD = New System.Windows.Forms.Label
        Me.LBerechnetLogisD = New System.Windows.Forms.Label
        Me.VGebuchtTotalD = New System.Windows.Forms.Label
        Me.LGebuchtTotalD = New System.Windows.Forms.Label
        Me.VGebuchtSonstD = New System.Windows.Forms.Label
        Me.LGebuchtSonstD = New System.Windows.Forms.Label
        Me.VGebuchtLogisD = New System.Windows.Forms.Label
        Me.LGebuchtLogisD = New System.Windows.Forms.Label
        Me.lblVorJahr5 = New System.Windows.Forms.Label
        Me.lblLfdJahr5 = New System.Windows.Forms.Label
        Me.Label51 = New System.Windows.Forms.Label
        Me.VBerechnetTotalM = New System.Windows.Forms.Label
        Me.LBerechnetTotalM = New System.Windows.Forms.Label
        Me.VBerechnetSonstM = New System.Windows.Forms.Label
        Me.LBerechnetSonstM = New System.Windows.Forms.Label
        Me.VBerechnetLogisM = New System.Windows.Forms.Label
        Me.LBerechnetLogisM = New System.Windows.Forms.Label
        Me.VBerechnetTotalY = New System.Windows.Forms.Label
        Me.LBerechnetTotalY = New System.Windows.Forms.Label
        Me.VBerechnetSonstY = New System.Windows.Forms.Label
        Me.LBerechnetSonstY = New System.Windows.Forms.Label
        Me.VBerechnetLogisY = New System.Windows.Forms.Label
        Me.LBerechnetLogisY = New System.Windows.Forms.Label
        Me.VGebuchtTotalM = New System.Windows.Forms.Label
        Me.LGebuchtTotalM = New System.Windows.Forms.Label
        Me.VGebuchtSonstM = New System.Windows.Forms.Label
        Me.LGebuchtSonstM = New System.Windows.Forms.Label
        Me.VGebuchtLogisM = New System.Windows.Forms.Label
        Me.LGebuchtLogisM = New System.Windows.Forms.Label
        Me.VGebuchtTotalY = New System.Windows.Forms.Label
        Me.LGebuchtTotalY = New System.Windows.Forms.Label
        Me.VGebuchtSonstY = New System.Windows.Forms.Label
        Me.LGebuchtSonstY = New System.Windows.Forms.Label
        Me.VGebuchtLogisY = New System.Windows.Forms.Label
        Me.LGebuchtLogisY = New System.Windows.Forms.Label
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Label19 = New System.Windows.Forms.Label
        Me.lblNichtSaldo = New System.Windows.Forms.Label
        Me.lblNichtAnzahl = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label84 = New System.Windows.Forms.Label
        Me.Label85 = New System.Windows.Forms.Label
        Me.Label86 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label40 = New System.Windows.Forms.Label
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.Label42 = New System.Windows.Forms.Label
        Me.Label43 = New System.Windows.Forms.Label
        Me.Label45 = New System.Windows.Forms.Label
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.Label55 = New System.Windows.Forms.Label
        Me.Label56 = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me.Label47 = New System.Windows.Forms.Label
        Me.Label48 = New System.Windows.Forms.Label
        Me.Label52 = New System.Windows.Forms.Label
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.Label50 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.Label53 = New System.Windows.Forms.Label
        Me.Label54 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label38 = New System.Windows.Forms.Label
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label59 = New System.Windows.Forms.Label
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label44 = New System.Windows.Forms.Label
        Me.Label49 = New System.Windows.Forms.Label
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label57 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label58 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.lblKopf = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.lblOffenTotal = New System.Windows.Forms.Label
        Me.lblDoppelklick = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.lblSchnittLogis = New System.Windows.Forms.Label
        Me.lblSchnittSonst = New System.Windows.Forms.Label
        Me.lblSchnittSonstZimmer = New System.Windows.Forms.Label
        Me.lblSchnittLogisZimmer = New System.Windows.Forms.Label
        Me.Label60 = New System.Windows.Forms.Label
        Me.Label61 = New System.Windows.Forms.Label
        Me.lblTagesschnitt = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(2, 118)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Übernachtungen"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFLDTag
        '
        Me.lblFLDTag.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblFLDTag.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFLDTag.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFLDTag.Location = New System.Drawing.Point(218, 33)
        Me.lblFLDTag.Name = "lblFLDTag"
        Me.lblFLDTag.Size = New System.Drawing.Size(247, 20)
        Me.lblFLDTag.TabIndex = 3
        Me.lblFLDTag.Tag = "NOMULT"
        Me.lblFLDTag.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLUebernD
        '
        Me.lblLUebernD.Location = New System.Drawing.Point(339, 112)
        Me.lblLUebernD.Name = "lblLUebernD"
        Me.lblLUebernD.Size = New System.Drawing.Size(56, 19)
        Me.lblLUebernD.TabIndex = 6
        Me.lblLUebernD.Tag = "NOMULT"
        Me.lblLUebernD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVUebernD
        '
        Me.lblVUebernD.Location = New System.Drawing.Point(339, 131)
        Me.lblVUebernD.Name = "lblVUebernD"
        Me.lblVUebernD.Size = New System.Drawing.Size(56, 19)
        Me.lblVUebernD.TabIndex = 8
        Me.lblVUebernD.Tag = "NOMULT"
        Me.lblVUebernD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVorJahr2
        '
        Me.lblVorJahr2.Location = New System.Drawing.Point(145, 131)
        Me.lblVorJahr2.Name = "lblVorJahr2"
        Me.lblVorJahr2.Size = New System.Drawing.Size(68, 19)
        Me.lblVorJahr2.TabIndex = 12
        Me.lblVorJahr2.Tag = "NOMULT"
        Me.lblVorJahr2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLfdJahr2
        '
        Me.lblLfdJahr2.Location = New System.Drawing.Point(145, 112)
        Me.lblLfdJahr2.Name = "lblLfdJahr2"
        Me.lblLfdJahr2.Size = New System.Drawing.Size(68, 19)
        Me.lblLfdJahr2.TabIndex = 11
        Me.lblLfdJahr2.Tag = "NOMULT"
        Me.lblLfdJahr2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(2, 98)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(133, 20)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "Auslastung"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVBelegtD
        '
        Me.lblVBelegtD.Location = New System.Drawing.Point(219, 131)
        Me.lblVBelegtD.Name = "lblVBelegtD"
        Me.lblVBelegtD.Size = New System.Drawing.Size(56, 19)
        Me.lblVBelegtD.TabIndex = 17
        Me.lblVBelegtD.Tag = "NOMULT"
        Me.lblVBelegtD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLBelegtD
        '
        Me.lblLBelegtD.Location = New System.Drawing.Point(219, 112)
        Me.lblLBelegtD.Name = "lblLBelegtD"
        Me.lblLBelegtD.Size = New System.Drawing.Size(56, 19)
        Me.lblLBelegtD.TabIndex = 16
        Me.lblLBelegtD.Tag = "NOMULT"
        Me.lblLBelegtD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVFreiD
        '
        Me.lblVFreiD.Location = New System.Drawing.Point(279, 131)
        Me.lblVFreiD.Name = "lblVFreiD"
        Me.lblVFreiD.Size = New System.Drawing.Size(56, 19)
        Me.lblVFreiD.TabIndex = 19
        Me.lblVFreiD.Tag = "NOMULT"
        Me.lblVFreiD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLFreiD
        '
        Me.lblLFreiD.Location = New System.Drawing.Point(279, 112)
        Me.lblLFreiD.Name = "lblLFreiD"
        Me.lblLFreiD.Size = New System.Drawing.Size(56, 19)
        Me.lblLFreiD.TabIndex = 18
        Me.lblLFreiD.Tag = "NOMULT"
        Me.lblLFreiD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVAuslastungD
        '
        Me.lblVAuslastungD.Location = New System.Drawing.Point(398, 131)
        Me.lblVAuslastungD.Name = "lblVAuslastungD"
        Me.lblVAuslastungD.Size = New System.Drawing.Size(61, 19)
        Me.lblVAuslastungD.TabIndex = 21
        Me.lblVAuslastungD.Tag = "NOMULT"
        Me.lblVAuslastungD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLAuslastungD
        '
        Me.lblLAuslastungD.Location = New System.Drawing.Point(398, 112)
        Me.lblLAuslastungD.Name = "lblLAuslastungD"
        Me.lblLAuslastungD.Size = New System.Drawing.Size(61, 19)
        Me.lblLAuslastungD.TabIndex = 20
        Me.lblLAuslastungD.Tag = "NOMULT"
        Me.lblLAuslastungD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVAuslastungM
        '
        Me.lblVAuslastungM.Location = New System.Drawing.Point(668, 131)
        Me.lblVAuslastungM.Name = "lblVAuslastungM"
        Me.lblVAuslastungM.Size = New System.Drawing.Size(61, 19)
        Me.lblVAuslastungM.TabIndex = 37
        Me.lblVAuslastungM.Tag = "NOMULT"
        Me.lblVAuslastungM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLAuslastungM
        '
        Me.lblLAuslastungM.Location = New System.Drawing.Point(668, 112)
        Me.lblLAuslastungM.Name = "lblLAuslastungM"
        Me.lblLAuslastungM.Size = New System.Drawing.Size(61, 19)
        Me.lblLAuslastungM.TabIndex = 36
        Me.lblLAuslastungM.Tag = "NOMULT"
        Me.lblLAuslastungM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVFreiM
        '
        Me.lblVFreiM.Location = New System.Drawing.Point(543, 131)
        Me.lblVFreiM.Name = "lblVFreiM"
        Me.lblVFreiM.Size = New System.Drawing.Size(56, 19)
        Me.lblVFreiM.TabIndex = 35
        Me.lblVFreiM.Tag = "NOMULT"
        Me.lblVFreiM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLFreiM
        '
        Me.lblLFreiM.Location = New System.Drawing.Point(543, 112)
        Me.lblLFreiM.Name = "lblLFreiM"
        Me.lblLFreiM.Size = New System.Drawing.Size(56, 19)
        Me.lblLFreiM.TabIndex = 34
        Me.lblLFreiM.Tag = "NOMULT"
        Me.lblLFreiM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVBelegtM
        '
        Me.lblVBelegtM.Location = New System.Drawing.Point(484, 131)
        Me.lblVBelegtM.Name = "lblVBelegtM"
        Me.lblVBelegtM.Size = New System.Drawing.Size(56, 19)
        Me.lblVBelegtM.TabIndex = 33
        Me.lblVBelegtM.Tag = "NOMULT"
        Me.lblVBelegtM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLBelegtM
        '
        Me.lblLBelegtM.Location = New System.Drawing.Point(484, 112)
        Me.lblLBelegtM.Name = "lblLBelegtM"
        Me.lblLBelegtM.Size = New System.Drawing.Size(56, 19)
        Me.lblLBelegtM.TabIndex = 32
        Me.lblLBelegtM.Tag = "NOMULT"
        Me.lblLBelegtM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblvUebernM
        '
        Me.lblvUebernM.Location = New System.Drawing.Point(605, 131)
        Me.lblvUebernM.Name = "lblvUebernM"
        Me.lblvUebernM.Size = New System.Drawing.Size(56, 19)
        Me.lblvUebernM.TabIndex = 27
        Me.lblvUebernM.Tag = "NOMULT"
        Me.lblvUebernM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLUebernM
        '
        Me.lblLUebernM.Location = New System.Drawing.Point(605, 112)
        Me.lblLUebernM.Name = "lblLUebernM"
        Me.lblLUebernM.Size = New System.Drawing.Size(56, 19)
        Me.lblLUebernM.TabIndex = 25
        Me.lblLUebernM.Tag = "NOMULT"
        Me.lblLUebernM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFLDMonat
        '
        Me.lblFLDMonat.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblFLDMonat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFLDMonat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFLDMonat.Location = New System.Drawing.Point(484, 34)
        Me.lblFLDMonat.Name = "lblFLDMonat"
        Me.lblFLDMonat.Size = New System.Drawing.Size(249, 20)
        Me.lblFLDMonat.TabIndex = 22
        Me.lblFLDMonat.Tag = "NOMULT"
        Me.lblFLDMonat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblVAuslastungY
        '
        Me.lblVAuslastungY.Location = New System.Drawing.Point(933, 132)
        Me.lblVAuslastungY.Name = "lblVAuslastungY"
        Me.lblVAuslastungY.Size = New System.Drawing.Size(61, 19)
        Me.lblVAuslastungY.TabIndex = 53
        Me.lblVAuslastungY.Tag = "NOMULT"
        Me.lblVAuslastungY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLAuslastungY
        '
        Me.lblLAuslastungY.Location = New System.Drawing.Point(933, 113)
        Me.lblLAuslastungY.Name = "lblLAuslastungY"
        Me.lblLAuslastungY.Size = New System.Drawing.Size(61, 19)
        Me.lblLAuslastungY.TabIndex = 52
        Me.lblLAuslastungY.Tag = "NOMULT"
        Me.lblLAuslastungY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVFreiY
        '
        Me.lblVFreiY.Location = New System.Drawing.Point(811, 132)
        Me.lblVFreiY.Name = "lblVFreiY"
        Me.lblVFreiY.Size = New System.Drawing.Size(57, 19)
        Me.lblVFreiY.TabIndex = 51
        Me.lblVFreiY.Tag = "NOMULT"
        Me.lblVFreiY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLFreiY
        '
        Me.lblLFreiY.Location = New System.Drawing.Point(811, 113)
        Me.lblLFreiY.Name = "lblLFreiY"
        Me.lblLFreiY.Size = New System.Drawing.Size(57, 19)
        Me.lblLFreiY.TabIndex = 50
        Me.lblLFreiY.Tag = "NOMULT"
        Me.lblLFreiY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVBelegtY
        '
        Me.lblVBelegtY.Location = New System.Drawing.Point(750, 132)
        Me.lblVBelegtY.Name = "lblVBelegtY"
        Me.lblVBelegtY.Size = New System.Drawing.Size(56, 19)
        Me.lblVBelegtY.TabIndex = 49
        Me.lblVBelegtY.Tag = "NOMULT"
        Me.lblVBelegtY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLBelegtY
        '
        Me.lblLBelegtY.Location = New System.Drawing.Point(750, 113)
        Me.lblLBelegtY.Name = "lblLBelegtY"
        Me.lblLBelegtY.Size = New System.Drawing.Size(56, 19)
        Me.lblLBelegtY.TabIndex = 48
        Me.lblLBelegtY.Tag = "NOMULT"
        Me.lblLBelegtY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVUebernY
        '
        Me.lblVUebernY.Location = New System.Drawing.Point(872, 132)
        Me.lblVUebernY.Name = "lblVUebernY"
        Me.lblVUebernY.Size = New System.Drawing.Size(56, 19)
        Me.lblVUebernY.TabIndex = 43
        Me.lblVUebernY.Tag = "NOMULT"
        Me.lblVUebernY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLUebernY
        '
        Me.lblLUebernY.Location = New System.Drawing.Point(872, 113)
        Me.lblLUebernY.Name = "lblLUebernY"
        Me.lblLUebernY.Size = New System.Drawing.Size(55, 19)
        Me.lblLUebernY.TabIndex = 41
        Me.lblLUebernY.Tag = "NOMULT"
        Me.lblLUebernY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFLDJahr
        '
        Me.lblFLDJahr.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblFLDJahr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFLDJahr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFLDJahr.Location = New System.Drawing.Point(747, 35)
        Me.lblFLDJahr.Name = "lblFLDJahr"
        Me.lblFLDJahr.Size = New System.Drawing.Size(250, 20)
        Me.lblFLDJahr.TabIndex = 38
        Me.lblFLDJahr.Tag = "NOMULT"
        Me.lblFLDJahr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape7, Me.LineShape6, Me.LineShape5, Me.LineShape4, Me.LineShape2, Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(1006, 711)
        Me.ShapeContainer1.TabIndex = 54
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape7
        '
        Me.LineShape7.Name = "LineShape7"
        Me.LineShape7.X1 = 7
        Me.LineShape7.X2 = 999
        Me.LineShape7.Y1 = 429
        Me.LineShape7.Y2 = 429
        '
        'LineShape6
        '
        Me.LineShape6.Name = "LineShape6"
        Me.LineShape6.X1 = 8
        Me.LineShape6.X2 = 1000
        Me.LineShape6.Y1 = 348
        Me.LineShape6.Y2 = 348
        '
        'LineShape5
        '
        Me.LineShape5.Name = "LineShape5"
        Me.LineShape5.X1 = 4
        Me.LineShape5.X2 = 996
        Me.LineShape5.Y1 = 261
        Me.LineShape5.Y2 = 261
        '
        'LineShape4
        '
        Me.LineShape4.Name = "LineShape4"
        Me.LineShape4.X1 = 4
        Me.LineShape4.X2 = 996
        Me.LineShape4.Y1 = 158
        Me.LineShape4.Y2 = 158
        '
        'LineShape2
        '
        Me.LineShape2.BorderWidth = 2
        Me.LineShape2.Name = "LineShape2"
        Me.LineShape2.X1 = 740
        Me.LineShape2.X2 = 739
        Me.LineShape2.Y1 = 35
        Me.LineShape2.Y2 = 429
        '
        'LineShape1
        '
        Me.LineShape1.BorderWidth = 2
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 474
        Me.LineShape1.X2 = 473
        Me.LineShape1.Y1 = 33
        Me.LineShape1.Y2 = 430
        '
        'PrintForm1
        '
        Me.PrintForm1.DocumentName = "document"
        Me.PrintForm1.Form = Me
        Me.PrintForm1.PrintAction = System.Drawing.Printing.PrintAction.PrintToPrinter
        Me.PrintForm1.PrinterSettings = CType(resources.GetObject("PrintForm1.PrinterSettings"), System.Drawing.Printing.PrinterSettings)
        Me.PrintForm1.PrintFileName = Nothing
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnClose.Location = New System.Drawing.Point(882, 682)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(118, 24)
        Me.btnClose.TabIndex = 65
        Me.btnClose.Text = "Beenden"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnPrint
        '
        Me.btnPrint.BackColor = System.Drawing.SystemColors.Control
        Me.btnPrint.Location = New System.Drawing.Point(675, 682)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(118, 24)
        Me.btnPrint.TabIndex = 66
        Me.btnPrint.Text = "Drucken"
        Me.btnPrint.UseVisualStyleBackColor = False
        '
        'lblVorJahr3
        '
        Me.lblVorJahr3.Location = New System.Drawing.Point(146, 236)
        Me.lblVorJahr3.Name = "lblVorJahr3"
        Me.lblVorJahr3.Size = New System.Drawing.Size(68, 19)
        Me.lblVorJahr3.TabIndex = 69
        Me.lblVorJahr3.Tag = "NOMULT"
        Me.lblVorJahr3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLfdJahr3
        '
        Me.lblLfdJahr3.Location = New System.Drawing.Point(146, 217)
        Me.lblLfdJahr3.Name = "lblLfdJahr3"
        Me.lblLfdJahr3.Size = New System.Drawing.Size(68, 19)
        Me.lblLfdJahr3.TabIndex = 68
        Me.lblLfdJahr3.Tag = "NOMULT"
        Me.lblLfdJahr3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(3, 213)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(133, 20)
        Me.Label18.TabIndex = 67
        Me.Label18.Text = "An- Abreisen"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVAnreiseZimmerD
        '
        Me.lblVAnreiseZimmerD.Location = New System.Drawing.Point(221, 235)
        Me.lblVAnreiseZimmerD.Name = "lblVAnreiseZimmerD"
        Me.lblVAnreiseZimmerD.Size = New System.Drawing.Size(59, 19)
        Me.lblVAnreiseZimmerD.TabIndex = 73
        Me.lblVAnreiseZimmerD.Tag = "NOMULT"
        Me.lblVAnreiseZimmerD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLAnreiseZimmerD
        '
        Me.lblLAnreiseZimmerD.Location = New System.Drawing.Point(221, 216)
        Me.lblLAnreiseZimmerD.Name = "lblLAnreiseZimmerD"
        Me.lblLAnreiseZimmerD.Size = New System.Drawing.Size(59, 19)
        Me.lblLAnreiseZimmerD.TabIndex = 72
        Me.lblLAnreiseZimmerD.Tag = "NOMULT"
        Me.lblLAnreiseZimmerD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVAbreiseZimmerD
        '
        Me.lblVAbreiseZimmerD.Location = New System.Drawing.Point(344, 234)
        Me.lblVAbreiseZimmerD.Name = "lblVAbreiseZimmerD"
        Me.lblVAbreiseZimmerD.Size = New System.Drawing.Size(57, 19)
        Me.lblVAbreiseZimmerD.TabIndex = 75
        Me.lblVAbreiseZimmerD.Tag = "NOMULT"
        Me.lblVAbreiseZimmerD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLAbreiseZimmerD
        '
        Me.lblLAbreiseZimmerD.Location = New System.Drawing.Point(344, 215)
        Me.lblLAbreiseZimmerD.Name = "lblLAbreiseZimmerD"
        Me.lblLAbreiseZimmerD.Size = New System.Drawing.Size(57, 19)
        Me.lblLAbreiseZimmerD.TabIndex = 74
        Me.lblLAbreiseZimmerD.Tag = "NOMULT"
        Me.lblLAbreiseZimmerD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVAnreisePersD
        '
        Me.lblVAnreisePersD.Location = New System.Drawing.Point(283, 234)
        Me.lblVAnreisePersD.Name = "lblVAnreisePersD"
        Me.lblVAnreisePersD.Size = New System.Drawing.Size(52, 19)
        Me.lblVAnreisePersD.TabIndex = 78
        Me.lblVAnreisePersD.Tag = "NOMULT"
        Me.lblVAnreisePersD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLAnreisePersD
        '
        Me.lblLAnreisePersD.Location = New System.Drawing.Point(283, 215)
        Me.lblLAnreisePersD.Name = "lblLAnreisePersD"
        Me.lblLAnreisePersD.Size = New System.Drawing.Size(52, 19)
        Me.lblLAnreisePersD.TabIndex = 77
        Me.lblLAnreisePersD.Tag = "NOMULT"
        Me.lblLAnreisePersD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVAbreisePersD
        '
        Me.lblVAbreisePersD.Location = New System.Drawing.Point(408, 235)
        Me.lblVAbreisePersD.Name = "lblVAbreisePersD"
        Me.lblVAbreisePersD.Size = New System.Drawing.Size(52, 19)
        Me.lblVAbreisePersD.TabIndex = 81
        Me.lblVAbreisePersD.Tag = "NOMULT"
        Me.lblVAbreisePersD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLAbreisePersD
        '
        Me.lblLAbreisePersD.Location = New System.Drawing.Point(408, 216)
        Me.lblLAbreisePersD.Name = "lblLAbreisePersD"
        Me.lblLAbreisePersD.Size = New System.Drawing.Size(52, 19)
        Me.lblLAbreisePersD.TabIndex = 80
        Me.lblLAbreisePersD.Tag = "NOMULT"
        Me.lblLAbreisePersD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVAbreisePersM
        '
        Me.lblVAbreisePersM.Location = New System.Drawing.Point(672, 234)
        Me.lblVAbreisePersM.Name = "lblVAbreisePersM"
        Me.lblVAbreisePersM.Size = New System.Drawing.Size(52, 19)
        Me.lblVAbreisePersM.TabIndex = 93
        Me.lblVAbreisePersM.Tag = "NOMULT"
        Me.lblVAbreisePersM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLAbreisePersM
        '
        Me.lblLAbreisePersM.Location = New System.Drawing.Point(672, 215)
        Me.lblLAbreisePersM.Name = "lblLAbreisePersM"
        Me.lblLAbreisePersM.Size = New System.Drawing.Size(52, 19)
        Me.lblLAbreisePersM.TabIndex = 92
        Me.lblLAbreisePersM.Tag = "NOMULT"
        Me.lblLAbreisePersM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVAnreisePersM
        '
        Me.lblVAnreisePersM.Location = New System.Drawing.Point(547, 233)
        Me.lblVAnreisePersM.Name = "lblVAnreisePersM"
        Me.lblVAnreisePersM.Size = New System.Drawing.Size(52, 19)
        Me.lblVAnreisePersM.TabIndex = 90
        Me.lblVAnreisePersM.Tag = "NOMULT"
        Me.lblVAnreisePersM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLAnreisePersM
        '
        Me.lblLAnreisePersM.Location = New System.Drawing.Point(547, 214)
        Me.lblLAnreisePersM.Name = "lblLAnreisePersM"
        Me.lblLAnreisePersM.Size = New System.Drawing.Size(52, 19)
        Me.lblLAnreisePersM.TabIndex = 89
        Me.lblLAnreisePersM.Tag = "NOMULT"
        Me.lblLAnreisePersM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVAbreiseZimmerM
        '
        Me.lblVAbreiseZimmerM.Location = New System.Drawing.Point(608, 233)
        Me.lblVAbreiseZimmerM.Name = "lblVAbreiseZimmerM"
        Me.lblVAbreiseZimmerM.Size = New System.Drawing.Size(52, 19)
        Me.lblVAbreiseZimmerM.TabIndex = 87
        Me.lblVAbreiseZimmerM.Tag = "NOMULT"
        Me.lblVAbreiseZimmerM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLAbreiseZimmerM
        '
        Me.lblLAbreiseZimmerM.Location = New System.Drawing.Point(608, 214)
        Me.lblLAbreiseZimmerM.Name = "lblLAbreiseZimmerM"
        Me.lblLAbreiseZimmerM.Size = New System.Drawing.Size(52, 19)
        Me.lblLAbreiseZimmerM.TabIndex = 86
        Me.lblLAbreiseZimmerM.Tag = "NOMULT"
        Me.lblLAbreiseZimmerM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVAnreiseZimmerM
        '
        Me.lblVAnreiseZimmerM.Location = New System.Drawing.Point(485, 234)
        Me.lblVAnreiseZimmerM.Name = "lblVAnreiseZimmerM"
        Me.lblVAnreiseZimmerM.Size = New System.Drawing.Size(61, 19)
        Me.lblVAnreiseZimmerM.TabIndex = 85
        Me.lblVAnreiseZimmerM.Tag = "NOMULT"
        Me.lblVAnreiseZimmerM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLAnreiseZimmerM
        '
        Me.lblLAnreiseZimmerM.Location = New System.Drawing.Point(485, 215)
        Me.lblLAnreiseZimmerM.Name = "lblLAnreiseZimmerM"
        Me.lblLAnreiseZimmerM.Size = New System.Drawing.Size(61, 19)
        Me.lblLAnreiseZimmerM.TabIndex = 84
        Me.lblLAnreiseZimmerM.Tag = "NOMULT"
        Me.lblLAnreiseZimmerM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVAbreisePersY
        '
        Me.lblVAbreisePersY.Location = New System.Drawing.Point(944, 232)
        Me.lblVAbreisePersY.Name = "lblVAbreisePersY"
        Me.lblVAbreisePersY.Size = New System.Drawing.Size(52, 19)
        Me.lblVAbreisePersY.TabIndex = 105
        Me.lblVAbreisePersY.Tag = "NOMULT"
        Me.lblVAbreisePersY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLAbreisePersY
        '
        Me.lblLAbreisePersY.Location = New System.Drawing.Point(944, 213)
        Me.lblLAbreisePersY.Name = "lblLAbreisePersY"
        Me.lblLAbreisePersY.Size = New System.Drawing.Size(52, 19)
        Me.lblLAbreisePersY.TabIndex = 104
        Me.lblLAbreisePersY.Tag = "NOMULT"
        Me.lblLAbreisePersY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVAnreisePersY
        '
        Me.lblVAnreisePersY.Location = New System.Drawing.Point(815, 231)
        Me.lblVAnreisePersY.Name = "lblVAnreisePersY"
        Me.lblVAnreisePersY.Size = New System.Drawing.Size(52, 19)
        Me.lblVAnreisePersY.TabIndex = 102
        Me.lblVAnreisePersY.Tag = "NOMULT"
        Me.lblVAnreisePersY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLAnreisePersY
        '
        Me.lblLAnreisePersY.Location = New System.Drawing.Point(815, 212)
        Me.lblLAnreisePersY.Name = "lblLAnreisePersY"
        Me.lblLAnreisePersY.Size = New System.Drawing.Size(52, 19)
        Me.lblLAnreisePersY.TabIndex = 101
        Me.lblLAnreisePersY.Tag = "NOMULT"
        Me.lblLAnreisePersY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVAbreiseZimmerY
        '
        Me.lblVAbreiseZimmerY.Location = New System.Drawing.Point(876, 231)
        Me.lblVAbreiseZimmerY.Name = "lblVAbreiseZimmerY"
        Me.lblVAbreiseZimmerY.Size = New System.Drawing.Size(52, 19)
        Me.lblVAbreiseZimmerY.TabIndex = 99
        Me.lblVAbreiseZimmerY.Tag = "NOMULT"
        Me.lblVAbreiseZimmerY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLAbreiseZimmerY
        '
        Me.lblLAbreiseZimmerY.Location = New System.Drawing.Point(876, 212)
        Me.lblLAbreiseZimmerY.Name = "lblLAbreiseZimmerY"
        Me.lblLAbreiseZimmerY.Size = New System.Drawing.Size(52, 19)
        Me.lblLAbreiseZimmerY.TabIndex = 98
        Me.lblLAbreiseZimmerY.Tag = "NOMULT"
        Me.lblLAbreiseZimmerY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVAnreiseZimmerY
        '
        Me.lblVAnreiseZimmerY.Location = New System.Drawing.Point(748, 232)
        Me.lblVAnreiseZimmerY.Name = "lblVAnreiseZimmerY"
        Me.lblVAnreiseZimmerY.Size = New System.Drawing.Size(62, 19)
        Me.lblVAnreiseZimmerY.TabIndex = 97
        Me.lblVAnreiseZimmerY.Tag = "NOMULT"
        Me.lblVAnreiseZimmerY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLAnreiseZimmerY
        '
        Me.lblLAnreiseZimmerY.Location = New System.Drawing.Point(748, 213)
        Me.lblLAnreiseZimmerY.Name = "lblLAnreiseZimmerY"
        Me.lblLAnreiseZimmerY.Size = New System.Drawing.Size(62, 19)
        Me.lblLAnreiseZimmerY.TabIndex = 96
        Me.lblLAnreiseZimmerY.Tag = "NOMULT"
        Me.lblLAnreiseZimmerY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVorJahr4
        '
        Me.lblVorJahr4.Location = New System.Drawing.Point(147, 322)
        Me.lblVorJahr4.Name = "lblVorJahr4"
        Me.lblVorJahr4.Size = New System.Drawing.Size(68, 19)
        Me.lblVorJahr4.TabIndex = 108
        Me.lblVorJahr4.Tag = "NOMULT"
        Me.lblVorJahr4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLfdJahr4
        '
        Me.lblLfdJahr4.Location = New System.Drawing.Point(147, 303)
        Me.lblLfdJahr4.Name = "lblLfdJahr4"
        Me.lblLfdJahr4.Size = New System.Drawing.Size(68, 19)
        Me.lblLfdJahr4.TabIndex = 107
        Me.lblLfdJahr4.Tag = "NOMULT"
        Me.lblLfdJahr4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(4, 298)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(133, 20)
        Me.Label21.TabIndex = 106
        Me.Label21.Text = "Umsatz berechnet"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VBerechnetTotalD
        '
        Me.VBerechnetTotalD.Location = New System.Drawing.Point(387, 322)
        Me.VBerechnetTotalD.Name = "VBerechnetTotalD"
        Me.VBerechnetTotalD.Size = New System.Drawing.Size(79, 19)
        Me.VBerechnetTotalD.TabIndex = 117
        Me.VBerechnetTotalD.Tag = "NOMULT"
        Me.VBerechnetTotalD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LBerechnetTotalD
        '
        Me.LBerechnetTotalD.Location = New System.Drawing.Point(387, 303)
        Me.LBerechnetTotalD.Name = "LBerechnetTotalD"
        Me.LBerechnetTotalD.Size = New System.Drawing.Size(79, 19)
        Me.LBerechnetTotalD.TabIndex = 116
        Me.LBerechnetTotalD.Tag = "NOMULT"
        Me.LBerechnetTotalD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VBerechnetSonstD
        '
        Me.VBerechnetSonstD.Location = New System.Drawing.Point(303, 322)
        Me.VBerechnetSonstD.Name = "VBerechnetSonstD"
        Me.VBerechnetSonstD.Size = New System.Drawing.Size(79, 19)
        Me.VBerechnetSonstD.TabIndex = 115
        Me.VBerechnetSonstD.Tag = "NOMULT"
        Me.VBerechnetSonstD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LBerechnetSonstD
        '
        Me.LBerechnetSonstD.Location = New System.Drawing.Point(303, 303)
        Me.LBerechnetSonstD.Name = "LBerechnetSonstD"
        Me.LBerechnetSonstD.Size = New System.Drawing.Size(79, 19)
        Me.LBerechnetSonstD.TabIndex = 114
        Me.LBerechnetSonstD.Tag = "NOMULT"
        Me.LBerechnetSonstD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VBerechnetLogisD
        '
        Me.VBerechnetLogisD.Location = New System.Drawing.Point(219, 322)
        Me.VBerechnetLogisD.Name = "VBerechnetLogisD"
        Me.VBerechnetLogisD.Size = New System.Drawing.Size(79, 19)
        Me.VBerechnetLogisD.TabIndex = 113
        Me.VBerechnetLogisD.Tag = "NOMULT"
        Me.VBerechnetLogisD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LBerechnetLogisD
        '
        Me.LBerechnetLogisD.Location = New System.Drawing.Point(219, 303)
        Me.LBerechnetLogisD.Name = "LBerechnetLogisD"
        Me.LBerechnetLogisD.Size = New System.Drawing.Size(79, 19)
        Me.LBerechnetLogisD.TabIndex = 112
        Me.LBerechnetLogisD.Tag = "NOMULT"
        Me.LBerechnetLogisD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VGebuchtTotalD
        '
        Me.VGebuchtTotalD.Location = New System.Drawing.Point(386, 403)
        Me.VGebuchtTotalD.Name = "VGebuchtTotalD"
        Me.VGebuchtTotalD.Size = New System.Drawing.Size(79, 19)
        Me.VGebuchtTotalD.TabIndex = 126
        Me.VGebuchtTotalD.Tag = "NOMULT"
        Me.VGebuchtTotalD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LGebuchtTotalD
        '
        Me.LGebuchtTotalD.Location = New System.Drawing.Point(386, 384)
        Me.LGebuchtTotalD.Name = "LGebuchtTotalD"
        Me.LGebuchtTotalD.Size = New System.Drawing.Size(79, 19)
        Me.LGebuchtTotalD.TabIndex = 125
        Me.LGebuchtTotalD.Tag = "NOMULT"
        Me.LGebuchtTotalD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VGebuchtSonstD
        '
        Me.VGebuchtSonstD.Location = New System.Drawing.Point(302, 403)
        Me.VGebuchtSonstD.Name = "VGebuchtSonstD"
        Me.VGebuchtSonstD.Size = New System.Drawing.Size(81, 19)
        Me.VGebuchtSonstD.TabIndex = 124
        Me.VGebuchtSonstD.Tag = "NOMULT"
        Me.VGebuchtSonstD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LGebuchtSonstD
        '
        Me.LGebuchtSonstD.Location = New System.Drawing.Point(302, 384)
        Me.LGebuchtSonstD.Name = "LGebuchtSonstD"
        Me.LGebuchtSonstD.Size = New System.Drawing.Size(81, 19)
        Me.LGebuchtSonstD.TabIndex = 123
        Me.LGebuchtSonstD.Tag = "NOMULT"
        Me.LGebuchtSonstD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VGebuchtLogisD
        '
        Me.VGebuchtLogisD.Location = New System.Drawing.Point(218, 403)
        Me.VGebuchtLogisD.Name = "VGebuchtLogisD"
        Me.VGebuchtLogisD.Size = New System.Drawing.Size(79, 19)
        Me.VGebuchtLogisD.TabIndex = 122
        Me.VGebuchtLogisD.Tag = "NOMULT"
        Me.VGebuchtLogisD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LGebuchtLogisD
        '
        Me.LGebuchtLogisD.Location = New System.Drawing.Point(218, 384)
        Me.LGebuchtLogisD.Name = "LGebuchtLogisD"
        Me.LGebuchtLogisD.Size = New System.Drawing.Size(79, 19)
        Me.LGebuchtLogisD.TabIndex = 121
        Me.LGebuchtLogisD.Tag = "NOMULT"
        Me.LGebuchtLogisD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVorJahr5
        '
        Me.lblVorJahr5.Location = New System.Drawing.Point(146, 403)
        Me.lblVorJahr5.Name = "lblVorJahr5"
        Me.lblVorJahr5.Size = New System.Drawing.Size(68, 19)
        Me.lblVorJahr5.TabIndex = 120
        Me.lblVorJahr5.Tag = "NOMULT"
        Me.lblVorJahr5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLfdJahr5
        '
        Me.lblLfdJahr5.Location = New System.Drawing.Point(146, 384)
        Me.lblLfdJahr5.Name = "lblLfdJahr5"
        Me.lblLfdJahr5.Size = New System.Drawing.Size(68, 19)
        Me.lblLfdJahr5.TabIndex = 119
        Me.lblLfdJahr5.Tag = "NOMULT"
        Me.lblLfdJahr5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label51
        '
        Me.Label51.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.Location = New System.Drawing.Point(3, 379)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(133, 20)
        Me.Label51.TabIndex = 118
        Me.Label51.Text = "Umsatz gebucht"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VBerechnetTotalM
        '
        Me.VBerechnetTotalM.Location = New System.Drawing.Point(652, 322)
        Me.VBerechnetTotalM.Name = "VBerechnetTotalM"
        Me.VBerechnetTotalM.Size = New System.Drawing.Size(79, 19)
        Me.VBerechnetTotalM.TabIndex = 138
        Me.VBerechnetTotalM.Tag = "NOMULT"
        Me.VBerechnetTotalM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LBerechnetTotalM
        '
        Me.LBerechnetTotalM.Location = New System.Drawing.Point(652, 303)
        Me.LBerechnetTotalM.Name = "LBerechnetTotalM"
        Me.LBerechnetTotalM.Size = New System.Drawing.Size(79, 19)
        Me.LBerechnetTotalM.TabIndex = 137
        Me.LBerechnetTotalM.Tag = "NOMULT"
        Me.LBerechnetTotalM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VBerechnetSonstM
        '
        Me.VBerechnetSonstM.Location = New System.Drawing.Point(568, 322)
        Me.VBerechnetSonstM.Name = "VBerechnetSonstM"
        Me.VBerechnetSonstM.Size = New System.Drawing.Size(79, 19)
        Me.VBerechnetSonstM.TabIndex = 136
        Me.VBerechnetSonstM.Tag = "NOMULT"
        Me.VBerechnetSonstM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LBerechnetSonstM
        '
        Me.LBerechnetSonstM.Location = New System.Drawing.Point(568, 303)
        Me.LBerechnetSonstM.Name = "LBerechnetSonstM"
        Me.LBerechnetSonstM.Size = New System.Drawing.Size(79, 19)
        Me.LBerechnetSonstM.TabIndex = 135
        Me.LBerechnetSonstM.Tag = "NOMULT"
        Me.LBerechnetSonstM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VBerechnetLogisM
        '
        Me.VBerechnetLogisM.Location = New System.Drawing.Point(484, 322)
        Me.VBerechnetLogisM.Name = "VBerechnetLogisM"
        Me.VBerechnetLogisM.Size = New System.Drawing.Size(79, 19)
        Me.VBerechnetLogisM.TabIndex = 134
        Me.VBerechnetLogisM.Tag = "NOMULT"
        Me.VBerechnetLogisM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LBerechnetLogisM
        '
        Me.LBerechnetLogisM.Location = New System.Drawing.Point(484, 303)
        Me.LBerechnetLogisM.Name = "LBerechnetLogisM"
        Me.LBerechnetLogisM.Size = New System.Drawing.Size(79, 19)
        Me.LBerechnetLogisM.TabIndex = 133
        Me.LBerechnetLogisM.Tag = "NOMULT"
        Me.LBerechnetLogisM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VBerechnetTotalY
        '
        Me.VBerechnetTotalY.Location = New System.Drawing.Point(920, 322)
        Me.VBerechnetTotalY.Name = "VBerechnetTotalY"
        Me.VBerechnetTotalY.Size = New System.Drawing.Size(79, 19)
        Me.VBerechnetTotalY.TabIndex = 147
        Me.VBerechnetTotalY.Tag = "NOMULT"
        Me.VBerechnetTotalY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LBerechnetTotalY
        '
        Me.LBerechnetTotalY.Location = New System.Drawing.Point(920, 303)
        Me.LBerechnetTotalY.Name = "LBerechnetTotalY"
        Me.LBerechnetTotalY.Size = New System.Drawing.Size(79, 19)
        Me.LBerechnetTotalY.TabIndex = 146
        Me.LBerechnetTotalY.Tag = "NOMULT"
        Me.LBerechnetTotalY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VBerechnetSonstY
        '
        Me.VBerechnetSonstY.Location = New System.Drawing.Point(836, 322)
        Me.VBerechnetSonstY.Name = "VBerechnetSonstY"
        Me.VBerechnetSonstY.Size = New System.Drawing.Size(79, 19)
        Me.VBerechnetSonstY.TabIndex = 145
        Me.VBerechnetSonstY.Tag = "NOMULT"
        Me.VBerechnetSonstY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LBerechnetSonstY
        '
        Me.LBerechnetSonstY.Location = New System.Drawing.Point(836, 303)
        Me.LBerechnetSonstY.Name = "LBerechnetSonstY"
        Me.LBerechnetSonstY.Size = New System.Drawing.Size(79, 19)
        Me.LBerechnetSonstY.TabIndex = 144
        Me.LBerechnetSonstY.Tag = "NOMULT"
        Me.LBerechnetSonstY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VBerechnetLogisY
        '
        Me.VBerechnetLogisY.Location = New System.Drawing.Point(752, 322)
        Me.VBerechnetLogisY.Name = "VBerechnetLogisY"
        Me.VBerechnetLogisY.Size = New System.Drawing.Size(79, 19)
        Me.VBerechnetLogisY.TabIndex = 143
        Me.VBerechnetLogisY.Tag = "NOMULT"
        Me.VBerechnetLogisY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LBerechnetLogisY
        '
        Me.LBerechnetLogisY.Location = New System.Drawing.Point(752, 303)
        Me.LBerechnetLogisY.Name = "LBerechnetLogisY"
        Me.LBerechnetLogisY.Size = New System.Drawing.Size(79, 19)
        Me.LBerechnetLogisY.TabIndex = 142
        Me.LBerechnetLogisY.Tag = "NOMULT"
        Me.LBerechnetLogisY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VGebuchtTotalM
        '
        Me.VGebuchtTotalM.Location = New System.Drawing.Point(653, 403)
        Me.VGebuchtTotalM.Name = "VGebuchtTotalM"
        Me.VGebuchtTotalM.Size = New System.Drawing.Size(79, 19)
        Me.VGebuchtTotalM.TabIndex = 156
        Me.VGebuchtTotalM.Tag = "NOMULT"
        Me.VGebuchtTotalM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LGebuchtTotalM
        '
        Me.LGebuchtTotalM.Location = New System.Drawing.Point(653, 384)
        Me.LGebuchtTotalM.Name = "LGebuchtTotalM"
        Me.LGebuchtTotalM.Size = New System.Drawing.Size(79, 19)
        Me.LGebuchtTotalM.TabIndex = 155
        Me.LGebuchtTotalM.Tag = "NOMULT"
        Me.LGebuchtTotalM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VGebuchtSonstM
        '
        Me.VGebuchtSonstM.Location = New System.Drawing.Point(569, 403)
        Me.VGebuchtSonstM.Name = "VGebuchtSonstM"
        Me.VGebuchtSonstM.Size = New System.Drawing.Size(79, 19)
        Me.VGebuchtSonstM.TabIndex = 154
        Me.VGebuchtSonstM.Tag = "NOMULT"
        Me.VGebuchtSonstM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LGebuchtSonstM
        '
        Me.LGebuchtSonstM.Location = New System.Drawing.Point(569, 384)
        Me.LGebuchtSonstM.Name = "LGebuchtSonstM"
        Me.LGebuchtSonstM.Size = New System.Drawing.Size(79, 19)
        Me.LGebuchtSonstM.TabIndex = 153
        Me.LGebuchtSonstM.Tag = "NOMULT"
        Me.LGebuchtSonstM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VGebuchtLogisM
        '
        Me.VGebuchtLogisM.Location = New System.Drawing.Point(485, 403)
        Me.VGebuchtLogisM.Name = "VGebuchtLogisM"
        Me.VGebuchtLogisM.Size = New System.Drawing.Size(79, 19)
        Me.VGebuchtLogisM.TabIndex = 152
        Me.VGebuchtLogisM.Tag = "NOMULT"
        Me.VGebuchtLogisM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LGebuchtLogisM
        '
        Me.LGebuchtLogisM.Location = New System.Drawing.Point(485, 384)
        Me.LGebuchtLogisM.Name = "LGebuchtLogisM"
        Me.LGebuchtLogisM.Size = New System.Drawing.Size(79, 19)
        Me.LGebuchtLogisM.TabIndex = 151
        Me.LGebuchtLogisM.Tag = "NOMULT"
        Me.LGebuchtLogisM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VGebuchtTotalY
        '
        Me.VGebuchtTotalY.Location = New System.Drawing.Point(920, 403)
        Me.VGebuchtTotalY.Name = "VGebuchtTotalY"
        Me.VGebuchtTotalY.Size = New System.Drawing.Size(79, 19)
        Me.VGebuchtTotalY.TabIndex = 165
        Me.VGebuchtTotalY.Tag = "NOMULT"
        Me.VGebuchtTotalY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LGebuchtTotalY
        '
        Me.LGebuchtTotalY.Location = New System.Drawing.Point(920, 384)
        Me.LGebuchtTotalY.Name = "LGebuchtTotalY"
        Me.LGebuchtTotalY.Size = New System.Drawing.Size(79, 19)
        Me.LGebuchtTotalY.TabIndex = 164
        Me.LGebuchtTotalY.Tag = "NOMULT"
        Me.LGebuchtTotalY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VGebuchtSonstY
        '
        Me.VGebuchtSonstY.Location = New System.Drawing.Point(836, 403)
        Me.VGebuchtSonstY.Name = "VGebuchtSonstY"
        Me.VGebuchtSonstY.Size = New System.Drawing.Size(79, 19)
        Me.VGebuchtSonstY.TabIndex = 163
        Me.VGebuchtSonstY.Tag = "NOMULT"
        Me.VGebuchtSonstY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LGebuchtSonstY
        '
        Me.LGebuchtSonstY.Location = New System.Drawing.Point(836, 384)
        Me.LGebuchtSonstY.Name = "LGebuchtSonstY"
        Me.LGebuchtSonstY.Size = New System.Drawing.Size(79, 19)
        Me.LGebuchtSonstY.TabIndex = 162
        Me.LGebuchtSonstY.Tag = "NOMULT"
        Me.LGebuchtSonstY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VGebuchtLogisY
        '
        Me.VGebuchtLogisY.Location = New System.Drawing.Point(752, 403)
        Me.VGebuchtLogisY.Name = "VGebuchtLogisY"
        Me.VGebuchtLogisY.Size = New System.Drawing.Size(79, 19)
        Me.VGebuchtLogisY.TabIndex = 161
        Me.VGebuchtLogisY.Tag = "NOMULT"
        Me.VGebuchtLogisY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LGebuchtLogisY
        '
        Me.LGebuchtLogisY.Location = New System.Drawing.Point(752, 384)
        Me.LGebuchtLogisY.Name = "LGebuchtLogisY"
        Me.LGebuchtLogisY.Size = New System.Drawing.Size(79, 19)
        Me.LGebuchtLogisY.TabIndex = 160
        Me.LGebuchtLogisY.Tag = "NOMULT"
        Me.LGebuchtLogisY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ListView1
        '
        Me.ListView1.Location = New System.Drawing.Point(11, 463)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(636, 216)
        Me.ListView1.TabIndex = 166
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(78, 439)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(459, 18)
        Me.Label19.TabIndex = 167
        Me.Label19.Text = "Nicht berechnete Konten für bereits ausgecheckte Gäste"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNichtSaldo
        '
        Me.lblNichtSaldo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNichtSaldo.Location = New System.Drawing.Point(547, 436)
        Me.lblNichtSaldo.Name = "lblNichtSaldo"
        Me.lblNichtSaldo.Size = New System.Drawing.Size(100, 24)
        Me.lblNichtSaldo.TabIndex = 168
        Me.lblNichtSaldo.Tag = "NOMULT"
        Me.lblNichtSaldo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblNichtAnzahl
        '
        Me.lblNichtAnzahl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNichtAnzahl.Location = New System.Drawing.Point(12, 436)
        Me.lblNichtAnzahl.Name = "lblNichtAnzahl"
        Me.lblNichtAnzahl.Size = New System.Drawing.Size(60, 24)
        Me.lblNichtAnzahl.TabIndex = 169
        Me.lblNichtAnzahl.Tag = "NOMULT"
        Me.lblNichtAnzahl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel1.Controls.Add(Me.Label84)
        Me.Panel1.Controls.Add(Me.Label85)
        Me.Panel1.Controls.Add(Me.Label86)
        Me.Panel1.Location = New System.Drawing.Point(748, 269)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(248, 23)
        Me.Panel1.TabIndex = 170
        '
        'Label84
        '
        Me.Label84.Location = New System.Drawing.Point(82, 2)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(85, 18)
        Me.Label84.TabIndex = 162
        Me.Label84.Text = "Sonst."
        Me.Label84.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label85
        '
        Me.Label85.Location = New System.Drawing.Point(153, 2)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(93, 18)
        Me.Label85.TabIndex = 161
        Me.Label85.Text = "Gesamt"
        Me.Label85.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label86
        '
        Me.Label86.Location = New System.Drawing.Point(3, 2)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(73, 18)
        Me.Label86.TabIndex = 160
        Me.Label86.Text = "Logis"
        Me.Label86.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel2.Controls.Add(Me.Label20)
        Me.Panel2.Controls.Add(Me.Label27)
        Me.Panel2.Controls.Add(Me.Label29)
        Me.Panel2.Location = New System.Drawing.Point(748, 356)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(248, 23)
        Me.Panel2.TabIndex = 171
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(82, 2)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(83, 18)
        Me.Label20.TabIndex = 162
        Me.Label20.Text = "Sonst."
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(153, 2)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(93, 18)
        Me.Label27.TabIndex = 161
        Me.Label27.Text = "Gesamt"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(3, 2)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(73, 18)
        Me.Label29.TabIndex = 160
        Me.Label29.Text = "Logis"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel3.Controls.Add(Me.Label31)
        Me.Panel3.Controls.Add(Me.Label32)
        Me.Panel3.Controls.Add(Me.Label35)
        Me.Panel3.Location = New System.Drawing.Point(483, 356)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(248, 23)
        Me.Panel3.TabIndex = 172
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(86, 2)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(77, 18)
        Me.Label31.TabIndex = 162
        Me.Label31.Text = "Sonst."
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(153, 2)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(93, 18)
        Me.Label32.TabIndex = 161
        Me.Label32.Text = "Gesamt"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(3, 2)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(73, 18)
        Me.Label35.TabIndex = 160
        Me.Label35.Text = "Logis"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel4.Controls.Add(Me.Label36)
        Me.Panel4.Controls.Add(Me.Label39)
        Me.Panel4.Controls.Add(Me.Label40)
        Me.Panel4.Location = New System.Drawing.Point(218, 356)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(248, 23)
        Me.Panel4.TabIndex = 173
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(82, 2)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(83, 18)
        Me.Label36.TabIndex = 162
        Me.Label36.Text = "Sonst."
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(153, 2)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(93, 18)
        Me.Label39.TabIndex = 161
        Me.Label39.Text = "Gesamt"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(3, 2)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(73, 18)
        Me.Label40.TabIndex = 160
        Me.Label40.Text = "Logis"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel5.Controls.Add(Me.Label22)
        Me.Panel5.Controls.Add(Me.Label24)
        Me.Panel5.Controls.Add(Me.Label26)
        Me.Panel5.Location = New System.Drawing.Point(218, 269)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(248, 23)
        Me.Panel5.TabIndex = 174
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(82, 2)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(83, 18)
        Me.Label22.TabIndex = 162
        Me.Label22.Text = "Sonst."
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(171, 2)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(75, 18)
        Me.Label24.TabIndex = 161
        Me.Label24.Text = "Gesamt"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(3, 2)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(73, 18)
        Me.Label26.TabIndex = 160
        Me.Label26.Text = "Logis"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel6.Controls.Add(Me.Label42)
        Me.Panel6.Controls.Add(Me.Label43)
        Me.Panel6.Controls.Add(Me.Label45)
        Me.Panel6.Location = New System.Drawing.Point(483, 269)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(248, 23)
        Me.Panel6.TabIndex = 175
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(82, 2)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(82, 18)
        Me.Label42.TabIndex = 162
        Me.Label42.Text = "Sonst."
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(153, 2)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(93, 18)
        Me.Label43.TabIndex = 161
        Me.Label43.Text = "Gesamt"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label45
        '
        Me.Label45.Location = New System.Drawing.Point(3, 2)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(73, 18)
        Me.Label45.TabIndex = 160
        Me.Label45.Text = "Logis"
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel7.Controls.Add(Me.Label55)
        Me.Panel7.Controls.Add(Me.Label56)
        Me.Panel7.Controls.Add(Me.Label46)
        Me.Panel7.Controls.Add(Me.Label47)
        Me.Panel7.Controls.Add(Me.Label48)
        Me.Panel7.Controls.Add(Me.Label52)
        Me.Panel7.Location = New System.Drawing.Point(748, 169)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(248, 43)
        Me.Panel7.TabIndex = 176
        '
        'Label55
        '
        Me.Label55.Location = New System.Drawing.Point(132, 3)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(112, 14)
        Me.Label55.TabIndex = 111
        Me.Label55.Text = "Abreisen"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label56
        '
        Me.Label56.Location = New System.Drawing.Point(4, 3)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(122, 14)
        Me.Label56.TabIndex = 110
        Me.Label56.Text = "Anreisen"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label46
        '
        Me.Label46.Location = New System.Drawing.Point(189, 17)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(55, 20)
        Me.Label46.TabIndex = 107
        Me.Label46.Text = "Pers."
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(68, 17)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(52, 21)
        Me.Label47.TabIndex = 106
        Me.Label47.Text = "Pers."
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(116, 17)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(67, 22)
        Me.Label48.TabIndex = 105
        Me.Label48.Text = "Zimmer"
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label52
        '
        Me.Label52.Location = New System.Drawing.Point(4, 17)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(58, 23)
        Me.Label52.TabIndex = 104
        Me.Label52.Text = "Zimmer"
        Me.Label52.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel8.Controls.Add(Me.Label50)
        Me.Panel8.Controls.Add(Me.Label15)
        Me.Panel8.Controls.Add(Me.Label16)
        Me.Panel8.Controls.Add(Me.Label17)
        Me.Panel8.Controls.Add(Me.Label23)
        Me.Panel8.Controls.Add(Me.Label25)
        Me.Panel8.Location = New System.Drawing.Point(218, 169)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(248, 43)
        Me.Panel8.TabIndex = 177
        '
        'Label50
        '
        Me.Label50.Location = New System.Drawing.Point(133, 3)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(112, 14)
        Me.Label50.TabIndex = 109
        Me.Label50.Text = "Abreisen"
        Me.Label50.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(5, 3)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(122, 14)
        Me.Label15.TabIndex = 108
        Me.Label15.Text = "Anreisen"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(189, 17)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(55, 20)
        Me.Label16.TabIndex = 107
        Me.Label16.Text = "Pers."
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(68, 17)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(52, 21)
        Me.Label17.TabIndex = 106
        Me.Label17.Text = "Pers."
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(115, 17)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(68, 22)
        Me.Label23.TabIndex = 105
        Me.Label23.Text = "Zimmer"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(4, 17)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(58, 23)
        Me.Label25.TabIndex = 104
        Me.Label25.Text = "Zimmer"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel9.Controls.Add(Me.Label53)
        Me.Panel9.Controls.Add(Me.Label54)
        Me.Panel9.Controls.Add(Me.Label28)
        Me.Panel9.Controls.Add(Me.Label30)
        Me.Panel9.Controls.Add(Me.Label37)
        Me.Panel9.Controls.Add(Me.Label38)
        Me.Panel9.Location = New System.Drawing.Point(484, 169)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(248, 43)
        Me.Panel9.TabIndex = 178
        '
        'Label53
        '
        Me.Label53.Location = New System.Drawing.Point(132, 2)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(112, 14)
        Me.Label53.TabIndex = 111
        Me.Label53.Text = "Abreisen"
        Me.Label53.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label54
        '
        Me.Label54.Location = New System.Drawing.Point(4, 2)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(122, 14)
        Me.Label54.TabIndex = 110
        Me.Label54.Text = "Anreisen"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(189, 17)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(55, 20)
        Me.Label28.TabIndex = 107
        Me.Label28.Text = "Pers."
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(68, 17)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(52, 21)
        Me.Label30.TabIndex = 106
        Me.Label30.Text = "Pers."
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(115, 17)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(68, 22)
        Me.Label37.TabIndex = 105
        Me.Label37.Text = "Zimmer"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(4, 17)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(58, 23)
        Me.Label38.TabIndex = 104
        Me.Label38.Text = "Zimmer"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel10.Controls.Add(Me.Label8)
        Me.Panel10.Controls.Add(Me.Label59)
        Me.Panel10.Controls.Add(Me.Label41)
        Me.Panel10.Controls.Add(Me.Label44)
        Me.Panel10.Controls.Add(Me.Label49)
        Me.Panel10.Location = New System.Drawing.Point(747, 66)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(248, 40)
        Me.Panel10.TabIndex = 179
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(1, 1)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(119, 14)
        Me.Label8.TabIndex = 110
        Me.Label8.Text = "Zimmer"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label59
        '
        Me.Label59.Location = New System.Drawing.Point(127, 19)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(43, 18)
        Me.Label59.TabIndex = 109
        Me.Label59.Text = "Pers."
        Me.Label59.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(64, 18)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(57, 18)
        Me.Label41.TabIndex = 67
        Me.Label41.Text = "Frei"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(176, 18)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(69, 18)
        Me.Label44.TabIndex = 66
        Me.Label44.Text = "Auslastung"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label49
        '
        Me.Label49.Location = New System.Drawing.Point(3, 18)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(56, 18)
        Me.Label49.TabIndex = 65
        Me.Label49.Text = "Belegt"
        Me.Label49.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel11.Controls.Add(Me.Label2)
        Me.Panel11.Controls.Add(Me.Label57)
        Me.Panel11.Controls.Add(Me.Label4)
        Me.Panel11.Controls.Add(Me.Label5)
        Me.Panel11.Controls.Add(Me.Label6)
        Me.Panel11.Location = New System.Drawing.Point(216, 65)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(248, 40)
        Me.Panel11.TabIndex = 180
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 1)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(116, 14)
        Me.Label2.TabIndex = 109
        Me.Label2.Text = "Zimmer"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label57
        '
        Me.Label57.Location = New System.Drawing.Point(129, 19)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(46, 19)
        Me.Label57.TabIndex = 107
        Me.Label57.Text = "Pers."
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(65, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(52, 18)
        Me.Label4.TabIndex = 67
        Me.Label4.Text = "Frei"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(176, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(68, 18)
        Me.Label5.TabIndex = 66
        Me.Label5.Text = "Auslastung"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(3, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(59, 18)
        Me.Label6.TabIndex = 65
        Me.Label6.Text = "Belegt"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel12.Controls.Add(Me.Label3)
        Me.Panel12.Controls.Add(Me.Label58)
        Me.Panel12.Controls.Add(Me.Label7)
        Me.Panel12.Controls.Add(Me.Label11)
        Me.Panel12.Controls.Add(Me.Label12)
        Me.Panel12.Location = New System.Drawing.Point(483, 65)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(248, 40)
        Me.Panel12.TabIndex = 181
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(1, 1)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(115, 14)
        Me.Label3.TabIndex = 110
        Me.Label3.Text = "Zimmer"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label58
        '
        Me.Label58.Location = New System.Drawing.Point(122, 20)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(55, 18)
        Me.Label58.TabIndex = 108
        Me.Label58.Text = "Pers."
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(60, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 18)
        Me.Label7.TabIndex = 67
        Me.Label7.Text = "Frei"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(173, 20)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 18)
        Me.Label11.TabIndex = 66
        Me.Label11.Text = "Auslastung"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(1, 20)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(56, 18)
        Me.Label12.TabIndex = 65
        Me.Label12.Text = "Belegt"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblKopf
        '
        Me.lblKopf.BackColor = System.Drawing.Color.Gainsboro
        Me.lblKopf.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKopf.Location = New System.Drawing.Point(0, 0)
        Me.lblKopf.Name = "lblKopf"
        Me.lblKopf.Size = New System.Drawing.Size(1006, 25)
        Me.lblKopf.TabIndex = 185
        Me.lblKopf.Tag = "NOMULT"
        Me.lblKopf.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(661, 437)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(223, 23)
        Me.Label13.TabIndex = 186
        Me.Label13.Text = "Umsatz aller offenen Konten"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblOffenTotal
        '
        Me.lblOffenTotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOffenTotal.Location = New System.Drawing.Point(892, 437)
        Me.lblOffenTotal.Name = "lblOffenTotal"
        Me.lblOffenTotal.Size = New System.Drawing.Size(103, 23)
        Me.lblOffenTotal.TabIndex = 187
        Me.lblOffenTotal.Tag = "NOMULT"
        Me.lblOffenTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDoppelklick
        '
        Me.lblDoppelklick.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDoppelklick.Location = New System.Drawing.Point(8, 682)
        Me.lblDoppelklick.Name = "lblDoppelklick"
        Me.lblDoppelklick.Size = New System.Drawing.Size(634, 18)
        Me.lblDoppelklick.TabIndex = 188
        Me.lblDoppelklick.Text = "Ein Doppelklick auf die Zeile öffnet das Konto"
        Me.lblDoppelklick.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(653, 478)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(231, 33)
        Me.Label9.TabIndex = 189
        Me.Label9.Text = "Gebuchter Umsatz je Person für Logis"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(653, 510)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(231, 33)
        Me.Label14.TabIndex = 190
        Me.Label14.Text = "Gebuchter Umsatz je Person für Sonstiges"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSchnittLogis
        '
        Me.lblSchnittLogis.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnittLogis.Location = New System.Drawing.Point(893, 483)
        Me.lblSchnittLogis.Name = "lblSchnittLogis"
        Me.lblSchnittLogis.Size = New System.Drawing.Size(103, 23)
        Me.lblSchnittLogis.TabIndex = 191
        Me.lblSchnittLogis.Tag = "NOMULT"
        Me.lblSchnittLogis.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSchnittSonst
        '
        Me.lblSchnittSonst.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnittSonst.Location = New System.Drawing.Point(893, 515)
        Me.lblSchnittSonst.Name = "lblSchnittSonst"
        Me.lblSchnittSonst.Size = New System.Drawing.Size(103, 23)
        Me.lblSchnittSonst.TabIndex = 192
        Me.lblSchnittSonst.Tag = "NOMULT"
        Me.lblSchnittSonst.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSchnittSonstZimmer
        '
        Me.lblSchnittSonstZimmer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnittSonstZimmer.Location = New System.Drawing.Point(892, 589)
        Me.lblSchnittSonstZimmer.Name = "lblSchnittSonstZimmer"
        Me.lblSchnittSonstZimmer.Size = New System.Drawing.Size(103, 23)
        Me.lblSchnittSonstZimmer.TabIndex = 196
        Me.lblSchnittSonstZimmer.Tag = "NOMULT"
        Me.lblSchnittSonstZimmer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSchnittLogisZimmer
        '
        Me.lblSchnittLogisZimmer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchnittLogisZimmer.Location = New System.Drawing.Point(892, 557)
        Me.lblSchnittLogisZimmer.Name = "lblSchnittLogisZimmer"
        Me.lblSchnittLogisZimmer.Size = New System.Drawing.Size(103, 23)
        Me.lblSchnittLogisZimmer.TabIndex = 195
        Me.lblSchnittLogisZimmer.Tag = "NOMULT"
        Me.lblSchnittLogisZimmer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label60
        '
        Me.Label60.Location = New System.Drawing.Point(652, 584)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(231, 33)
        Me.Label60.TabIndex = 194
        Me.Label60.Text = "Gebuchter Umsatz je Zimmer für Sonstiges"
        Me.Label60.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label61
        '
        Me.Label61.Location = New System.Drawing.Point(652, 552)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(231, 33)
        Me.Label61.TabIndex = 193
        Me.Label61.Text = "Gebuchter Umsatz je Zimmer für Logis"
        Me.Label61.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTagesschnitt
        '
        Me.lblTagesschnitt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTagesschnitt.Location = New System.Drawing.Point(892, 627)
        Me.lblTagesschnitt.Name = "lblTagesschnitt"
        Me.lblTagesschnitt.Size = New System.Drawing.Size(103, 23)
        Me.lblTagesschnitt.TabIndex = 198
        Me.lblTagesschnitt.Tag = "NOMULT"
        Me.lblTagesschnitt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(661, 622)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(223, 35)
        Me.Label34.TabIndex = 197
        Me.Label34.Text = "Durchschnittliche Aufenthaltsdauer in Tagen"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FrmManagerReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(1006, 711)
        Me.Controls.Add(Me.lblTagesschnitt)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.lblSchnittSonstZimmer)
        Me.Controls.Add(Me.lblSchnittLogisZimmer)
        Me.Controls.Add(Me.Label60)
        Me.Controls.Add(Me.Label61)
        Me.Controls.Add(Me.lblSchnittSonst)
        Me.Controls.Add(Me.lblSchnittLogis)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.lblDoppelklick)
        Me.Controls.Add(Me.lblOffenTotal)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.lblKopf)
        Me.Controls.Add(Me.Panel12)
        Me.Controls.Add(Me.Panel11)
        Me.Controls.Add(Me.Panel10)
        Me.Controls.Add(Me.Panel9)
        Me.Controls.Add(Me.Panel8)
        Me.Controls.Add(Me.Panel7)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblNichtAnzahl)
        Me.Controls.Add(Me.lblNichtSaldo)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.VGebuchtTotalY)
        Me.Controls.Add(Me.LGebuchtTotalY)
        Me.Controls.Add(Me.VGebuchtSonstY)
        Me.Controls.Add(Me.LGebuchtSonstY)
        Me.Controls.Add(Me.VGebuchtLogisY)
        Me.Controls.Add(Me.LGebuchtLogisY)
        Me.Controls.Add(Me.VGebuchtTotalM)
        Me.Controls.Add(Me.LGebuchtTotalM)
        Me.Controls.Add(Me.VGebuchtSonstM)
        Me.Controls.Add(Me.LGebuchtSonstM)
        Me.Controls.Add(Me.VGebuchtLogisM)
        Me.Controls.Add(Me.LGebuchtLogisM)
        Me.Controls.Add(Me.VBerechnetTotalY)
        Me.Controls.Add(Me.LBerechnetTotalY)
        Me.Controls.Add(Me.VBerechnetSonstY)
        Me.Controls.Add(Me.LBerechnetSonstY)
        Me.Controls.Add(Me.VBerechnetLogisY)
        Me.Controls.Add(Me.LBerechnetLogisY)
        Me.Controls.Add(Me.VBerechnetTotalM)
        Me.Controls.Add(Me.LBerechnetTotalM)
        Me.Controls.Add(Me.VBerechnetSonstM)
        Me.Controls.Add(Me.LBerechnetSonstM)
        Me.Controls.Add(Me.VBerechnetLogisM)
        Me.Controls.Add(Me.LBerechnetLogisM)
        Me.Controls.Add(Me.VGebuchtTotalD)
        Me.Controls.Add(Me.LGebuchtTotalD)
        Me.Controls.Add(Me.VGebuchtSonstD)
        Me.Controls.Add(Me.LGebuchtSonstD)
        Me.Controls.Add(Me.VGebuchtLogisD)
        Me.Controls.Add(Me.LGebuchtLogisD)
        Me.Controls.Add(Me.lblVorJahr5)
        Me.Controls.Add(Me.lblLfdJahr5)
        Me.Controls.Add(Me.Label51)
        Me.Controls.Add(Me.VBerechnetTotalD)
        Me.Controls.Add(Me.LBerechnetTotalD)
        Me.Controls.Add(Me.VBerechnetSonstD)
        Me.Controls.Add(Me.LBerechnetSonstD)
        Me.Controls.Add(Me.VBerechnetLogisD)
        Me.Controls.Add(Me.LBerechnetLogisD)
        Me.Controls.Add(Me.lblVorJahr4)
        Me.Controls.Add(Me.lblLfdJahr4)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.lblVAbreisePersY)
        Me.Controls.Add(Me.lblLAbreisePersY)
        Me.Controls.Add(Me.lblVAnreisePersY)
        Me.Controls.Add(Me.lblLAnreisePersY)
        Me.Controls.Add(Me.lblVAbreiseZimmerY)
        Me.Controls.Add(Me.lblLAbreiseZimmerY)
        Me.Controls.Add(Me.lblVAnreiseZimmerY)
        Me.Controls.Add(Me.lblLAnreiseZimmerY)
        Me.Controls.Add(Me.lblVAbreisePersM)
        Me.Controls.Add(Me.lblLAbreisePersM)
        Me.Controls.Add(Me.lblVAnreisePersM)
        Me.Controls.Add(Me.lblLAnreisePersM)
        Me.Controls.Add(Me.lblVAbreiseZimmerM)
        Me.Controls.Add(Me.lblLAbreiseZimmerM)
        Me.Controls.Add(Me.lblVAnreiseZimmerM)
        Me.Controls.Add(Me.lblLAnreiseZimmerM)
        Me.Controls.Add(Me.lblVAbreisePersD)
        Me.Controls.Add(Me.lblLAbreisePersD)
        Me.Controls.Add(Me.lblVAnreisePersD)
        Me.Controls.Add(Me.lblLAnreisePersD)
        Me.Controls.Add(Me.lblVAbreiseZimmerD)
        Me.Controls.Add(Me.lblLAbreiseZimmerD)
        Me.Controls.Add(Me.lblVAnreiseZimmerD)
        Me.Controls.Add(Me.lblLAnreiseZimmerD)
        Me.Controls.Add(Me.lblVorJahr3)
        Me.Controls.Add(Me.lblLfdJahr3)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblVAuslastungY)
        Me.Controls.Add(Me.lblLAuslastungY)
        Me.Controls.Add(Me.lblVFreiY)
        Me.Controls.Add(Me.lblLFreiY)
        Me.Controls.Add(Me.lblVBelegtY)
        Me.Controls.Add(Me.lblLBelegtY)
        Me.Controls.Add(Me.lblVUebernY)
        Me.Controls.Add(Me.lblLUebernY)
        Me.Controls.Add(Me.lblFLDJahr)
        Me.Controls.Add(Me.lblVAuslastungM)
        Me.Controls.Add(Me.lblLAuslastungM)
        Me.Controls.Add(Me.lblVFreiM)
        Me.Controls.Add(Me.lblLFreiM)
        Me.Controls.Add(Me.lblVBelegtM)
        Me.Controls.Add(Me.lblLBelegtM)
        Me.Controls.Add(Me.lblvUebernM)
        Me.Controls.Add(Me.lblLUebernM)
        Me.Controls.Add(Me.lblFLDMonat)
        Me.Controls.Add(Me.lblVAuslastungD)
        Me.Controls.Add(Me.lblLAuslastungD)
        Me.Controls.Add(Me.lblVFreiD)
        Me.Controls.Add(Me.lblLFreiD)
        Me.Controls.Add(Me.lblVBelegtD)
        Me.Controls.Add(Me.lblLBelegtD)
        Me.Controls.Add(Me.lblVorJahr2)
        Me.Controls.Add(Me.lblLfdJahr2)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.lblVUebernD)
        Me.Controls.Add(Me.lblLUebernD)
        Me.Controls.Add(Me.lblFLDTag)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmManagerReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Managerbericht"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
