Imports System.Security.Cryptography
Imports System.IO

<Serializable()>
Public Class clsVDaten
    ''' <summary>
    ''' Each component is created with its section name, and that name becomes the "[...]" header
    ''' written by Save and searched for by Load, so renaming one leaves that component unable to
    ''' find its section in existing files.
    ''' </summary>
    Private mError As New clsMail("ERROR")
    Private mReport As New clsMail("REPORT")
    Private mLizenz As New clsMail("LIZENS")
    Private mFtp As New clsFTP("FTP")
    Private mFtpTrans As New clsFTP("FTPTRANS")
    Private mFTPWeb As New clsFTP("FTPWeb")

    ''' <summary>
    ''' The four database sections follow the same rule as the mail and FTP ones: the constructor
    ''' argument is the section header on disk.
    ''' </summary>
    Private mDBACFB As New clsDatabase("ACFB")
    Private mDBSQL As New clsDatabase("SQL")
    Private mDBSystem As New clsDatabase("System")
    Private mDBSignatur As New clsDatabase("Signatur")


    '**************
    Public Property ERROR_() As clsMail
        Get
            Return mError
        End Get
        Set(ByVal value As clsMail)
            ' Replacing an instance changes which section is saved and loaded, because the section
            ' is chosen by the new instance's Modul and not by this property.
            mError = value
        End Set
    End Property
    Public Property REPORT() As clsMail
        Get
            Return mReport
        End Get
        Set(ByVal value As clsMail)
            mReport = value
        End Set
    End Property
    Public Property Lizenz() As clsMail
        Get
            Return mLizenz
        End Get
        Set(ByVal value As clsMail)
            mLizenz = value
        End Set
    End Property
    Public Property FTP() As clsFTP
        Get
            Return mFtp
        End Get
        Set(ByVal value As clsFTP)
            mFtp = value
        End Set
    End Property
    Public Property FTPTrans() As clsFTP
        Get
            Return mFtpTrans
        End Get
        Set(ByVal value As clsFTP)
            mFtpTrans = value
        End Set
    End Property
    Public Property FTPWeb() As clsFTP
        Get
            Return mFTPWeb
        End Get
        Set(ByVal value As clsFTP)
            mFTPWeb = value
        End Set
    End Property
    Public Property DBACFB() As clsDatabase
        Get
            Return mDBACFB
        End Get
        Set(ByVal value As clsDatabase)
            mDBACFB = value
        End Set
    End Property
    Public Property DBSQL() As clsDatabase
        Get
            Return mDBSQL
        End Get
        Set(ByVal value As clsDatabase)
            mDBSQL = value
        End Set
    End Property
    Public Property DBSystem() As clsDatabase
        Get
            Return mDBSystem
        End Get
        Set(ByVal value As clsDatabase)
            mDBSystem = value
        End Set
    End Property
    Public Property DBSignatur() As clsDatabase
        Get
            Return mDBSignatur
        End Get
        Set(ByVal value As clsDatabase)
            mDBSignatur = value
        End Set
    End Property
    'Speichern
    Public Sub Save(ByVal pPfadundDateiname As String)
        ' The text is built in a fixed order: three mail sections, then three FTP sections, then
        ' four database sections, each a header line followed by key=value lines ending in vbLf.
        Dim pDateiinhalt As String = ""


        ' If the read-only flag cannot be cleared, Save returns without writing anything and
        ' without reporting it to the caller.
        If RemoveWriteProtection(pPfadundDateiname) = True Then
            pDateiinhalt = Get_EmailInfo(ERROR_)
            pDateiinhalt += Get_EmailInfo(REPORT)
            pDateiinhalt += Get_EmailInfo(Lizenz)

            pDateiinhalt += Get_FTPInfo(FTP)
            pDateiinhalt += Get_FTPInfo(FTPTrans)
            pDateiinhalt += Get_FTPInfo(FTPWeb)

            pDateiinhalt += Get_DatabaseInfo(DBACFB)
            pDateiinhalt += Get_DatabaseInfo(DBSQL)
            pDateiinhalt += Get_DatabaseInfo(DBSystem)
            pDateiinhalt += Get_DatabaseInfo(DBSignatur)
            DateiVerschluesseltSpeichern(pDateiinhalt, pPfadundDateiname)

        End If
    End Sub


    Public Sub Load(ByVal pStartpfad As String, ByVal pDateiname As String)
        ' Load has no return value. If the file is missing, every component keeps its current
        ' values, for example the constructor defaults.
        Dim pPfadundDateiname As String = IO.Path.Combine(pStartpfad, pDateiname)

        If IO.File.Exists(pPfadundDateiname) = True Then
            AuswertungDatei(DateiLadenUndEntschluesseln(pPfadundDateiname))
        End If
    End Sub
    '*****************
    ' Privat
    '*****************
    Private Function RemoveWriteProtection(ByVal sFile As String) As Boolean
        ' A file that does not exist counts as writable, so the first Save of a new file goes
        ' ahead.
        Dim ret As Boolean = True
        If Not System.IO.File.Exists(sFile) Then
            ret = True
        Else
            Dim fileInfo As System.IO.FileInfo = New IO.FileInfo(sFile)

            With fileInfo
                Try

                    If (.Attributes And IO.FileAttributes.ReadOnly) <> 0 Then
                        ' Xor flips only the ReadOnly bit. The If above guarantees that the bit is
                        ' set, so the flip always clears it and leaves the other attributes
                        ' unchanged.
                        .Attributes = .Attributes Xor IO.FileAttributes.ReadOnly
                    End If
                Catch
                    ' Any exception while changing the attributes, such as missing rights, is
                    ' reported as False instead of being thrown.
                    ret = False
                End Try
            End With
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Each call splits the whole text again and reads only its own section, so the order of these
    ''' calls does not change the result.
    ''' </summary>
    Private Sub AuswertungDatei(ByVal pDateiinhalt As String)
        AuswertungMail(pDateiinhalt, ERROR_)
        AuswertungMail(pDateiinhalt, REPORT)
        AuswertungMail(pDateiinhalt, Lizenz)

        AuswertungFTP(pDateiinhalt, FTP)
        AuswertungFTP(pDateiinhalt, FTPTrans)
        AuswertungFTP(pDateiinhalt, FTPWeb)

        AuswertungDatabase(pDateiinhalt, DBACFB)
        AuswertungDatabase(pDateiinhalt, DBSQL)
        AuswertungDatabase(pDateiinhalt, DBSystem)

        AuswertungDatabase(pDateiinhalt, DBSignatur)
    End Sub

    Private Sub AuswertungMail(ByVal pDateiinhalt As String, ByVal pKlasse As clsMail)
        ' The key names here must match exactly those written by Get_EmailInfo. A key missing from
        ' the file leaves that property unchanged.
        AuswertungModul(pDateiinhalt, pKlasse.Modul, "From", pKlasse.From)
        AuswertungModul(pDateiinhalt, pKlasse.Modul, "To", pKlasse.ToEmail)
        AuswertungModul(pDateiinhalt, pKlasse.Modul, "SmtpHost", pKlasse.SMTPHost)
        ' SMTPPort is an Integer passed to a ByRef String parameter. VB passes it in as text and,
        ' on return, converts the text back through the setter, so a non-numeric SmtpPort value
        ' raises a conversion exception during Load.
        AuswertungModul(pDateiinhalt, pKlasse.Modul, "SmtpPort", pKlasse.SMTPPort)

        ' The Boolean goes through the same round trip. The "True" or "False" written by CStr in
        ' Get_EmailInfo converts back without loss.
        AuswertungModul(pDateiinhalt, pKlasse.Modul, "SmtpSSL", pKlasse.STMPSSL)
        AuswertungModul(pDateiinhalt, pKlasse.Modul, "Username", pKlasse.Username)
        AuswertungModul(pDateiinhalt, pKlasse.Modul, "Passwort", pKlasse.Passwort)
    End Sub
    Private Sub AuswertungFTP(ByVal pDateiinhalt As String, ByVal pKlasse As clsFTP)
        ' "BasisV" is the short key that Get_FTPInfo writes for BasisVerzeichnis.
        AuswertungModul(pDateiinhalt, pKlasse.Modul, "Host", pKlasse.Hostname)
        AuswertungModul(pDateiinhalt, pKlasse.Modul, "BasisV", pKlasse.BasisVerzeichnis)
        AuswertungModul(pDateiinhalt, pKlasse.Modul, "Username", pKlasse.Username)
        AuswertungModul(pDateiinhalt, pKlasse.Modul, "Passwort", pKlasse.Passwort)
    End Sub
    Private Sub AuswertungDatabase(ByVal pDateiinhalt As String, ByVal pKlasse As clsDatabase)

        AuswertungModul(pDateiinhalt, pKlasse.Modul, "Hostname", pKlasse.Hostname)
        AuswertungModul(pDateiinhalt, pKlasse.Modul, "Database", pKlasse.Databasename)
        AuswertungModul(pDateiinhalt, pKlasse.Modul, "Username", pKlasse.Username)
        AuswertungModul(pDateiinhalt, pKlasse.Modul, "Passwort", pKlasse.Password)
        ' "OldPasswort=" cannot be mistaken for "Passwort=", because the match uses StartsWith
        ' with the whole key, and "OldPasswort" does not start with "Passwort".
        AuswertungModul(pDateiinhalt, pKlasse.Modul, "OldPasswort", pKlasse.PasswordOld)
    End Sub

    ''' <summary>
    ''' The text is scanned line by line. Lines before the wanted header are skipped, and the search
    ''' ends at the next line starting with "[". The first matching key line in the section wins.
    ''' Only the first occurrence of a section is read. If the key is absent, pZuweisung is never
    ''' assigned.
    ''' </summary>
    Private Sub AuswertungModul(ByVal pInhalt As String, ByVal pModul As String, ByVal pKey As String, ByRef pZuweisung As String)
        Dim pUebergabe() As String
        Dim pAnalyseZeile As String
        Dim pErmittelterInhalt As String
        Dim pAnalyseModul As Boolean = False


        ' Lines are split on LF only. A line ending in CR would not equal "[Modul]", so that
        ' section would not be found. This is also why a saved value containing a line feed cannot
        ' be read back whole.
        pUebergabe = pInhalt.Split(vbLf)
        For Each pAnalyseZeile In pUebergabe
            'Modul erkennen
            If pAnalyseZeile = "[" + pModul + "]" Then
                ' Sets a flag that only later lines check; the header line itself holds no keys.
                pAnalyseModul = True
            Else
                If pAnalyseModul = True Then
                    'welches Modul wird behandelt ?
                    If pAnalyseZeile.StartsWith("[") = True Then
                        'neues Modul gefunden, Ende
                        Exit For
                    Else
                        'Schluessel suchen
                        If pAnalyseZeile.StartsWith(pKey + "=") = True Then
                            ' Removes the key and the "=" sign. For example, "Host=ftp1" with key
                            ' "Host" removes 4+1 = 5 characters and leaves "ftp1". An empty value,
                            ' as in "Host=", yields an empty string, not Nothing.
                            pErmittelterInhalt = pAnalyseZeile.Remove(0, pKey.Length + 1)
                            pZuweisung = pErmittelterInhalt
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
    End Sub
    '**********************
    'Email Info
    '**********************
    Private Function Get_EmailInfo(ByRef pKlasse As clsMail) As String
        Dim pInhalt As String = ""

        ' Writing Nothing properties with + gives lines such as "From=", which Load later reads
        ' back as empty strings.
        pInhalt = "[" + pKlasse.Modul + "]" + vbLf
        pInhalt += "From=" + pKlasse.From + vbLf
        pInhalt += "To=" + pKlasse.ToEmail + vbLf
        pInhalt += "SmtpHost=" + pKlasse.SMTPHost + vbLf
        ' SmtpPort is written as decimal text and SmtpSSL as "True" or "False", matching what
        ' AuswertungMail converts back.
        pInhalt += "SmtpPort=" + pKlasse.SMTPPort.ToString + vbLf
        pInhalt += "SmtpSSL=" + CStr(pKlasse.STMPSSL) + vbLf
        pInhalt += "Username=" + pKlasse.Username + vbLf
        ' Values are written verbatim. A value containing vbLf would be split into several lines
        ' on Load.
        pInhalt += "Passwort=" + pKlasse.Passwort + vbLf

        Return pInhalt
    End Function
    Private Function Get_FTPInfo(ByVal pKlasse As clsFTP) As String
        Dim pInhalt As String = ""

        pInhalt = "[" + pKlasse.Modul + "]" + vbLf
        pInhalt += "Host=" + pKlasse.Hostname + vbLf
        ' The keys written here ("Host", "BasisV", "Username", "Passwort") must stay identical to
        ' those in AuswertungFTP.
        pInhalt += "BasisV=" + pKlasse.BasisVerzeichnis + vbLf
        pInhalt += "Username=" + pKlasse.Username + vbLf
        pInhalt += "Passwort=" + pKlasse.Passwort + vbLf

        Return pInhalt
    End Function
    Private Function Get_DatabaseInfo(ByVal pDatabase As clsDatabase) As String
        Dim pInhalt As String = ""

        pInhalt = "[" + pDatabase.Modul + "]" + vbLf
        pInhalt += "Hostname=" + pDatabase.Hostname + vbLf
        pInhalt += "Database=" + pDatabase.Databasename + vbLf
        pInhalt += "Username=" + pDatabase.Username + vbLf
        pInhalt += "Passwort=" + pDatabase.Password + vbLf
        ' The database key set ("Hostname", "Database", "Username", "Passwort", "OldPasswort")
        ' must match AuswertungDatabase.
        pInhalt += "OldPasswort=" + pDatabase.PasswordOld + vbLf

        Return pInhalt
    End Function


    ''' <summary>
    ''' Reverses DateiVerschluesseltSpeichern. The file is 32 characters of passphrase followed by
    ''' Base64 of a 16-byte IV and then the ciphertext.
    ''' </summary>
    Public Shared Function DateiLadenUndEntschluesseln(ByVal PfadUndDateiname As String) As String
        Dim _KryptoText As String = My.Computer.FileSystem.ReadAllText(PfadUndDateiname)
        ' A file shorter than 32 characters makes Substring throw here. Non-Base64 text after the
        ' passphrase makes FromBase64String throw a few lines below.
        Dim _Passwort As String = _KryptoText.Substring(0, 32)
        _KryptoText = _KryptoText.Substring(32)


        Dim _Klartext As String = ""
        Dim Rijndael As New RijndaelManaged
        Dim _AnzahlBytesVonIV = 16 ' _AnzahlBytesVonIV hier 16
        Dim MD5 As New MD5CryptoServiceProvider
        ' The key is rebuilt exactly as at save time: the 16-byte MD5 hash of the UTF-8 bytes of
        ' the passphrase, which selects a 128-bit key.
        Dim _key() As Byte = MD5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(_Passwort))
        MD5.Clear()
        Dim _VerschlText() As Byte = Convert.FromBase64String(_KryptoText)
        Dim _MemoryStream As New MemoryStream(_VerschlText)
        Dim _IV(15) As Byte
        ' The stream now stands just after the IV, so the CryptoStream below starts reading at the
        ' first ciphertext byte.
        _MemoryStream.Read(_IV, 0, _AnzahlBytesVonIV)
        Rijndael.IV = _IV
        Rijndael.Key = _key
        Dim _CryptoStream As New CryptoStream(_MemoryStream, Rijndael.CreateDecryptor, CryptoStreamMode.Read)
        ' The buffer is sized from the ciphertext length. Decrypted text is never longer than the
        ' ciphertext because padding is removed, so _AnzBytes, not the buffer length, gives the
        ' real size.
        Dim _KlartextBytes(CInt(_MemoryStream.Length - _AnzahlBytesVonIV)) As Byte
        Dim _AnzBytes As Integer = _CryptoStream.Read(_KlartextBytes, 0,
_KlartextBytes.Length)
        ' Only the bytes actually read are decoded, so unused buffer space adds no trailing
        ' characters.
        _Klartext = System.Text.Encoding.UTF8.GetString(_KlartextBytes, 0,
_AnzBytes)
        _CryptoStream.Close()
        Rijndael.Clear()
        Return _Klartext
    End Function

    Public Shared Sub DateiVerschluesseltSpeichern(ByVal KlarText As String,
ByVal PfadUndDateiname As String)
        ' A new random GUID in "N" format, 32 hex digits without dashes, is used as the passphrase
        ' on every save, so each save uses a different key. The fixed 32-character length is what
        ' the loader's Substring(0, 32) relies on.
        Dim _Passwort As String = Guid.NewGuid.ToString("N")
        Dim _Kryptotext As String = ""
        Dim Rijndael As New RijndaelManaged
        Dim MD5 As New MD5CryptoServiceProvider
        Dim _key() As Byte = MD5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(
_Passwort))
        MD5.Clear()
        Rijndael.Key = _key
        ' A new random IV per save. With Rijndael's default 128-bit block it is 16 bytes, matching
        ' the 16 bytes the loader reads.
        Rijndael.GenerateIV()
        Dim _IV() As Byte = Rijndael.IV
        Dim _MemoryStream As New MemoryStream
        ' The IV is written before any ciphertext so that the loader can read it from the front of
        ' the same byte array.
        _MemoryStream.Write(_IV, 0, _IV.Length)
        Dim _CryptoStream As New CryptoStream(_MemoryStream,
Rijndael.CreateEncryptor, CryptoStreamMode.Write)
        Dim _KlartextBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(KlarText)
        _CryptoStream.Write(_KlartextBytes, 0, _KlartextBytes.Length)
        ' Writes the final padded block. Without it the last partial block would be missing and
        ' decryption would fail. For example, 100 plaintext bytes pad to 112, plus 16 IV bytes
        ' gives 128 bytes, which is 172 Base64 characters.
        _CryptoStream.FlushFinalBlock()
        Dim _VerschlüsselteDatei() As Byte = _MemoryStream.ToArray
        ' Passphrase and Base64 text are joined with no separator. The loader splits them purely
        ' by the fixed length of 32.
        _Kryptotext = _Passwort & Convert.ToBase64String(_VerschlüsselteDatei)
        _CryptoStream.Close()
        Rijndael.Clear()
        ' The final False overwrites any existing content instead of appending to it.
        My.Computer.FileSystem.WriteAllText(PfadUndDateiname, _Kryptotext, False)
    End Sub

End Class

<Serializable()>
Public Class clsMail
    ''' <summary>
    ''' Set only in the constructor and exposed read-only. It names this object's section in the
    ''' saved file.
    ''' </summary>
    Private mModul As String
    'Emailadresse Absender, kein Username
    Private mFrom As String
    ''' <summary>
    ''' Saved under the key "To" although the property is called ToEmail.
    ''' </summary>
    Private mTo As String
    'Hostname des Mailservers, Beispiel: smtp.postausgang.de
    Private mSmtpHost As String
    'Portnummer des Mailservers, z.B. 465
    Private mSMTPPort As Integer
    'true wenn der Mailserver SSL vorraussetzt
    Private mSMTPSSL As Boolean = True

    'Username und Passwort vom Mailserver
    Private mUsername As String
    Private mPasswort As String


    ''' <summary>
    ''' Only the section name is set here. All other fields start as Nothing, or 0 for the port,
    ''' until Load or a setter assigns them.
    ''' </summary>
    Public Sub New(ByVal pModulname As String)
        mModul = pModulname
    End Sub
    Public ReadOnly Property Modul() As String
        Get
            Return mModul
        End Get
    End Property

    Public Property From() As String
        Get
            Return (mFrom)
        End Get
        Set(ByVal value As String)
            mFrom = value
        End Set
    End Property

    Public Property ToEmail() As String
        Get
            Return mTo
        End Get
        Set(ByVal value As String)
            mTo = value
        End Set
    End Property
    Public Property SMTPHost() As String
        Get
            Return mSmtpHost
        End Get
        Set(ByVal value As String)
            mSmtpHost = value
        End Set
    End Property

    Public Property SMTPPort() As Integer
        Get
            Return mSMTPPort
        End Get
        Set(ByVal value As Integer)
            mSMTPPort = value
        End Set
    End Property
    ''' <summary>
    ''' The property name is spelled STMPSSL, while the file key is "SmtpSSL". Both spellings must
    ''' be used as they stand.
    ''' </summary>
    Public Property STMPSSL() As Boolean
        Get
            Return mSMTPSSL
        End Get
        Set(ByVal value As Boolean)
            mSMTPSSL = value
        End Set
    End Property
    Public Property Username() As String
        Get
            Return mUsername
        End Get
        Set(ByVal value As String)
            mUsername = value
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
End Class
<Serializable()>
Public Class clsFTP
    ''' <summary>
    ''' Section name, fixed at construction just as in clsMail.
    ''' </summary>
    Private mModul As String
    'Hostname des Servers, Beispiel: 192.168.2.3
    Private mHostname As String
    'BasisVerzeichnis des Ordners
    Private mBasisVerzeichnis As String

    'Username und Passwort vom Server
    Private mUsername As String
    Private mPasswort As String


    ''' <summary>
    ''' As in clsMail, the remaining fields stay Nothing until they are loaded or assigned.
    ''' </summary>
    Public Sub New(ByVal pModulname As String)
        mModul = pModulname
    End Sub
    Public ReadOnly Property Modul() As String
        Get
            Return mModul
        End Get
    End Property
    Public Property Hostname() As String
        Get
            Return mHostname
        End Get
        Set(ByVal value As String)
            mHostname = value
        End Set
    End Property

    Public Property BasisVerzeichnis() As String
        Get
            Return mBasisVerzeichnis
        End Get
        Set(ByVal value As String)
            mBasisVerzeichnis = value
        End Set
    End Property
    Public Property Username() As String
        Get
            Return mUsername
        End Get
        Set(ByVal value As String)
            mUsername = value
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

End Class
<Serializable()>
Public Class clsDatabase
    ''' <summary>
    ''' Section name used by Get_DatabaseInfo and AuswertungDatabase.
    ''' </summary>
    Private mModul As String

    Private mHostname As String
    Private mDatabaseName As String

    Private mUsername As String
    Private mPassword As String
    ''' <summary>
    ''' Saved and loaded under the key "OldPasswort", separately from the current password.
    ''' </summary>
    Private mPasswordOld As String

    Public Sub New(ByVal pModulname As String)
        mModul = pModulname
    End Sub
    Public ReadOnly Property Modul() As String
        Get
            Return mModul
        End Get
    End Property
    Public Property Hostname() As String
        Get
            Return mHostname
        End Get
        Set(ByVal value As String)
            mHostname = value
        End Set
    End Property
    Public Property Databasename() As String
        Get
            Return mDatabaseName
        End Get
        Set(ByVal value As String)
            mDatabaseName = value
        End Set
    End Property
    Public Property Username() As String
        Get
            Return mUsername
        End Get
        Set(ByVal value As String)
            mUsername = value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return mPassword
        End Get
        Set(ByVal value As String)
            mPassword = value
        End Set
    End Property
    Public Property PasswordOld() As String
        Get
            Return mPasswordOld
        End Get
        Set(ByVal value As String)
            mPasswordOld = value
        End Set
    End Property

End Class
