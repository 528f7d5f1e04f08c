' Handles FTP upload, download, delete, folder creation and directory listing against one server,
' addressing everything through URLs built from the host, an optional directory and a file name.
' Transfers go through My.Computer.Network, while delete, make-directory and listing use
' FtpWebRequest with the stored user and password. Each operation first overwrites the shared file
' or folder field and then builds its URL, so those fields always describe the latest call. Each
' operation catches every exception and stores its message in ErrorText. A later successful call
' leaves that text in place, so a non-empty ErrorText alone does not show that the latest call
' failed.
Imports System.Net
Imports System.IO
Imports System.Data.OleDb
Public Class clsFTPClient
    ' --- Variablendeklaration --------------------------
    Private mHost As String = ""
    Private mUser As String = ""
    Private mPasswort As String = ""
    ''' <summary>
    ''' Inserted between host and file name only when it is not empty; otherwise paths start at the
    ''' server root.
    ''' </summary>
    Private mVerzeichnis As String = ""
    ''' <summary>
    ''' Set by each upload, download and delete; read by CreateHost and, left over from the last
    ''' file call, by FTPCreateFolder.
    ''' </summary>
    Private mFTPFile As String = ""
    Private mLocalFile As String = ""
    Private mFTPFolder As String = ""

    ''' <summary>
    ''' Holds the message of the most recently caught exception from any operation.
    ''' </summary>
    Private mErrorText As String = ""

    ' --- Konstruktor =====================================
    Sub New()
    End Sub

    Sub New(ByVal Host As String, ByVal Verzeichnis As String, ByVal User As String, ByVal Passwort As String)
        mHost = Host
        mUser = User
        mPasswort = Passwort
        mVerzeichnis = Verzeichnis
    End Sub

    ''' <summary>
    ''' Without a directory, paths stay at the server root until Verzeichnis is set.
    ''' </summary>
    Sub New(ByVal Host As String, ByVal User As String, ByVal Passwort As String)
        mHost = Host
        mUser = User
        mPasswort = Passwort
    End Sub


    ' =================================================
    ' --- Public Member ===============================
    ' =================================================
    ' --- Ordnernamen -----------------------------------
    Public Property FTPFolder() As String
        Get
            Return mFTPFolder
        End Get
        Set(ByVal Value As String)
            mFTPFolder = Value
        End Set
    End Property
    ' --- Fehlertext ------------------------------------
    Public ReadOnly Property ErrorText() As String
        Get
            Return mErrorText
        End Get
    End Property

    ' --- FTP Verzeichnis -------------------------------
    Public Property Verzeichnis() As String
        Get
            Verzeichnis = mVerzeichnis
        End Get
        Set(ByVal Value As String)
            mVerzeichnis = Value
        End Set
    End Property

    ' --- Lokale Datei ----------------------------------
    Public Property LocalFile() As String
        Get
            Return mLocalFile
        End Get
        Set(ByVal Value As String)
            mLocalFile = Value
        End Set
    End Property

    ' --- FTP-Dateiname ---------------------------------
    Public Property FTPFile() As String
        Get
            Return mFTPFile
        End Get
        Set(ByVal Value As String)
            mFTPFile = Value
        End Set
    End Property

    ' --- Passwort --------------------------------------
    Public Property Passwort() As String
        Get
            Return mPasswort
        End Get
        Set(ByVal Value As String)
            mPasswort = Value
        End Set
    End Property

    ' --- User ------------------------------------------
    Public Property User() As String
        Get
            Return mUser
        End Get
        Set(ByVal Value As String)
            mUser = Value
        End Set
    End Property

    ' --- Host ------------------------------------------
    Public Property Host() As String
        Get
            Return mHost
        End Get
        Set(ByVal Value As String)
            mHost = Value
        End Set
    End Property

   
    Private Function CreateHost() As String
        Dim MySB As New Text.StringBuilder
        With MySB
            .Append("ftp://")
            .Append(mHost)
            If mVerzeichnis <> "" Then
                .Append("/")
                .Append(mVerzeichnis)
            End If
            .Append("/")
            .Append(mFTPFile)
        End With

        Return MySB.ToString
    End Function

    ' ---------------------------------------------------
    ' --- MyComputer.Network.UploadFile -----------------
    ' --- mit Anzeige der Übertragung -------------------
    ' ---------------------------------------------------
    Public Sub FTPUpload(ByVal LocalFile As String, ByVal FtpFileName As String, ByVal Verlaufanzeige As Boolean)
        Try
            ' The arguments are copied into the fields first because CreateHost reads only the
            ' fields, not the parameters.
            mLocalFile = LocalFile
            mFTPFile = FtpFileName
            Dim UrlPfad As String
            UrlPfad = CreateHost()
            ' The 500 is the connection timeout in milliseconds. With ThrowException, a cancel in
            ' the progress dialog raises an exception that ends up in the handlers below.
            My.Computer.Network.UploadFile(mLocalFile, UrlPfad, mUser, mPasswort, Verlaufanzeige, 500, FileIO.UICancelOption.ThrowException)
        Catch ex As System.IO.IOException
            mErrorText = ex.Message
        Catch ex As Exception
            mErrorText = ex.Message
        End Try
    End Sub

    ' ---------------------------------------------------
    ' --- MyComputer.Network.DownloadFile ---------------
    ' --- mit Anzeige der Übertragung -------------------
    ' ---------------------------------------------------
    Public Sub FTPDownload(ByVal LocalFile As String, ByVal FtpFileName As String, ByVal Verlaufanzeige As Boolean)
        Try
            mLocalFile = LocalFile
            mFTPFile = FtpFileName
            Dim UrlPfad As String
            UrlPfad = CreateHost()
            ' With progress the call overwrites an existing local file (the True argument). The
            ' short overload does not overwrite, so an existing file ends as a message in
            ' ErrorText.
            If Verlaufanzeige Then
                My.Computer.Network.DownloadFile(UrlPfad, mLocalFile, mUser, mPasswort, _
                                             Verlaufanzeige, 500, True, FileIO.UICancelOption.ThrowException)
            Else
                My.Computer.Network.DownloadFile(UrlPfad, mLocalFile, mUser, mPasswort)
            End If
        Catch ex As Exception
            mErrorText = ex.Message
        End Try
    End Sub

    ' ---------------------------------------------------
    ' --- FTP-Datei löschen -----------------------------
    ' ---------------------------------------------------
    Public Sub FTPDelete(ByVal FtpFileName As String)
        Try
            Dim DelReq As FtpWebRequest
            Dim DelRes As FtpWebResponse
            mFTPFile = FtpFileName
            Dim UrlPfad As String
            UrlPfad = CreateHost()

            DelReq = DirectCast(WebRequest.Create(UrlPfad), FtpWebRequest)
            DelReq.Credentials = New NetworkCredential(mUser, mPasswort)
            DelReq.KeepAlive = True
            DelReq.Method = Net.WebRequestMethods.Ftp.DeleteFile
            ' GetResponse is what actually sends the delete command; a refusal from the server
            ' arrives as a WebException and is caught below. Closing the response releases the
            ' connection.
            DelRes = DirectCast(DelReq.GetResponse, FtpWebResponse)
            DelRes.Close()
        Catch ex As Exception
            mErrorText = ex.Message
        End Try
    End Sub

    ' ---------------------------------------------------
    ' --- FTP-Verzeichnis anlegen -----------------------
    ' ---------------------------------------------------
    Public Sub FTPCreateFolder(ByVal FtpFolderName As String)
        Try
            Dim DirReq As FtpWebRequest
            Dim DirRes As FtpWebResponse
            mFTPFolder = FtpFolderName
            Dim UrlPfad As String
            UrlPfad = CreateHost()
            UrlPfad = UrlPfad.Substring(0, UrlPfad.Length - mFTPFile.Length) & mFTPFolder

            DirReq = DirectCast(WebRequest.Create(UrlPfad), FtpWebRequest)
            DirReq.Credentials = New NetworkCredential(mUser, mPasswort)
            DirReq.KeepAlive = True
            DirReq.Method = Net.WebRequestMethods.Ftp.MakeDirectory
            DirRes = DirectCast(DirReq.GetResponse, FtpWebResponse)
            DirRes.Close()
        Catch ex As Exception
            mErrorText = ex.Message
        End Try
    End Sub

    ' ---------------------------------------------------
    ' --- FTP-Dateiliste --------------------------------
    ' ---------------------------------------------------
    Public Function Filelist(Optional ByVal Wildcard As String = "") As List(Of String)
        Dim ResList As New List(Of String)
        Try
            Dim UrlPfad As String
            If Wildcard <> "" Then
                UrlPfad = "ftp://" & mHost & If(mVerzeichnis <> "", "/" & mVerzeichnis, "") & "/" & Wildcard
            Else
                UrlPfad = "ftp://" & mHost & If(mVerzeichnis <> "", "/" & mVerzeichnis, "")
            End If
            Dim listRequest As FtpWebRequest = DirectCast(WebRequest.Create(UrlPfad), FtpWebRequest)

            listRequest.Credentials = New NetworkCredential(mUser, mPasswort)
            listRequest.KeepAlive = True
            ' ListDirectory returns bare names, one per line, without sizes or dates.
            listRequest.Method = WebRequestMethods.Ftp.ListDirectory
            Dim listResponse As FtpWebResponse = CType(listRequest.GetResponse(), FtpWebResponse)

            Dim myStreamReader As New StreamReader(listResponse.GetResponseStream())
            Dim listing As String = myStreamReader.ReadToEnd
            myStreamReader.Close()
            listResponse.Close()
            Dim FdBreak() As String
            Dim mBreak As String = ""

            ' Dropping LF and then splitting on CR turns a CRLF listing into names. "a\r\nb\r\n"
            ' becomes "a", "b" and "", so a trailing line break adds an empty entry to the list.
            listing = listing.Replace(Chr(10), "")
            FdBreak = listing.Split(Chr(13))

            For Each mBreak In FdBreak
                ' Or evaluates both comparisons; the entries "." and ".." are skipped.
                If Not (mBreak = "." Or mBreak = "..") Then
                    ResList.Add(mBreak)
                End If
            Next
        Catch ex As Exception
            mErrorText = ex.Message
        End Try
        ' On failure the list holds whatever was added before the exception, usually nothing, and
        ' ErrorText carries the reason.
        Return ResList
    End Function

End Class
