' ClsFreeRoom as 013_PririBex/src/clsFreeRooms.vb holds it, with the rooms booked through Lanlavik
' (DirsZimmer) that this part's ClsFreeRooms counts apart.
Public Class ClsFreeRoom
    ''' <summary>
    ''' The room counts of one category on this date. clsWebRessourcen reads FreieZimmer and
    ''' DirsZimmer to work out the release.
    ''' </summary>
    Private mDatum As Date
    Private mVorhandeneZimmer As Integer = 0
    Private mBelegteZimmer As Integer = 0
    Private mFreieZimmer As Integer = 0
    ''' <summary>
    ''' clsWebRessourcen subtracts this from both the release and FreieZimmer and clamps the result
    ''' at 0.
    ''' </summary>
    Private mDirsZimmer As Integer = 0

    ''' <summary>
    ''' The setters store values unchecked, so nothing here keeps the counts consistent with each
    ''' other.
    ''' </summary>
    Friend Property FreieZimmer() As Integer
        Get
            Return mFreieZimmer
        End Get
        Set(ByVal Value As Integer)
            mFreieZimmer = Value
        End Set
    End Property

    Friend Property BelegteZimmer() As Integer
        Get
            Return mBelegteZimmer
        End Get
        Set(ByVal Value As Integer)
            mBelegteZimmer = Value
        End Set
    End Property

    Friend Property VorhandeneZimmer() As Integer
        Get
            Return mVorhandeneZimmer
        End Get
        Set(ByVal Value As Integer)
            mVorhandeneZimmer = Value
        End Set
    End Property

    Friend Property Datum() As Date
        Get
            Return mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
    End Property

    Friend Property DirsZimmer() As Integer
        Get
            Return mDirsZimmer
        End Get
        Set(ByVal Value As Integer)
            mDirsZimmer = Value
        End Set
    End Property
End Class
