<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSyreRioWEB
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSyreRioWEB))
        Timer1 = New System.Windows.Forms.Timer(Me.components)
        NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        HelpProvider1 = New System.Windows.Forms.HelpProvider()
        BtnAngehalten = New System.Windows.Forms.Button()
        Label2 = New System.Windows.Forms.Label()
        lblAktion = New System.Windows.Forms.Label()
        Button6 = New System.Windows.Forms.Button()
        Button7 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Timer1
        '
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'HelpProvider1
        '
        '
        'BtnAngehalten
        '
        Me.BtnAngehalten.Location = New System.Drawing.Point(12, 12)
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
        Me.Label2.Location = New System.Drawing.Point(12, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(427, 45)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Label2"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAktion
        '
        Me.lblAktion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAktion.Location = New System.Drawing.Point(12, 12)
        Me.lblAktion.Name = "lblAktion"
        Me.lblAktion.Size = New System.Drawing.Size(427, 41)
        Me.lblAktion.TabIndex = 15
        Me.lblAktion.Text = "Label1"
        Me.lblAktion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(312, 121)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(127, 36)
        Me.Button6.TabIndex = 14
        Me.Button6.Text = "Beenden"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(12, 120)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(106, 37)
        Me.Button7.TabIndex = 13
        Me.Button7.Text = "Minimieren"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'FrmSyreRioWEB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(447, 164)
        Me.Controls.Add(Me.BtnAngehalten)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblAktion)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button7)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSyreRioWEB"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SyreRio Air"
        Me.TopMost = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents BtnAngehalten As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblAktion As System.Windows.Forms.Label
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
End Class
