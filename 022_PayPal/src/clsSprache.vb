''' <summary>
''' One language entry of clsSprachen.
''' </summary>
Public Class clsSprache
    Dim mNummer As Integer
    Dim mKurzform As String
    Dim mNameDeutsch As String
    Dim mNameDisplay As String


    Friend Property Nummer() As Integer
        Get
            Return mNummer
        End Get

        Set(ByVal value As Integer)
            mNummer = value
        End Set
    End Property

    Friend Property NameDeutsch() As String
        Get
            Return mNameDeutsch
        End Get

        Set(ByVal value As String)
            ' Setting the German name also resets the display name, so assign NameDisplay
            ' afterwards or the translation is lost.
            mNameDeutsch = value
            mNameDisplay = mNameDeutsch
        End Set
    End Property


    Friend Property NameDisplay() As String
        Get
            Return mNameDisplay
        End Get

        Set(ByVal value As String)
            mNameDisplay = value
        End Set
    End Property

    Friend Property Kurzform() As String
        Get
            Return mKurzform
        End Get

        Set(ByVal value As String)
            mKurzform = value
        End Set
    End Property

End Class
