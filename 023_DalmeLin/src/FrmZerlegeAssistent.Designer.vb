Partial Class FrmZerlegeAssistent
    Inherits System.Windows.Forms.Form

#Region " Windows-Formular-Designer-Generierter Code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents tb1 As System.Windows.Forms.TextBox
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
    Friend WithEvents tb2 As System.Windows.Forms.TextBox
    Friend WithEvents tb3 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents lblLen As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblAsci As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmZerlegeAssistent))
        Me.tb1 = New System.Windows.Forms.TextBox
        Me.btnAbbruch = New System.Windows.Forms.Button
        Me.tb2 = New System.Windows.Forms.TextBox
        Me.tb3 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblStart = New System.Windows.Forms.Label
        Me.lblLen = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblAsci = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'tb1
        '
        Me.tb1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb1.HideSelection = False
        Me.tb1.Location = New System.Drawing.Point(4, 60)
        Me.tb1.Name = "tb1"
        Me.tb1.ReadOnly = True
        Me.tb1.Size = New System.Drawing.Size(876, 20)
        Me.tb1.TabIndex = 6
        Me.tb1.Text = ""
        '
        'btnAbbruch
        '
        Me.btnAbbruch.Location = New System.Drawing.Point(380, 136)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(132, 28)
        Me.btnAbbruch.TabIndex = 0
        Me.btnAbbruch.Text = "Schließen"
        '
        'tb2
        '
        Me.tb2.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb2.HideSelection = False
        Me.tb2.Location = New System.Drawing.Point(4, 84)
        Me.tb2.Name = "tb2"
        Me.tb2.ReadOnly = True
        Me.tb2.Size = New System.Drawing.Size(876, 20)
        Me.tb2.TabIndex = 7
        Me.tb2.Text = ""
        '
        'tb3
        '
        Me.tb3.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb3.HideSelection = False
        Me.tb3.Location = New System.Drawing.Point(4, 108)
        Me.tb3.Name = "tb3"
        Me.tb3.ReadOnly = True
        Me.tb3.Size = New System.Drawing.Size(876, 20)
        Me.tb3.TabIndex = 8
        Me.tb3.Text = ""
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(16, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(172, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Tag = "NOMULT"
        '
        'lblStart
        '
        Me.lblStart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStart.Location = New System.Drawing.Point(292, 12)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(56, 20)
        Me.lblStart.TabIndex = 3
        Me.lblStart.Tag = "NOMULT"
        Me.lblStart.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLen
        '
        Me.lblLen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLen.Location = New System.Drawing.Point(452, 12)
        Me.lblLen.Name = "lblLen"
        Me.lblLen.Size = New System.Drawing.Size(56, 20)
        Me.lblLen.TabIndex = 5
        Me.lblLen.Tag = "NOMULT"
        Me.lblLen.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(200, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 12)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Start"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(360, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Länge"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(528, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(348, 16)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Die Zwischendatei konnte nicht gefunden werden!"
        Me.Label3.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(440, 16)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Das erste Zeichen der Marierung entspricht dem ASCII Code Nr:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAsci
        '
        Me.lblAsci.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAsci.Location = New System.Drawing.Point(452, 36)
        Me.lblAsci.Name = "lblAsci"
        Me.lblAsci.Size = New System.Drawing.Size(56, 20)
        Me.lblAsci.TabIndex = 11
        Me.lblAsci.Tag = "NOMULT"
        Me.lblAsci.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmZerlegeAssistent
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(886, 172)
        Me.Controls.Add(Me.lblAsci)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblLen)
        Me.Controls.Add(Me.lblStart)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tb3)
        Me.Controls.Add(Me.tb2)
        Me.Controls.Add(Me.tb1)
        Me.Controls.Add(Me.btnAbbruch)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmZerlegeAssistent"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Assistent für die Telefondatenanalyse"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
