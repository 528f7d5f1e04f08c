''' <summary>
''' Describes one selectable criterion: an internal name, a display text, the field and table names
''' it refers to, a length value, and the kind of value it compares. WertTyp defaults to string.
''' ToString returns Text, so anything that displays the object through ToString shows the display
''' text rather than the type name.
''' </summary>
Friend Class clsSelectType
    Private mName As String = ""
    Private mText As String = ""
    Private mFeldname As String = ""
    ''' <summary>
    ''' tyNichts marks the entry that stands for no criterion. The members take the values 0 to 3 in
    ''' declaration order.
    ''' </summary>
    Friend Enum WertTypen As Integer
        tyNichts
        tyString
        tyDate
        tyZahl
    End Enum
    Private mWertTyp As WertTypen = WertTypen.tyString
    ''' <summary>
    ''' Has no initializer, so it reads 0 until it is set.
    ''' </summary>
    Private mMaxlen As Integer
    Private mTabelle As String = ""
    Public Property Maxlen() As Integer
        Get
            Maxlen = mMaxlen
        End Get
        Set(ByVal Value As Integer)
            mMaxlen = Value
        End Set
    End Property
    Public Property Tabelle() As String
        Get
            Tabelle = mTabelle
        End Get
        Set(ByVal Value As String)
            mTabelle = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Name = mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property
    Public Property Text() As String
        Get
            Text = mText
        End Get
        Set(ByVal Value As String)
            mText = Value
        End Set
    End Property
    Public Property Feldname() As String
        Get
            Feldname = mFeldname
        End Get
        Set(ByVal Value As String)
            mFeldname = Value
        End Set
    End Property
    Public Property WertTyp() As WertTypen
        Get
            WertTyp = mWertTyp
        End Get
        Set(ByVal Value As WertTypen)
            mWertTyp = Value
        End Set
    End Property
    Public Overrides Function ToString() As String
        Return mText
    End Function
End Class
