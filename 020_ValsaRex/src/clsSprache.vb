''' <summary>
''' Keeps a number, a short form and two names as one record; the display name takes each new German
''' name, so it differs only when set after it.
''' </summary>
Public Class clsSprache

    Private mNummer As Integer
    Private mKurzform As String
    Private mNameDeutsch As String
    ''' <summary>
    ''' Holds whichever value was assigned last through either NameDisplay or NameDeutsch.
    ''' </summary>
    Private mNameDisplay As String


    ''' <summary>
    ''' Sets nothing, so Nummer starts at 0 and all three strings are Nothing until assigned.
    ''' </summary>
    Public Sub New()
    End Sub

    Friend Property Nummer As Integer
        Get
            Return mNummer
        End Get
        Set(value As Integer)
            mNummer = value
        End Set
    End Property

    Friend Property NameDeutsch As String
        Get
            Return mNameDeutsch
        End Get
        Set(value As String)
            mNameDeutsch = value
            ' Setting NameDeutsch also resets NameDisplay, so a translated NameDisplay must be set
            ' afterwards.
            mNameDisplay = mNameDeutsch
        End Set
    End Property

    Friend Property NameDisplay As String
        Get
            Return mNameDisplay
        End Get
        Set(value As String)
            mNameDisplay = value
        End Set
    End Property


    Friend Property Kurzform As String
        Get
            Return mKurzform
        End Get
        Set(value As String)
            mKurzform = value
        End Set
    End Property


End Class
