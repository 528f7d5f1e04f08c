' Draws an image with one colour keyed out as transparent, over whatever lies behind the control.
' Setting Picture, PictureMode, TransparencyMode or TransparencyColor redraws at once through
' RePaint, while OnPaint covers normal repaints. Both paths go through DoPaint, which copies the
' image, takes the key colour from a corner pixel or from TransparencyColor, and draws it scaled
' by PictureMode. Some modes resize the control from inside DoPaint, which raises SizeChanged and
' paints again until the size stops changing.
Option Explicit On 

<System.ComponentModel.DefaultProperty("Picture")> _
  Public Class TransImage

	Public Sub New()
		MyBase.New()

		' Transparent back colour support, redraw on resize and double-buffered user painting let
		' the control draw everything itself in OnPaint without flicker.
		SetStyle(ControlStyles.SupportsTransparentBackColor, True)
		SetStyle(ControlStyles.ResizeRedraw, True)
		SetStyle(ControlStyles.ContainerControl, True)
		SetStyle(ControlStyles.DoubleBuffer, True)
		SetStyle(ControlStyles.AllPaintingInWmPaint, True)
		SetStyle(ControlStyles.UserPaint, True)
		Me.BackColor = Color.Transparent
		'Dieser Aufruf ist für den Komponenten-Designer erforderlich.
		InitializeComponent()

		' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu
	End Sub

	Protected Overrides ReadOnly Property CreateParams() As CreateParams
		Get
			Dim cp As CreateParams = MyBase.CreateParams
			' Lets sibling windows beneath the control show through wherever the keyed colour has
			' been removed.
			cp.ExStyle = cp.ExStyle Or &H20 ' WS_EX_TRANSPARENT
			Return cp
		End Get
	End Property

	Public Enum eAutoSize As Integer
		AutoSize = 0
		Stretch = 1
		AutoWidth = 2
		AutoHeight = 3
	End Enum
	Public Enum eTransMode As Integer
		UpperLeftColor = 0
		UpperRightColor = 1
		LowerLeftColor = 2
		LowerRightColor = 3
		UserDefinedColor = 4
	End Enum

	Dim m_Picture As Image
	Dim m_PictureMode As eAutoSize
	Dim m_TransparencyColor As System.Drawing.Color = Color.Gray
	Dim m_TransparencyMode As eTransMode = eTransMode.UpperLeftColor

	<System.ComponentModel.Category("Grafik"), System.ComponentModel.Description("Bildsymbol")> _
	Public Property Picture() As Image
		Get
			Return m_Picture
		End Get
		Set(ByVal Value As Image)
			m_Picture = Value
			RePaint()
		End Set
	End Property
	<System.ComponentModel.Category("Grafik"), System.ComponentModel.Description("Bildausgabemodus")> _
	Public Property PictureMode() As eAutoSize
		Get
			Return m_PictureMode
		End Get
		Set(ByVal Value As eAutoSize)
			m_PictureMode = Value
			RePaint()
		End Set
	End Property
	<System.ComponentModel.Category("Grafik"), System.ComponentModel.Description("Transparenzmodus Bitmap")> Public Property TransparencyMode() As eTransMode
		Get
			Return m_TransparencyMode
		End Get
		Set(ByVal Value As eTransMode)
			m_TransparencyMode = Value
			RePaint()
		End Set
	End Property
	<System.ComponentModel.Category("Grafik"), System.ComponentModel.Description("Transparenzfarbe Bitmap")> Public Property TransparencyColor() As Color
		Get
			Return m_TransparencyColor
		End Get
		Set(ByVal Value As Color)
			m_TransparencyColor = Value
			RePaint()
		End Set
	End Property
	Private Sub RePaint()
		' Any failing statement is skipped and the next one runs, so painting errors never reach
		' the property setter that called this.
		On Error Resume Next
		' Paints straight onto the control instead of invalidating, so property changes show
		' immediately. The Graphics is created here, so it is disposed here.
		Dim g As Graphics = Me.CreateGraphics
		DoPaint(g)
		g.Dispose()
	End Sub
	Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
		On Error Resume Next
		DoPaint(e.Graphics)
	End Sub
	Private Sub TransImage_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
		On Error Resume Next
		' Without a picture, the control shows as a 16 by 16 cyan square instead of an empty,
		' invisible area.
		If Me.Picture Is Nothing Then
			Me.Width = 16
			Me.Height = 16
			Me.BackColor = Color.Cyan
		Else
			Me.BackColor = Color.Transparent
		End If
		Invalidate()
	End Sub

	Private Sub TransImage_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
		On Error Resume Next
		RePaint()
	End Sub
	Public Sub DoPaint(ByVal e As Graphics)
		' With no picture, the Bitmap copy fails and every later statement fails in turn and is
		' skipped, so nothing is drawn.
		On Error Resume Next

		' Works on a copy, so keying out the colour leaves the stored Picture unchanged; the copy
		' is disposed at the end.
		Dim bmp As New Bitmap(Me.Picture)
		Dim c As Color
		Select Case TransparencyMode
			Case eTransMode.UpperLeftColor
				' The corner samples use coordinate 1 on the left and top edges, and Width-1 or
				' Height-1 on the right and bottom edges.
				c = bmp.GetPixel(1, 1)
			Case eTransMode.UpperRightColor
				c = bmp.GetPixel(bmp.Width - 1, 1)
			Case eTransMode.LowerLeftColor
				c = bmp.GetPixel(1, bmp.Height - 1)
			Case eTransMode.LowerRightColor
				c = bmp.GetPixel(bmp.Width - 1, bmp.Height - 1)
			Case eTransMode.UserDefinedColor
				c = TransparencyColor
		End Select

		' Every pixel of exactly colour c becomes transparent.
		bmp.MakeTransparent(c)

		Dim f As Single

		Select Case PictureMode
			Case eAutoSize.AutoSize
				' Resizing the control here raises SizeChanged, which calls RePaint and so DoPaint
				' again. This settles once the size matches the image.
				Me.Width = Picture.Width
				Me.Height = Picture.Height
				e.DrawImage(bmp, 0, 0, bmp.Width, bmp.Height)
			Case eAutoSize.Stretch
				e.DrawImage(bmp, 0, 0, Me.Width, Me.Height)
			Case eAutoSize.AutoWidth ' -- Stretchfaktor auf Breite errechnen
				' The scale factor comes from the height. For example, a 200 by 100 picture in a
				' control 50 high gives f = 0.5, is drawn 100 by 50, and the width becomes 100.
				f = Me.Height / Me.Picture.Height
				e.DrawImage(bmp, 0.0!, 0.0!, bmp.Width * f, Me.Height)
				Width = bmp.Width * f
			Case eAutoSize.AutoHeight
				' The mirror case keeps the width and lets the height follow. For example, 200 by
				' 100 in a control 400 wide gives f = 2 and a height of 200.
				f = Me.Width / Me.Picture.Width
				e.DrawImage(bmp, 0.0!, 0.0!, Me.Width, bmp.Height * f)
				Height = bmp.Height * f
		End Select
		bmp.Dispose()
	End Sub

	''' <summary>
	''' Text, Font, ForeColor and RightToLeft are hidden from the property grid, since the drawing
	''' code uses none of them.
	''' </summary>
	<System.ComponentModel.Browsable(False)> _
	Public Overrides Property Text() As String
		Get
			Return MyBase.Text
		End Get
		Set(ByVal Value As String)
			MyBase.Text = Value
		End Set
	End Property

	<System.ComponentModel.Browsable(False)> _
	Public Overrides Property Font() As System.Drawing.Font
		Get
			Return MyBase.Font
		End Get
		Set(ByVal Value As System.Drawing.Font)
			MyBase.Font = Value
		End Set
	End Property

	<System.ComponentModel.Browsable(False)> _
	Public Overrides Property ForeColor() As System.Drawing.Color
		Get
			Return MyBase.ForeColor
		End Get
		Set(ByVal Value As System.Drawing.Color)
			MyBase.ForeColor = Value
		End Set
	End Property

	<System.ComponentModel.Browsable(False)> _
	Public Overrides Property RightToLeft() As System.Windows.Forms.RightToLeft
		Get
			Return MyBase.RightToLeft
		End Get
		Set(ByVal Value As System.Windows.Forms.RightToLeft)
			MyBase.RightToLeft = Value
		End Set
	End Property

End Class
