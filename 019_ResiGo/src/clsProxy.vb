Friend Class clsProxy
    Private mProxy As Boolean = False
    Private mAdresse As String = ""
    Private mPort As String = ""
    Private mAnmeldename As String = ""
    Private mPasswort As String = ""
    Private mIsPasswort As Boolean = False

    Friend Sub New()
        Call ReadPropertys()
    End Sub


    Private Sub ReadPropertys()

        Dim StrSQL As String = modResiStart.Fl.ImplantSQL("SELECT Proxy, ProxyName, ProxyPort, ProxyUser, ProxyPasswort FROM Companys WHERE CID={$};", modResiStart.Cnf.CID)

        Dim Rdr As OleDb.OleDbDataReader = modResiStart.Con.ReaderRead(StrSQL)

        ' If several rows match, the last one wins.
        While Rdr.Read
            If modResiStart.Fl.GetBool(0, Rdr) = True Then
                mProxy = True
                mAdresse = modResiStart.Fl.GetString(1, Rdr)
                mPort = modResiStart.Fl.GetString(2, Rdr)
                mAnmeldename = modResiStart.Fl.GetString(3, Rdr)
                mPasswort = modResiStart.Fl.GetString(4, Rdr)
            Else
                mProxy = False
                mAdresse = ""
                mPort = ""
                mAnmeldename = ""
                mPasswort = ""
            End If
        End While
        modResiStart.Con.ReaderClos(Rdr)

        ' All four values are required; a single blank value turns the proxy off and clears the
        ' rest.
        If mAdresse.Trim.Length = 0 Or mPort.Trim.Length = 0 Or mAnmeldename.Trim.Length = 0 Or mPasswort.Trim.Length = 0 Then

            mProxy = False
            mAdresse = ""
            mPort = ""
            mAnmeldename = ""
            mPasswort = ""

        End If


        ' Addresses shorter than seven characters are left without a scheme.
        If mAdresse.Length >= 7 Then
            If Not mAdresse.StartsWith("http://", StringComparison.OrdinalIgnoreCase) AndAlso Not mAdresse.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                mAdresse = "http://" & mAdresse
            End If
        End If

        If mPort <> "" And mAdresse <> "" Then
            mAdresse &= ":" & mPort
        End If

        ' After the check above, user and password are either both set or both empty, so
        ' IsPasswort always matches IsProxy.
        If mAnmeldename <> "" And mPasswort <> "" Then
            mIsPasswort = True
        Else
            mIsPasswort = False
        End If

    End Sub

    Public ReadOnly Property IsPasswort() As Boolean
        Get
            Return mIsPasswort
        End Get
    End Property


    Public ReadOnly Property IsProxy() As Boolean
        Get
            Return mProxy
        End Get
    End Property

    Public ReadOnly Property Adresse() As String
        Get
            Return mAdresse
        End Get
    End Property

    Public ReadOnly Property Port() As String
        Get
            Return mPort
        End Get
    End Property

    Public ReadOnly Property Anmeldename() As String
        Get
            Return mAnmeldename
        End Get
    End Property

    Public ReadOnly Property Passwort() As String
        Get
            Return mPasswort
        End Get
    End Property

End Class
