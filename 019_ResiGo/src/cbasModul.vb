Imports ResiGo
''' <summary>
''' Holds one named entry with a description and an on/off permission flag.
''' </summary>
Friend Class cbasBerechtigt
    Private mName As String = ""
    Private mBeschreibung As String = ""
    Private mBerechtigt As Boolean = False

    Friend Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property

    Friend Property Beschreibung() As String
        Get
            ' The stored description is passed through Mu.TransText on every read, so callers get
            ' the translated text while the raw value stays stored.
            Return Mu.TransText(mBeschreibung)
        End Get
        Set(ByVal Value As String)
            mBeschreibung = Value
        End Set
    End Property

    Friend Property Berechtigt() As Boolean
        Get
            Return mBerechtigt
        End Get
        Set(ByVal Value As Boolean)
            mBerechtigt = Value
        End Set
    End Property

End Class



''' <summary>
''' Adds a list of tasks to the named, permission-flagged entry; the untyped ArrayList can hold
''' items of any type.
''' </summary>
Friend Class cbasModul
    Inherits cbasBerechtigt
    Friend Aufgaben As New ArrayList
End Class
