' Stand-in for the FTP request classes that cFtpClient was written against (an FTP protocol
' plug-in for WebRequest, not System.Net's FtpWebRequest, and not to be had here): the creator that
' cFtpClient registers for "ftp:", the request with its "PUT" method and m_szCmdParameter file
' name, and the response with the numeric reply. The FTP work is handed on to FluentFTP. Only the
' members that cFtpClient uses.
Imports FluentFTP

Public Class FtpRequestCreator
    Implements System.Net.IWebRequestCreate

    Public Function Create(ByVal uri As Uri) As System.Net.WebRequest Implements System.Net.IWebRequestCreate.Create
        Return New FtpWebRequest(uri)
    End Function
End Class

Public Class FtpWebRequest
    Inherits System.Net.WebRequest

    ' File name for the command, relative to the folder of the request's URI.
    Public m_szCmdParameter As String = ""

    Private mUri As Uri
    Private mMethod As String = ""
    Private mCredentials As System.Net.ICredentials
    Private mClient As FtpClient
    Private mStream As IO.Stream

    Public Sub New(ByVal uri As Uri)
        mUri = uri
    End Sub

    Public Overrides ReadOnly Property RequestUri As Uri
        Get
            Return mUri
        End Get
    End Property

    Public Overrides Property Method As String
        Get
            Return mMethod
        End Get
        Set(ByVal value As String)
            mMethod = value
        End Set
    End Property

    Public Overrides Property Credentials As System.Net.ICredentials
        Get
            Return mCredentials
        End Get
        Set(ByVal value As System.Net.ICredentials)
            mCredentials = value
        End Set
    End Property

    ' Logs in and opens the upload ("PUT" stores the file); the data goes into the returned stream.
    Public Overrides Function GetRequestStream() As IO.Stream
        If mMethod <> "PUT" Then Throw New NotSupportedException(mMethod)
        Dim Login As System.Net.NetworkCredential = Nothing
        If mCredentials IsNot Nothing Then Login = mCredentials.GetCredential(mUri, "Basic")
        If Login Is Nothing Then Login = New System.Net.NetworkCredential("anonymous", "anonymous@")
        mClient = New FtpClient(mUri.Host, Login.UserName, Login.Password, If(mUri.IsDefaultPort, 21, mUri.Port))
        mClient.Connect()
        mStream = mClient.OpenWrite(mUri.AbsolutePath.TrimEnd("/"c) & "/" & m_szCmdParameter, FtpDataType.Binary)
        Return mStream
    End Function

    ' The server's reply to the finished transfer (226 when the file was stored).
    Public Overrides Function GetResponse() As System.Net.WebResponse
        Dim Reply As FtpReply = mClient.GetReply()
        Return New FtpWebResponse(CInt(Val(Reply.Code)), Reply.Code & " " & Reply.Message)
    End Function

    Public Sub CloseDataConnection()
        If mStream IsNot Nothing Then mStream.Dispose()
        If mClient IsNot Nothing Then mClient.Dispose()
        mStream = Nothing
        mClient = Nothing
    End Sub
End Class

Public Class FtpWebResponse
    Inherits System.Net.WebResponse

    Private mStatus As Integer
    Private mStatusDescription As String

    Friend Sub New(ByVal Status As Integer, ByVal StatusDescription As String)
        mStatus = Status
        mStatusDescription = StatusDescription
    End Sub

    Public ReadOnly Property Status As Integer
        Get
            Return mStatus
        End Get
    End Property

    Public ReadOnly Property StatusDescription As String
        Get
            Return mStatusDescription
        End Get
    End Property
End Class
