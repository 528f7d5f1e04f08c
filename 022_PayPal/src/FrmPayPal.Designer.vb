<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPayPal
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPayPal))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblAktion = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.BtnAngehalten = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblAktion
        '
        Me.lblAktion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAktion.Location = New System.Drawing.Point(12, 9)
        Me.lblAktion.Name = "lblAktion"
        Me.lblAktion.Size = New System.Drawing.Size(427, 41)
        Me.lblAktion.TabIndex = 0
        Me.lblAktion.Text = "Label1"
        Me.lblAktion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(12, 119)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(427, 36)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "PayPal-Account verbinden"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Location = New System.Drawing.Point(12, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(427, 45)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Label2"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(124, 161)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(182, 36)
        Me.Button5.TabIndex = 3
        Me.Button5.Text = "Standort anlegen / bearbeiten"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(312, 161)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(127, 36)
        Me.Button6.TabIndex = 7
        Me.Button6.Text = "Beenden"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(12, 161)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(106, 37)
        Me.Button7.TabIndex = 1
        Me.Button7.Text = "Minimieren"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'BtnAngehalten
        '
        Me.BtnAngehalten.Location = New System.Drawing.Point(12, 9)
        Me.BtnAngehalten.Name = "BtnAngehalten"
        Me.BtnAngehalten.Size = New System.Drawing.Size(427, 41)
        Me.BtnAngehalten.TabIndex = 8
        Me.BtnAngehalten.Text = "Die Anwendung wurde angehalten. Zum Starten hier Klicken."
        Me.BtnAngehalten.UseVisualStyleBackColor = True
        Me.BtnAngehalten.Visible = False
        '
        'FrmPayPal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(445, 203)
        Me.Controls.Add(Me.BtnAngehalten)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblAktion)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmPayPal"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PayPal"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblAktion As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents BtnAngehalten As System.Windows.Forms.Button
End Class
