<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class cGruppenZone
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlWorkArea = New System.Windows.Forms.Panel()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'pnlWorkArea
        '
        Me.pnlWorkArea.BackColor = System.Drawing.Color.LemonChiffon
        Me.pnlWorkArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWorkArea.Location = New System.Drawing.Point(0, 0)
        Me.pnlWorkArea.Name = "pnlWorkArea"
        Me.pnlWorkArea.Size = New System.Drawing.Size(333, 44)
        Me.pnlWorkArea.TabIndex = 0
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'cGruppenZone
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlWorkArea)
        Me.Name = "cGruppenZone"
        Me.Size = New System.Drawing.Size(333, 44)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlWorkArea As System.Windows.Forms.Panel
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

End Class
