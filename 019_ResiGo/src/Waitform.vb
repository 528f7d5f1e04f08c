''' <summary>A small window without frame that shows a text while the program waits for the signing unit.</summary>
Friend Class Waitform
    Inherits System.Windows.Forms.Form

    Private ReadOnly lblText As Label

    Public Sub New(ByVal Text As String)
        lblText = New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Text = Mu.TransText(Text)}
        Controls.Add(lblText)
        FormBorderStyle = FormBorderStyle.FixedSingle
        ControlBox = False
        ShowInTaskbar = False
        TopMost = True
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(320, 80)
        UseWaitCursor = True
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        Refresh()
    End Sub
End Class
