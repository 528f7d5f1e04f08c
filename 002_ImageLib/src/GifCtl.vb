' Steps through the frames of a multi-frame image such as an animated GIF, showing one frame at a
' time. Assigning Picture records the frame dimension and the last frame index. Setting
' ActivePicture selects that frame, redraws and raises PictureChanged. A timer's Elapsed handler
' moves the index according to AnimationMode, stopping the timer itself in the single-run modes,
' and ShowNext, ShowPrevious, ShowFirst, ShowLast and ShowRandom make the same moves by hand.
' Picture must be set before any frame is selected, since fd and the frame count come from it.
Option Explicit On 

<System.ComponentModel.DefaultProperty("Picture"), System.ComponentModel.DefaultEvent("PictureChanged")> Public Class GifCtl
	Public Delegate Sub ShowLastPictureEventHandler()
	Public Event ShowLastPicture As ShowLastPictureEventHandler
	Public Delegate Sub ShowFirstPictureEventHandler()
	Public Event ShowFirstPicture As ShowFirstPictureEventHandler
	Public Delegate Sub PictureChangedEventHandler(ByVal Number As Integer, ByVal PictureCount As Integer)
	Public Event PictureChanged As PictureChangedEventHandler
	Public Enum eAnimationMode As Integer
		vorwärts_endlos = 0
		rückwärts_endlos = 1
		vorwärts_einfach = 2
		rückwärts_einfach = 3
		zufällige_Bildfolge = 4
	End Enum

	Public Sub New()
		MyBase.New()

		'Dieser Aufruf ist für den Komponenten-Designer erforderlich.
		InitializeComponent()

		' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu

	End Sub

	''' <summary>
	''' Frame dimension of the current picture, filled by the Picture setter and passed to
	''' SelectActiveFrame; it stays Nothing until a non-empty picture is assigned.
	''' </summary>
	Dim fd As Drawing.Imaging.FrameDimension
	Dim m_ActivePicture As Integer
	''' <summary>
	''' Holds the last frame index, not the count: a 10-frame GIF stores 9, and an empty picture
	''' stores 0.
	''' </summary>
	Dim m_FrameCount As Integer
	Dim m_AnimationMode As GifCtl.eAnimationMode

	<System.ComponentModel.Description("animiertes GIF-Bildsymbol"), System.ComponentModel.Category("Grafik")> _
Public Overloads Property Picture() As Image
		Get
			Return MyBase.Picture
		End Get
		Set(ByVal Value As Image)
			If Not Value Is Nothing Then
				' Takes the first listed frame dimension, which is the one the frames are counted
				' and selected in.
				fd = New Drawing.Imaging.FrameDimension(Value.FrameDimensionsList(0))
				m_FrameCount = Value.GetFrameCount(fd) - 1
			Else
				m_FrameCount = 0
			End If
			' Each new picture starts again at frame 0, without raising PictureChanged.
			m_ActivePicture = 0
			MyBase.Picture = Value
		End Set
	End Property
	<System.ComponentModel.Description("Anzahl der Bilder in der geladenen Bildsequenz"), System.ComponentModel.Category("Grafik")> _
Public ReadOnly Property PictureCount() As Integer
		Get
			Return m_FrameCount
		End Get
	End Property
	<System.ComponentModel.Category("Grafik"), System.ComponentModel.Description("aktuell angezeigtes Bild der Bildsequenz"), System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.All)> _
 Public Property ActivePicture() As Integer
		Get
			Return m_ActivePicture
		End Get
		Set(ByVal Value As Integer)
			' Valid indexes run from 0 to PictureCount inclusive. Anything else silently resets
			' the index to 0, with no redraw and no event.
			If Value >= 0 And Value <= PictureCount Then
				m_ActivePicture = Value
				' Single-frame and empty pictures have PictureCount 0, so they are never
				' re-selected and never raise PictureChanged.
				If PictureCount > 0 Then
					' Reads the index back through ActivePicture, so the assignment to
					' m_ActivePicture above must come first.
					MyBase.Picture.SelectActiveFrame(fd, ActivePicture)
					Me.Invalidate()
					RaiseEvent PictureChanged(ActivePicture, PictureCount)

				End If
			Else
				m_ActivePicture = 0
			End If
		End Set
	End Property
	<System.ComponentModel.Description("Animationstyp"), System.ComponentModel.Category("Animation")> Public Property AnimationMode() As eAnimationMode
		Get
			Return m_AnimationMode
		End Get
		Set(ByVal Value As eAnimationMode)
			m_AnimationMode = Value

			' The single-run modes jump to their start frame: backward starts at the last index
			' and forward starts at 0. The endless and random modes keep the current frame.
			If Value = eAnimationMode.rückwärts_einfach Then
				ActivePicture = PictureCount
			ElseIf Value = eAnimationMode.vorwärts_einfach Then
				ActivePicture = 0
			End If

			Invalidate()

		End Set
	End Property

	Private Sub TimerCtl_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles TimerCtl.Elapsed
		' Ändern Sie hier den Bildindex

		If Me.Picture Is Nothing Then

		Else
			' Example with PictureCount 9: forward endless goes from 9 to 0, and backward endless
			' goes from 0 to 9. The single-run modes instead disable the timer at the end and jump
			' back to their start frame.
			Select Case AnimationMode
				Case eAnimationMode.vorwärts_endlos
					If ActivePicture >= 0 And ActivePicture < PictureCount Then
						ActivePicture += 1
					Else
						ActivePicture = 0
					End If
				Case eAnimationMode.rückwärts_endlos
					If ActivePicture > 0 And ActivePicture <= PictureCount Then
						ActivePicture -= 1
					Else
						ActivePicture = PictureCount
					End If
				Case eAnimationMode.vorwärts_einfach
					If ActivePicture >= 0 And ActivePicture < PictureCount Then
						ActivePicture += 1
					Else
						TimerCtl.Enabled = False
						ActivePicture = 0
					End If
				Case eAnimationMode.rückwärts_einfach
					If ActivePicture > 0 And ActivePicture <= PictureCount Then
						ActivePicture -= 1
					Else
						TimerCtl.Enabled = False
						ActivePicture = PictureCount
					End If
				Case eAnimationMode.zufällige_Bildfolge
					ActivePicture = GetRandomImage()
			End Select

			' Checked after every tick. With PictureCount 0, both events fire on each tick,
			' because index 0 is both the first and the last frame.
			If ActivePicture = 0 Then RaiseEvent ShowFirstPicture()
			If ActivePicture = PictureCount Then RaiseEvent ShowLastPicture()
		End If

	End Sub


	<System.ComponentModel.Description("Interval für Bildumschaltung in Millisekunden"), System.ComponentModel.Category("Animation")> _
	Public Property AnimationInterval() As Integer
		Get
			' The System.Timers interval is a Double; CInt rounds it to whole milliseconds.
			Return CInt(TimerCtl.Interval)
		End Get
		Set(ByVal Value As Integer)
			TimerCtl.Interval = Value
		End Set
	End Property
	<System.ComponentModel.Category("Animation"), System.ComponentModel.Description("Animation aktiv und deaktiv schalten")> Public Property AnimationEnabled() As Boolean
		Get
			Return TimerCtl.Enabled
		End Get
		Set(ByVal Value As Boolean)
			TimerCtl.Enabled = Value
		End Set
	End Property
	Private Function GetRandomImage() As Integer

		Dim Max As Integer
		Dim Min As Integer
		Min = 0
		Max = PictureCount


		Randomize()
		' Rnd gives a value in [0,1), which is scaled by PictureCount+1 and floored, so results
		' cover 0 to PictureCount inclusive. With PictureCount 9, Rnd 0.95 gives 9.5 and thus 9.
		' Randomize reseeds from the system timer on every call.
		Return CInt(Int((Rnd() * (Max - Min + 1) + Min)))
	End Function
	''' <summary>
	''' Uses the same wrap-around as forward endless mode, but without the first and last events.
	''' </summary>
	Public Sub ShowNext()
		' Ändern Sie hier den Bildindex

		If ActivePicture >= 0 And ActivePicture < PictureCount Then
			ActivePicture += 1
		Else
			ActivePicture = 0
		End If
	End Sub
	Public Sub ShowPrevious()
		' Ändern Sie hier den Bildindex

		If ActivePicture > 0 And ActivePicture <= PictureCount Then
			ActivePicture -= 1
		Else
			ActivePicture = PictureCount
		End If
	End Sub
	''' <summary>
	''' Unlike ShowLast and ShowRandom, this is not guarded by PictureCount, so it also resets the
	''' index of a single-frame picture.
	''' </summary>
	Public Sub ShowFirst()
		ActivePicture = 0
	End Sub
	Public Sub ShowLast()
		If PictureCount > 0 Then ActivePicture = PictureCount
	End Sub
	Public Sub ShowRandom()
		If PictureCount > 0 Then
			ActivePicture = GetRandomImage()
		End If
	End Sub

End Class
