''' <summary>
''' The room plan's toolbox: a frameless strip over the plan's event row that holds the action
''' buttons FrmBLP puts on it. Esc raises abbruch, which ends the marking on the plan.
''' </summary>
Friend Class CfrmBLPToolBox
    Inherits System.Windows.Forms.Form

    Friend Event abbruch(ByVal obj As Object)

    Friend WithEvents ToolTip1 As ToolTip
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        components = New System.ComponentModel.Container()
        ToolTip1 = New ToolTip(components)
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        KeyPreview = True
    End Sub

    Friend Sub ZeigToolBox()
        Show()
        BringToFront()
    End Sub

    Private Sub CfrmBLPToolBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then RaiseEvent abbruch(Me)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
