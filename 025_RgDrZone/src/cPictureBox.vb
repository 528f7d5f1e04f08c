' Extends PictureBox with layout data kept beside the control: four relative bounds, a Picture
' string, a Proportion value and a ProportionBehalten flag. Every property here is a plain field
' store, so none of them moves the control, resizes it or loads an image into it; whatever reads
' them must apply them itself.
Option Explicit On 
Option Strict On

Imports System.Windows.Forms

Public Class cPictureBox
    Inherits PictureBox
    ''' <summary>
    ''' All four start at 0 until a caller sets them.
    ''' </summary>
    Private mRelativLeft, mRelativTop, _
            mRelativHeight, mRelativWidth As Single
    Private mPicture As String = ""
    Private mProportion As Single 'Bildergröße zum Text
    ''' <summary>
    ''' Defaults to True, so a new box reports that its proportion should be kept unless told
    ''' otherwise.
    ''' </summary>
    Private mProportionBehalten As Boolean = True

    Public Property Picture() As String
        Get
            Return mPicture
        End Get
        Set(ByVal value As String)
            ' Only the string is stored; the base control's Image property is left as it was.
            mPicture = value
        End Set
    End Property
    Public Property ProportionBehalten() As Boolean
        Get
            Return mProportionBehalten
        End Get
        Set(ByVal value As Boolean)
            mProportionBehalten = value
        End Set
    End Property

    Public Property Proportion() As Single
        Get
            Return mProportion
        End Get
        Set(ByVal value As Single)
            mProportion = value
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
