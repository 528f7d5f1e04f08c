Partial Class FrmSpeichern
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

	'Required by the Windows Form Designer
       Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
       Friend WithEvents txtBeschreibung As System.Windows.Forms.TextBox
       Friend WithEvents Label2 As System.Windows.Forms.Label
       Friend WithEvents Button2 As System.Windows.Forms.Button
       Friend WithEvents Button1 As System.Windows.Forms.Button
       Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
           Me.txtBeschreibung = New System.Windows.Forms.TextBox
           Me.Label2 = New System.Windows.Forms.Label
           Me.Button2 = New System.Windows.Forms.Button
           Me.Button1 = New System.Windows.Forms.Button
           Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider
           Me.SuspendLayout()
           '
           'txtBeschreibung
           '
           Me.txtBeschreibung.Location = New System.Drawing.Point(8, 36)
           Me.txtBeschreibung.MaxLength = 50
           Me.txtBeschreibung.Name = "txtBeschreibung"
           Me.txtBeschreibung.Size = New System.Drawing.Size(300, 20)
           Me.txtBeschreibung.TabIndex = 3
           Me.txtBeschreibung.Text = ""
           '
           'Label2
           '
           Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
           Me.Label2.Location = New System.Drawing.Point(12, 16)
           Me.Label2.Name = "Label2"
           Me.Label2.Size = New System.Drawing.Size(296, 16)
           Me.Label2.TabIndex = 0
           Me.Label2.Text = "Beschreibung"
           Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
           '
           'Button2
           '
           Me.Button2.Location = New System.Drawing.Point(188, 85)
           Me.Button2.Name = "Button2"
           Me.Button2.Size = New System.Drawing.Size(112, 20)
           Me.Button2.TabIndex = 2
           Me.Button2.Text = "Abbrechen"
           '
           'Button1
           '
           Me.Button1.Location = New System.Drawing.Point(13, 85)
           Me.Button1.Name = "Button1"
           Me.Button1.Size = New System.Drawing.Size(112, 20)
           Me.Button1.TabIndex = 1
           Me.Button1.Text = "Speichern"
           '
           'ErrorProvider1
           '
           Me.ErrorProvider1.ContainerControl = Me
           '
           'FrmSpeichern
           '
           Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
           Me.ClientSize = New System.Drawing.Size(314, 112)
           Me.Controls.Add(Me.Button2)
           Me.Controls.Add(Me.Button1)
           Me.Controls.Add(Me.txtBeschreibung)
           Me.Controls.Add(Me.Label2)
           Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
           Me.Name = "FrmSpeichern"
           Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
           Me.Text = "Dokument speichern"
           Me.ResumeLayout(False)

       End Sub

   End Class
