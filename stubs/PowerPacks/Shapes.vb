' Stand-in for Microsoft.VisualBasic.PowerPacks (not to be had here): the line shapes that the
' forms' designers place on a ShapeContainer, drawn by the container. Only the members the callers use.
Imports System.ComponentModel

Namespace Microsoft.VisualBasic.PowerPacks

    Public MustInherit Class Shape
        Inherits Component

        Private mParent As ShapeContainer

        Public Property Name As String = ""
        Public Property BorderWidth As Integer = 1
        Public Property BorderColor As Color = SystemColors.WindowText
        Public Property Visible As Boolean = True

        Public Property Parent As ShapeContainer
            Get
                Return mParent
            End Get
            Set(value As ShapeContainer)
                mParent = value
                If mParent IsNot Nothing Then mParent.Invalidate()
            End Set
        End Property

        Friend MustOverride Sub Draw(g As Graphics)
    End Class

    Public Class LineShape
        Inherits Shape

        ''' <summary>
        ''' Unlike PowerPacks, changing these coordinates, the color or the width repaints nothing
        ''' here; only setting Parent invalidates the container.
        ''' </summary>
        Public Property X1 As Integer
        Public Property X2 As Integer
        Public Property Y1 As Integer
        Public Property Y2 As Integer

        Friend Overrides Sub Draw(g As Graphics)
            Using p As New Pen(BorderColor, BorderWidth)
                g.DrawLine(p, X1, Y1, X2, Y2)
            End Using
        End Sub
    End Class

    Public Class ShapeCollection
        Inherits CollectionBase

        Private ReadOnly mOwner As ShapeContainer

        Friend Sub New(owner As ShapeContainer)
            mOwner = owner
        End Sub

        Public Sub Add(value As Shape)
            List.Add(value)
        End Sub

        Public Sub AddRange(shapes As Shape())
            For Each s As Shape In shapes
                Add(s)
            Next
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Shape
            Get
                Return CType(List(index), Shape)
            End Get
        End Property

        Protected Overrides Sub OnInsertComplete(index As Integer, value As Object)
            CType(value, Shape).Parent = mOwner
        End Sub
    End Class

    ''' <summary>A transparent control that draws its shapes over the form's background.</summary>
    Public Class ShapeContainer
        Inherits UserControl

        Public ReadOnly Property Shapes As ShapeCollection

        Public Sub New()
            Shapes = New ShapeCollection(Me)
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
            BackColor = Color.Transparent
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each s As Shape In Shapes
                If s.Visible Then s.Draw(e.Graphics)
            Next
        End Sub
    End Class

End Namespace
