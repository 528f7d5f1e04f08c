' Stand-in for the Cryptovision TSE wrapper clsCryptovisionVB, continued: the members that the
' signature program (026_Signatur clsTSEMain) calls. Transactions are signed with a key of the
' device's own (HMAC-SHA384, kept in TSE_STATE.txt; the callers only take the signature over) and
' counted as the device does; each signed step is a log message in TSE_LOG.txt on the TSE drive,
' which the export writes into a TAR file and DeleteStoredData clears.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>Return code of OpenDirect as the signature program compares it.</summary>
Public Enum SeErrorNo As Integer
    seNoError = 0
End Enum

Partial Public Class clsCryptovisionVB

    Private Const ErrorMissingParameter As Integer = &H1000
    Private Const ErrorNoERS As Integer = &H3007
    Private Const ErrorTransactionNumberNotFound As Integer = &H3009
    Private Const ErrorTimeNotSet As Integer = &H3018
    Private Const ErrorUserNotAuthenticated As Integer = &H301C
    Private Const TransaktionStart As Integer = 1
    Private Const TransaktionUpdate As Integer = 2
    Private Const TransaktionFinish As Integer = 3

    Public Structure cvReturnGetLifeCycleState
        Public ReturnCode As Integer
        Public LifeCycleState As Integer
    End Structure

    Public Class clsCertificate
        Public ReturnCode As Integer
        Public Certificate As String = ""
    End Class

    ''' <summary>State of the wrapper after it was made: 0 when the library is ready.</summary>
    Public SEError As Integer = ExecutionOk

    Public Response_TransactionNubmer As String = ""
    Public Response_SerialNumber As String = ""
    Public Response_Date As String = ""
    Public Response_Signatur As String = ""
    Public Response_SignaturCounter As Integer

    ''' <summary>Set by UpdateTimeNow; a transaction before it gets ErrorTimeNotSet.</summary>
    Private mZeitGesetzt As Boolean = False

    Private ReadOnly Property LogDatei As String
        Get
            Return Path.Combine(mPfad, "TSE_LOG.txt")
        End Get
    End Property

    Public Function OpenDirect(pfad As String, timeoutMs As Integer) As Integer
        mZeitGesetzt = False
        SEError = OpenDirect(pfad)
        Return SEError
    End Function

    ''' <summary>
    ''' Sets the device's clock. Without ohnePin the user logs in with the PIN first and the result
    ''' of that login comes back in auth; with ohnePin the user must already be logged in.
    ''' </summary>
    Public Function UpdateTimeNow(userId As String, pin As String, ByRef auth As cvReturnAuthenticateUser, Optional ohnePin As Boolean = False) As Integer
        If Not Offen() Then Return ErrorIO
        If Not ohnePin Then
            auth = AuthenticateUser(userId, pin)
            If auth.ReturnCode <> ExecutionOk Then Return auth.ReturnCode
            If auth.AuthenticationResult <> CryptovisonAuthentificationResult.authUserOk Then Return ErrorAuthenticationFailed
        ElseIf Not mAngemeldet.Contains(userId) Then
            Return ErrorUserNotAuthenticated
        End If
        mZeitGesetzt = True
        Return ExecutionOk
    End Function

    ''' <summary>
    ''' Start (1), update (2) or finish (3) of a transaction of a registered client. Start takes the
    ''' next transaction number; update and finish need an open one of the same client. Every step
    ''' counts the signature counter up, is signed and logged, and fills the Response_ fields.
    ''' </summary>
    Public Function Transaction(art As Integer, clientId As String, transactionNumber As ULong, processData As Byte(), processType As String, additionalData As Byte()) As Integer
        Exception_ = ""
        If Not Offen() Then Return ErrorIO
        If Not mZeitGesetzt Then Return ErrorTimeNotSet
        If Not mZustand.ContainsKey("ECR." & clientId) Then Return ErrorNoERS
        Dim nr As ULong = transactionNumber
        Select Case art
            Case TransaktionStart
                nr = If(Wert("Transaktion") = "", 0UL, CULng(Wert("Transaktion"))) + 1UL
                mZustand("Transaktion") = nr.ToString()
                mZustand("Offen." & nr) = clientId
            Case TransaktionUpdate, TransaktionFinish
                If Wert("Offen." & nr) <> clientId Then Return ErrorTransactionNumberNotFound
                If art = TransaktionFinish Then mZustand.Remove("Offen." & nr)
            Case Else
                Return ErrorMissingParameter
        End Select

        Dim zaehler As Integer = If(Wert("Signaturzaehler") = "", 0, CInt(Wert("Signaturzaehler"))) + 1
        mZustand("Signaturzaehler") = zaehler.ToString()
        Dim zeit As DateTime = DateTime.UtcNow
        Dim nachricht As String = String.Join(";", art, nr, zaehler, GetUnixTime(zeit), clientId, processType,
                                              Convert.ToBase64String(If(processData, New Byte() {})))
        Dim signatur As String
        Using hmac As New HMACSHA384(Schluessel())
            signatur = Convert.ToBase64String(hmac.ComputeHash(Encoding.UTF8.GetBytes(nachricht)))
        End Using
        File.AppendAllText(LogDatei, nachricht & ";" & signatur & vbLf)
        Speichern()

        Response_TransactionNubmer = nr.ToString()
        Response_SerialNumber = Wert("Serial")
        Response_Date = zeit.ToString("yyyy-MM-ddTHH:mm:ssZ")
        Response_Signatur = signatur
        Response_SignaturCounter = zaehler
        Return ExecutionOk
    End Function

    ''' <summary>The device's signing key, made once and kept with its state.</summary>
    Private Function Schluessel() As Byte()
        If Wert("Geheimnis") = "" Then
            Dim neu(47) As Byte
            Using rng As RandomNumberGenerator = RandomNumberGenerator.Create()
                rng.GetBytes(neu)
            End Using
            mZustand("Geheimnis") = Convert.ToBase64String(neu)
        End If
        Return Convert.FromBase64String(Wert("Geheimnis"))
    End Function

    Public Function GetUnixTime(zeit As Date) As Long
        Return CLng((zeit.ToUniversalTime() - New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds)
    End Function

    ''' <summary>The logged steps that an export selects: one transaction, a number range, a time range (Unix seconds) or all; of one client when given.</summary>
    Private Function Auswahl(clientId As String, einzeln As Integer, nrVon As Integer, nrBis As Integer, zeitVon As Long, zeitBis As Long) As List(Of String)
        Dim liste As New List(Of String)
        If Not File.Exists(LogDatei) Then Return liste
        For Each zeile As String In File.ReadAllLines(LogDatei)
            Dim f As String() = zeile.Split(";"c)
            If f.Length < 8 Then Continue For
            Dim nr As Long = CLng(f(1)), zeit As Long = CLng(f(3))
            If clientId <> "" AndAlso f(4) <> clientId Then Continue For
            If einzeln <> 0 AndAlso nr <> einzeln Then Continue For
            If nrBis <> 0 AndAlso (nr < nrVon OrElse nr > nrBis) Then Continue For
            If zeitBis <> 0 AndAlso (zeit < zeitVon OrElse zeit > zeitBis) Then Continue For
            liste.Add(zeile)
        Next
        Return liste
    End Function

    ''' <summary>The selected log messages as a TAR archive, one entry a message.</summary>
    Private Function Archiv(zeilen As List(Of String)) As Byte()
        Using ms As New MemoryStream()
            For Each zeile As String In zeilen
                Dim f As String() = zeile.Split(";"c)
                Dim inhalt As Byte() = Encoding.UTF8.GetBytes(zeile & vbLf)
                Dim kopf(511) As Byte
                Dim feld = Sub(text As String, pos As Integer) Encoding.ASCII.GetBytes(text, 0, text.Length, kopf, pos)
                feld("Unixt_" & f(3) & "_Sig-" & f(2) & "_Log-Tra_No-" & f(1) & ".log", 0)
                feld("0000644", 100) : feld("0000000", 108) : feld("0000000", 116)
                feld(Convert.ToString(inhalt.Length, 8).PadLeft(11, "0"c), 124)
                feld(Convert.ToString(CLng(f(3)), 8).PadLeft(11, "0"c), 136)
                feld("        ", 148) : feld("0", 156) : feld("ustar", 257) : feld("00", 263)
                Dim summe As Integer = 0
                For Each b As Byte In kopf
                    summe += b
                Next
                feld(Convert.ToString(summe, 8).PadLeft(6, "0"c) & ChrW(0), 148)
                ms.Write(kopf, 0, 512)
                ms.Write(inhalt, 0, inhalt.Length)
                ms.Write(New Byte(511 - ((inhalt.Length + 511) Mod 512)) {}, 0, 511 - ((inhalt.Length + 511) Mod 512))
            Next
            ms.Write(New Byte(1023) {}, 0, 1024)
            Return ms.ToArray()
        End Using
    End Function

    Public Function SA_ExportSize(pfad As String, clientId As String, exportDatei As String, einzeln As Integer, nrVon As Integer, nrBis As Integer,
                                  zeitVon As Long, zeitBis As Long, ByRef laenge As Long) As Integer
        If Not Offen() Then Return ErrorIO
        laenge = Archiv(Auswahl(clientId, einzeln, nrVon, nrBis, zeitVon, zeitBis)).Length
        Return ExecutionOk
    End Function

    Public Function SA_ExportData(pfad As String, clientId As String, exportDatei As String, einzeln As Integer, nrVon As Integer, nrBis As Integer,
                                  zeitVon As Long, zeitBis As Long) As Integer
        If Not Offen() Then Return ErrorIO
        Try
            File.WriteAllBytes(exportDatei, Archiv(Auswahl(clientId, einzeln, nrVon, nrBis, zeitVon, zeitBis)))
        Catch ex As Exception
            Exception_ = ex.Message
            Return ErrorIO
        End Try
        Return ExecutionOk
    End Function

    ''' <summary>Clears the log messages; the user must be logged in with that PIN.</summary>
    Public Function DeleteStoredData(userId As String, pin As String) As Integer
        If Not Offen() Then Return ErrorIO
        If Not mAngemeldet.Contains(userId) OrElse Wert("PIN." & userId) <> pin Then Return ErrorUserNotAuthenticated
        If File.Exists(LogDatei) Then File.WriteAllText(LogDatei, "")
        Return ExecutionOk
    End Function

    Public Function GetCertificates() As clsCertificate
        Dim r As New clsCertificate With {.ReturnCode = ErrorIO}
        If Not Offen() Then Return r
        r.ReturnCode = ExecutionOk
        r.Certificate = Wert("PublicKey")
        Return r
    End Function

End Class
