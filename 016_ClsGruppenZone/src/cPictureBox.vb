' Keeps a picture reference as a string on a transparent PictureBox, together with settings for
' keeping proportions. The setters only store their values; none of them loads an image or resizes
' the control.
Imports System.Drawing
Imports System.Windows.Forms

Public Class cPictureBox
    Inherits PictureBox

    Private mPicture As String = ""
    Private mProportion As Single
    Private mProportionBehalten As Boolean = True

    Public Sub New()
        MyBase.New()
        BackColor = Color.Transparent
    End Sub

    Public Property Picture() As String
        Get
            Return mPicture
        End Get
        Set(ByVal Value As String)
            mPicture = Value
        End Set
    End Property

    ''' <summary>
    ''' Keeping proportions defaults to True, while Proportion starts at 0 until a caller assigns a
    ''' value.
    ''' </summary>
    Public Property ProportionBehalten() As Boolean
        Get
            Return mProportionBehalten
        End Get
        Set(ByVal Value As Boolean)
            mProportionBehalten = Value
        End Set
    End Property

    Public Property Proportion() As Single
        Get
            Return mProportion
        End Get
        Set(ByVal Value As Single)
            mProportion = Value
        End Set
    End Property
End Class
