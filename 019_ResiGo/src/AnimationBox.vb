Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Threading

Public Class AnimationBox
    Private AniPictureBox As PictureBox     'Zu bearbeitende Picturebox
    Private AniImage As Bitmap              'Zu animierende Bild-Datei
    Private LaufenderThread As Thread       'Zuletzt gestarteter Animations-Thread

    ''' <summary>
    ''' Runs on the worker thread started by Animation and has the box's UI thread assign the image.
    ''' </summary>
    Private Sub Ani_Starten()
        PBoxProperty.Invoke(New MethodInvoker(Sub() PBoxProperty.Image = CType(ImageProperty, Image)))
    End Sub

    Private Property PBoxProperty() As PictureBox
        Get
            Return AniPictureBox
        End Get
        Set(ByVal Value As PictureBox)
            AniPictureBox = Value
        End Set
    End Property

    Private Property ImageProperty() As Bitmap
        Get
            Return AniImage
        End Get
        Set(ByVal Value As Bitmap)
            AniImage = Value
        End Set
    End Property

    ''' <summary>
    ''' A separate AnimationBox holds the box and image, so the thread method reads them from its
    ''' own instance rather than from this one.
    ''' </summary>
    Public Sub Animation(ByVal PBox As PictureBox, ByVal AnimationImage As Bitmap)  'Routine für den Start der Animation

        Dim AniBox As New AnimationBox
        Dim AnimationsThread As Thread              'Hilfsvariable

        AniBox.PBoxProperty = PBox
        AniBox.ImageProperty = AnimationImage

        AnimationsThread = New Thread(AddressOf AniBox.Ani_Starten)

        If LaufenderThread Is Nothing OrElse Not LaufenderThread.IsAlive Then        'Animation noch nicht gestartet
            LaufenderThread = AnimationsThread
            AnimationsThread.Start()

        Else        'Animation bereits gestartet
            LaufenderThread.Abort()
            PBox.Image = CType(AnimationImage, Image)
        End If

    End Sub

End Class
