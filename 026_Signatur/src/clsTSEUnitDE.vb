' Drives a signing unit over a TCP socket. Each public routine builds JSON request objects from
' the nested request classes, wraps each one in an XML frame and writes it to the socket. It then
' reads until a reply starts with "<" and takes the result code and result data out of that XML.
' The socket, the last reply payload (CurrentDeviceData) and the signature values of the last
' transaction are kept in instance fields. AblaufAnwendung and UPDATETIME_Standalone each open,
' authenticate, act, log off and close within one call; Connect leaves an authenticated session
' open for Transaction, UpdateTime, SETUP and GetChallange until Disconnect ends it. Every sent
' and received frame goes into an in-memory trace, with listed secret keys masked, which
' CommandList_Save writes to TSE_Command.txt.
Imports System.Net.Sockets
Imports System.Text
Imports System.Net
Imports System.Xml
Imports System.Xml.Linq
Imports System.IO
Imports System.Text.RegularExpressions

Imports System.Security.Cryptography
Imports Newtonsoft.Json

Public Class clsTSEUnitDE

    ''' <summary>
    ''' Error text of the last Device_* call. Each of them overwrites it at the end: with the
    ''' device's non-OK code, with an exception message, or with an empty string when the call
    ''' succeeded or simply timed out.
    ''' </summary>
    Private ErrorMeldungen As String = ""
    ''' <summary>
    ''' Receives mAntwort at the end of every Read, so it holds only the latest reply or the timeout
    ''' marker, not a running collection.
    ''' </summary>
    Private alleAntworten As String = ""

    ''' <summary>
    ''' Filled from the TSEINFOS row or from the fallback values in SetTestdaten. Its administrator,
    ''' clientId, pins and secret key feed the requests built here. Connect, AblaufAnwendung and
    ''' UPDATETIME_Standalone load it; Transaction, UpdateTime and GetChallange use whatever an
    ''' earlier call loaded.
    ''' </summary>
    Public TSE_UnitZeichen As New clsTSEUnit

    ''' <summary>
    ''' Connection target used by Start. SetTestdaten replaces these defaults with the configured
    ''' address and port before every connect.
    ''' </summary>
    Private AIP As String = "127.0.0.1"
    Private APort As Int32 = 8009
    ''' <summary>
    ''' Appended after "ECR END" in the closing banner of the trace.
    ''' </summary>
    Private connectionSocketID As String
    ''' <summary>
    ''' Payload (data/resultdata) of the most recent device_data exchange that answered SUCCESS.
    ''' Callers deserialize it right after Device_DeviceData returns True. A failed exchange leaves
    ''' the older payload in place, so it is meaningful only after a True result.
    ''' </summary>
    Public CurrentDeviceData As String
    ''' <summary>
    ''' The payload CurrentDeviceData held before the latest successful exchange.
    ''' </summary>
    Private LastDeviceData As String

    ''' <summary>
    ''' Trace of the session, one multi-line block per entry. Only AblaufAnwendung,
    ''' UPDATETIME_Standalone and Connect clear it. Transaction, UpdateTime and Disconnect therefore
    ''' append to the trace begun by Connect, and Disconnect writes the whole of it to disk.
    ''' </summary>
    Private mCommandLists As New List(Of String)
    ''' <summary>
    ''' Set, together with the fields below, only when a transaction reply deserializes. A failed
    ''' transaction leaves them unchanged, so they may still describe an earlier transaction.
    ''' </summary>
    Private mResponse_TransactionNumber As String
    Private mResponse_TranscationCounter As String
    Private mResponse_SerialNumber As String

    Private mResponse_Date As String
    ''' <summary>
    ''' On every successful transaction, caption, status and ZweitBeleg are reset to empty and 0.
    ''' Only date, signature, counter, serial number and transaction number come from the device.
    ''' </summary>
    Private mResponse_Caption As String
    Private mResponse_Signatur As String
    Private mResponse_Status As Integer
    Private mResponse_ZweitBeleg As Integer

#Region "XML Daten auswerten"

    ''' <summary>
    ''' Parses the reply with XmlDocument, which throws on malformed XML; the Try blocks of the
    ''' Device_* callers catch that. With an empty pRelement the element is read under the root.
    ''' Otherwise it is read under the root's first child of that name, which device_data replies
    ''' need because their code and resultdata sit inside a data element.
    ''' </summary>
    Private Function GetXML_Element(pXMLdata As String, pRelement As String, pElement As String) As String
        'GET ELEMENT FROM XMLDATA
        Dim xDoc As New XmlDocument
        xDoc.LoadXml(pXMLdata)

        Dim nodeValue As String

        'Roootelement oder subelement? 
        If pRelement = "" Then
            nodeValue = Bridatix.Services.Utils.XmlHelper.ReadString(xDoc.DocumentElement, pElement)
        Else
            nodeValue = Bridatix.Services.Utils.XmlHelper.ReadString(xDoc.DocumentElement(pRelement), pElement)
        End If

        Return nodeValue
    End Function

#End Region

    ''' <summary>
    ''' Encodes the text as UTF-8, hashes it with SHA-256 and returns Base64, so the 32-byte digest
    ''' always becomes 44 characters ending in one "=". It is used both for the authentication hash
    ''' (challenge plus secret key) and for processData, so the device receives the digest of the
    ''' receipt text rather than the text itself.
    ''' </summary>
    Private Function Sha256(Text As String) As String
        Dim byteArr() As Byte = System.Text.Encoding.UTF8.GetBytes(Text)
        Return Convert.ToBase64String(System.Security.Cryptography.SHA256.Create().ComputeHash(byteArr))
    End Function

    ''' <summary>
    ''' Last value returned by Read: the decoded reply, or mTimeOutCommand after a read error.
    ''' </summary>
    Private mAntwort As String = ""
    ''' <summary>
    ''' Sentinel that Read returns whenever the stream read throws, including after the 10-second
    ''' read timeout set in Start. Callers compare against it to tell "no answer" apart from a reply
    ''' that failed its code check.
    ''' </summary>
    Private mTimeOutCommand As String = "**timeout**"
    ''' <summary>
    ''' Calls Read repeatedly and discards any reply that does not begin with "&lt;", so only an XML
    ''' frame reaches GetXML_Element. The loop stops at the first XML frame or at the timeout
    ''' marker. Since every failed read yields the marker, errors end the loop, but each attempt may
    ''' wait up to the read timeout.
    ''' </summary>
    Private Function GetStreamResult() As String
        Dim content As String = ""

        'Resultat abrufen
        Do
            content = Read()
            If content = mTimeOutCommand Then
                Exit Do
            End If
        Loop Until content.StartsWith("<")

        Return content
    End Function


    '--------------------------------- DAtenpool für Test --------------------------
    Private Function LoadTSEInit() As Boolean
        Dim functionReturnValue As Boolean = False

        Try
            Dim sqlSTMTS As String = "SELECT TSE_IP, TSE_PORT, TSE_PUK, TSE_ADMINPIN, TSE_TIMEADMINPIN, TSE_ADMINISTRATOR, TSE_CLIENDID, TSE_SECRETKEY, TSE_SERIALNUMBER, TSE_SIGNATUREALGORITHM, TSE_PUBLICKEY FROM TSEINFOS"
            pp.ConDB.ReaderRead(sqlSTMTS)
            While pp.ConDB.Read

                With pp.ConDB
                    TSE_UnitZeichen.IPAddress = .GetString(0)
                    ' The port is kept as text here; SetTestdaten converts it with CInt.
                    TSE_UnitZeichen.Port = .GetString(1)
                    TSE_UnitZeichen.adminPuk = .GetString(2)
                    TSE_UnitZeichen.adminPin = .GetString(3)
                    TSE_UnitZeichen.timeAdminPin = .GetString(4)
                    TSE_UnitZeichen.administrator = .GetString(5)
                    TSE_UnitZeichen.clientId = .GetString(6)
                    TSE_UnitZeichen.secretKey = .GetString(7)
                    TSE_UnitZeichen.serialNumber = .GetString(8)
                    TSE_UnitZeichen.signatureAlgorithm = .GetString(9)
                    TSE_UnitZeichen.tsePublicKey = .GetString(10)
                End With

            End While

            functionReturnValue = True
        Catch Ex As Exception

        Finally
            ' Runs whether the loop finished or threw, so the reader is released on both paths.
            pp.ConDB.ReaderClos()
        End Try

        Return functionReturnValue
    End Function

    ''' <summary>
    ''' The built-in values apply only when LoadTSEInit returned False. They cover address, port,
    ''' pins, user names and key, but not serial number, algorithm or public key. Afterwards address
    ''' and port are copied into AIP and APort. CInt throws on a non-numeric port, and because
    ''' callers invoke this before their Try block, that exception reaches the caller of the public
    ''' routine.
    ''' </summary>
    Private Sub SetTestdaten()
        If LoadTSEInit() = False Then
            TSE_UnitZeichen.IPAddress = "127.0.0.1"
            TSE_UnitZeichen.Port = "8009"
            TSE_UnitZeichen.adminPuk = "123456"
            TSE_UnitZeichen.adminPin = "11111"
            TSE_UnitZeichen.timeAdminPin = "22222"
            TSE_UnitZeichen.administrator = "Administrator"
            TSE_UnitZeichen.clientId = "ClientIDPOS1"
            TSE_UnitZeichen.secretKey = "EPSONKEY"
        End If

        AIP = TSE_UnitZeichen.IPAddress
        APort = CInt(TSE_UnitZeichen.Port)
    End Sub
    '----------------------------------------------------------------------

#Region "Readline From Device / Write"

    ''' <summary>
    ''' Moves the previous payload into LastDeviceData before storing the new one, then logs the
    ''' payload as a JSON block. It is called only from Device_DeviceData after a SUCCESS reply.
    ''' </summary>
    Private Sub Set_DeviceData(pDeviceData As String)
        LastDeviceData = CurrentDeviceData
        CurrentDeviceData = pDeviceData

        '-> Commandlist
        CommandList_AddJson(pDeviceData)
    End Sub

#End Region

#Region "Command Lists"

    Private Sub CommandList_AddBegin()
    End Sub

    ''' <summary>
    ''' Closing banner of a session's trace. It ends with an empty line.
    ''' </summary>
    Private Sub CommandList_AddEnd()
        Dim NewLine As String = "-------------------------------------------------" & vbCrLf & "-------------------------------------------------" & vbCrLf & "ECR END" & connectionSocketID & vbCrLf & "-------------------------------------------------" & vbCrLf & "-------------------------------------------------" & vbCrLf & vbCrLf
        CommandList_Add(NewLine)
    End Sub

    ''' <summary>
    ''' Blank payloads are skipped. The JSON is logged as the device returned it, without masking.
    ''' </summary>
    Private Sub CommandList_AddJson(pJson As String)
        If pJson.Trim <> "" Then
            Dim NewLine As String = "-----------------------------------" & vbCrLf & "---- JSON ----" & vbCrLf & pJson.Trim & vbCrLf & "-----------------------------------" & vbCrLf & "-----------------------------------" & vbCrLf
            CommandList_Add(NewLine)
        End If
    End Sub

#Region "Ewiges Löschen in Commandlist"
    ''' <summary>
    ''' Each outgoing frame is stamped with Date.Now in the current culture's format. Secret values
    ''' are replaced by MaskSecrets before the frame enters the list.
    ''' </summary>
    Private Sub CommandList_AddSend(pSendLine As String)
        If pSendLine.Trim <> "" Then
            Dim NewLine As String = "ECR>>>>>" & vbCrLf & Date.Now.ToString & vbCrLf & MaskSecrets(pSendLine.Trim) & vbCrLf & ">>>>>-----------------------------------" & vbCrLf
            CommandList_Add(NewLine)
        End If
    End Sub

    Private Function MaskSecrets(pText As String) As String
        ' The trace holds the XML-wrapped command, in which GetXMLDeviceData has HTML-encoded the
        ' JSON, so quotes appear as &quot; and the pattern has to match that form. A value runs up
        ' to the next "&", which starts its closing &quot;. Example:
        ' &quot;pin&quot;:&quot;1234&quot; is logged as &quot;pin&quot;:&quot;***&quot;. Only keys
        ' in this list are masked.
        Return Regex.Replace(pText, "(&quot;(?:pin|puk|adminPin|timeAdminPin|oldPin|newPin|oldPuk|newPuk|secretKey)&quot;:&quot;)[^&]*", "$1***")
    End Function

    ''' <summary>
    ''' NULs are removed first because Read decodes its whole buffer, so the reply text is followed
    ''' by the zero bytes of the unfilled part. A reply made only of NULs and whitespace is not
    ''' logged. Received frames are not masked.
    ''' </summary>
    Private Sub CommandList_AddReceive(pReceiveLine As String)
        If pReceiveLine.Replace(vbNullChar, "").Trim <> "" Then
            Dim NewLine As String = "TSE<<<<<" & vbCrLf & Date.Now.ToString & vbCrLf & pReceiveLine.Replace(vbNullChar, "").Trim & vbCrLf & "<<<<<-----------------------------------" & vbCrLf
            CommandList_Add(NewLine)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Final filter shared by all trace writers: an entry that is empty after removing NULs and
    ''' trimming is dropped.
    ''' </summary>
    Private Sub CommandList_Add(pNewLine As String)
        If pNewLine.Replace(vbNullChar, "").Trim <> "" Then
            mCommandLists.Add(pNewLine)
        End If
    End Sub

    Private Sub CommandList_Clear()
        mCommandLists.Clear()
    End Sub

    ''' <summary>
    ''' Writes each entry as one line of TSE_Command.txt, resolved against the process's current
    ''' directory. Entries already contain CR/LF, so each block appears as several lines. Deletion
    ''' errors are ignored and a write error is shown in a message box. The list itself is kept, so
    ''' a second save writes the same entries again.
    ''' </summary>
    Public Sub CommandList_Save()
        If IsNothing(mCommandLists) = False Then
            'Save 


            Dim path As String = "TSE_Command.txt"
            Try
                If System.IO.File.Exists(path) = True Then System.IO.File.Delete(path)
            Catch ex As Exception
            End Try

            Try
                Dim tost As String = mCommandLists.ToString

                System.IO.File.WriteAllLines(path, mCommandLists)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Common shape of every request. Newtonsoft serializes public fields, so each request becomes
    ''' a JSON object with the keys storage, function and compress plus the subclass's input.
    ''' Callers set storage.vendor, storage.type and compress on each instance.
    ''' </summary>
    Public Class clsEpsonTSETemplate
        Public storage As New clsStorage
        Public [function] As String = ""
        Public compress As New clsCompress
    End Class

    <System.Serializable()> Public Class clsStorage
        Public type As String = ""
        Public vendor As String = ""
    End Class

    ''' <summary>
    ''' Empty input, serialized as "input":{} for functions that take no parameters.
    ''' </summary>
    <System.Serializable()> Public Class clsInput
    End Class

    <System.Serializable()> Public Class clsCompress
        Public required As Boolean = False
        Public type As String = ""
    End Class

#Region "Epson Request"

    Public Class clsEpsonJson_ChangePinForAdmin
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_ChangePinForAdmin

        ''' <summary>
        ''' The constructor sets the function name. SETUP and GetChallange send that name unchanged,
        ''' while the session routines assign .function again themselves.
        ''' </summary>
        Sub New()
            MyBase.New()
            [function] = "ChangePinForAdmin"
        End Sub
    End Class
    ''' <summary>
    ''' Fields without initializers serialize as null when left unset, unlike the later input
    ''' classes that default to empty strings.
    ''' </summary>
    Public Class clsEpsonInput_ChangePinForAdmin
        Public oldPin As String
        Public newPin As String
    End Class

    Public Class clsEpsonJson_ChangePinForTimeAdmin
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_ChangePinForTimeAdmin
        Sub New()
            MyBase.New()
            [function] = "ChangePinForTimeAdmin"
        End Sub
    End Class
    Public Class clsEpsonInput_ChangePinForTimeAdmin
        Public clientId As String
        Public oldPin As String
        Public newPin As String
    End Class

    Public Class clsEpsonJson_ChangePuk
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_ChangePuk
        Sub New()
            MyBase.New()
            [function] = "ChangePuk"
        End Sub
    End Class
    Public Class clsEpsonInput_ChangePuk
        Public userId As String
        Public oldPuk As String
        Public newPuk As String
    End Class

    Public Class clsEpsonJson_DeregisterClient
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_DeregisterClient

        Sub New()
            MyBase.New()
            [function] = "DeregisterClient"
        End Sub
    End Class
    Public Class clsEpsonInput_DeregisterClient
        Public clientId As String
    End Class

    Public Class clsEpsonJson_DisableExportIfCspTestFails
        Inherits clsEpsonTSETemplate
        Public input As New clsInput

        Sub New()
            MyBase.New()
            [function] = "DisableExportIfCspTestFails"
        End Sub
    End Class

    Public Class clsEpsonJson_DisableSecureElement
        Inherits clsEpsonTSETemplate
        Public input As New clsInput

        Sub New()
            MyBase.New()
            [function] = "DisableSecureElement"
        End Sub
    End Class

    Public Class clsEpsonJson_EnableExportIfCspTestFails
        Inherits clsEpsonTSETemplate
        Public input As New clsInput

        Sub New()
            MyBase.New()
            [function] = "EnableExportIfCspTestFails"
        End Sub
    End Class

    Public Class clsEpsonJson_FactoryReset
        Inherits clsEpsonTSETemplate
        Public input As New clsInput

        Sub New()
            MyBase.New()
            [function] = "FactoryReset"
        End Sub
    End Class

    Public Class clsEpsonJson_GetTimeOutInterval
        Inherits clsEpsonTSETemplate
        Public input As New clsInput

        Sub New()
            MyBase.New()
            [function] = "GetTimeOutInterval"
        End Sub
    End Class

    Public Class clsEpsonJson_LockTSE
        Inherits clsEpsonTSETemplate
        Public input As New clsInput

        Sub New()
            MyBase.New()
            [function] = "LockTSE"
        End Sub
    End Class

    Public Class clsEpsonJson_RegisterClient
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_RegisterClient

        Sub New()
            MyBase.New()
            [function] = "RegisterClient"
        End Sub
    End Class

    Public Class clsEpsonInput_RegisterClient
        Public clientId As String
    End Class

    Public Class clsEpsonJson_RegisterSecretKey
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_RegisterSecretKey

        Sub New()
            MyBase.New()
            [function] = "RegisterSecretKey"
        End Sub
    End Class

    Public Class clsEpsonInput_RegisterSecretKey
        Public secretKey As String
    End Class

    Public Class clsEpsonJson_RunTSESelfTest
        Inherits clsEpsonTSETemplate
        Public input As New clsInput

        Sub New()
            MyBase.New()
            [function] = "RunTSESelfTest"
        End Sub
    End Class

    Public Class clsEpsonJson_SetTimeOutInterval
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_SetTimeOutInterval

        Sub New()
            MyBase.New()
            [function] = "SetTimeOutInterval"
        End Sub
    End Class
    Public Class clsEpsonInput_SetTimeOutInterval
        ''' <summary>
        ''' Integer fields serialize as JSON numbers; unset ones go out as 0.
        ''' </summary>
        Public timeoutIntervalForAdmin As Integer
        Public timeoutIntervalForTimeAdmin As Integer
        Public timeoutIntervalForExport As Integer
    End Class

    Public Class clsEpsonJson_SetUp
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_SetUp

        Sub New()
            MyBase.New()
            [function] = "SetUp"
        End Sub
    End Class

    ''' <summary>
    ''' Filled directly from the SETUP arguments. All three keys are in the MaskSecrets list, so
    ''' their values appear as *** in the trace.
    ''' </summary>
    Public Class clsEpsonInput_SetUp
        Public puk As String
        Public adminPin As String
        Public timeAdminPin As String
    End Class

    Public Class clsEpsonJson_SetUpForPrinter
        Inherits clsEpsonTSETemplate
        Public input As New clsInput

        Sub New()
            MyBase.New()
            [function] = "SetUpForPrinter"
        End Sub
    End Class

    Public Class clsEpsonJson_UnlockTSE
        Inherits clsEpsonTSETemplate
        Public input As New clsInput

        Sub New()
            MyBase.New()
            [function] = "UnlockTSE"
        End Sub
    End Class

    Public Class clsEpsonJson_UpdateTime
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_UpdateTime

        Sub New()
            MyBase.New()
            [function] = "UpdateTime"
        End Sub
    End Class
    ''' <summary>
    ''' newDateTime is filled with the formatted current time just before sending. useTimeSync stays
    ''' False in every request built here.
    ''' </summary>
    Public Class clsEpsonInput_UpdateTime
        Public userId As String
        Public newDateTime As String
        Public useTimeSync As Boolean = False
    End Class

    Public Class clsEpsonJson_UpdateTimeForFirst
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_UpdateTimeForFirst

        Sub New()
            MyBase.New()
            [function] = "UpdateTimeForFirst"
        End Sub
    End Class
    Public Class clsEpsonInput_UpdateTimeForFirst
        Public userId As String
        Public newDateTime As String
        Public useTimeSync As Boolean = False
    End Class

    Public Class clsEpsonJson_AuthenticateHost
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_AuthenticateHost

        Sub New()
            MyBase.New()
            [function] = "AuthenticateHost"
        End Sub
    End Class
    Public Class clsEpsonInput_AuthenticateHost
        Public userId As String
        Public hash As String
    End Class

    Public Class clsEpsonJson_AuthenticateUserForAdmin
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_AuthenticateUserForAdmin

        Sub New()
            MyBase.New()
            [function] = "AuthenticateUserForAdmin"
        End Sub
    End Class

    'Managementinformations
    Public Class clsEpsonInput_AuthenticateUserForAdmin
        ''' <summary>
        ''' pin carries the admin PIN. hash receives the Base64 SHA-256 of the challenge followed by
        ''' the secret key.
        ''' </summary>
        Public userId As String
        Public pin As String
        Public hash As String
    End Class

    Public Class clsEpsonJson_AuthenticateUserForTimeAdmin
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_AuthenticateUserForTimeAdmin

        Sub New()
            MyBase.New()
            [function] = "AuthenticateUserForTimeAdmin"
        End Sub
    End Class
    Public Class clsEpsonInput_AuthenticateUserForTimeAdmin
        ''' <summary>
        ''' These default to empty strings, so an unset value goes out as "" rather than null.
        ''' </summary>
        Public clientId As String = ""
        Public pin As String = ""
        Public hash As String = ""
    End Class


    Public Class clsEpsonJson_DeauthenticateHost
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_DeauthenticateHost

        Sub New()
            MyBase.New()
            [function] = "DeauthenticateHost"
        End Sub
    End Class
    Public Class clsEpsonInput_DeauthenticateHost
        Public userId As String = ""
    End Class

    Public Class clsEpsonJson_GetChallenge 'GetChallengeforTimeAdmin
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_GetChallenge

        Sub New()
            MyBase.New()
            [function] = "GetChallenge"
        End Sub
    End Class

    Public Class clsEpsonInput_GetChallenge
        Public userId As String = ""
    End Class

    Public Class clsEpsonJson_LogOutForAdmin
        Inherits clsEpsonTSETemplate
        ''' <summary>
        ''' No input fields: the admin logoff names no user, unlike LogOutForTimeAdmin, which sends
        ''' clientId.
        ''' </summary>
        Public input As New clsInput
        Sub New()
            MyBase.New()
            [function] = "LogOutForAdmin"
        End Sub
    End Class

    Public Class clsEpsonJson_LogOutForTimeAdmin
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_LogOutForTimeAdmin
        Sub New()
            MyBase.New()
            [function] = "LogOutForTimeAdmin"
        End Sub
    End Class
    Public Class clsEpsonInput_LogOutForTimeAdmin
        Public clientId As String = ""
    End Class

    Public Class clsEpsonJson_UnblockUserForAdmin
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_UnblockUserForAdmin
        Sub New()
            MyBase.New()
            [function] = "UnblockUserForAdmin"
        End Sub
    End Class
    Public Class clsEpsonInput_UnblockUserForAdmin
        Public userId As String = ""
        Public puk As String = ""
        Public newPin As String = ""
    End Class

    Public Class clsEpsonJson_UnblockUserForTimeAdmin
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_UnblockUserForTimeAdmin
        Sub New()
            MyBase.New()
            [function] = "UnblockUserForTimeAdmin"
        End Sub
    End Class
    Public Class clsEpsonInput_UnblockUserForTimeAdmin
        Public userId As String = ""
        Public puk As String = ""
        Public newPin As String = ""
    End Class

    'Transactions
    Public Class clsEpsonJson_GetLastTransactionResponse
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_GetLastTransactionResponse

        Sub New()
            MyBase.New()
            [function] = "GetLastTransactionResponse"
        End Sub
    End Class
    Public Class clsEpsonInput_GetLastTransactionResponse
        Public clientId As String = ""
    End Class

    ''' <summary>
    ''' The session routines overwrite the function name with StartTransaction, so the constructor
    ''' value is not the one that is sent. Update and Finish are likewise replaced by
    ''' UpdateTransaction and FinishTransaction.
    ''' </summary>
    Public Class clsEpsonJson_TransactionsStart
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_TransactionsStart

        Sub New()
            MyBase.New()
            [function] = "TransactionsStart"
        End Sub
    End Class

    Public Class clsEpsonInput_TransactionsStart
        ''' <summary>
        ''' processData carries the Base64 hash of the receipt text; additionalData stays empty in
        ''' the requests built here.
        ''' </summary>
        Public clientId As String = ""
        Public processData As String = "" 'base64 hash
        Public processType As String = "" ' process Type (Pos)
        Public additionalData As String = ""
    End Class

    Public Class clsEpsonJson_TransactionsUpdate
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_TransactionsUpdate

        Sub New()
            MyBase.New()
            [function] = "TransactionsUpdate"
        End Sub
    End Class
    Public Class clsEpsonInput_TransactionsUpdate
        Public clientId As String = ""
        ''' <summary>
        ''' The device's transaction number, passed back by the caller as text and converted with
        ''' CInt.
        ''' </summary>
        Public transactionNumber As Integer = 0
        Public processData As String = "" 'base64 hash
        Public processType As String = "" ' process Type (Pos)
    End Class

    Public Class clsEpsonJson_TransactionsFinish
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_TransactionsFinish

        Sub New()
            MyBase.New()
            [function] = "TransactionsFinish"
        End Sub
    End Class
    Public Class clsEpsonInput_TransactionsFinish
        Public clientId As String = ""
        Public transactionNumber As Integer = 0
        Public processData As String = "" 'base64 hash
        Public processType As String = "" ' process Type (Pos)
        Public additionalData As String = "" ' here we put product infos, for pos-specific indetifiers...
    End Class

    'Exports
    Public Class clsEpsonJson_ArchiveExport
        Inherits clsEpsonTSETemplate
        Public input As New clsInput

        Sub New()
            MyBase.New()
            [function] = "ArchiveExport"
        End Sub
    End Class

    Public Class clsEpsonJson_CancelExport
        Inherits clsEpsonTSETemplate
        Public input As New clsInput

        Sub New()
            MyBase.New()
            [function] = "CancelExport"
        End Sub
    End Class

    Public Class clsEpsonJson_ExportFilteredByPeriodOfTime
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_ExportFilteredByPeriodOfTime

        Sub New()
            MyBase.New()
            [function] = "ExportFilteredByPeriodOfTime"
        End Sub
    End Class
    Public Class clsEpsonInput_ExportFilteredByPeriodOfTime
        Public clientID As String
        Public startDate As String
        Public endDate As String
    End Class

    Public Class clsEpsonJson_ExportFilteredByTransactionNumber
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_ExportFilteredByTransactionNumber

        Sub New()
            MyBase.New()
            [function] = "ExportFilteredByTransactionNumberInterval"
        End Sub
    End Class
    Public Class clsEpsonInput_ExportFilteredByTransactionNumber
        Public clientID As String
        Public transactionNumber As Integer
    End Class

    Public Class clsEpsonJson_ExportFilteredByTransactionNumberInterval
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_ExportFilteredByTransactionNumberInterval

        Sub New()
            MyBase.New()
            [function] = "ExportFilteredByTransactionNumberInterval"
        End Sub
    End Class
    Public Class clsEpsonInput_ExportFilteredByTransactionNumberInterval
        Public clientID As String
        Public startTransactionNumber As Integer
        Public endTransactionNumber As Integer
    End Class

    Public Class clsEpsonJson_FinalizeExport
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_FinalizeExport

        Sub New()
            MyBase.New()
            [function] = "FinalizeExport"
        End Sub
    End Class
    Public Class clsEpsonInput_FinalizeExport
        ''' <summary>
        ''' Defaults to False.
        ''' </summary>
        Public deleteData As Boolean = False
    End Class

    Public Class clsEpsonJson_GetExportData
        Inherits clsEpsonTSETemplate
        Public input As New clsInput

        Sub New()
            MyBase.New()
            [function] = "GetExportData"
        End Sub
    End Class

    Public Class clsEpsonJson_GetLogMessageCertificate
        Inherits clsEpsonTSETemplate
        Public input As New clsInput

        Sub New()
            MyBase.New()
            [function] = "GetLogMessageCertificate"
        End Sub
    End Class

    'Information
    Public Class clsEpsonJson_GetAuthenticatedUserList
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_GetAuthenticatedUserList

        Sub New()
            MyBase.New()
            [function] = "GetAuthenticatedUserList"
        End Sub
    End Class
    Public Class clsEpsonInput_GetAuthenticatedUserList
        Public userRole As String
    End Class

    Public Class clsEpsonJson_GetRegisteredClientList
        Inherits clsEpsonTSETemplate
        Public input As New clsInput

        Sub New()
            MyBase.New()
            [function] = "GetRegisteredClientList"
        End Sub
    End Class

    Public Class clsEpsonJson_GetStartedTransactionList
        Inherits clsEpsonTSETemplate
        Public input As New clsEpsonInput_GetStartedTransactionList

        Sub New()
            MyBase.New()
            [function] = "GetStartedTransactionList"
        End Sub
    End Class
    Public Class clsEpsonInput_GetStartedTransactionList
        Public ClientID As String
    End Class

    Public Class clsEpsonJson_GetStorageInfo
        Inherits clsEpsonTSETemplate
        Public input As New clsInput

        Sub New()
            MyBase.New()
            ' Unlike the other requests, the constructor sets storage.type to COMMON instead of
            ' leaving it empty.
            storage.type = "COMMON"
            [function] = "GetStorageInfo"
        End Sub
    End Class

#Region "Response"

    ''' <summary>
    ''' Shape of the GetChallenge reply. If the JSON has no output object, output stays Nothing and
    ''' the callers' .output.challenge throws NullReferenceException, which their outer Try turns
    ''' into a message box.
    ''' </summary>
    Public Class clsEpsonResponse_GetChallenge
        Public [function] As String = ""
        Public output As clsEpsonResponseInput_GetChallenge
        Public result As String = ""
    End Class
    Public Class clsEpsonResponseInput_GetChallenge
        Public challenge As String
    End Class

    ''' <summary>
    ''' All output values are kept as strings. Callers convert transactionNumber with CInt, so a
    ''' non-numeric value throws there.
    ''' </summary>
    Public Class clsEpsonResponse_Transactions
        Public [function] As String = ""
        Public output As clsEpsonResponseInput_Transactions
        Public result As String
    End Class
    Public Class clsEpsonResponseInput_Transactions
        Public logTime As String
        Public serialNumber As String
        Public signature As String
        Public signatureCounter As String
        Public transactionNumber As String
    End Class

#End Region


#End Region

#Region "Kompletter Ablauf für diese Kommunikation"
    ''' <summary>
    ''' Socket and stream of the current session. Start replaces both on each call and Close closes
    ''' the client. Transaction, UpdateTime, SETUP and GetChallange read client.Connected directly,
    ''' so calling them before any Start throws NullReferenceException inside their Try and shows a
    ''' message.
    ''' </summary>
    Dim client As TcpClient
    Dim netstream As NetworkStream

    ''' <summary>
    ''' Runs one complete signing session on its own. The steps are: load configuration, connect,
    ''' admin_info, open the device, get a challenge, authenticate with the hashed challenge, send
    ''' the transaction, log off, close the device, close the socket and save the trace. pAdminID
    ''' picks the identity for challenge, authentication and logoff. pTransaction picks Start or
    ''' Update; any other value is sent as Finish. The signature data ends up in the Response_
    ''' properties.
    ''' </summary>
    Public Sub AblaufAnwendung(pProcessInformationen As String, pAdminID As eTSeUser, pTransactionNumber As String, pTransaction As eTseTransaction)
        SetTestdaten()

        Dim deviceID As String = "local_TSE"
        Dim openDevice As String = "type_storage"

        'Assamblierung nach Vorgabe_______________________________________

        'Connect
        Dim _JsonGetChallenge As New clsEpsonJson_GetChallenge
        ' The challenge is requested for the identity that will authenticate: the administrator
        ' name for Administrator, the clientId for TimeAdmin.
        With _JsonGetChallenge
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "GetChallenge"
            Select Case pAdminID
                Case eTSeUser.Administrator
                    .input.userId = TSE_UnitZeichen.administrator
                Case eTSeUser.TimeAdmin
                    .input.userId = TSE_UnitZeichen.clientId
            End Select
            .compress.required = False
            .compress.type = ""
        End With

        Dim Json_GetChallenge As String = JsonConvert.SerializeObject(_JsonGetChallenge)

        ' Both authentication requests and both logoff requests are built up front. Only the pair
        ' matching pAdminID is serialized and sent, after the challenge has supplied hash.
        Dim _JsonAuthenticateTimeAdmin As New clsEpsonJson_AuthenticateUserForTimeAdmin
        With _JsonAuthenticateTimeAdmin
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "AuthenticateUserForTimeAdmin"
            .input.clientId = TSE_UnitZeichen.clientId
            .input.pin = TSE_UnitZeichen.timeAdminPin
            .compress.required = False
            .compress.type = ""
        End With

        Dim _JsonTimeAdminLogOut As New clsEpsonJson_LogOutForTimeAdmin
        With _JsonTimeAdminLogOut
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "LogOutForTimeAdmin"
            .input.clientId = TSE_UnitZeichen.clientId
            .compress.required = False
            .compress.type = ""
        End With

        Dim _JsonAuthenticateAdmin As New clsEpsonJson_AuthenticateUserForAdmin
        With _JsonAuthenticateAdmin
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "AuthenticateUserForAdmin"
            .input.userId = TSE_UnitZeichen.administrator
            .input.pin = TSE_UnitZeichen.adminPin
            .compress.required = False
            .compress.type = ""
        End With

        Dim _JsonAdminLogOut As New clsEpsonJson_LogOutForAdmin
        With _JsonAdminLogOut
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "LogOutForAdmin"
            .compress.required = False
            .compress.type = ""
        End With

        Dim _JsonUpdateTime As New clsEpsonJson_UpdateTime
        With _JsonUpdateTime
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "UpdateTime"
            .input.userId = TSE_UnitZeichen.clientId
            .input.useTimeSync = False
            .compress.required = False
            .compress.type = ""
        End With

        '###########TRANSAKTION START##################################
        Dim _JsonTransactionsStart As New clsEpsonJson_TransactionsStart
        Dim _JsonTransactionsUpdate As New clsEpsonJson_TransactionsUpdate
        Dim _JsonTransactionsFinish As New clsEpsonJson_TransactionsFinish


        ' For Update and Finish, pTransactionNumber must be numeric text. CInt runs here, before
        ' the Try, so a bad number throws to the caller before any connection exists and no trace
        ' is saved.
        If pTransaction = eTseTransaction.Start Then
            With _JsonTransactionsStart
                .storage.vendor = "TSE1"
                .storage.type = "TSE"
                .function = "StartTransaction"
                .input.clientId = TSE_UnitZeichen.clientId
                .input.processType = "Start"
                .compress.required = False
                .compress.type = ""
            End With
        ElseIf pTransaction = eTseTransaction.Update Then
            With _JsonTransactionsUpdate
                .storage.vendor = "TSE1"
                .storage.type = "TSE"

                Select Case pTransaction
                    Case eTseTransaction.Update
                        .function = "UpdateTransaction"
                        .input.processType = "Update"
                    Case eTseTransaction.Finish
                        .function = "FinishTransaction"
                        .input.processType = "Finish"
                End Select

                .input.clientId = TSE_UnitZeichen.clientId
                .input.transactionNumber = CInt(pTransactionNumber)
                .compress.required = False
                .compress.type = ""
            End With
        Else
            With _JsonTransactionsFinish
                .storage.vendor = "TSE1"
                .storage.type = "TSE"
                Select Case pTransaction
                    Case eTseTransaction.Update
                        .function = "UpdateTransaction"
                        .input.processType = "Update"
                    Case eTseTransaction.Finish
                        .function = "FinishTransaction"
                        .input.processType = "Finish"
                End Select

                .input.clientId = TSE_UnitZeichen.clientId
                .input.transactionNumber = CInt(pTransactionNumber)
                .compress.required = False
                .compress.type = ""
            End With
        End If
        '###########TRANSAKTION END##################################

        Dim _JsonStorageInfo As New clsEpsonJson_GetStorageInfo
        With _JsonStorageInfo
            .storage.vendor = "TSE1"
            .storage.type = "COMMON"
            .function = "GetStorageInfo"
            .compress.required = False
            .compress.type = ""
        End With

        ' The trace starts empty for each run.
        CommandList_Clear()
        CommandList_AddBegin()

        Try

            ' Exit Sub still passes through the Finally below, so Close runs on the client that
            ' Start created. The trace is saved here because the save after the Try is skipped on
            ' this path.
            If Start(AIP, APort) = False Then

                CommandList_Add("keine Verbindung aufgebaut:" & AIP)
                CommandList_AddEnd()
                CommandList_Save()
                Exit Sub
            End If


            'ALWAYS
            'Lizensierung
            If Device_FirstAnmelden() = True Then
                If Device_AdminInfo() = True Then
                    'OPEN
                    If Device_OpenDevice(deviceID, openDevice) = True Then
                        'Connect
                        If Device_DeviceData(deviceID, Json_GetChallenge) = True Then
                            'Holen von CurrentDeviceData
                            Dim TimeAdminResponseGetChallenge As clsEpsonResponse_GetChallenge = JsonConvert.DeserializeObject(Of clsEpsonResponse_GetChallenge)(CurrentDeviceData)

                            'Anmeldung
                            'Anmeldung notwendig
                            If IsNothing(TimeAdminResponseGetChallenge) = False Then
                                ' Challenge and secret key are concatenated without a separator,
                                ' then hashed. For challenge "abc" and key "K" the hashed text is
                                ' "abcK", giving a 44-character Base64 value for input.hash.
                                Dim pass As String = TimeAdminResponseGetChallenge.output.challenge & TSE_UnitZeichen.secretKey
                                Dim hashpass As String = Me.Sha256(pass)
                                Dim AuthenticateUser As String = ""

                                'Anmeldung
                                Select Case pAdminID
                                    Case eTSeUser.Administrator
                                        _JsonAuthenticateAdmin.input.hash = hashpass
                                        AuthenticateUser = JsonConvert.SerializeObject(_JsonAuthenticateAdmin)

                                    Case eTSeUser.TimeAdmin
                                        _JsonAuthenticateTimeAdmin.input.hash = hashpass
                                        AuthenticateUser = JsonConvert.SerializeObject(_JsonAuthenticateTimeAdmin)

                                End Select

                                If Device_DeviceData(deviceID, AuthenticateUser) = True Then
                                    'Transaktion Starten
                                    Dim ZumsignierendeText As String = pProcessInformationen '"Prozess wird erstellt und dient dem signieren"
                                    ' The device receives only the Base64 SHA-256 of
                                    ' pProcessInformationen as processData, so identical text
                                    ' always yields identical processData.
                                    Dim hashtext As String = Me.Sha256(ZumsignierendeText)

                                    Dim Json_Transaktion As String = ""
                                    Select Case pTransaction
                                        Case eTseTransaction.Start
                                            _JsonTransactionsStart.input.processData = hashtext
                                            Json_Transaktion = JsonConvert.SerializeObject(_JsonTransactionsStart)
                                        Case eTseTransaction.Update
                                            _JsonTransactionsUpdate.input.processData = hashtext
                                            Json_Transaktion = JsonConvert.SerializeObject(_JsonTransactionsUpdate)
                                        Case eTseTransaction.Finish
                                            _JsonTransactionsFinish.input.processData = hashtext
                                            Json_Transaktion = JsonConvert.SerializeObject(_JsonTransactionsFinish)
                                    End Select
                                    Dim transDate As String = ""
                                    Dim transSerialNumber As String = ""
                                    Dim transSignatur As String = ""
                                    Dim transCounter As String = ""
                                    Dim transNumber As Integer = 0

                                    ' On success the reply fields are copied into the response
                                    ' fields. transactionNumber goes through CInt and back to
                                    ' text, so a reply of "0007" is stored as "7".
                                    If Device_DeviceData(deviceID, Json_Transaktion) = True Then
                                        Dim TimeAdminResponseTransaction As clsEpsonResponse_Transactions = JsonConvert.DeserializeObject(Of clsEpsonResponse_Transactions)(CurrentDeviceData)

                                        If IsNothing(TimeAdminResponseTransaction) = False Then
                                            transDate = TimeAdminResponseTransaction.output.logTime
                                            transSerialNumber = TimeAdminResponseTransaction.output.serialNumber
                                            transSignatur = TimeAdminResponseTransaction.output.signature
                                            transCounter = TimeAdminResponseTransaction.output.signatureCounter
                                            transNumber = CInt(TimeAdminResponseTransaction.output.transactionNumber)
                                            mResponse_TransactionNumber = transNumber.ToString
                                            mResponse_TranscationCounter = transCounter
                                            mResponse_SerialNumber = transSerialNumber
                                            mResponse_Date = transDate
                                            mResponse_Caption = ""
                                            mResponse_Signatur = transSignatur
                                            mResponse_Status = 0
                                            mResponse_ZweitBeleg = 0
                                        End If

                                    Else
                                        MessageBox.Show("Fehler ZahlungStart")
                                    End If

                                    'LOGOFF
                                    Dim Json_Abmeldung As String = ""
                                    Select Case pAdminID
                                        Case eTSeUser.Administrator
                                            Json_Abmeldung = JsonConvert.SerializeObject(_JsonAdminLogOut)
                                        Case eTSeUser.TimeAdmin
                                            Json_Abmeldung = JsonConvert.SerializeObject(_JsonTimeAdminLogOut)
                                    End Select

                                    If Device_DeviceData(deviceID, Json_Abmeldung) = False Then
                                        MessageBox.Show("Fehler Abmeldung")
                                    End If

                                Else
                                    MessageBox.Show("Fehler Devicedata_2")
                                End If


                            End If

                        Else
                            MessageBox.Show("Fehler Devicedata_2")
                        End If

                        ' The device is closed whenever it was opened, however the challenge or
                        ' authentication went.
                        If Device_Close(deviceID) = False Then
                            MessageBox.Show("Fehler Close")
                        End If
                    Else
                        MessageBox.Show("Fehler open")
                    End If
                Else
                    MessageBox.Show("Fehler admin")
                End If
            Else
                MessageBox.Show("Fehler Anmeldung")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' Closes the socket on every path through the Try, including exceptions. The trace is
            ' then ended and saved below.
            Close()
        End Try

        CommandList_AddEnd()
        CommandList_Save()
        Dim Fehlermeldungen As String = Me.CurrentDeviceData
    End Sub

#End Region

    ''' <summary>
    ''' Same self-contained session as AblaufAnwendung, except that it skips Device_FirstAnmelden.
    ''' Once authenticated, it sends UpdateTime with the computer's clock instead of a transaction.
    ''' </summary>
    Public Sub UPDATETIME_Standalone(pAdminID As eTSeUser)
        SetTestdaten()

        Dim deviceID As String = "local_TSE"
        Dim openDevice As String = "type_storage"

        'Assamblierung nach Vorgabe_______________________________________

        'Connect
        Dim _JsonGetChallenge As New clsEpsonJson_GetChallenge
        With _JsonGetChallenge
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "GetChallenge"
            Select Case pAdminID
                Case eTSeUser.Administrator
                    .input.userId = TSE_UnitZeichen.administrator
                Case eTSeUser.TimeAdmin
                    .input.userId = TSE_UnitZeichen.clientId
            End Select
            .compress.required = False
            .compress.type = ""
        End With

        Dim Json_GetChallenge As String = JsonConvert.SerializeObject(_JsonGetChallenge)

        Dim _JsonAuthenticateTimeAdmin As New clsEpsonJson_AuthenticateUserForTimeAdmin
        With _JsonAuthenticateTimeAdmin
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "AuthenticateUserForTimeAdmin"
            .input.clientId = TSE_UnitZeichen.clientId
            .input.pin = TSE_UnitZeichen.timeAdminPin
            .compress.required = False
            .compress.type = ""
        End With

        Dim _JsonTimeAdminLogOut As New clsEpsonJson_LogOutForTimeAdmin
        With _JsonTimeAdminLogOut
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "LogOutForTimeAdmin"
            .input.clientId = TSE_UnitZeichen.clientId
            .compress.required = False
            .compress.type = ""
        End With

        Dim _JsonAuthenticateAdmin As New clsEpsonJson_AuthenticateUserForAdmin
        With _JsonAuthenticateAdmin
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "AuthenticateUserForAdmin"
            .input.userId = TSE_UnitZeichen.administrator
            .input.pin = TSE_UnitZeichen.adminPin
            .compress.required = False
            .compress.type = ""
        End With

        Dim _JsonAdminLogOut As New clsEpsonJson_LogOutForAdmin
        With _JsonAdminLogOut
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "LogOutForAdmin"
            .compress.required = False
            .compress.type = ""
        End With

        Dim _JsonUpdateTime As New clsEpsonJson_UpdateTime
        With _JsonUpdateTime
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "UpdateTime"
            .input.userId = TSE_UnitZeichen.clientId
            .input.useTimeSync = False
            .compress.required = False
            .compress.type = ""
        End With

        Dim _JsonStorageInfo As New clsEpsonJson_GetStorageInfo
        With _JsonStorageInfo
            .storage.vendor = "TSE1"
            .storage.type = "COMMON"
            .function = "GetStorageInfo"
            .compress.required = False
            .compress.type = ""
        End With

        CommandList_Clear()
        CommandList_AddBegin()

        Try

            If Start(AIP, APort) = False Then
                CommandList_Add("keine Verbindung aufgebaut")
                CommandList_AddEnd()
                CommandList_Save()
                Exit Sub
            End If


            'ALWAYS
            'Lizensierung
            If Device_AdminInfo() Then
                'OPEN
                If Device_OpenDevice(deviceID, openDevice) = True Then
                    'Connect
                    If Device_DeviceData(deviceID, Json_GetChallenge) = True Then
                        'Holen von CurrentDeviceData
                        Dim TimeAdminResponseGetChallenge As clsEpsonResponse_GetChallenge = JsonConvert.DeserializeObject(Of clsEpsonResponse_GetChallenge)(CurrentDeviceData)

                        'Anmeldung
                        'Anmeldung notwendig
                        If IsNothing(TimeAdminResponseGetChallenge) = False Then
                            Dim pass As String = TimeAdminResponseGetChallenge.output.challenge & TSE_UnitZeichen.secretKey
                            Dim hashpass As String = Me.Sha256(pass)
                            Dim AuthenticateUser As String = ""

                            'Anmeldung
                            Select Case pAdminID
                                Case eTSeUser.Administrator
                                    _JsonAuthenticateAdmin.input.hash = hashpass
                                    AuthenticateUser = JsonConvert.SerializeObject(_JsonAuthenticateAdmin)

                                Case eTSeUser.TimeAdmin
                                    _JsonAuthenticateTimeAdmin.input.hash = hashpass
                                    AuthenticateUser = JsonConvert.SerializeObject(_JsonAuthenticateTimeAdmin)

                            End Select

                            If Device_DeviceData(deviceID, AuthenticateUser) = True Then
                                'Update Time
                                Dim date1 As Date = Date.Now
                                ' T and Z are literal characters in this custom format, so local
                                ' time is sent with a Z suffix and no conversion to UTC: 14:05:09
                                ' local goes out as ...T14:05:09Z. The colons are replaced by the
                                ' current culture's time separator.
                                Dim datum As String = date1.ToString("yyyy-MM-ddTHH:mm:ssZ")

                                _JsonUpdateTime.input.newDateTime = datum
                                Dim Json_UpdateTime As String = JsonConvert.SerializeObject(_JsonUpdateTime)

                                If Device_DeviceData(deviceID, Json_UpdateTime) = True Then
                                    Dim deviceData As String = Me.CurrentDeviceData

                                Else
                                    MessageBox.Show("Fehler Update")
                                End If

                                'LOGOFF
                                Dim Json_Abmeldung As String = ""
                                Select Case pAdminID
                                    Case eTSeUser.Administrator
                                        Json_Abmeldung = JsonConvert.SerializeObject(_JsonAdminLogOut)
                                    Case eTSeUser.TimeAdmin
                                        Json_Abmeldung = JsonConvert.SerializeObject(_JsonTimeAdminLogOut)
                                End Select

                                If Device_DeviceData(deviceID, Json_Abmeldung) = False Then
                                    MessageBox.Show("Fehler Abmeldung")
                                End If

                            Else
                                MessageBox.Show("Fehler Devicedata_2")
                            End If


                        End If

                    Else
                        MessageBox.Show("Fehler Devicedata_2")
                    End If

                    If Device_Close(deviceID) = False Then
                        MessageBox.Show("Fehler Close")
                    End If
                Else
                    MessageBox.Show("Fehler open")
                End If
            Else
                MessageBox.Show("Fehler admin")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Close()
        End Try

        CommandList_AddEnd()
        CommandList_Save()
        Dim Fehlermeldungen As String = Me.CurrentDeviceData

    End Sub

    ''' <summary>
    ''' Opens a session that outlives the call: connect, admin_info, open device, challenge and
    ''' authentication, then return with socket and device still open. There is no Finally Close
    ''' here, and the trace is neither ended nor saved unless the connection fails. Transaction,
    ''' UpdateTime, SETUP and GetChallange then work on this session, and Disconnect ends it.
    ''' </summary>
    Public Sub Connect(pAdminID As eTSeUser)
        SetTestdaten()

        Dim deviceID As String = "local_TSE"
        Dim openDevice As String = "type_storage"

        'Assamblierung nach Vorgabe_______________________________________

        'Connect
        Dim _JsonGetChallenge As New clsEpsonJson_GetChallenge
        With _JsonGetChallenge
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "GetChallenge"
            Select Case pAdminID
                Case eTSeUser.Administrator
                    .input.userId = TSE_UnitZeichen.administrator
                Case eTSeUser.TimeAdmin
                    .input.userId = TSE_UnitZeichen.clientId
            End Select
            .compress.required = False
            .compress.type = ""
        End With

        Dim Json_GetChallenge As String = JsonConvert.SerializeObject(_JsonGetChallenge)

        Dim _JsonAuthenticateTimeAdmin As New clsEpsonJson_AuthenticateUserForTimeAdmin
        With _JsonAuthenticateTimeAdmin
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "AuthenticateUserForTimeAdmin"
            .input.clientId = TSE_UnitZeichen.clientId
            .input.pin = TSE_UnitZeichen.timeAdminPin
            .compress.required = False
            .compress.type = ""
        End With

        Dim _JsonTimeAdminLogOut As New clsEpsonJson_LogOutForTimeAdmin
        With _JsonTimeAdminLogOut
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "LogOutForTimeAdmin"
            .input.clientId = TSE_UnitZeichen.clientId
            .compress.required = False
            .compress.type = ""
        End With

        Dim _JsonAuthenticateAdmin As New clsEpsonJson_AuthenticateUserForAdmin
        With _JsonAuthenticateAdmin
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "AuthenticateUserForAdmin"
            .input.userId = TSE_UnitZeichen.administrator
            .input.pin = TSE_UnitZeichen.adminPin
            .compress.required = False
            .compress.type = ""
        End With

        Dim _JsonAdminLogOut As New clsEpsonJson_LogOutForAdmin
        With _JsonAdminLogOut
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "LogOutForAdmin"
            .compress.required = False
            .compress.type = ""
        End With

        CommandList_Clear()
        CommandList_AddBegin()

        Try
            If Start(AIP, APort) = False Then

                CommandList_Add("keine Verbindung aufgebaut")
                CommandList_AddEnd()
                CommandList_Save()
                Exit Sub
            End If


            'ALWAYS
            'Lizensierung
            If Device_AdminInfo() Then
                'OPEN
                If Device_OpenDevice(deviceID, openDevice) = True Then
                    'Connect
                    If Device_DeviceData(deviceID, Json_GetChallenge) = True Then
                        'Holen von CurrentDeviceData
                        Dim TimeAdminResponseGetChallenge As clsEpsonResponse_GetChallenge = JsonConvert.DeserializeObject(Of clsEpsonResponse_GetChallenge)(CurrentDeviceData)

                        'Anmeldung
                        'Anmeldung notwendig
                        If IsNothing(TimeAdminResponseGetChallenge) = False Then
                            Dim pass As String = TimeAdminResponseGetChallenge.output.challenge & TSE_UnitZeichen.secretKey
                            Dim hashpass As String = Me.Sha256(pass)
                            Dim AuthenticateUser As String = ""

                            'Anmeldung
                            Select Case pAdminID
                                Case eTSeUser.Administrator
                                    _JsonAuthenticateAdmin.input.hash = hashpass
                                    AuthenticateUser = JsonConvert.SerializeObject(_JsonAuthenticateAdmin)

                                Case eTSeUser.TimeAdmin
                                    _JsonAuthenticateTimeAdmin.input.hash = hashpass
                                    AuthenticateUser = JsonConvert.SerializeObject(_JsonAuthenticateTimeAdmin)

                            End Select

                            If Device_DeviceData(deviceID, AuthenticateUser) = True Then
                                Dim mdeviceData As String = Me.CurrentDeviceData

                            Else
                                MessageBox.Show("Fehler Devicedata_2")
                            End If


                        End If

                    Else
                        MessageBox.Show("Fehler Devicedata_2")
                    End If

                Else
                    MessageBox.Show("Fehler open")
                End If
            Else
                MessageBox.Show("Fehler admin")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Acts only on a live client: it sends the logoff for pAdminID, closes the device and the
    ''' socket, then ends and saves the trace collected since Connect. With no client at all it does
    ''' nothing; with a disconnected client it only shows a message.
    ''' </summary>
    Public Sub Disconnect(pAdminID As eTSeUser)
        If IsNothing(client) = False Then
            If client.Connected = True Then
                Dim deviceID As String = "local_TSE"

                Dim _JsonAuthenticateTimeAdmin As New clsEpsonJson_AuthenticateUserForTimeAdmin
                With _JsonAuthenticateTimeAdmin
                    .storage.vendor = "TSE1"
                    .storage.type = "TSE"
                    .function = "AuthenticateUserForTimeAdmin"
                    .input.clientId = TSE_UnitZeichen.clientId
                    .input.pin = TSE_UnitZeichen.timeAdminPin
                    .compress.required = False
                    .compress.type = ""
                End With

                Dim _JsonTimeAdminLogOut As New clsEpsonJson_LogOutForTimeAdmin
                With _JsonTimeAdminLogOut
                    .storage.vendor = "TSE1"
                    .storage.type = "TSE"
                    .function = "LogOutForTimeAdmin"
                    .input.clientId = TSE_UnitZeichen.clientId
                    .compress.required = False
                    .compress.type = ""
                End With

                Dim _JsonAuthenticateAdmin As New clsEpsonJson_AuthenticateUserForAdmin
                With _JsonAuthenticateAdmin
                    .storage.vendor = "TSE1"
                    .storage.type = "TSE"
                    .function = "AuthenticateUserForAdmin"
                    .input.userId = TSE_UnitZeichen.administrator
                    .input.pin = TSE_UnitZeichen.adminPin
                    .compress.required = False
                    .compress.type = ""
                End With

                Dim _JsonAdminLogOut As New clsEpsonJson_LogOutForAdmin
                With _JsonAdminLogOut
                    .storage.vendor = "TSE1"
                    .storage.type = "TSE"
                    .function = "LogOutForAdmin"
                    .compress.required = False
                    .compress.type = ""
                End With

                Try
                    Dim Json_Abmeldung As String = ""
                    Select Case pAdminID
                        Case eTSeUser.Administrator
                            Json_Abmeldung = JsonConvert.SerializeObject(_JsonAdminLogOut)
                        Case eTSeUser.TimeAdmin
                            Json_Abmeldung = JsonConvert.SerializeObject(_JsonTimeAdminLogOut)
                    End Select

                    If Device_DeviceData(deviceID, Json_Abmeldung) = True Then
                        Dim mFehlermeldungen As String = Me.CurrentDeviceData

                    Else
                        MessageBox.Show("Fehler Abmeldung")
                    End If

                    If Device_Close(deviceID) = False Then
                        MessageBox.Show("Fehler Close")
                    End If

                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    Close()
                End Try


                CommandList_AddEnd()
                CommandList_Save()
            Else
                MessageBox.Show("Keine Verbindung")
            End If
        End If


    End Sub

    ''' <summary>
    ''' Sends one Start, Update or Finish request over the session opened by Connect. It neither
    ''' authenticates nor logs off, so it depends on Connect having authenticated. A successful
    ''' reply updates the Response_ properties; anything else leaves the previous transaction's
    ''' values.
    ''' </summary>
    Public Sub Transaction(pProcessInformationen As String, pTransactionNumber As String,
           pTransaction As eTseTransaction)

        Dim deviceID As String = "local_TSE"

        'Assamblierung nach Vorgabe_______________________________________

        Dim _JsonTransactionsStart As New clsEpsonJson_TransactionsStart
        Dim _JsonTransactionsUpdate As New clsEpsonJson_TransactionsUpdate
        Dim _JsonTransactionsFinish As New clsEpsonJson_TransactionsFinish

        If pTransaction = eTseTransaction.Start Then
            With _JsonTransactionsStart
                .storage.vendor = "TSE1"
                .storage.type = "TSE"
                .function = "StartTransaction"
                .input.clientId = TSE_UnitZeichen.clientId
                .input.processType = "Start"
                .compress.required = False
                .compress.type = ""
            End With
        ElseIf pTransaction = eTseTransaction.Update Then
            With _JsonTransactionsUpdate
                .storage.vendor = "TSE1"
                .storage.type = "TSE"
                .function = "UpdateTransaction"
                .input.processType = "Update"
                .input.clientId = TSE_UnitZeichen.clientId
                .input.transactionNumber = CInt(pTransactionNumber)
                .compress.required = False
                .compress.type = ""
            End With
        Else
            With _JsonTransactionsFinish
                .storage.vendor = "TSE1"
                .storage.type = "TSE"
                .function = "FinishTransaction"
                .input.processType = "Finish"
                .input.clientId = TSE_UnitZeichen.clientId
                .input.transactionNumber = CInt(pTransactionNumber)
                .compress.required = False
                .compress.type = ""
            End With
        End If


        'Start Transaktion__________________________________________________

        Try

            ' mVerbindung is cleared so VerbindungTSE reports the session as gone.
            If client.Connected = False Then
                MessageBox.Show("Anmeldung notwendig")
                mVerbindung = False
                Exit Sub
            End If

            'Transaktion Starten
            Dim ZumsignierendeText As String = pProcessInformationen '"Prozess wird erstellt und dient dem signieren"
            Dim hashtext As String = Me.Sha256(ZumsignierendeText)

            Dim Json_Transaktion As String = ""
            Select Case pTransaction
                Case eTseTransaction.Start
                    _JsonTransactionsStart.input.processData = hashtext
                    Json_Transaktion = JsonConvert.SerializeObject(_JsonTransactionsStart)
                Case eTseTransaction.Update
                    _JsonTransactionsUpdate.input.processData = hashtext
                    Json_Transaktion = JsonConvert.SerializeObject(_JsonTransactionsUpdate)
                Case eTseTransaction.Finish
                    _JsonTransactionsFinish.input.processData = hashtext
                    Json_Transaktion = JsonConvert.SerializeObject(_JsonTransactionsFinish)
            End Select
            Dim transDate As String = ""
            Dim transSerialNumber As String = ""
            Dim transSignatur As String = ""
            Dim transCounter As String = ""
            Dim transNumber As Integer = 0

            If Device_DeviceData(deviceID, Json_Transaktion) = True Then
                Dim TimeAdminResponseTransaction As clsEpsonResponse_Transactions = JsonConvert.DeserializeObject(Of clsEpsonResponse_Transactions)(CurrentDeviceData)

                If IsNothing(TimeAdminResponseTransaction) = False Then
                    transDate = TimeAdminResponseTransaction.output.logTime
                    transSerialNumber = TimeAdminResponseTransaction.output.serialNumber
                    transSignatur = TimeAdminResponseTransaction.output.signature
                    transCounter = TimeAdminResponseTransaction.output.signatureCounter
                    transNumber = CInt(TimeAdminResponseTransaction.output.transactionNumber)
                    mResponse_TransactionNumber = transNumber.ToString
                    mResponse_TranscationCounter = transCounter
                    mResponse_SerialNumber = transSerialNumber
                    mResponse_Date = transDate
                    mResponse_Caption = ""
                    mResponse_Signatur = transSignatur
                    mResponse_Status = 0
                    mResponse_ZweitBeleg = 0
                End If

            Else
                MessageBox.Show("Fehler ZahlungStart")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Sends UpdateTime over the session opened by Connect. The request always uses clientId as
    ''' userId, whatever pAdminID is.
    ''' </summary>
    Public Sub UpdateTime(pAdminID As eTSeUser)
        Dim deviceID As String = "local_TSE"

        'Assamblierung nach Vorgabe_______________________________________

        Dim _JsonUpdateTime As New clsEpsonJson_UpdateTime
        With _JsonUpdateTime
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .function = "UpdateTime"
            .input.userId = TSE_UnitZeichen.clientId
            .input.useTimeSync = False
            .compress.required = False
            .compress.type = ""
        End With


        Try

            If client.Connected = False Then
                MessageBox.Show("Anmeldung notwendig")
                mVerbindung = False
                Exit Sub
            End If

            'Update Time
            Dim datum As String = Date.Now.ToString("yyyy-MM-ddTHH:mm:ssZ")

            ' Same format as in UPDATETIME_Standalone: local time with a literal Z suffix.
            _JsonUpdateTime.input.newDateTime = datum

            Dim Json_UpdateTime As String = JsonConvert.SerializeObject(_JsonUpdateTime)

            If Device_DeviceData(deviceID, Json_UpdateTime) = True Then
                Dim deviceData As String = Me.CurrentDeviceData

            Else
                MessageBox.Show("Fehler Update")

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Sends SetUp with the given PUK and PINs over the session opened by Connect. It returns True
    ''' only when the device answered SUCCESS; a non-success code, timeout, exception or missing
    ''' connection returns False. The function name comes from the constructor, since it is not set
    ''' here.
    ''' </summary>
    Public Function SETUP(pPuk As String, pAdminPin As String, pTimeAdminPin As String) As Boolean
        Dim mFehlerAufgetreten As Boolean = False
        Dim deviceID As String = "local_TSE"

        'Assamblierung nach Vorgabe_______________________________________

        Dim _JsonSetup As New clsEpsonJson_SetUp
        With _JsonSetup
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .input.puk = pPuk
            .input.adminPin = pAdminPin
            .input.timeAdminPin = pTimeAdminPin
            .compress.required = False
            .compress.type = ""
        End With


        Try

            If client.Connected = False Then
                MessageBox.Show("Anmeldung notwendig")
                mVerbindung = False
                Return False
            End If

            Dim Json_Setup As String = JsonConvert.SerializeObject(_JsonSetup)

            If Device_DeviceData(deviceID, Json_Setup) = True Then
                Dim deviceData As String = Me.CurrentDeviceData
                mFehlerAufgetreten = True
            Else
                MessageBox.Show("Fehler Update")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        Return mFehlerAufgetreten
    End Function

    ''' <summary>
    ''' Requests a challenge for pUserID and returns the Base64 SHA-256 of challenge plus secret
    ''' key, the same value the authentication requests carry in hash. When not connected, when the
    ''' exchange fails or when the reply does not deserialize, it returns Nothing, the default of a
    ''' String function.
    ''' </summary>
    Public Function GetChallange(pUserID As String) As String
        Dim deviceID As String = "local_TSE"

        'Assamblierung nach Vorgabe_______________________________________

        Dim _JsonGetChallange As New clsEpsonJson_GetChallenge
        With _JsonGetChallange
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .input.userId = pUserID
            .compress.required = False
            .compress.type = ""
        End With


        Try

            If client.Connected = False Then
                MessageBox.Show("Anmeldung notwendig")
                mVerbindung = False
                Exit Function
            End If

            Dim json_GetChallenge As String = JsonConvert.SerializeObject(_JsonGetChallange)

            If Device_DeviceData(deviceID, json_GetChallenge) = True Then
                Dim TimeAdminResponseGetChallenge As clsEpsonResponse_GetChallenge = JsonConvert.DeserializeObject(Of clsEpsonResponse_GetChallenge)(CurrentDeviceData)

                'Anmeldung
                'Anmeldung notwendig
                If IsNothing(TimeAdminResponseGetChallenge) = False Then
                    Dim pass As String = TimeAdminResponseGetChallenge.output.challenge & TSE_UnitZeichen.secretKey
                    ' Assigning to the function name sets the return value without leaving the
                    ' function.
                    GetChallange = Me.Sha256(pass)
                End If
            Else
                MessageBox.Show("Fehler Update")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Function

    Public Function GetChallange22(pUserID As String) As String

        'Assamblierung nach Vorgabe_______________________________________

        Dim _JsonGetChallange As New clsEpsonJson_GetChallenge
        With _JsonGetChallange
            .storage.vendor = "TSE1"
            .storage.type = "TSE"
            .input.userId = pUserID
            .compress.required = False
            .compress.type = ""
        End With


        Try

            If client.Connected = False Then
                MessageBox.Show("Anmeldung notwendig")
                mVerbindung = False
                Exit Function
            End If

            Dim json_GetChallenge As String = JsonConvert.SerializeObject(_JsonGetChallange)

            Dim TimeAdminResponseGetChallenge As clsEpsonResponse_GetChallenge = JsonConvert.DeserializeObject(Of clsEpsonResponse_GetChallenge)(CurrentDeviceData)

            'Anmeldung
            'Anmeldung notwendig
            If IsNothing(TimeAdminResponseGetChallenge) = False Then
                Dim pass As String = TimeAdminResponseGetChallenge.output.challenge & TSE_UnitZeichen.secretKey
                Dim hashpass As String = Me.Sha256(pass)

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Function

    'Devicezugriffe
    Private Function Device_FirstAnmelden() As Boolean
        Dim functionReturnValue As Boolean = False


        'SET first ANMELDUNG (n)
        Dim Fehlermeldungen As String = ""
        Dim DeviceData As String = ""

        Return True
    End Function

    ''' <summary>
    ''' Sends an admin_info frame and accepts the reply when the root's code element reads OK in any
    ''' letter case. A timeout returns False with ErrorMeldungen left empty; a non-OK code is stored
    ''' there.
    ''' </summary>
    Private Function Device_AdminInfo() As Boolean
        Dim functionReturnValue As Boolean = False

        'Open LOCAL TSE
        Dim resultContent As String = ""
        Dim Fehlermeldungen As String = ""
        Try
            Dim XMLOpen As String = GetXML_Admin_info()
            If Write(XMLOpen) = True Then
                resultContent = GetStreamResult()
                If resultContent <> mTimeOutCommand Then
                    '-> Antwort der TSE
                    resultContent = resultContent.Replace(vbNullChar, "")

                    'get result von TSE
                    Dim result As String = GetXML_Element(resultContent, "", "code")

                    If result.ToUpper = "OK" Then
                        functionReturnValue = True
                    Else
                        'Fehlermeldung erstellen
                        'DAtenstatus auswerten
                        Fehlermeldungen = result
                    End If
                End If
            Else
                functionReturnValue = False

            End If
        Catch ex As Exception
            Fehlermeldungen = ex.Message
        End Try

        Me.ErrorMeldungen = Fehlermeldungen

        Return functionReturnValue
    End Function

    ''' <summary>
    ''' Same exchange pattern as Device_AdminInfo, using an open_device frame. Every session routine
    ''' calls this before sending device_data for the same id.
    ''' </summary>
    Private Function Device_OpenDevice(pDeviceID As String, pOpenDevice As String) As Boolean
        Dim functionReturnValue As Boolean = False


        'Open LOCAL TSE
        Dim resultContent As String = ""
        Dim Fehlermeldungen As String = ""
        Try
            Dim XMLOpen As String = GetXML_Open_Device(pDeviceID, pOpenDevice)
            If Write(XMLOpen) = True Then
                resultContent = GetStreamResult()
                If resultContent <> mTimeOutCommand Then
                    '-> Antwort der TSE
                    resultContent = resultContent.Replace(vbNullChar, "")

                    'get result von TSE
                    Dim result As String = GetXML_Element(resultContent, "", "code")

                    If result.ToUpper = "OK" Then
                        functionReturnValue = True
                    Else
                        'Fehlermeldung erstellen
                        'DAtenstatus auswerten
                        Fehlermeldungen = result
                    End If
                Else
                    functionReturnValue = False

                End If
            End If
        Catch ex As Exception
            Fehlermeldungen = ex.Message
        End Try

        Me.ErrorMeldungen = Fehlermeldungen

        Return functionReturnValue
    End Function

    ''' <summary>
    ''' Wraps the JSON in a device_data frame and expects a reply whose code sits inside the data
    ''' element and reads SUCCESS rather than OK. Only then is data/resultdata passed to
    ''' Set_DeviceData, which is what readers of CurrentDeviceData rely on.
    ''' </summary>
    Private Function Device_DeviceData(pDeviceID As String, pJsonContent As String) As Boolean
        Dim functionReturnValue As Boolean = False

        'Open LOCAL TSE
        Dim resultContent As String = ""
        Dim Fehlermeldungen As String = ""

        Try
            Dim XMLOpen As String = GetXMLDeviceData(pDeviceID, pJsonContent)
            If Write(XMLOpen) = True Then
                resultContent = GetStreamResult()
                ' NULs are removed before the timeout comparison. The marker contains none, so the
                ' outcome matches the other Device_ functions.
                resultContent = resultContent.Replace(vbNullChar, "")

                If resultContent <> mTimeOutCommand Then
                    '-> Antwort der TSE

                    'get result von TSE
                    Dim result As String = GetXML_Element(resultContent, "data", "code")

                    If result.ToUpper = "SUCCESS" Then
                        Dim DeviceData As String = GetXML_Element(resultContent, "data", "resultdata")
                        Set_DeviceData(DeviceData)
                        functionReturnValue = True
                    Else
                        'Fehlermeldung erstellen
                        'DAtenstatus auswerten
                        Fehlermeldungen = result
                    End If
                Else
                    functionReturnValue = False

                End If
            Else
                functionReturnValue = False

            End If
        Catch ex As Exception
            Fehlermeldungen = ex.Message
        End Try

        Me.ErrorMeldungen = Fehlermeldungen

        Return functionReturnValue
    End Function

    ''' <summary>
    ''' Sends close_device for the id and, like admin_info and open_device, expects code OK directly
    ''' under the root.
    ''' </summary>
    Private Function Device_Close(pDeviceID As String) As Boolean
        Dim functionReturnValue As Boolean = False

        'Open LOCAL TSE
        Dim resultContent As String = ""
        Dim Fehlermeldungen As String = ""
        Try
            Dim XMLOpen As String = GetXMLClose(pDeviceID)
            If Write(XMLOpen) = True Then
                resultContent = GetStreamResult()
                If resultContent <> mTimeOutCommand Then
                    '-> Antwort der TSE
                    resultContent = resultContent.Replace(vbNullChar, "")

                    'get result von TSE
                    Dim result As String = GetXML_Element(resultContent, "", "code")

                    If result.ToUpper = "OK" Then
                        functionReturnValue = True
                    Else
                        'Fehlermeldung erstellen
                        'DAtenstatus auswerten
                        Fehlermeldungen = result
                    End If
                Else
                    functionReturnValue = False

                End If
            Else
                functionReturnValue = False

            End If
        Catch ex As Exception
            Fehlermeldungen = ex.Message
        End Try

        Me.ErrorMeldungen = Fehlermeldungen

        Return functionReturnValue
    End Function

    Private Function XMLBonusChar() As String

        ' Terminator appended to every outgoing frame.
        Return vbNullChar
    End Function

    Private Function GetXML_FirstAnmeldung() As String
        'Xelement erstellen
        Return "n" & XMLBonusChar()
    End Function

    Private Function GetXML_Admin_info() As String
        'Xelement erstellen
        Dim xRoot As New XElement("admin_info")

        ' Adding an empty string makes the element serialize as <admin_info></admin_info> rather
        ' than the self-closing <admin_info />.
        xRoot.Add("")

        Return xRoot.ToString & XMLBonusChar()
    End Function

    Private Function GetXML_Open_Device(pDeviceID As String, pType As String) As String
        'Xelement erstellen
        Dim xRoot As New XElement("open_device")

        ' Placeholders are replaced in the formatted string, so id and type go in verbatim,
        ' without XML escaping. With "local_TSE" and "type_storage" the frame is an indented
        ' open_device element holding device_id local_TSE and a data element with type
        ' type_storage and buffer true.
        xRoot.Add(New XElement("device_id", "####"))

        Dim xData As New XElement("data")
        With xData
            .Add(New XElement("type", "/****/"))
            .Add(New XElement("buffer", "true"))
        End With
        xRoot.Add(xData)

        Return xRoot.ToString.Replace("####", pDeviceID).Replace("/****/", pType) & XMLBonusChar()
    End Function

    Private Function GetXMLDeviceData(pDeviceId As String, pJsonContent As String) As String
        'Xelement erstellen
        Dim xRoot As New XElement("device_data")

        ' The device id placeholder is replaced before the JSON is inserted, so the inserted JSON
        ' is never scanned for /++++/.
        xRoot.Add(New XElement("device_id", "/++++/"))

        Dim xData As New XElement("data")
        With xData
            .Add(New XElement("type", "operate"))
            ' Same value as the socket read timeout in Start, but the two are set independently.
            .Add(New XElement("timeout", "10000"))
            .Add(New XElement("requestdata", "####"))
        End With
        xRoot.Add(xData)

        ' The JSON is inserted after ToString with WebUtility.HtmlEncode, not as XElement content,
        ' so its quotes become &quot;. XElement text would leave them as plain quotes. MaskSecrets
        ' depends on this encoded form, so a change to the escaping here needs a matching change
        ' to its pattern.
        Return xRoot.ToString.Replace("/++++/", pDeviceId).Replace("####",
            System.Net.WebUtility.HtmlEncode(pJsonContent)) & XMLBonusChar()
    End Function

    ''' <summary>
    ''' Builds a reconnect frame with old and new client ids and a received id inside data. All
    ''' three are inserted verbatim after formatting.
    ''' </summary>
    Private Function GetXML_ReconnectAnswer(pOldID As String, pNewID As String, pReceived_id As String) As String
        'Xelement erstellen
        Dim xRoot As New XElement("reconnect")

        Dim xData As New XElement("data")
        With xData
            .Add(New XElement("old_client_id", "/++++/"))
            .Add(New XElement("new_client_id", "/----/"))
            .Add(New XElement("received_id", "####"))
        End With
        xRoot.Add(xData)

        Return xRoot.ToString.Replace("/++++/", pOldID).Replace("/----/", pNewID).Replace("####",
            pReceived_id) & XMLBonusChar()
    End Function

    Private Function GetXMLClose(pDeviceID As String) As String
        'Xelement erstellen
        Dim xRoot As New XElement("close_device")

        xRoot.Add(New XElement("device_id", "####"))

        Return xRoot.ToString.Replace("####", pDeviceID) & XMLBonusChar()
    End Function

    ''' <summary>
    ''' These return the values of the last transaction reply that deserialized, and Nothing before
    ''' the first one.
    ''' </summary>
    Public ReadOnly Property Response_TransactionNubmer As String
        Get
            Return mResponse_TransactionNumber
        End Get
    End Property

    Public ReadOnly Property Response_TransactionCounter As String
        Get
            Return mResponse_TranscationCounter
        End Get
    End Property

    Public ReadOnly Property Response_SerialNumber As String
        Get
            Return mResponse_SerialNumber
        End Get
    End Property


    Public ReadOnly Property Response_Date As String
        Get
            Return mResponse_Date
        End Get
    End Property
    Public ReadOnly Property Response_Caption As String
        Get
            Return mResponse_Caption
        End Get
    End Property

    ''' <summary>
    ''' The only writable response value, so a caller can replace the signature; the next successful
    ''' transaction overwrites it again.
    ''' </summary>
    Public Property Response_Signatur As String
        Get
            Return mResponse_Signatur
        End Get
        Set(value As String)
            mResponse_Signatur = value
        End Set
    End Property
    Public ReadOnly Property Response_Status As Integer
        Get
            Return mResponse_Status
        End Get
    End Property

    Public ReadOnly Property Response_ZweitBeleg As Integer
        Get
            Return mResponse_ZweitBeleg
        End Get
    End Property


    ''' <summary>
    ''' Address and port of the last Start call.
    ''' </summary>
    Private mIPAdresse As String = ""
    Private mPort As Integer = 0
    ''' <summary>
    ''' Session flag behind VerbindungTSE. Start sets it, while Close and the public routines that
    ''' find the client disconnected clear it.
    ''' </summary>
    Private mVerbindung As Boolean = False
    Private mErrorText As String = ""
    ''' <summary>
    ''' Error number of the last socket step: 99 for connect, 98 for missing client or stream in
    ''' Write, 97 for a send error, 96 for a read error. Write and Read reset it to 0 at their
    ''' start.
    ''' </summary>
    Private mErrorNr As Integer = 0

    ''' <summary>
    ''' Always creates a new TcpClient, connects, sets the read timeout and then waits for one Read.
    ''' The result is True when that read returns non-empty text; a connect exception returns False
    ''' with mErrorNr 99. Every session routine calls this before its first frame.
    ''' </summary>
    Private Function Start(IpAdresse As String, Port As Integer) As Boolean
        client = New TcpClient()
        mIPAdresse = IpAdresse
        mPort = Port

        ' TCP ojekt erstellen
        Try

            If client.Connected = False Then
                client.Connect(IpAdresse, Port)
            End If

            'Stream aufbauen
            If client.Connected = True Then
                netstream = client.GetStream()
                ' ReadTimeout is in milliseconds, so 10000 means a read gives up after 10 seconds.
                ' That is what makes Read return the timeout marker.
                netstream.ReadTimeout = 10000
            Else
                mVerbindung = False
            End If

            If Read() <> "" Then
                mVerbindung = True
            End If

        Catch ex As Exception
            mErrorNr = 99
            mErrorText = ex.Message
            mVerbindung = False
        End Try

        Return mVerbindung
    End Function

    ''' <summary>
    ''' Closes the client, which also ends its stream, and clears the session flag. It is called
    ''' from the Finally blocks of the self-contained routines and from Disconnect.
    ''' </summary>
    Private Sub Close()
        client.Close()
        mVerbindung = False
    End Sub

    ''' <summary>
    ''' The frame is added to the trace before it is sent, so a frame that fails to send still
    ''' appears. Flush runs before the Nothing check, so Write needs a stream from Start. The text
    ''' is sent as UTF-8 in a single write call.
    ''' </summary>
    Private Function Write(ByVal Befehl As String) As Boolean
        Write = True
        mErrorNr = 0

        netstream.Flush()

        CommandList_AddSend(Befehl)

        Try
            If Not IsNothing(client) And Not IsNothing(netstream) Then
                'Input ausgabe erstellen
                Dim bytBefehl() As Byte = TextStringToByteArray(Befehl)

                'Input Ausgabe senden
                netstream.Write(bytBefehl, 0, bytBefehl.Length)

            Else
                mErrorNr = 98
                mErrorText = "Fehler beim Terminal"
                Write = False
            End If

        Catch ex As Exception
            mErrorNr = 97
            mErrorText = ex.Message
            Write = False
            MessageBox.Show(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Does a single stream read into a buffer of ReceiveBufferSize + 1 bytes, since a VB array
    ''' bound is the last index. It then decodes the whole buffer, ignoring the byte count the read
    ''' returns. A 120-byte reply therefore comes back as its text followed by NUL characters for
    ''' the untouched bytes, which is why callers strip vbNullChar.
    ''' </summary>
    Private Function Read() As String
        'TCPclient und Stream vorhanden?
        Read = ""
        mErrorNr = 0
        mAntwort = ""

        'TCP Abfragen
        Try
            Dim bytEmpfang(client.ReceiveBufferSize) As Byte

            netstream.Read(bytEmpfang, 0, client.ReceiveBufferSize)

            'String extrahiren, Prozess holen und darauf reagieren

            Read = ByteArrayToTextString(bytEmpfang)

            If Read.Length > 0 Then
                mAntwort = Read

                CommandList_AddReceive(mAntwort)
            End If

        Catch ex As Exception
            ' On any read error, including the timeout, the message is shown and logged, and Read
            ' returns the timeout marker, which ends the wait loop in GetStreamResult.
            mErrorNr = 96
            mErrorText = ex.Message
            mAntwort = mTimeOutCommand
            MessageBox.Show(ex.Message)
            CommandList_AddReceive(ex.Message)
        End Try


        'Return
        alleAntworten = mAntwort
        Return mAntwort
    End Function

    ''' <summary>
    ''' ReadTimeout takes milliseconds and the argument is passed through unchanged, so
    ''' Set_Timeout(10) sets 10 ms, not 10 seconds.
    ''' </summary>
    Private Sub Set_Timeout(pSekunden As Integer)
        If IsNothing(netstream) = False Then
            netstream.ReadTimeout = pSekunden
        End If
    End Sub


    Private Function TextStringToByteArray(ByVal pText As String) As Byte()
        ' With UTF-8, characters outside ASCII take several bytes; "ä", for example, becomes 2.
        Return Encoding.UTF8.GetBytes(pText)

        'Zur Info: Encoding.Default is ANSI and that is the default encoding for text files. 
        'So Default.GetString works well on text files created by Notepad, text editors or a StreamWriter (without bothering to specify the encoding).

        'Encoding.UTF8.GetBytes works well on text saved in UTF8 format by text editors such as VS.
    End Function

    Private Function ByteArrayToTextString(ByRef Barr() As Byte) As String
        ' Encoding.Default is the platform's default encoding, not necessarily the UTF-8 that
        ' Write uses; the two agree on ASCII text.
        Return Encoding.Default.GetString(Barr)
    End Function

    ''' <summary>
    ''' Reports mVerbindung as left by Start, Close and the connection checks.
    ''' </summary>
    Public ReadOnly Property VerbindungTSE As Boolean
        Get
            Return mVerbindung
        End Get
    End Property

End Class
