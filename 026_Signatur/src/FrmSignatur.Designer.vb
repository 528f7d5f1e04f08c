<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSignatur
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSignatur))
        Me.BtnAngehalten = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblAktion = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btn_TSEStorageInfo = New System.Windows.Forms.Button()
        Me.btnTSE_UpdateTime = New System.Windows.Forms.Button()
        Me.btnTSE_CExport = New System.Windows.Forms.Button()
        Me.btnTSE_End = New System.Windows.Forms.Button()
        Me.btnTSE_Start = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnAngehalten
        '
        Me.BtnAngehalten.Location = New System.Drawing.Point(9, 11)
        Me.BtnAngehalten.Name = "BtnAngehalten"
        Me.BtnAngehalten.Size = New System.Drawing.Size(427, 41)
        Me.BtnAngehalten.TabIndex = 17
        Me.BtnAngehalten.Text = "Die Anwendung wurde angehalten. Zum Starten hier Klicken."
        Me.BtnAngehalten.UseVisualStyleBackColor = True
        Me.BtnAngehalten.Visible = False
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Location = New System.Drawing.Point(9, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(427, 94)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Label2"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAktion
        '
        Me.lblAktion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAktion.Location = New System.Drawing.Point(9, 11)
        Me.lblAktion.Name = "lblAktion"
        Me.lblAktion.Size = New System.Drawing.Size(427, 41)
        Me.lblAktion.TabIndex = 15
        Me.lblAktion.Text = "Label1"
        Me.lblAktion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(309, 120)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(127, 36)
        Me.Button6.TabIndex = 14
        Me.Button6.Text = "Beenden"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(9, 119)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(106, 37)
        Me.Button7.TabIndex = 13
        Me.Button7.Text = "Minimieren"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btn_TSEStorageInfo)
        Me.GroupBox1.Controls.Add(Me.btnTSE_UpdateTime)
        Me.GroupBox1.Controls.Add(Me.btnTSE_CExport)
        Me.GroupBox1.Controls.Add(Me.btnTSE_End)
        Me.GroupBox1.Controls.Add(Me.btnTSE_Start)
        Me.GroupBox1.Location = New System.Drawing.Point(118, 162)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(315, 148)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "TSE Settings"
        '
        'btn_TSEStorageInfo
        '
        Me.btn_TSEStorageInfo.Location = New System.Drawing.Point(163, 62)
        Me.btn_TSEStorageInfo.Name = "btn_TSEStorageInfo"
        Me.btn_TSEStorageInfo.Size = New System.Drawing.Size(106, 37)
        Me.btn_TSEStorageInfo.TabIndex = 18
        Me.btn_TSEStorageInfo.Text = "StorageInfo"
        Me.btn_TSEStorageInfo.UseVisualStyleBackColor = True
        Me.btn_TSEStorageInfo.Visible = False
        '
        'btnTSE_UpdateTime
        '
        Me.btnTSE_UpdateTime.Location = New System.Drawing.Point(163, 19)
        Me.btnTSE_UpdateTime.Name = "btnTSE_UpdateTime"
        Me.btnTSE_UpdateTime.Size = New System.Drawing.Size(106, 37)
        Me.btnTSE_UpdateTime.TabIndex = 17
        Me.btnTSE_UpdateTime.Text = "Update Time"
        Me.btnTSE_UpdateTime.UseVisualStyleBackColor = True
        Me.btnTSE_UpdateTime.Visible = False
        '
        'btnTSE_CExport
        '
        Me.btnTSE_CExport.Location = New System.Drawing.Point(34, 103)
        Me.btnTSE_CExport.Name = "btnTSE_CExport"
        Me.btnTSE_CExport.Size = New System.Drawing.Size(106, 37)
        Me.btnTSE_CExport.TabIndex = 16
        Me.btnTSE_CExport.Text = "Export Kom"
        Me.btnTSE_CExport.UseVisualStyleBackColor = True
        '
        'btnTSE_End
        '
        Me.btnTSE_End.BackColor = System.Drawing.Color.Red
        Me.btnTSE_End.Location = New System.Drawing.Point(34, 62)
        Me.btnTSE_End.Name = "btnTSE_End"
        Me.btnTSE_End.Size = New System.Drawing.Size(106, 37)
        Me.btnTSE_End.TabIndex = 15
        Me.btnTSE_End.Text = "Ende"
        Me.btnTSE_End.UseVisualStyleBackColor = False
        '
        'btnTSE_Start
        '
        Me.btnTSE_Start.BackColor = System.Drawing.Color.Red
        Me.btnTSE_Start.Location = New System.Drawing.Point(34, 19)
        Me.btnTSE_Start.Name = "btnTSE_Start"
        Me.btnTSE_Start.Size = New System.Drawing.Size(106, 37)
        Me.btnTSE_Start.TabIndex = 14
        Me.btnTSE_Start.Text = "Start"
        Me.btnTSE_Start.UseVisualStyleBackColor = False
        '
        'FrmSignatur
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(444, 161)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BtnAngehalten)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblAktion)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button7)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "FrmSignatur"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Signatur"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtnAngehalten As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblAktion As System.Windows.Forms.Label
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnTSE_CExport As Button
    Friend WithEvents btnTSE_End As Button
    Friend WithEvents btnTSE_Start As Button
    Friend WithEvents btn_TSEStorageInfo As Button
    Friend WithEvents btnTSE_UpdateTime As Button
End Class
