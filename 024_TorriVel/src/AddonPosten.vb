''' <summary>
''' Holds one dated entry that pairs an Addon string with an Anzahl integer. The three properties
''' only read and write their backing fields, with no length limits, checks or database access of
''' their own.
''' </summary>
Friend Class AddonPosten

    Private mDatum As Date
    Dim mAddon As String = ""
    Dim mAnzahl As Integer = 0

    Public Property Datum() As Date
        Get
            Datum = mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
    End Property

    Public Property Addon() As String
        Get
            Addon = mAddon
        End Get
        Set(ByVal Value As String)
            mAddon = Value
        End Set
    End Property

    Public Property Anzahl() As Integer
        Get
            Anzahl = mAnzahl
        End Get
        Set(ByVal Value As Integer)
            mAnzahl = Value
        End Set
    End Property

End Class
