Imports System.Drawing.Drawing2D

''' <summary>
''' The message window that CMessage fills and shows: heading, text, icon and up to four buttons.
''' A button closes the window and leaves its number (Tag) in ReturnButton (Hide would end the
''' dialog too, but Mono then leaves the other windows disabled). Laid out as the same
''' window in 011_Signatur (clsFrmMessage); the eight icons are blank placeholders.
''' </summary>
Friend Class FrmMessage
    Inherits System.Windows.Forms.Form

    Friend ReturnButton As Integer = 0
    Friend Color1 As Color = SystemColors.GradientActiveCaption
    Friend Color2 As Color = SystemColors.GradientInactiveCaption
    Friend Verlauf As Integer

    Friend WithEvents PictureBox1 As New PictureBox With {.Location = New Point(6, 33), .Size = New Size(48, 48), .BackColor = Color.Transparent}
    Friend WithEvents Einleitung As New Label With {.Location = New Point(55, 33), .Size = New Size(228, 48), .BackColor = Color.Transparent, .Font = New Font("Microsoft Sans Serif", 9.0!, FontStyle.Bold)}
    Friend WithEvents Meldung As New Label With {.Location = New Point(6, 85), .Size = New Size(277, 115), .BackColor = Color.Transparent, .Font = New Font("Microsoft Sans Serif", 9.0!)}
    Friend WithEvents Button1 As New Button With {.Location = New Point(12, 203), .Size = New Size(60, 43), .Visible = False}
    Friend WithEvents Button2 As New Button With {.Location = New Point(78, 203), .Size = New Size(60, 43), .Visible = False}
    Friend WithEvents Button3 As New Button With {.Location = New Point(143, 203), .Size = New Size(60, 43), .Visible = False}
    Friend WithEvents Button4 As New Button With {.Location = New Point(211, 203), .Size = New Size(72, 43), .Visible = False}
    Friend ImageList1 As New ImageList With {.ImageSize = New Size(48, 48)}

    Public Sub New()
        For i As Integer = 0 To 7
            ImageList1.Images.Add(New Bitmap(48, 48))
        Next
        For Each b As Button In New Button() {Button1, Button2, Button3, Button4}
            b.Font = New Font("Arial", 9.75!, FontStyle.Bold)
        Next
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(287, 255)
        Controls.AddRange(New Control() {PictureBox1, Einleitung, Meldung, Button1, Button2, Button3, Button4})
    End Sub

    Private Sub FrmMessage_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        Dim rect As New Rectangle(0, 0, Width, Height)
        Dim brush As LinearGradientBrush
        Select Case Verlauf
            Case CMessage.Verlauf.ObenNachUnten : brush = New LinearGradientBrush(rect, Color1, Color2, LinearGradientMode.Vertical)
            Case CMessage.Verlauf.UntenNachOben : brush = New LinearGradientBrush(rect, Color2, Color1, LinearGradientMode.Vertical)
            Case CMessage.Verlauf.LinsNachRechts : brush = New LinearGradientBrush(rect, Color1, Color2, LinearGradientMode.Horizontal)
            Case CMessage.Verlauf.RechtsNachLinks : brush = New LinearGradientBrush(rect, Color2, Color1, LinearGradientMode.Horizontal)
            Case Else : brush = New LinearGradientBrush(rect, Color2, Color1, LinearGradientMode.BackwardDiagonal)
        End Select
        e.Graphics.FillRectangle(brush, rect)
        brush.Dispose()
    End Sub

    Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click, Button2.Click, Button3.Click, Button4.Click
        ReturnButton = CInt(CType(sender, Button).Tag)
        Me.Close()
    End Sub
End Class
