Partial Class cDruckbereich
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Erforderlich für den Windows Form-Designer
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Verwenden Sie nicht den Code-Editor zum Bearbeiten.
    Friend WithEvents pnlWorkArea As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlWorkArea = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'pnlWorkArea
        '
        Me.pnlWorkArea.BackColor = System.Drawing.Color.SeaShell
        Me.pnlWorkArea.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlWorkArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWorkArea.Location = New System.Drawing.Point(0, 0)
        Me.pnlWorkArea.Name = "pnlWorkArea"
        Me.pnlWorkArea.Size = New System.Drawing.Size(224, 150)
        Me.pnlWorkArea.TabIndex = 0
        '
        'cDruckbereich
        '
        Me.Controls.Add(Me.pnlWorkArea)
        Me.Name = "cDruckbereich"
        Me.Size = New System.Drawing.Size(224, 150)
        Me.ResumeLayout(False)

    End Sub

End Class
