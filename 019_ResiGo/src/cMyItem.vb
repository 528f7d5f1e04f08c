' A menu item that carries a string Tag through its own field; the Shadows property hides the
' inherited Tag, so code holding the item as a plain MenuItem reads the base Tag instead.
Imports System.Windows.Forms

Public Class cMyItem
    Inherits System.Windows.Forms.MenuItem

    Private mTag As String

    Friend Sub New()
    End Sub

    Friend Shadows Property Tag() As String
        Get
            Return mTag
        End Get
        Set(value As String)
            mTag = value
        End Set
    End Property

End Class
