<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDocuLoad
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbbDocuTyp As System.Windows.Forms.ComboBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents cbAlleSprachen As System.Windows.Forms.CheckBox
    Friend WithEvents pnlService As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbNation As System.Windows.Forms.ComboBox
    Friend WithEvents lblNationKurz As System.Windows.Forms.Label
    Friend WithEvents tbSprache As System.Windows.Forms.TextBox
    Friend WithEvents lblSprache As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbbDocuTyp = New System.Windows.Forms.ComboBox
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.pnlService = New System.Windows.Forms.Panel
        Me.tbSprache = New System.Windows.Forms.TextBox
        Me.lblSprache = New System.Windows.Forms.Label
        Me.lblNationKurz = New System.Windows.Forms.Label
        Me.cbNation = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbAlleSprachen = New System.Windows.Forms.CheckBox
        Me.pnlService.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(164, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Dokumenten Typ"
        '
        'cbbDocuTyp
        '
        Me.cbbDocuTyp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbbDocuTyp.Location = New System.Drawing.Point(180, 4)
        Me.cbbDocuTyp.Name = "cbbDocuTyp"
        Me.cbbDocuTyp.Size = New System.Drawing.Size(184, 21)
        Me.cbbDocuTyp.TabIndex = 1
        '
        'ListView1
        '
        Me.ListView1.Location = New System.Drawing.Point(4, 96)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(364, 164)
        Me.ListView1.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 268)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 20)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Übernehmen"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(252, 268)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(108, 20)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "Beenden"
        '
        'pnlService
        '
        Me.pnlService.Controls.Add(Me.tbSprache)
        Me.pnlService.Controls.Add(Me.lblSprache)
        Me.pnlService.Controls.Add(Me.lblNationKurz)
        Me.pnlService.Controls.Add(Me.cbNation)
        Me.pnlService.Controls.Add(Me.Label2)
        Me.pnlService.Controls.Add(Me.cbAlleSprachen)
        Me.pnlService.Location = New System.Drawing.Point(4, 32)
        Me.pnlService.Name = "pnlService"
        Me.pnlService.Size = New System.Drawing.Size(364, 56)
        Me.pnlService.TabIndex = 6
        '
        'tbSprache
        '
        Me.tbSprache.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbSprache.Location = New System.Drawing.Point(320, 4)
        Me.tbSprache.MaxLength = 2
        Me.tbSprache.Name = "tbSprache"
        Me.tbSprache.Size = New System.Drawing.Size(40, 20)
        Me.tbSprache.TabIndex = 11
        Me.tbSprache.Text = ""
        '
        'lblSprache
        '
        Me.lblSprache.Location = New System.Drawing.Point(224, 8)
        Me.lblSprache.Name = "lblSprache"
        Me.lblSprache.Size = New System.Drawing.Size(92, 16)
        Me.lblSprache.TabIndex = 10
        Me.lblSprache.Text = "Sprache"
        Me.lblSprache.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblNationKurz
        '
        Me.lblNationKurz.Location = New System.Drawing.Point(328, 32)
        Me.lblNationKurz.Name = "lblNationKurz"
        Me.lblNationKurz.Size = New System.Drawing.Size(32, 16)
        Me.lblNationKurz.TabIndex = 9
        Me.lblNationKurz.Tag = "NOMULT"
        '
        'cbNation
        '
        Me.cbNation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbNation.Location = New System.Drawing.Point(180, 28)
        Me.cbNation.Name = "cbNation"
        Me.cbNation.Size = New System.Drawing.Size(140, 21)
        Me.cbNation.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Für diese Nation speichern"
        '
        'cbAlleSprachen
        '
        Me.cbAlleSprachen.Location = New System.Drawing.Point(8, 8)
        Me.cbAlleSprachen.Name = "cbAlleSprachen"
        Me.cbAlleSprachen.Size = New System.Drawing.Size(200, 16)
        Me.cbAlleSprachen.TabIndex = 6
        Me.cbAlleSprachen.Text = "Alle Sprachen anzeigen"
        '
        'FrmDocuLoad
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(370, 296)
        Me.Controls.Add(Me.pnlService)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.cbbDocuTyp)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmDocuLoad"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dokument laden und bearbeiten"
        Me.pnlService.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
