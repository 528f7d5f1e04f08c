Partial Class cZone

    'Das Formular überschreibt den Löschvorgang der Basisklasse, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents pnlWorkArea As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlWorkArea = New System.Windows.Forms.Panel
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'pnlWorkArea
        '
        Me.pnlWorkArea.BackColor = System.Drawing.Color.Beige
        Me.pnlWorkArea.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlWorkArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWorkArea.Location = New System.Drawing.Point(0, 0)
        Me.pnlWorkArea.Name = "pnlWorkArea"
        Me.pnlWorkArea.Size = New System.Drawing.Size(208, 150)
        Me.pnlWorkArea.TabIndex = 0
        '
        'cZone
        '
        Me.Controls.Add(Me.pnlWorkArea)
        Me.Name = "cZone"
        Me.Size = New System.Drawing.Size(208, 150)
        Me.ResumeLayout(False)

    End Sub

End Class
