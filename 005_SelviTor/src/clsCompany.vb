''' <summary>
''' Holds six independent string settings behind read-write properties: the FTP server, user and
''' password, a Benutzer and Passwort pair, and SalesForce. Each backing field starts as an empty
''' string, so a property reads as Nothing only after Nothing has been assigned. The setters store
''' the value unchanged, without validation or trimming. The class has no methods that link the
''' values, so callers set and read each one independently.
''' </summary>
Class clsCompany
    Private mFTPServer As String = ""
    Private mFTPUser As String = ""
    Private mFTPPasswort As String = ""
    Private mBenutzer As String = ""
    Private mPasswort As String = ""
    Private mSalesForce As String = ""
    Public Property FTPServer() As String
        Get
            Return mFTPServer
        End Get
        Set(ByVal value As String)
            mFTPServer = value
        End Set
    End Property

    Public Property FTPUser() As String
        Get
            Return mFTPUser
        End Get
        Set(ByVal value As String)
            mFTPUser = value
        End Set
    End Property

    Public Property FTPPasswort() As String
        Get
            Return mFTPPasswort
        End Get
        Set(ByVal value As String)
            mFTPPasswort = value
        End Set
    End Property


    Public Property Benutzer() As String
        Get
            Return mBenutzer
        End Get
        Set(ByVal value As String)
            mBenutzer = value
        End Set
    End Property

    Public Property Passwort() As String
        Get
            Return mPasswort
        End Get
        Set(ByVal value As String)
            mPasswort = value
        End Set
    End Property

    Public Property SalesForce() As String
        Get
            Return mSalesForce
        End Get
        Set(ByVal value As String)
            mSalesForce = value
        End Set
    End Property
End Class
