Imports ResiGo
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Public Class clsFTPClient
    Private mHost As String = ""  'Host Name or IP
    Private mUser As String = ""
    Private mPasswort As String = ""
    Private mVerzeichnis As String = ""
    Private mFTPFile As String = ""
    Private mLocalFile As String = ""
    Private mFTPFolder As String = ""
    ''' <summary>
    ''' Every public operation clears this at its start and stores the exception message on failure
    ''' instead of throwing. Callers must read ErrorText after each call to tell failure from
    ''' success.
    ''' </summary>
    Private mErrorText As String = ""

    Sub New()

    End Sub

    Sub New(ByVal Host As String, ByVal Verzeichnis As String, ByVal User As String, ByVal Passwort As String)
        mHost = Host : mUser = User : mPasswort = Passwort : mVerzeichnis = Verzeichnis
    End Sub

    Sub New(ByVal Host As String, ByVal User As String, ByVal Passwort As String)
        mHost = Host : mUser = User : mPasswort = Passwort
    End Sub

    Property FTPFolder() As String
        Get
            Return mFTPFolder
        End Get
        Set(ByVal value As String)
            mFTPFolder = value
        End Set
    End Property
    ReadOnly Property ErrorText() As String
        Get
            Return mErrorText
        End Get
    End Property
    Property Verzeichnis() As String
        Get
            Return mVerzeichnis
        End Get
        Set(ByVal value As String)
            mVerzeichnis = value
        End Set
    End Property
    Property LocalFile() As String
        Get
            Return mLocalFile
        End Get
        Set(ByVal value As String)
            mLocalFile = value
        End Set
    End Property

    Property FTPFile() As String
        Get
            Return mFTPFile
        End Get
        Set(ByVal value As String)
            mFTPFile = value
        End Set
    End Property

    Property Passwort() As String
        Get
            Return mPasswort
        End Get
        Set(ByVal value As String)
            mPasswort = value
        End Set
    End Property

    Property User() As String
        Get
            Return mUser
        End Get
        Set(ByVal value As String)
            mUser = value
        End Set
    End Property

    Property Host() As String
        Get
            Return mHost
        End Get
        Set(ByVal value As String)
            mHost = value
        End Set
    End Property

#Region "Create Connection"
    Private Function CreateHost() As String
        Dim mSB As StringBuilder = New StringBuilder
        With mSB
            .Append("ftp://")
            .Append(mHost)
            If mVerzeichnis <> "" Then
                .Append("/")
                .Append(mVerzeichnis)
            End If
            .Append("/")
            .Append(mFTPFile)
        End With
        Return mSB.ToString()
    End Function

#End Region

    Sub FTPUpload(ByVal LocalFile As String, ByVal FtpFileName As String, ByVal Verlaufanzeige As Boolean)
        Try
            mErrorText = ""
            Dim mFTPStr As String
            ' The names are stored in the fields, so the LocalFile and FTPFile properties show the
            ' last call's values afterwards.
            Me.mLocalFile = LocalFile
            Me.mFTPFile = FtpFileName
            mFTPStr = CreateHost()
            ' The connection timeout is 50000 ms. Cancelling the progress dialog throws, and the
            ' exception ends up in ErrorText.
            My.Computer.Network.UploadFile(Me.mLocalFile, mFTPStr, mUser, mPasswort, Verlaufanzeige, 50000, FileIO.UICancelOption.ThrowException)
        Catch ex As IO.IOException
            mErrorText = ex.Message
        Catch ex As Exception
            mErrorText = ex.Message
        End Try
    End Sub

    Sub FTPDownload(ByVal LocalFile As String, ByVal FtpFileName As String, ByVal Verlaufanzeige As Boolean)
        Try
            mErrorText = ""
            Dim mFTPStr As String
            Me.mLocalFile = LocalFile
            Me.mFTPFile = FtpFileName
            mFTPStr = CreateHost()
            ' With progress, the timeout is 500 ms and an existing local file is overwritten. The
            ' short overload does not overwrite, so an existing target file fails and sets
            ' ErrorText.
            If Verlaufanzeige = True Then
                My.Computer.Network.DownloadFile(mFTPStr, Me.mLocalFile, mUser, mPasswort, Verlaufanzeige, 500, True, FileIO.UICancelOption.ThrowException)
            Else
                My.Computer.Network.DownloadFile(mFTPStr, Me.mLocalFile, mUser, mPasswort)
            End If
        Catch ex As Exception
            mErrorText = ex.Message
        End Try
    End Sub

    Sub FTPDelete(ByVal FtpFileName As String)
        Try
            mErrorText = ""
            Dim mFTPStr As String
            Dim mFTPRequest As FtpWebRequest
            Dim mFTPResponse As FtpWebResponse
            Me.mFTPFile = FtpFileName
            mFTPStr = CreateHost()
            mFTPRequest = CType(FtpWebRequest.Create(mFTPStr), FtpWebRequest)
            mFTPRequest.Credentials = New NetworkCredential(mUser, mPasswort)
            mFTPRequest.KeepAlive = True
            mFTPRequest.Method = "DELE"
            ' A failing FTP status surfaces as an exception from GetResponse and is caught below.
            ' The response is closed only on success.
            mFTPResponse = CType(mFTPRequest.GetResponse, FtpWebResponse)
            mFTPResponse.Close()
        Catch ex As Exception
            mErrorText = ex.Message
        End Try
    End Sub

    Sub FTPCreateFolder(ByVal FtpFolderName As String)
        Try
            mErrorText = ""
            Dim mFtpFolder As String
            Me.mFTPFolder = FtpFolderName
            Me.mFTPFile = ""
            mFtpFolder = CreateHost() & Me.mFTPFolder
            Dim mFTPRequest As FtpWebRequest = CType(FtpWebRequest.Create(mFtpFolder), FtpWebRequest)
            mFTPRequest.Credentials = New NetworkCredential(mUser, mPasswort)
            mFTPRequest.KeepAlive = True
            mFTPRequest.Method = "MKD"
            Dim mFTPResponse As FtpWebResponse = CType(mFTPRequest.GetResponse, FtpWebResponse)
            mFTPResponse.Close()
        Catch ex As Exception
            mErrorText = ex.Message
        End Try
    End Sub

    Public Function Filelist(Optional ByVal Wildcard As String = "") As List(Of String)
        'this function gets a list of files/folders in current FTP directory and returns it to the sub
        Dim mListFiles As New List(Of String)
        Try
            mErrorText = ""
            ' This local variable hides the field of the same name, so the FTPFolder property is
            ' not changed by listing.
            Dim mFTPFolder As String
            If Wildcard <> "" Then
                mFTPFolder = "ftp://" & mHost & If(mVerzeichnis <> "", "/" & mVerzeichnis, "") & "/" & Wildcard
            Else
                mFTPFolder = "ftp://" & mHost & If(mVerzeichnis <> "", "/" & mVerzeichnis, "")
            End If
            Dim mFTPRequest As FtpWebRequest = CType(FtpWebRequest.Create(mFTPFolder), FtpWebRequest)
            mFTPRequest.Credentials = New NetworkCredential(mUser, mPasswort)
            mFTPRequest.KeepAlive = True
            mFTPRequest.Method = "NLST"
        Dim mFTPResponse As FtpWebResponse = CType(mFTPRequest.GetResponse, FtpWebResponse)
            Dim reader As New StreamReader(mFTPResponse.GetResponseStream())
        ' LF is removed and the text is split on CR, so CRLF-separated names come out one per
        ' entry. The empty entry after the final line break is dropped by the check below.
        Dim strList() As String = reader.ReadToEnd.Replace(vbLf, "").Split(vbCr)
            reader.Close()
            mFTPResponse.Close()
            For Each File As String In strList
                If Not (File = "." Or File = ".." Or File = "") Then
                    mListFiles.Add(File)
                End If
            Next
        Catch ex As Exception
            mErrorText = ex.Message
        End Try
        ' On failure this returns an empty list, not Nothing, so an empty folder and an error look
        ' alike except through ErrorText.
        Return mListFiles
    End Function
End Class
