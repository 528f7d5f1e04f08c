Partial Class GifCtl
	Inherits TransImage

	'Die Komponente überschreibt den Löschvorgang der Basisklasse, um die
	'Komponentenliste zu bereinigen.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (TimerCtl Is Nothing) Then
				TimerCtl.Dispose()
			End If
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Erforderlich für den Komponenten-Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents TimerCtl As System.Timers.Timer
	'Hinweis: Die folgende Prozedur ist für den Komponenten-Designer erforderlich
	'Kann mit dem Komponenten-Designer bearbeitet werden.  Die Verwendung des Code-
	'Editors zum Ändern ist nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.TimerCtl = New System.Timers.Timer()
		CType(Me.TimerCtl, System.ComponentModel.ISupportInitialize).BeginInit()
		'
		'TimerCtl
		'
		Me.TimerCtl.Enabled = True
		Me.TimerCtl.Interval = 700
		Me.TimerCtl.SynchronizingObject = Me
		CType(Me.TimerCtl, System.ComponentModel.ISupportInitialize).EndInit()

	End Sub

End Class
