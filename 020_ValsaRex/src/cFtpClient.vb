Imports System.IO
Imports System.Text

''' <summary>
''' Provides simple FTP client functions.
''' </summary>
Public Class cFtpClient

    ''' <summary>
    ''' Status after the last call: 0 success, 1 exception in the request or response, 2 reply other
    ''' than 226 or source file not opened, 3 failure while copying the file.
    ''' </summary>
    Public Status As Integer = 0
    Public LastMessage As String
    Public UserName As String
    Public Password As String

    'Declare local variables
    Private ftpUri As Uri

    ''' <summary>
    ''' ftpSite must be an absolute URI, or the Uri constructor throws.
    ''' </summary>
    Public Sub New(ByVal ftpSite As String)
        ftpUri = New Uri(ftpSite)
        Call InitClass()
    End Sub

    Private Sub InitClass()
        Dim creator As FtpRequestCreator = New FtpRequestCreator()

        ' The cast to FtpWebRequest in UploadFile relies on this creator handling ftp: URIs.
        System.Net.WebRequest.RegisterPrefix("ftp:", creator)
    End Sub

    ''' <summary>
    ''' Uploads the specified file to the specified directory in the
    '''   ftp server.
    ''' </summary>
    ''' <param name="source">The full path to the file to be uploaded</param>
    ''' <param name="dest">The full path and filename of the file to be saved
    '''   on the remote site</param>
    ''' <returns>True on success, false otherwise</returns>
    Public Function UploadFile(ByVal source As String, ByVal dest As String) As Boolean
        Dim pFTP As FtpWebRequest
        Dim pFTPResponse As FtpWebResponse
        Dim success As Boolean = True

        ' Reset so a failure from an earlier upload is not reported again.
        Status = 0
        pFTP = CType(System.Net.WebRequest.Create(ftpUri), FtpWebRequest)

        pFTP.Method = "PUT"
        pFTP.m_szCmdParameter = dest
        ' UserName must not be Nothing here. An empty name sends no credentials.
        If UserName.Length > 0 Then
            pFTP.Credentials = New System.Net.NetworkCredential(UserName, Password)
        End If

        Try
            'Copy the contents of the file to the request stream.
            LoadStream(source, pFTP.GetRequestStream)
            If Status <> 0 Then
                Return False
            End If

            'Get response from server and close the stream
            pFTPResponse = CType(pFTP.GetResponse(), FtpWebResponse)
            LastMessage = pFTPResponse.StatusDescription

            '226 is a successful transfer (ASCII) according to the RFC
            If pFTPResponse.Status = 226 Then
                ' The Finally block still runs and closes the data connection before this value is
                ' returned.
                Return True
            Else
                Status = 2
                LastMessage = "Übertragungsfehler: " & LastMessage
                success = False
            End If
        Catch ex As Exception
            Status = 1
            LastMessage = ex.Message
            success = False
        Finally
            pFTP.CloseDataConnection()
            pFTP = Nothing
            pFTPResponse = Nothing
        End Try

        Return success
    End Function

    'Loads a stream and writes it to an IO stream
    Private Sub LoadStream(ByVal pSrcFile As String, ByRef s As Stream)
        Dim bytesRead As Integer
        Dim pByteStream As FileStream = Nothing

        bytesRead = 0

        'Open the file for reading
        Try
            pByteStream = New FileStream(pSrcFile, FileMode.Open, FileAccess.Read)
        Catch ex As Exception
            Status = 2
            LastMessage = ex.Message
        End Try

        'Write the file contents into the request stream
        Try
            ' An empty file writes nothing, but both streams are still closed.
            If pByteStream IsNot Nothing AndAlso pByteStream.Length > 0 Then
                Dim bytes As Byte()

                ' Reading stops once Read returns 0. That last pass writes zero bytes.
                Do
                    bytes = New Byte(1024) {}
                    bytesRead = pByteStream.Read(bytes, 0, 1024)
                    s.Write(bytes, 0, bytesRead)
                Loop While bytesRead <> 0

            End If
        Catch ex As Exception
            Status = 3
            LastMessage = ex.Message
        Finally
            'Close the file and request (response) stream
            If pByteStream IsNot Nothing Then pByteStream.Close()
            ' The request stream is closed here, before UploadFile reads the server response.
            s.Close()
        End Try
    End Sub

End Class
