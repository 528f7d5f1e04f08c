''' <summary>
''' Two data holders for a request and its outcome. clsAnfragenDE carries the input as public
''' fields. Anfragen carries the result through properties that read and write private fields
''' without checks. Nothing in this file links the two classes. In Anfragen, Status starts as
''' eStatus.KeinFehler, Caption and Information start as empty strings, Belegart starts at 0, and
''' the other string properties start as Nothing.
''' </summary>
Friend Class clsAnfragenDE
    Public ID As Integer
    Public Content As String
    Public TransactionType As eTseTransaction
    Public Information As String
    Public TseDBType As eTseDBType
    Public ClientID As String
    ''' <summary>
    ''' Stays True unless a caller explicitly sets it to False.
    ''' </summary>
    Public CloseConnection As Boolean = True
End Class


''' <summary>
''' Holds one request's result: text, signature, error, payload, header, a numeric difference,
''' status and document type.
''' </summary>
Friend Class Anfragen
    Private mID As Integer
    Private mText As String
    Private mSignatur As String
    Private mFehler As String
    Private mPayload As String
    Private mHeader As String
    ''' <summary>
    ''' A Double with no initializer, so it reads 0 until it is set.
    ''' </summary>
    Private mDifferenz As Double
    Private mStatus As eStatus = eStatus.KeinFehler
    ''' <summary>
    ''' Caption and Information start as empty strings, so their getters never return Nothing unless
    ''' Nothing is assigned, unlike Text, Signatur, Fehler, Payload and Header.
    ''' </summary>
    Private mCaption As String = ""
    Private mInformation As String = ""
    Private mBelegart As Integer = 0

    Public Property ID() As Integer
        Get
            Return mID
        End Get
        Set(ByVal value As Integer)
            mID = value
        End Set
    End Property
    Public Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal value As String)
            mText = value
        End Set
    End Property

    Public Property Signatur() As String
        Get
            Return mSignatur
        End Get
        Set(ByVal value As String)
            mSignatur = value
        End Set
    End Property
    Public Property Fehler() As String
        Get
            Return mFehler
        End Get
        Set(ByVal value As String)
            mFehler = value
        End Set
    End Property
    Public Property Payload() As String
        Get
            Return mPayload
        End Get
        Set(ByVal value As String)
            mPayload = value
        End Set
    End Property
    Public Property Header() As String
        Get
            Return mHeader
        End Get
        Set(ByVal value As String)
            mHeader = value
        End Set
    End Property
    Public Property Differenz() As Double
        Get
            Return mDifferenz
        End Get
        Set(ByVal value As Double)
            mDifferenz = value
        End Set
    End Property
    Public Property Status() As eStatus
        Get
            Return mStatus
        End Get
        Set(ByVal value As eStatus)
            mStatus = value
        End Set
    End Property
    Public Property Caption() As String
        Get
            Return mCaption
        End Get
        Set(ByVal value As String)
            mCaption = value
        End Set
    End Property
    Public Property Information() As String
        Get
            Return mInformation
        End Get
        Set(ByVal value As String)
            mInformation = value
        End Set
    End Property
    Public Property Belegart() As Integer
        Get
            Return mBelegart
        End Get
        Set(ByVal value As Integer)
            mBelegart = value
        End Set
    End Property

End Class
