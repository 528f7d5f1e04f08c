''' <summary>
''' The bar at the left of the room plan: one button for each area of the main window the user may
''' use (FrmHauptmenu.Eintraege). FrmBLP places itself beside it, disables it while its toolbox is
''' open, and closes it with the plan (AlleZimmerspiegelSchliessen).
''' </summary>
Friend Class FrmBackLeiste
    Inherits System.Windows.Forms.Form

    Private ReadOnly mLeiste As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .WrapContents = False}

    Public Sub New()
        Controls.Add(mLeiste)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Width = 130
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        Text = Mu.TransText("Bereiche")
        ' Below the main window, where the room plan places itself beside it (FrmBLP.Platzierung).
        Top = gbl_ApplTop + gbl_ApplHight
        Left = gbl_ApplLeft
        Height = If(gbl_Vollbild, Screen.GetWorkingArea(New Point(0, 0)).Height, gbl_WindowH) - gbl_ApplHight
        mLeiste.Controls.Clear()
        For Each me1 As FrmHauptmenu.MenuEintrag In FrmHauptmenu.Eintraege()
            Dim a As Action = me1.Aktion
            Dim b As New Button With {.Text = me1.Text, .Width = ClientSize.Width - 8, .Height = 32}
            AddHandler b.Click, Sub() a()
            mLeiste.Controls.Add(b)
        Next
        Fensterverwaltung(Me, True)
    End Sub

    Private Sub FrmBackLeiste_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Fensterverwaltung(Me, False)
    End Sub
End Class
