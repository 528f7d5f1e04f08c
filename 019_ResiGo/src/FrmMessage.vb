''' <summary>
''' The message window of CMessage: title, introduction, message, an icon from ImageList1 and up to
''' four buttons, on a background running from Color1 to Color2 in the direction Verlauf. The
''' button clicked (its Tag, 1 to 4) is ReturnButton; closing without a button gives 0.
''' </summary>
Friend Class FrmMessage
    Inherits System.Windows.Forms.Form

    Friend WithEvents Einleitung As Label
    Friend WithEvents Meldung As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button

    Private mReturnButton As Integer = 0

    Friend Property Verlauf As CMessage.Verlauf = CMessage.Verlauf.NurFarbe1
    Private mColor1 As Color = SystemColors.Control
    Private mColor2 As Color = SystemColors.Control

    ''' <summary>CMessage hands over Color.Empty when no colour was set (a message by text): the window keeps its own.</summary>
    Friend Property Color1 As Color
        Get
            Return mColor1
        End Get
        Set(ByVal value As Color)
            If Not value.IsEmpty Then mColor1 = value
        End Set
    End Property
    Friend Property Color2 As Color
        Get
            Return mColor2
        End Get
        Set(ByVal value As Color)
            If Not value.IsEmpty Then mColor2 = value
        End Set
    End Property

    Friend ReadOnly Property ReturnButton() As Integer
        Get
            Return mReturnButton
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Einleitung = New Label With {.Location = New Point(64, 12), .Size = New Size(340, 20), .BackColor = Color.Transparent,
                                     .Font = New Font(Font, FontStyle.Bold)}
        Meldung = New Label With {.Location = New Point(64, 36), .Size = New Size(340, 80), .BackColor = Color.Transparent}
        PictureBox1 = New PictureBox With {.Location = New Point(12, 12), .Size = New Size(40, 40), .SizeMode = PictureBoxSizeMode.CenterImage,
                                           .BackColor = Color.Transparent}
        ImageList1 = New ImageList With {.ImageSize = New Size(32, 32), .ColorDepth = ColorDepth.Depth32Bit}
        ' Icon column of the table Message: 0 information, 1 question, 2 warning, 3 error.
        For Each ic As Icon In New Icon() {SystemIcons.Information, SystemIcons.Question, SystemIcons.Warning, SystemIcons.Error}
            ImageList1.Images.Add(ic.ToBitmap())
        Next
        Button1 = NeuerButton()
        Button2 = NeuerButton()
        Button3 = NeuerButton()
        Button4 = NeuerButton()
        ClientSize = New Size(420, 160)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Controls.AddRange(New Control() {Einleitung, Meldung, PictureBox1, Button1, Button2, Button3, Button4})
    End Sub

    Private Function NeuerButton() As Button
        Dim b As New Button With {.Top = 124, .Height = 26, .Visible = False}
        AddHandler b.Click, AddressOf Button_Click
        Return b
    End Function

    Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        mReturnButton = CInt(CType(sender, Button).Tag)
        ' Closing a modal window only hides it, so ReturnButton stays readable; after Hide Mono
        ' leaves the other windows disabled.
        Close()
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim modus As Drawing2D.LinearGradientMode
        Select Case Verlauf
            Case CMessage.Verlauf.NurFarbe1
                Using b As New SolidBrush(Color1)
                    e.Graphics.FillRectangle(b, ClientRectangle)
                End Using
                Return
            Case CMessage.Verlauf.ObenNachUnten, CMessage.Verlauf.UntenNachOben
                modus = Drawing2D.LinearGradientMode.Vertical
            Case Else
                modus = Drawing2D.LinearGradientMode.Horizontal
        End Select
        Dim von As Color = Color1, bis As Color = Color2
        If Verlauf = CMessage.Verlauf.UntenNachOben OrElse Verlauf = CMessage.Verlauf.RechtsNachLinks Then
            von = Color2 : bis = Color1
        End If
        If ClientRectangle.Width = 0 OrElse ClientRectangle.Height = 0 Then Return
        Using b As New Drawing2D.LinearGradientBrush(ClientRectangle, von, bis, modus)
            e.Graphics.FillRectangle(b, ClientRectangle)
        End Using
    End Sub
End Class
