''' <summary>
''' Holds one room block record: an ID, the room, a reservation number, a date range and a reason,
''' plus a Neu flag that is only stored and returned here. Apart from the reason text, nothing is
''' validated, and there is no database access.
''' </summary>
Friend Class clsZimmersperre

#Region "Eigenschaften"
    ''' <summary>
    ''' Stays 0 until a caller assigns an ID; nothing in this class generates one.
    ''' </summary>
    Private mSperrID As Integer = 0
    Private mRoom_ID As String = ""
    Private mReservNr As String = ""

    Private mVon As Date
    Private mBis As Date
    Private mSperrgrund As String = ""

    Private mNeu As Boolean = False

    Public Property Neu() As Boolean
        Get
            Return mNeu
        End Get
        Set(ByVal Value As Boolean)
            mNeu = Value
        End Set
    End Property
    Public Property SperrID() As Integer
        Get
            Return mSperrID
        End Get
        Set(ByVal Value As Integer)
            mSperrID = Value
        End Set
    End Property
    Public Property Room_ID() As String
        Get
            Return mRoom_ID
        End Get
        Set(ByVal Value As String)
            mRoom_ID = Value
        End Set
    End Property
    Public Property ReservNr() As String
        Get
            Return mReservNr
        End Get
        Set(ByVal Value As String)
            mReservNr = Value
        End Set
    End Property

    Public Property Von() As Date
        Get
            Return mVon
        End Get
        Set(ByVal Value As Date)
            mVon = Value
        End Set
    End Property

    Public Property Bis() As Date
        Get
            Return mBis
        End Get
        Set(ByVal Value As Date)
            mBis = Value
        End Set
    End Property
    Public Property Sperrgrund() As String
        Get
            Return mSperrgrund
        End Get
        Set(ByVal Value As String)
            ' The reason goes through Fl.TeststringLen with a limit of 50, the same limit the
            ' price list class uses for invoice texts.
            mSperrgrund = Fl.TeststringLen(Value, 50)
        End Set
    End Property
#End Region

End Class
