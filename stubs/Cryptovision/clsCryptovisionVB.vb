' Stand-in for the Cryptovision TSE wrapper clsCryptovisionVB (a signature device, not to be had
' here). The device is a folder, the "TSE drive": its state (serial number, key, PINs, PUKs,
' registered cash registers) lives in the file TSE_STATE.txt there, so that it keeps it like the
' device does. Return codes are the SE-API's numbers (0 = ExecutionOk). Only the members the
' callers use.
Imports System.IO
Imports System.Security.Cryptography

''' <summary>Return of OpenDirect: SE-API return codes as far as opening goes.</summary>
Public Enum ReturnCodeFromOpen As Integer
    ExecutionOk = 0
    ErrorFileNotFound = &H1003
    ErrorIO = &H1009
End Enum

''' <summary>PIN state of the device: 0 initialised, else the transport-state bits.</summary>
Public Enum cvAuthentificationState As Integer
    Initialized = 0
    AdminPinTransportState = 1
    AdminPukTransportState = 2
    TimeAdminPinTransportState = 4
    TimeAdminPukTransportState = 8
End Enum

Public Enum CryptovisonAuthentificationResult As Integer
    authUserOk = 0
    authFailed = 1
    authPinIsBlocked = 2
    authUnknownUserId = 3
    authError = 4
End Enum

Public Class clsCryptovisionVB

    Private Const ExecutionOk As Integer = 0
    Private Const ErrorIO As Integer = &H1009
    Private Const ErrorAuthenticationFailed As Integer = &H2000
    Private Const ErrorERSalreadyMapped As Integer = &H3006
    Private Const ErrorSeApiNotInitialized As Integer = &H3015
    Private Const MaxVersuche As Integer = 3

    Public Enum cvgetHardwareVersion As Integer
        unknown = 0
        version1 = 1
        version2 = 2
    End Enum

    Public Structure cvReturnPinState
        Public ReturnCode As Integer
        Public PinState As Integer
    End Structure

    Public Structure cvReturnSerialnumber
        Public ReturnCode As Integer
        Public serialNumber As String
        Public serialNumbersHex As String
    End Structure

    Public Structure cvReturnSignatureAlgorithm
        Public ReturnCode As Integer
        Public SignatureAlgorithm As String
    End Structure

    Public Structure cvReturnGetGetTimeSyncVariant
        Public ReturnCode As Integer
        Public getSupportedTransactionUpdateVariants As Integer
    End Structure

    Public Structure cvReturnExportPublicKey
        Public ReturnCode As Integer
        Public PublicKey As String
    End Structure

    Public Structure cvReturnUniqueId
        Public ReturnCode As Integer
        Public TSEUniqueID As String
    End Structure

    Public Structure cvReturnAuthenticateUser
        Public ReturnCode As Integer
        Public AuthenticationResult As Integer
        Public RemainRetries As Integer
    End Structure

    Public Structure cvReturnUnblockUser
        Public ReturnCode As Integer
        Public Unblock As Integer
    End Structure

    Public Class cvECRMapping
        Public ECRSerialNumber As String
    End Class

    Public Structure cvReturnGetECRMappsings
        Public ReturnCode As Integer
        Public listECRs As List(Of cvECRMapping)
    End Structure

    Private mPfad As String = ""
    Private mZustand As Dictionary(Of String, String)
    Private ReadOnly mAngemeldet As New List(Of String)

    ''' <summary>Text of the last failure, empty when the last call went well.</summary>
    Public Exception_ As String = ""

    Private ReadOnly Property StatusDatei As String
        Get
            Return Path.Combine(mPfad, "TSE_STATE.txt")
        End Get
    End Property

    ''' <summary>
    ''' In this stub the device is a folder, so opening a folder with no TSE_STATE.txt makes a new
    ''' device there: a fresh random key, a serial number and a unique id are written to that file.
    ''' A real wrapper opens an existing device and cannot create one this way.
    ''' </summary>
    Public Function OpenDirect(pfad As String) As Integer
        Exception_ = ""
        If String.IsNullOrEmpty(pfad) OrElse Not Directory.Exists(pfad) Then
            Exception_ = "TSE not found: " & pfad
            Return ErrorIO
        End If
        mPfad = pfad
        mZustand = New Dictionary(Of String, String)
        If File.Exists(StatusDatei) Then
            For Each zeile As String In File.ReadAllLines(StatusDatei)
                Dim i As Integer = zeile.IndexOf("="c)
                If i > 0 Then mZustand(zeile.Substring(0, i)) = zeile.Substring(i + 1)
            Next
        Else
            ' A new device: its key pair is made once, the serial number is the key's SHA-256.
            Dim schluessel(64) As Byte
            schluessel(0) = 4
            Using rng As RandomNumberGenerator = RandomNumberGenerator.Create()
                Dim teil(63) As Byte
                rng.GetBytes(teil)
                Array.Copy(teil, 0, schluessel, 1, 64)
            End Using
            mZustand("PublicKey") = Convert.ToBase64String(schluessel)
            Using sha As SHA256 = SHA256.Create()
                mZustand("Serial") = BitConverter.ToString(sha.ComputeHash(schluessel)).Replace("-", "")
            End Using
            mZustand("UniqueId") = Guid.NewGuid().ToString("N").ToUpperInvariant()
            mZustand("Initialized") = "0"
            Speichern()
        End If
        Return ExecutionOk
    End Function

    Public Function Close() As Integer
        mAngemeldet.Clear()
        mZustand = Nothing
        Return ExecutionOk
    End Function

    Private Sub Speichern()
        Dim zeilen As New List(Of String)
        For Each kv In mZustand
            zeilen.Add(kv.Key & "=" & kv.Value)
        Next
        File.WriteAllLines(StatusDatei, zeilen)
    End Sub

    Private Function Offen() As Boolean
        Return mZustand IsNot Nothing
    End Function

    Private Function Wert(name As String) As String
        Dim v As String = ""
        If mZustand.TryGetValue(name, v) Then Return v
        Return ""
    End Function

    ''' <summary>
    ''' Once opened, this stub always reports version2, unlike the real wrapper, which reads the
    ''' version from the connected hardware.
    ''' </summary>
    Public Function GetHardwareVersion() As cvgetHardwareVersion
        If Not Offen() Then Return cvgetHardwareVersion.unknown
        Return cvgetHardwareVersion.version2
    End Function

    Public Function GetPinStates() As cvReturnPinState
        Dim r As New cvReturnPinState With {.ReturnCode = ErrorIO}
        If Not Offen() Then Return r
        r.ReturnCode = ExecutionOk
        r.PinState = If(Wert("Initialized") = "1", cvAuthentificationState.Initialized, 15)
        Return r
    End Function

    Public Function InitializeTSE(pfad As String, adminPin As String, adminPuk As String, timeAdminPin As String, timeAdminPuk As String,
                                  clientId As String, adminUser As String, timeAdminUser As String) As Integer
        Dim rc As Integer = OpenDirect(pfad)
        If rc <> ExecutionOk Then Return rc
        Try
            If adminPin = "" OrElse adminPuk = "" OrElse timeAdminPin = "" OrElse timeAdminPuk = "" Then
                Exception_ = "PIN/PUK missing"
                Return ErrorAuthenticationFailed
            End If
            mZustand("PIN." & adminUser) = adminPin
            mZustand("PUK." & adminUser) = adminPuk
            mZustand("PIN." & timeAdminUser) = timeAdminPin
            mZustand("PUK." & timeAdminUser) = timeAdminPuk
            mZustand("Initialized") = "1"
            If clientId <> "" Then mZustand("ECR." & clientId) = "1"
            Speichern()
            Return ExecutionOk
        Finally
            Close()
        End Try
    End Function

    Public Function GetSerialNumbers() As cvReturnSerialnumber
        Dim r As New cvReturnSerialnumber With {.ReturnCode = ErrorIO}
        If Not Offen() Then Return r
        r.ReturnCode = ExecutionOk
        r.serialNumbersHex = Wert("Serial")
        r.serialNumber = r.serialNumbersHex
        Return r
    End Function

    Public Function GetSignatureAlgorithm() As cvReturnSignatureAlgorithm
        Dim r As New cvReturnSignatureAlgorithm With {.ReturnCode = ErrorIO}
        If Not Offen() Then Return r
        r.ReturnCode = ExecutionOk
        r.SignatureAlgorithm = "ecdsa-plain-SHA384"
        Return r
    End Function

    ''' <summary>
    ''' This stub always answers 0. The real wrapper asks the device for this value.
    ''' </summary>
    Public Function GetTimeSyncVariant() As cvReturnGetGetTimeSyncVariant
        Dim r As New cvReturnGetGetTimeSyncVariant With {.ReturnCode = ErrorIO}
        If Not Offen() Then Return r
        r.ReturnCode = ExecutionOk
        r.getSupportedTransactionUpdateVariants = 0
        Return r
    End Function

    Public Function ExportPublicKey(serialNumberHex As String) As cvReturnExportPublicKey
        Dim r As New cvReturnExportPublicKey With {.ReturnCode = ErrorIO}
        If Not Offen() Then Return r
        If serialNumberHex <> Wert("Serial") Then
            r.ReturnCode = &H3005 ' ErrorNoSuchKey
            Return r
        End If
        r.ReturnCode = ExecutionOk
        r.PublicKey = Wert("PublicKey")
        Return r
    End Function

    Public Function GetUniqueId() As cvReturnUniqueId
        Dim r As New cvReturnUniqueId With {.ReturnCode = ErrorIO}
        If Not Offen() Then Return r
        r.ReturnCode = ExecutionOk
        r.TSEUniqueID = Wert("UniqueId")
        Return r
    End Function

    Public Function AuthenticateUser(userId As String, pin As String) As cvReturnAuthenticateUser
        Dim r As New cvReturnAuthenticateUser With {.ReturnCode = ErrorIO, .AuthenticationResult = CryptovisonAuthentificationResult.authError}
        If Not Offen() Then Return r
        r.ReturnCode = ExecutionOk
        If Wert("Initialized") <> "1" Then
            r.ReturnCode = ErrorSeApiNotInitialized
            Return r
        End If
        If Not mZustand.ContainsKey("PIN." & userId) Then
            r.AuthenticationResult = CryptovisonAuthentificationResult.authUnknownUserId
            Return r
        End If
        Dim fehler As Integer = If(Wert("Fehler." & userId) = "", 0, CInt(Wert("Fehler." & userId)))
        If fehler >= MaxVersuche Then
            r.AuthenticationResult = CryptovisonAuthentificationResult.authPinIsBlocked
        ElseIf Wert("PIN." & userId) = pin Then
            mZustand("Fehler." & userId) = "0"
            mAngemeldet.Add(userId)
            r.AuthenticationResult = CryptovisonAuthentificationResult.authUserOk
        Else
            fehler += 1
            mZustand("Fehler." & userId) = fehler.ToString()
            r.AuthenticationResult = If(fehler >= MaxVersuche, CryptovisonAuthentificationResult.authPinIsBlocked, CryptovisonAuthentificationResult.authFailed)
        End If
        r.RemainRetries = MaxVersuche - Math.Min(fehler, MaxVersuche)
        Speichern()
        Return r
    End Function

    ''' <summary>
    ''' Logout here only drops the user from the in-memory list of logged-in users; nothing is saved
    ''' to TSE_STATE.txt. The next OpenDirect does not clear that list, but Close does.
    ''' </summary>
    Public Function Logout(userId As String) As Integer
        If Not Offen() Then Return ErrorIO
        mAngemeldet.Remove(userId)
        Return ExecutionOk
    End Function

    Public Function UnblockUser(userId As String, puk As String, newPin As String) As cvReturnUnblockUser
        Dim r As New cvReturnUnblockUser With {.ReturnCode = ErrorIO, .Unblock = 4}
        If Not Offen() Then Return r
        r.ReturnCode = ExecutionOk
        If Not mZustand.ContainsKey("PUK." & userId) Then
            r.Unblock = 3 ' unblockUnknownUserId
        ElseIf Wert("PUK." & userId) = puk Then
            mZustand("PIN." & userId) = newPin
            mZustand("Fehler." & userId) = "0"
            r.Unblock = 0 ' unblockOk
            Speichern()
        Else
            r.Unblock = 1 ' unblockFailed
        End If
        Return r
    End Function

    Public Function RegisterECR(pfad As String, adminUser As String, adminPin As String, ecrSerialNumber As String, adminPuk As String) As Integer
        Dim rc As Integer = If(Offen() AndAlso mPfad = pfad, ExecutionOk, OpenDirect(pfad))
        If rc <> ExecutionOk Then Return rc
        If Wert("PIN." & adminUser) <> adminPin Then Return ErrorAuthenticationFailed
        If mZustand.ContainsKey("ECR." & ecrSerialNumber) Then Return ErrorERSalreadyMapped
        mZustand("ECR." & ecrSerialNumber) = "1"
        Speichern()
        Return ExecutionOk
    End Function

    Public Function GetERSMappings() As cvReturnGetECRMappsings
        Dim r As New cvReturnGetECRMappsings With {.ReturnCode = ErrorIO, .listECRs = New List(Of cvECRMapping)}
        If Not Offen() Then Return r
        r.ReturnCode = ExecutionOk
        For Each k As String In mZustand.Keys
            If k.StartsWith("ECR.") Then r.listECRs.Add(New cvECRMapping With {.ECRSerialNumber = k.Substring(4)})
        Next
        Return r
    End Function

End Class
