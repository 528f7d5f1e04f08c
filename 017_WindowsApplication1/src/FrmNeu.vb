''' <summary>
''' Modal dialog that asks for a name. StartNeu clears the stored name, shows the form, and after it
''' closes returns the entered text, or an empty string if the user cancelled.
''' </summary>
Public Class FrmNeu
    Dim iName As String = ""
    Public Function StartNeu() As String
        iName = ""
        Me.ShowDialog()
        Return iName
    End Function

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        iName = ""
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' Empty input keeps the dialog open, so an empty return always means cancel.
        If TextBox1.Text = "" Then
            MessageBox.Show("Kein Name eingegeben")
            Exit Sub
        End If
        iName = TextBox1.Text
        Me.Close()

    End Sub

    Private Sub FrmNeu_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        TextBox1.Focus()
    End Sub
End Class
