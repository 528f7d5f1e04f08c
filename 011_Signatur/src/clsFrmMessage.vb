' Implements a borderless message dialog with rounded corners, a gradient background and up to
' four buttons whose Tag values are reported back through ReturnButton. On load the window region
' is clipped to a rounded rectangle and the form fades in through the Win32 AnimateWindow call,
' and on closing it fades out again. Paint fills the form with a gradient chosen by Verlauf from
' Color1 and Color2, passes the same colors to Raster1 and strokes the rounded outline. A button
' click, or a key matching a button's first letter, stores that button's Tag and closes the form,
' and dragging Raster1 with the left button moves the window.
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D


Friend Class clsFrmMessage
    '------------------
    '--- Windows-API ---
    Private Declare Function ReleaseCapture Lib "user32" Alias "ReleaseCapture" () As Integer

    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" _
                            (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer


    ''' <summary>
    ''' HTCAPTION and WM_NCLBUTTONDOWN are used by Raster1_MouseMove to make a drag on Raster1 act
    ''' like a drag on a title bar.
    ''' </summary>
    Private Const HTCAPTION As Short = 2
    Private Const WM_NCLBUTTONDOWN As Short = &HA1S
    '--- Verschiedene Konstanten aus der Windows-API ---
    Private Const WM_SYSCOMMAND As Short = &H112S

    Public Enum FensAnimArt
        EINBLENDEN
        AUSBLENDEN
    End Enum
    Public Enum FensAnimEffekt
        DIMMEN
        ROLLEN_SEITE
        ROLLEN_MITTE
        SCHIEBEN
    End Enum
    ''' <summary>
    ''' In FensAnim, N maps to AW_VER_NEGATIVE, O to AW_HOR_POSITIVE, S to AW_VER_POSITIVE and W to
    ''' AW_HOR_NEGATIVE, and the two-letter values combine one vertical flag with one horizontal
    ''' flag.
    ''' </summary>
    Public Enum eFensAnimRichtung
        N
        NO
        O
        SO
        S
        SW
        W
        NW
    End Enum

    ''' <summary>
    ''' Each AW_ value is a separate bit, so FensAnim can add them together and get the same result
    ''' as a bitwise Or.
    ''' </summary>
    Const AW_ACTIVATE As Integer = &H20000
    Const AW_BLEND As Integer = &H80000
    Const AW_CENTER As Integer = &H10
    Const AW_SLIDE As Integer = &H40000
    Const AW_HIDE As Integer = &H10000
    Const AW_HOR_POSITIVE As Integer = &H1
    Const AW_HOR_NEGATIVE As Integer = &H2
    Const AW_VER_POSITIVE As Integer = &H4
    Const AW_VER_NEGATIVE As Integer = &H8

    Const WM_PAINT As Integer = &HF
    ''' <summary>
    ''' This is the diameter of each corner arc, so with 20 the visible corner radius is 10 pixels;
    ''' abrunden and the Paint border both use it.
    ''' </summary>
    Private mRadius As Integer = 20
    ''' <summary>
    ''' Holds the Tag of the button that closed the form, and stays 0 if the form is closed any
    ''' other way.
    ''' </summary>
    Friend ReturnButton As Integer = 0
    Friend Color1 As Color = SystemColors.GradientActiveCaption
    Friend Color2 As Color = SystemColors.GradientInactiveCaption

    '---------------------------------------------------------------------------------
    Private Declare Function AnimateWindow Lib "user32" Alias "AnimateWindow" (ByVal hwnd As Integer, ByVal Time As Integer, ByVal Flags As Integer) As Integer

  
    ''' <summary>
    ''' Values 1 to 4 pick a vertical or horizontal gradient in either color order, and any other
    ''' value, including the default 0, gives a backward diagonal from Color2 to Color1.
    ''' </summary>
    Friend Verlauf As Integer
    '------------------------------------------------
    Private Sub clsFrmMessage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The form fades out over 100 ms before the close goes ahead.
        FensAnim(Me, FensAnimArt.AUSBLENDEN, FensAnimEffekt.DIMMEN, eFensAnimRichtung.O, 100)

    End Sub
    Private Sub FrmStart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The region is set before the fade-in so the window appears with its rounded outline. It
        ' is computed once here, so it matches the size the form has at load.
        abrunden()
        FensAnim(Me, FensAnimArt.EINBLENDEN, FensAnimEffekt.DIMMEN, eFensAnimRichtung.O, 250)
    End Sub
    ''' <summary>
    ''' Builds the AnimateWindow flags from the three enums and runs the animation. For example,
    ''' EINBLENDEN with DIMMEN and O gives &amp;H20000 + &amp;H80000 + &amp;H1 = &amp;HA0001, and
    ''' the direction bit has no effect together with AW_BLEND.
    ''' </summary>
    Private Sub FensAnim(ByVal Fenster As Form, ByVal Art As FensAnimArt, ByVal Effekt As FensAnimEffekt, ByVal Richtung As eFensAnimRichtung, ByVal Dauer_ms As Integer)
        Try
            Dim Mode As Integer = 0
            'Art
            Select Case Art
                Case FensAnimArt.EINBLENDEN : Mode += AW_ACTIVATE
                Case FensAnimArt.AUSBLENDEN : Mode += AW_HIDE
            End Select
            'Effekt
            Select Case Effekt
                ' Adding no effect flag leaves AnimateWindow with its default roll animation.
                Case FensAnimEffekt.ROLLEN_SEITE : Mode += 0
                Case FensAnimEffekt.ROLLEN_MITTE : Mode += AW_CENTER
                Case FensAnimEffekt.SCHIEBEN : Mode += AW_SLIDE
                Case FensAnimEffekt.DIMMEN : Mode += AW_BLEND
            End Select
            'Richtung
            Select Case Richtung
                Case eFensAnimRichtung.N : Mode += AW_VER_NEGATIVE
                Case eFensAnimRichtung.NO : Mode += AW_VER_NEGATIVE + AW_HOR_POSITIVE
                Case eFensAnimRichtung.O : Mode += AW_HOR_POSITIVE
                Case eFensAnimRichtung.SO : Mode += AW_VER_POSITIVE + AW_HOR_POSITIVE
                Case eFensAnimRichtung.S : Mode += AW_VER_POSITIVE
                Case eFensAnimRichtung.SW : Mode += AW_VER_POSITIVE + AW_HOR_NEGATIVE
                Case eFensAnimRichtung.W : Mode += AW_HOR_NEGATIVE
                Case eFensAnimRichtung.NW : Mode += AW_VER_NEGATIVE + AW_HOR_NEGATIVE
            End Select
            ' Any exception here is swallowed, so the Show or Hide below still runs and the form
            ' ends up in the requested state even without an animation.
            AnimateWindow(Fenster.Handle.ToInt32, Dauer_ms, Mode)
        Catch
        End Try
        Select Case Art
            Case FensAnimArt.EINBLENDEN : Fenster.Show()
            Case FensAnimArt.AUSBLENDEN : Fenster.Hide()
        End Select
        Fenster.Refresh()
    End Sub

   Sub abrunden()
        'Die Ecken unseres Formes zusammenloesen
        Dim grafPfad As New GraphicsPath
        ' The four quarter arcs run clockwise from the top-right corner. GraphicsPath joins each
        ' arc to the next with a straight edge, and CloseFigure adds the left edge. For example,
        ' at Width 300 the top-right arc lies in the box x 280 to 300, y 0 to 20.
        grafPfad.AddArc(Width - mRadius, 0, mRadius, mRadius, 270, 90)
        grafPfad.AddArc(Width - mRadius, Height - mRadius, mRadius, mRadius, 0, 90)
        grafPfad.AddArc(0, Height - mRadius, mRadius, mRadius, 90, 90)
        grafPfad.AddArc(0, 0, mRadius, mRadius, 180, 90)

        grafPfad.CloseFigure()
        Region = New Region(grafPfad)
        grafPfad.Dispose()
    End Sub
    Private Sub FrmStart_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        e.Graphics.SmoothingMode = SmoothingMode.HighQuality


        Dim rect As New Rectangle(0, 0, Width, Height)
        Dim brush As LinearGradientBrush


        If Verlauf = 1 Then
            brush = New LinearGradientBrush(rect, Color1, Color2, LinearGradientMode.Vertical)
        ElseIf Verlauf = 2 Then
            brush = New LinearGradientBrush(rect, Color2, Color1, LinearGradientMode.Vertical)

        ElseIf Verlauf = 3 Then
            brush = New LinearGradientBrush(rect, Color1, Color2, LinearGradientMode.Horizontal)
        ElseIf Verlauf = 4 Then
            brush = New LinearGradientBrush(rect, Color2, Color1, LinearGradientMode.Horizontal)


        Else
            brush = New LinearGradientBrush(rect, Color2, Color1, LinearGradientMode.BackwardDiagonal)

        End If
        ' Raster1 gets the same two colors on every paint, so its background follows any change to
        ' Color1 or Color2.
        Raster1.BackGradientColor = Color2
        Raster1.BackGradientMainColor = Color1

        e.Graphics.FillRectangle(brush, rect)
        brush.Dispose()

        'Die Ecken unseres Formes zusammenloesen
        Dim grafPfad As New GraphicsPath
        grafPfad.AddArc(Width - mRadius, 0, mRadius, mRadius, 270, 90)
        grafPfad.AddArc(Width - mRadius, Height - mRadius, mRadius, mRadius, 0, 90)
        grafPfad.AddArc(0, Height - mRadius, mRadius, mRadius, 90, 90)
        grafPfad.AddArc(0, 0, mRadius, mRadius, 180, 90)

        grafPfad.CloseFigure()


        Dim PengroesseInPixel As Integer = 4

        ' bsTyp is never assigned and keeps the default 0, which is LinearGradientMode.Horizontal.
        Dim bsTyp As LinearGradientMode
        Dim brush3 As New LinearGradientBrush(rect, Color2, Color1, bsTyp)

        ' The 4-pixel pen is centered on the path, so only about the inner half of the stroke
        ' falls inside the clipped region.
        Dim pen3 As New Pen(brush3, PengroesseInPixel)

        e.Graphics.DrawPath(pen3, grafPfad)
        pen3.Dispose()
        brush3.Dispose()
        grafPfad.Dispose()


    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Tag must convert to Integer. Closing a modal form only hides it, so ReturnButton stays
        ' readable (Hide would end the dialog too, but Mono then leaves the other forms disabled).
        ReturnButton = CInt(Button1.Tag)
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ReturnButton = CInt(Button2.Tag)
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ReturnButton = CInt(Button3.Tag)
        Me.Close()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ReturnButton = CInt(Button4.Tag)
        Me.Close()
    End Sub

    Private Sub FrmMessage_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        Dim ZeichenString As String = e.KeyChar

        ' Matching is case-insensitive on the first character of each button's text, and Button1
        ' is checked first, so it wins when two captions start with the same letter.
        If Button1.Text.ToUpper.Substring(0, 1) = ZeichenString.ToUpper Then
            ReturnButton = CInt(Button1.Tag)
            Me.Close()
            Exit Sub
        End If
        ' When Button1 is the only captioned button, any key that reaches this check closes the
        ' form with Button1's result.
        If Button2.Text = "" And Button3.Text = "" And Button4.Text = "" Then
            ReturnButton = CInt(Button1.Tag)
            Me.Close()
            Exit Sub
        End If
        If Button2.Text.Length > 0 Then
            If Button2.Text.ToUpper.Substring(0, 1) = ZeichenString.ToUpper Then
                ReturnButton = CInt(Button2.Tag)
                Me.Close()
                Exit Sub
            End If
        End If
        If Button3.Text.Length > 0 Then
            If Button3.Text.ToUpper.Substring(0, 1) = ZeichenString.ToUpper Then
                ReturnButton = CInt(Button3.Tag)
                Me.Close()
                Exit Sub
            End If
        End If

        If Button4.Text.Length > 0 Then
            If Button4.Text.ToUpper.Substring(0, 1) = ZeichenString.ToUpper Then
                ReturnButton = CInt(Button4.Tag)
                Me.Close()

            End If
        End If
    End Sub

    Private Sub Raster1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Raster1.MouseMove
        If e.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub
        ' The mouse capture is released first so that the WM_NCLBUTTONDOWN with HTCAPTION starts
        ' the system's own window move, as though the title bar had been grabbed.
        ReleaseCapture()
        SendMessage(Me.Handle.ToInt32, WM_NCLBUTTONDOWN, HTCAPTION, 0)
    End Sub
End Class
