' Asks for a description before saving: StartSpeichern fills the text box, shows the form modally
' and returns the OK flag that the buttons set. The buttons hide the form instead of closing it.
Imports cDruckDocument
Public Class FrmSpeichern

       Public Sub New()
           MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		
	End Sub

       Private OK As Boolean

       Private Const VerboteneZeichen As String = "-\/:*?<>|.,"
       Public Function StartSpeichern(ByVal Beschreibung As String) As Boolean
           txtBeschreibung.Text = Beschreibung
           Mu.TrasWindow(Me)
           Button1.Focus()
           ShowDialog()
           Return OK
       End Function

       Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
           If txtBeschreibung.Text.Trim.Length = 0 Then
               ErrorProvider1.SetError(Me.txtBeschreibung, Mu.TransText("Die Bschreibung muß angegeben werden!"))
           Else
               ErrorProvider1.SetError(Me.txtBeschreibung, "")
               OK = True
               ' Hiding a modal form ends ShowDialog in StartSpeichern, which then returns OK as
               ' True.
               Me.Visible = False
           End If
       End Sub

       Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
           OK = False
           Me.Visible = False
       End Sub

       Private Sub txtBeschreibung_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBeschreibung.KeyPress
           ' Typed characters listed in VerboteneZeichen are swallowed, so a period or slash typed
           ' by the user never reaches the box.
           If VerboteneZeichen.IndexOf(e.KeyChar) > -1 Then e.Handled = True

       End Sub
   End Class
