Partial Class TransImage
	Inherits System.Windows.Forms.ContainerControl

	'Die Komponente überschreibt den Löschvorgang der Basisklasse, um die
	'Komponentenliste zu bereinigen.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Erforderlich für den Komponenten-Designer
	Private components As System.ComponentModel.IContainer

	'Hinweis: Die folgende Prozedur ist für den Komponenten-Designer erforderlich
	'Kann mit dem Komponenten-Designer bearbeitet werden.  Die Verwendung des Code-
	'Editors zum Ändern ist nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		'
		'TransImage
		'
		Me.Name = "TransImage"
		Me.Size = New System.Drawing.Size(312, 240)
		Me.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
			  Or System.Windows.Forms.AnchorStyles.Right

	End Sub

End Class
