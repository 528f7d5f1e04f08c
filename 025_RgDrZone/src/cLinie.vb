''' <summary>
''' Extends PictureBox with a line-width value and four relative placement values (left, top,
''' height, width), which are only stored and read back; nothing here turns them into the control's
''' pixel bounds. Setting LinienBreite also sets Height to the same number, so thickness and pixel
''' height agree after each set, but a later direct Height change is not copied back into
''' LinienBreite.
''' </summary>
Public Class cLinie
    Inherits Windows.Forms.PictureBox
    Private mRelativLeft, mRelativTop, _
    mRelativHeight, mRelativWidth As Single
    Private mLinienBreite As Integer

    Public Property LinienBreite() As Integer
        Get
            Return mLinienBreite
        End Get
        Set(ByVal value As Integer)
            mLinienBreite = value
            Me.Height = mLinienBreite
        End Set
    End Property


    Public Property RelativLeft() As Single
        Get
            Return mRelativLeft
        End Get
        Set(ByVal value As Single)
            mRelativLeft = value
        End Set
    End Property


    Public Property RelativTop() As Single
        Get
            Return mRelativTop
        End Get
        Set(ByVal value As Single)
            mRelativTop = value
        End Set
    End Property


    Public Property RelativHeight() As Single
        Get
            Return mRelativHeight
        End Get
        Set(ByVal value As Single)
            mRelativHeight = value
        End Set
    End Property


    Public Property RelativWidth() As Single
        Get
            Return mRelativWidth
        End Get
        Set(ByVal value As Single)
            mRelativWidth = value
        End Set
    End Property

End Class
