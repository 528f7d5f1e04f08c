''' <summary>
''' PictureBox used as a line; setting LinienBreite also sets the control's Height to that value.
''' </summary>
Public Class cLinie
    Inherits PictureBox

    Private mLinienBreite As Integer

    Public Property LinienBreite() As Integer
        Get
            Return mLinienBreite
        End Get
        Set(ByVal Value As Integer)
            mLinienBreite = Value
            Height = mLinienBreite
        End Set
    End Property
End Class
