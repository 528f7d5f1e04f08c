''' <summary>
''' Holds a name and a validity flag as two read-write properties, each backed by a private field
''' and set without any checks.
''' </summary>
Public Class clsPayments
    Private mName As String
    Private mValid As Boolean

    Public Property Name As String

        Get
            Return Me.mName
        End Get
        Set(value As String)
            Me.mName = value
        End Set
    End Property

    Public Property Valid As Boolean

        Get
            Return Me.mValid
        End Get
        Set(value As Boolean)
            Me.mValid = value
        End Set
    End Property
End Class
