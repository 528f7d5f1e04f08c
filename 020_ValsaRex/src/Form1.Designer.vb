Partial Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblValuta As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblMonate As System.Windows.Forms.Label
    Friend WithEvents btnSenden As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblFruehst As System.Windows.Forms.Label
    Friend WithEvents cbInklFruest As System.Windows.Forms.CheckBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pbAktion As System.Windows.Forms.ProgressBar
    Friend WithEvents lblAktion As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents unFrei As UniNum.UniNum
    Friend WithEvents unFrueSt As UniNum.UniNum
    Friend WithEvents unPers4 As UniNum.UniNum
    Friend WithEvents unPers3 As UniNum.UniNum
    Friend WithEvents unPers2 As UniNum.UniNum
    Friend WithEvents unPers1 As UniNum.UniNum
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.lblValuta = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblMonate = New System.Windows.Forms.Label
        Me.btnSenden = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.unFrueSt = New UniNum.UniNum
        Me.unPers4 = New UniNum.UniNum
        Me.unPers3 = New UniNum.UniNum
        Me.unPers2 = New UniNum.UniNum
        Me.unPers1 = New UniNum.UniNum
        Me.unFrei = New UniNum.UniNum
        Me.lblFruehst = New System.Windows.Forms.Label
        Me.cbInklFruest = New System.Windows.Forms.CheckBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.pbAktion = New System.Windows.Forms.ProgressBar
        Me.lblAktion = New System.Windows.Forms.Label
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblValuta
        '
        Me.lblValuta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblValuta.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblValuta.Location = New System.Drawing.Point(336, 4)
        Me.lblValuta.Name = "lblValuta"
        Me.lblValuta.Size = New System.Drawing.Size(44, 20)
        Me.lblValuta.TabIndex = 28
        Me.lblValuta.Tag = "NOMULT"
        Me.lblValuta.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(252, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 16)
        Me.Label8.TabIndex = 27
        Me.Label8.Text = "Währung"
        '
        'lblMonate
        '
        Me.lblMonate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMonate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMonate.Location = New System.Drawing.Point(196, 4)
        Me.lblMonate.Name = "lblMonate"
        Me.lblMonate.Size = New System.Drawing.Size(36, 20)
        Me.lblMonate.TabIndex = 26
        Me.lblMonate.Tag = "NOMULT"
        Me.lblMonate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSenden
        '
        Me.btnSenden.Location = New System.Drawing.Point(538, 372)
        Me.btnSenden.Name = "btnSenden"
        Me.btnSenden.Size = New System.Drawing.Size(172, 36)
        Me.btnSenden.TabIndex = 25
        Me.btnSenden.Text = "Daten übertragen"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.unFrueSt)
        Me.GroupBox1.Controls.Add(Me.unPers4)
        Me.GroupBox1.Controls.Add(Me.unPers3)
        Me.GroupBox1.Controls.Add(Me.unPers2)
        Me.GroupBox1.Controls.Add(Me.unPers1)
        Me.GroupBox1.Controls.Add(Me.unFrei)
        Me.GroupBox1.Controls.Add(Me.lblFruehst)
        Me.GroupBox1.Controls.Add(Me.cbInklFruest)
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Enabled = False
        Me.GroupBox1.Location = New System.Drawing.Point(8, 268)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(812, 100)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Markierte Zeilen bearbeiten"
        '
        'unFrueSt
        '
        Me.unFrueSt.CursorPosition = UniNum.UniNum.CursorPositionen.ohne
        Me.unFrueSt.FormatString = "currency"
        Me.unFrueSt.Inputstyl = UniNum.UniNum.Inputstyls.Currency
        Me.unFrueSt.Location = New System.Drawing.Point(719, 72)
        Me.unFrueSt.MaxLength = 32767
        Me.unFrueSt.Name = "unFrueSt"
        Me.unFrueSt.Size = New System.Drawing.Size(80, 20)
        Me.unFrueSt.TabIndex = 19
        Me.unFrueSt.Value = 0
        '
        'unPers4
        '
        Me.unPers4.CursorPosition = UniNum.UniNum.CursorPositionen.ohne
        Me.unPers4.FormatString = "currency"
        Me.unPers4.Inputstyl = UniNum.UniNum.Inputstyls.Currency
        Me.unPers4.Location = New System.Drawing.Point(719, 44)
        Me.unPers4.MaxLength = 32767
        Me.unPers4.Name = "unPers4"
        Me.unPers4.Size = New System.Drawing.Size(80, 20)
        Me.unPers4.TabIndex = 18
        Me.unPers4.Value = 0
        '
        'unPers3
        '
        Me.unPers3.CursorPosition = UniNum.UniNum.CursorPositionen.ohne
        Me.unPers3.FormatString = "currency"
        Me.unPers3.Inputstyl = UniNum.UniNum.Inputstyls.Currency
        Me.unPers3.Location = New System.Drawing.Point(719, 20)
        Me.unPers3.MaxLength = 32767
        Me.unPers3.Name = "unPers3"
        Me.unPers3.Size = New System.Drawing.Size(80, 20)
        Me.unPers3.TabIndex = 17
        Me.unPers3.Value = 0
        '
        'unPers2
        '
        Me.unPers2.CursorPosition = UniNum.UniNum.CursorPositionen.ohne
        Me.unPers2.FormatString = "currency"
        Me.unPers2.Inputstyl = UniNum.UniNum.Inputstyls.Currency
        Me.unPers2.Location = New System.Drawing.Point(404, 44)
        Me.unPers2.MaxLength = 32767
        Me.unPers2.Name = "unPers2"
        Me.unPers2.Size = New System.Drawing.Size(80, 20)
        Me.unPers2.TabIndex = 16
        Me.unPers2.Value = 0
        '
        'unPers1
        '
        Me.unPers1.CursorPosition = UniNum.UniNum.CursorPositionen.ohne
        Me.unPers1.FormatString = "currency"
        Me.unPers1.Inputstyl = UniNum.UniNum.Inputstyls.Currency
        Me.unPers1.Location = New System.Drawing.Point(404, 20)
        Me.unPers1.MaxLength = 32767
        Me.unPers1.Name = "unPers1"
        Me.unPers1.Size = New System.Drawing.Size(80, 20)
        Me.unPers1.TabIndex = 15
        Me.unPers1.Value = 0
        '
        'unFrei
        '
        Me.unFrei.CursorPosition = UniNum.UniNum.CursorPositionen.ohne
        Me.unFrei.FormatString = Nothing
        Me.unFrei.Inputstyl = UniNum.UniNum.Inputstyls.Currency
        Me.unFrei.Location = New System.Drawing.Point(176, 24)
        Me.unFrei.MaxLength = 32767
        Me.unFrei.Name = "unFrei"
        Me.unFrei.Size = New System.Drawing.Size(32, 20)
        Me.unFrei.TabIndex = 14
        Me.unFrei.Value = 0
        '
        'lblFruehst
        '
        Me.lblFruehst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblFruehst.Location = New System.Drawing.Point(500, 76)
        Me.lblFruehst.Name = "lblFruehst"
        Me.lblFruehst.Size = New System.Drawing.Size(213, 16)
        Me.lblFruehst.TabIndex = 13
        Me.lblFruehst.Text = "Früstückspreis"
        Me.lblFruehst.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbInklFruest
        '
        Me.cbInklFruest.Location = New System.Drawing.Point(216, 72)
        Me.cbInklFruest.Name = "cbInklFruest"
        Me.cbInklFruest.Size = New System.Drawing.Size(308, 16)
        Me.cbInklFruest.TabIndex = 11
        Me.cbInklFruest.Text = "Zimmerpreis inkl. Frühstück"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(4, 48)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(196, 44)
        Me.Button3.TabIndex = 10
        Me.Button3.Text = "Ämderungen in die Liste übernehmen"
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Location = New System.Drawing.Point(500, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(213, 16)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Zimmerpreis (4 Personen)"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Location = New System.Drawing.Point(500, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(213, 16)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Zimmerpreis (3 Personen)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Location = New System.Drawing.Point(216, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(184, 16)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Zimmerpreis (2 Personen)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(216, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(184, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Zimmerpreis (eine Person)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(4, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(164, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Freigegebene Zimmer"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pbAktion
        '
        Me.pbAktion.Location = New System.Drawing.Point(108, 396)
        Me.pbAktion.Name = "pbAktion"
        Me.pbAktion.Size = New System.Drawing.Size(424, 12)
        Me.pbAktion.TabIndex = 23
        Me.pbAktion.Tag = "NOMULT"
        '
        'lblAktion
        '
        Me.lblAktion.Location = New System.Drawing.Point(112, 372)
        Me.lblAktion.Name = "lblAktion"
        Me.lblAktion.Size = New System.Drawing.Size(420, 20)
        Me.lblAktion.TabIndex = 22
        Me.lblAktion.Tag = "NOMULT"
        Me.lblAktion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ListView1
        '
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(4, 28)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(816, 232)
        Me.ListView1.TabIndex = 21
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(176, 16)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Zeitbereich Monate"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(8, 372)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 36)
        Me.Button2.TabIndex = 19
        Me.Button2.Text = "Liste Anzeigen"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(716, 372)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 36)
        Me.Button1.TabIndex = 18
        Me.Button1.Text = "Beenden"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(822, 414)
        Me.Controls.Add(Me.lblValuta)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblMonate)
        Me.Controls.Add(Me.btnSenden)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.pbAktion)
        Me.Controls.Add(Me.lblAktion)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ResiGo Global"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
