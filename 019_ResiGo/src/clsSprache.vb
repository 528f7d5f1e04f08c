''' <summary>
''' Holds one language entry with a number, a short code and two names, where the display name
''' follows the German name until it is set on its own.
''' </summary>
Friend Class clsSprache
    Private mNummer As Integer
    Private mKurzform As String
    Private mNameDeutsch As String
    Private mNameDisplay As String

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

        Set(ByVal Value As String)

            ' Assigning the German name also resets the display name, so set NameDisplay after
            ' NameDeutsch or it is overwritten.
            mNameDeutsch = Value
            mNameDisplay = mNameDeutsch
        End Set

    End Property

    Friend Property NameDisplay() As String

        Get

            Return mNameDisplay

        End Get

        Set(ByVal Value As String)
            mNameDisplay = Value

        End Set

    End Property

    Friend Property Kurzform() As String

        Get

            Return mKurzform

        End Get

        Set(ByVal Value As String)
            mKurzform = Value

        End Set

    End Property
End Class
