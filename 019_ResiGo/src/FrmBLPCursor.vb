''' <summary>
''' A marking frame on the room plan: a frameless window over the marked cells of one room row
''' (a guest's stay or free days). Dragged with the mouse or with the arrow keys (when
''' BewegenErlaubt and not Verankert; Enter or a double click starts the move) it moves by whole
''' cells inside its bounds, grows and shrinks (Shift+Right/Left, up to MaxBreite),
''' and reports to the plan: RahmenNavigation when it runs into the plan's edge, RahmenExpand when
''' it grows past it, RahmenStatus (1 start moving, 2 close this guest's frames, 3 take the move,
''' -1 close all) and TelefonGast (Ctrl+T).
''' </summary>
Friend Class FrmBLPCursor
    Inherits System.Windows.Forms.Form

    Friend Event RahmenNavigation(ByVal obj As Object, ByVal navArt As Nav, ByVal Anzahl As Integer)
    Friend Event RahmenStatus(ByVal obj As Object, ByVal Status As Integer)
    Friend Event RahmenExpand(ByVal obj As Object, ByVal art As Integer)
    Friend Event TelefonGast(ByVal obj As Object)

    Friend Property GastID As Integer
    Friend Property Verankert As Boolean
    ''' <summary>The stay arrives (Anreise) or departs (Abreise) inside the plan: drawn as a bar on that side.</summary>
    Friend Property Anreise As Boolean
    Friend Property Abreise As Boolean
    Friend Property BewegenErlaubt As Boolean
    Friend Property Schrittbreite As Integer = 1
    Friend Property SchrittHoehe As Integer = 1
    Friend Property MaxBreite As Integer = Integer.MaxValue
    Friend Property ObereRandPosition As Integer = Integer.MinValue
    Friend Property UntereRandPosition As Integer = Integer.MaxValue
    Friend Property LinkeRandPosition As Integer = Integer.MinValue
    Friend Property RechteRandPosition As Integer = Integer.MaxValue

    Private ReadOnly mTip As New ToolTip()
    Private mInfoText As String = ""
    Private mMarkierung As Boolean
    Private mBewegen As Boolean
    Private mZiehen As Boolean
    Private mZiehStart As Point
    Private mZiehLage As Point

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        KeyPreview = True
        MinimumSize = New Size(1, 1)
        Opacity = 0.6
        SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub

    Friend Property InfoText() As String
        Get
            Return mInfoText
        End Get
        Set(ByVal value As String)
            mInfoText = value
            mTip.SetToolTip(Me, value)
        End Set
    End Property

    Friend Property HintergrundFarbe() As Color
        Get
            Return BackColor
        End Get
        Set(ByVal value As Color)
            BackColor = value
        End Set
    End Property

    ''' <summary>The width the frame starts with; the height is one row.</summary>
    Friend WriteOnly Property StartBreite() As Integer
        Set(ByVal value As Integer)
            Size = New Size(Math.Max(Schrittbreite, Math.Min(value, MaxBreite)), Math.Max(1, SchrittHoehe))
        End Set
    End Property

    Friend Sub ShowMarkierung(ByVal Zeigen As Boolean)
        mMarkierung = Zeigen
        Height = Math.Max(1, SchrittHoehe)
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If Not mMarkierung Then Return
        Using p As New Pen(If(mBewegen, Color.Red, Color.Black), 2)
            e.Graphics.DrawRectangle(p, 1, 1, Width - 2, Height - 2)
        End Using
        Dim balken As Integer = Math.Max(2, Schrittbreite \ 6)
        If Anreise Then e.Graphics.FillRectangle(Brushes.DarkGreen, 0, 0, balken, Height)
        If Abreise Then e.Graphics.FillRectangle(Brushes.DarkRed, Width - balken, 0, balken, Height)
    End Sub

    Private Sub FrmBLPCursor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.Control AndAlso e.KeyCode = Keys.T Then
            RaiseEvent TelefonGast(Me)
            Return
        End If
        Select Case e.KeyCode
            Case Keys.Escape
                RaiseEvent RahmenStatus(Me, -1)
            Case Keys.Delete
                RaiseEvent RahmenStatus(Me, 2)
            Case Keys.Enter
                If mBewegen Then RaiseEvent RahmenStatus(Me, 3) Else StarteBewegen()
            Case Keys.Right
                If e.Shift Then Breiter(1) Else Schiebe(1, 0)
            Case Keys.Left
                If e.Shift Then Breiter(-1) Else Schiebe(-1, 0)
            Case Keys.Up
                Schiebe(0, -1)
            Case Keys.Down
                Schiebe(0, 1)
            Case Else
                Return
        End Select
        e.Handled = True
    End Sub

    Private Sub FrmBLPCursor_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles Me.DoubleClick
        If mBewegen Then RaiseEvent RahmenStatus(Me, 3) Else StarteBewegen()
    End Sub

    Private Sub StarteBewegen()
        If Not BewegenErlaubt OrElse Verankert Then Return
        mBewegen = True
        Invalidate()
        RaiseEvent RahmenStatus(Me, 1)
        ' The plan's move toolbox takes the focus; the keys go on moving this frame.
        Activate()
    End Sub

    ''' <summary>Moves by whole cells; at the left or right edge the plan scrolls by a day instead.</summary>
    Private Sub Schiebe(ByVal Spalten As Integer, ByVal Zeilen As Integer)
        If Not mBewegen Then Return
        Dim neuLinks As Integer = Left + Spalten * Schrittbreite
        Dim neuOben As Integer = Top + Zeilen * SchrittHoehe
        If neuLinks < LinkeRandPosition Then
            RaiseEvent RahmenNavigation(Me, Nav.Tag, -1)
        ElseIf neuLinks + Width > RechteRandPosition Then
            RaiseEvent RahmenNavigation(Me, Nav.Tag, 1)
        Else
            Left = neuLinks
        End If
        If neuOben >= ObereRandPosition AndAlso neuOben <= UntereRandPosition Then
            Top = neuOben
        ElseIf Zeilen <> 0 Then
            RaiseEvent RahmenNavigation(Me, Nav.Zimmer, Zeilen)
        End If
    End Sub

    Private Sub FrmBLPCursor_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        If e.Button <> MouseButtons.Left Then Return
        mZiehen = True
        mZiehStart = MousePosition
        mZiehLage = Location
    End Sub

    ''' <summary>A drag moves the frame by whole cells, from where the button went down.</summary>
    Private Sub FrmBLPCursor_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
        If Not mZiehen OrElse Schrittbreite < 1 OrElse SchrittHoehe < 1 Then Return
        Dim Spalten As Integer = CInt(Math.Round((MousePosition.X - mZiehStart.X) / Schrittbreite))
        Dim Zeilen As Integer = CInt(Math.Round((MousePosition.Y - mZiehStart.Y) / SchrittHoehe))
        If Spalten = 0 AndAlso Zeilen = 0 Then Return
        If Not mBewegen Then StarteBewegen()
        If Not mBewegen Then mZiehen = False : Return
        Dim x As Integer = mZiehLage.X + Spalten * Schrittbreite
        Dim y As Integer = mZiehLage.Y + Zeilen * SchrittHoehe
        If x >= LinkeRandPosition AndAlso x + Width <= RechteRandPosition Then Left = x
        If y >= ObereRandPosition AndAlso y <= UntereRandPosition Then Top = y
    End Sub

    Private Sub FrmBLPCursor_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        mZiehen = False
    End Sub

    ''' <summary>Grows or shrinks by one day; growing past the plan's right edge asks the plan for one more day.</summary>
    Private Sub Breiter(ByVal Tage As Integer)
        If Not mBewegen Then Return
        Dim neu As Integer = Width + Tage * Schrittbreite
        If neu < Schrittbreite Then Return
        If neu > MaxBreite OrElse Left + neu > RechteRandPosition Then
            RaiseEvent RahmenExpand(Me, 0)
            If neu > MaxBreite Then Return
        End If
        Width = neu
    End Sub
End Class
