' TextBox with a beige default background that stores a wrap flag and keeps its own copy of the
' context menu.
Imports System.Drawing

Public Class cTextBox
    Inherits TextBox

    Private mUmbruch As Boolean = False
    Private mContextMenu As ContextMenu

    Public Sub New()
        MyBase.New()
        BackColor = Color.Beige
    End Sub

    ''' <summary>
    ''' Each assignment updates both the field and the base property, so the getter returns the same
    ''' menu that the base control shows.
    ''' </summary>
    Public Overrides Property ContextMenu() As ContextMenu
        Get
            Return mContextMenu
        End Get
        Set(ByVal Value As ContextMenu)
            mContextMenu = Value
            MyBase.ContextMenu = Value
        End Set
    End Property

    ''' <summary>
    ''' Umbruch is only a stored flag and does not change the TextBox's WordWrap.
    ''' </summary>
    Public Property Umbruch() As Boolean
        Get
            Return mUmbruch
        End Get
        Set(ByVal Value As Boolean)
            mUmbruch = Value
        End Set
    End Property
End Class
