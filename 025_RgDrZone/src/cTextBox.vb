' Extends TextBox with layout and print data: relative bounds and font size, a stretch flag, an
' integer zone type and a flag to leave the box out of printing. These values are only stored, and
' the class itself never moves, resizes, refonts or prints the box. The context menu is held both
' in a private field and in the base control.
Option Explicit On
Option Strict On

Imports System.Drawing
Imports System.Windows.Forms

Public Class cTextBox
    Inherits TextBox
    Private mRelativLeft, mRelativTop, _
            mRelativHeight, mRelativWidth, _
            mRelativFontSize As Single
    Private mStretch As Boolean = False
    Private mZonenTyp As Integer = 0
    Private mContextMenu As ContextMenu
    Private mNichtDrucken As Boolean = False

    Public Sub New()
        MyBase.New()
        ' Only the parameterless constructor sets the beige background, so boxes made with a
        ' context menu keep the default TextBox colour.
        Me.BackColor = Color.Beige
    End Sub
    Public Property NichtDrucken() As Boolean
        Get
            Return mNichtDrucken
        End Get
        Set(ByVal value As Boolean)
            mNichtDrucken = value
        End Set
    End Property
    Public Sub New(ByVal MyContextMenu As ContextMenu)
        MyBase.New()
        ' Both assignments pass through the overridden setter below, so the private field and the
        ' base menu each end up holding MyContextMenu.
        Me.ContextMenu = Nothing
        Me.ContextMenu = MyContextMenu
    End Sub
    Public Overrides Property ContextMenu() As ContextMenu
        Get
            Return mContextMenu
        End Get
        Set(ByVal value As ContextMenu)
            ' Writing the field and then the base keeps the getter, which reads only the field, in
            ' step with the menu the control actually shows.
            mContextMenu = value
            MyBase.ContextMenu = value
        End Set
    End Property
    Public Property Stretch() As Boolean
        Get
            Return mStretch
        End Get
        Set(ByVal value As Boolean)
            mStretch = value
        End Set
    End Property
    Public Property ZonenTyp() As Integer
        Get
            Return mZonenTyp
        End Get
        Set(ByVal value As Integer)
            mZonenTyp = value
        End Set
    End Property
    ''' <summary>
    ''' Stored only; the control's Font is not changed when this is set.
    ''' </summary>
    Public Property RelativFontSize() As Single
        Get
            Return mRelativFontSize
        End Get
        Set(ByVal value As Single)
            mRelativFontSize = value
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
