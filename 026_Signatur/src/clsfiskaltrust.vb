' Turns a bill stored in the point-of-sale database into a fiskaltrust ReceiptRequest, sends it to
' the signing service over a WCF channel, and exposes the resulting signature, caption,
' information and status through read-only properties. SearchBill drives the flow: it checks the
' connection with an Echo call, reads the bill header, then either builds a special zero receipt
' or fills charge and pay items from the item and payment tables, and SendRequest signs and
' evaluates the response. The response state and signatures are written back to the database's
' Status and Message tables, so an outage stays recorded across calls. Results for each call live
' in instance fields that SearchBill partly resets, and most setters write only into an empty
' field, so the first value set during a search is the one kept. Case numbers are built as sixteen
' hex digits, a four-digit country prefix followed by twelve digits, and then parsed as Int64.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports fiskaltrust.ifPOS.v0

    ''' <summary>Anpassung an fiskaltrust</summary>

Public Class clsfiskaltrust

    ''' <summary>
    ''' Channel to the signing service, created lazily by Verbindungstest through SetConnection and
    ''' then reused for every Echo and Sign call on this instance.
    ''' </summary>
    Private proxy As IPOS
    ''' <summary>
    ''' Filled by LoadConfig from the trimmed Ipadresse column; its scheme prefix decides which
    ''' binding SetConnection builds.
    ''' </summary>
    Private url As String = "" 'set your URL here
    Private cashboxid As String = ""
    Private accesstoken As String = ""
    Private query As String = ""
    ''' <summary>
    ''' Replaced by the bill's workstation ID in SearchBill and sent as cbTerminalID.
    ''' </summary>
    Private terminalid As String = "0"
    Private ip As String = ""
    Private port As String = ""
    Private anbindung As String = "0"
    ''' <summary>
    ''' Request of the current search; SearchBill and CreateNullBelegTrust replace it with a new
    ''' instance, so values from an earlier bill never carry over.
    ''' </summary>
    Private reqdata As New ReceiptRequest
    ''' <summary>
    ''' Set by SendRequest from the Sign call and cleared at the start of SearchBill;
    ''' ResponseReceive reports whether it is set.
    ''' </summary>
    Private resdata As ReceiptResponse
    Private liPayment As List(Of PayItem)
    Private liItem As List(Of ChargeItem)
    ''' <summary>
    ''' Payment types loaded once in the constructor; ValidPayment looks names up here to decide
    ''' whether aConto items are signed.
    ''' </summary>
    Private liValidPayments As List(Of clsPayments)
    ''' <summary>
    ''' Kept so SaveNachricht can link stored signature messages to the request's ID.
    ''' </summary>
    Private billanfrage As Anfragen
    ''' <summary>
    ''' Written into Caption and Signature whenever the service cannot be reached or signing fails,
    ''' so the printed receipt shows the outage.
    ''' </summary>
    Public Const cAusfallSicherheitseinrichtung As String = "Sicherheitseinrichtung ausgefallen"

    Private mException As String = ""
    Private mHeader As String
    Private mSignature As String = ""
    Private mInformation As String = ""
    Private mCaption As String = ""
    Private mMessage As String = ""
    ''' <summary>
    ''' Holds an eBelegart value; SearchBill resets it to 0 (NormalerBeleg) and CreateNullBeleg sets
    ''' the kind of special receipt.
    ''' </summary>
    Private mBelegArt As Integer = 0
    ''' <summary>
    ''' Last value passed to SetStatus; the database copy in the Status table is what
    ''' GetPreviousStatus reads.
    ''' </summary>
    Private mStatus As Integer = 0

    Public Enum eBelegart
        NormalerBeleg
        Nullbeleg
        StartBeleg
        EndBeleg
        Monatsbeleg
        Jahresbeleg
        SammelBeleg
    End Enum

    Public Enum eFiskalAnbindung
        Lokal
        Web
    End Enum

    Public Enum eFiskalJournal
        StatusInfo
        ActionJournal
        ReceiptJournal
        QueueItemJournal
    End Enum

    Public Enum eFiskalJournalLaender
        StatusInfo
        Export
        Nothing_
    End Enum
    ''' <summary>
    ''' The first five values match the numbers CreateNullBeleg passes to CreateHex; 262144 is
    ''' 0x40000, the digit 4 that SetReceiptCase places for a cancellation.
    ''' </summary>
    Public Enum eFistkalNullBeleg
        Nullbeleg = 2
        StartBeleg = 3
        EndBeleg = 4
        Monatsbeleg = 5
        Jahresbeleg = 6
        Stornobeleg = 262144
    End Enum

    ''' <summary>
    ''' Values 0 to 8 match the Zahlartgruppe column read in LoadPayments, CreateProcessTrust and
    ''' GetPayItemCase.
    ''' </summary>
    Public Enum eZahlArtGruppen
        Bar = 0
        Kreditkarte
        Debitor
        Scheck
        Gutschein
        Hotel
        Training
        Paypal
        Depo
    End Enum

    ''' <summary>
    ''' Values are compared with the Buchart column; Gutschrift is pinned to 2 so 1 is unused, and
    ''' Schwund jumps to 10, giving ServicePauschale 11 and Bonuscoupon 12.
    ''' </summary>
    Public Enum eBuchArten

        Artikel
        Gutschrift = 2
        Auslage
        Tip
        aConto
        Gutschein
        GutscheinAusstellen
        Lotto
        Schwund = 10
        ServicePauschale
        Bonuscoupon
        FleuropGutschein
        FleuropGutscheinAusstellen
    End Enum

    ''' <summary>
    ''' The database configuration and the payment list must be loaded before SearchBill, because
    ''' ValidPayment and the connection both read them.
    ''' </summary>
    Friend Sub New()
        LoadConfig()
        LoadPayments()
    End Sub

    ''' <summary>
    ''' Every row of Fiskal is read in turn, so with several rows the last one supplies the address
    ''' and cashbox ID.
    ''' </summary>
    Private Sub LoadConfig()

        Dim pStatement As String = ""
        pStatement = "SELECT Ipadresse,CASHBOXID FROM Fiskal"
        pp.ConDB.ReaderRead(pStatement)

        Do While pp.ConDB.Read
            ip = pp.ConDB.GetString(0)
            cashboxid = pp.ConDB.GetString(1)
        Loop
        pp.ConDB.ReaderClos()

        url = ip.Trim

    End Sub

    ''' <summary>
    ''' Only http and https addresses get a BasicHttpBinding, with transport security for https and
    ''' a 16 MiB (16,777,216 bytes) receive limit; creation errors are kept in mException rather
    ''' than thrown, and proxy then stays Nothing.
    ''' </summary>
    Private Sub SetConnection()

        ' Mono's HTTP client, called synchronously on the window's thread, waits for work that it
        ' posts to this thread's synchronization context and hangs until the call times out. The
        ' program uses that context nowhere, so the service is called without it.
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        Dim binding As Binding


        Dim maxBytes As Integer = 1024 * 1024 * 16

        Dim endpoint As EndpointAddress
        Dim factory As ChannelFactory(Of IPOS)

        If url.StartsWith("http://") Or url.StartsWith("https://") Then
            Dim bHTTP = New BasicHttpBinding(If(url.StartsWith("https://"), BasicHttpSecurityMode.Transport, BasicHttpSecurityMode.None))
            bHTTP.MaxReceivedMessageSize = maxBytes
            binding = bHTTP
        ElseIf url.StartsWith("net.pipe://") Then

        ElseIf url.StartsWith("net.tcp://") Then

        End If

        Try
            endpoint = New EndpointAddress(url)
            factory = New ChannelFactory(Of IPOS)(binding, endpoint)
            proxy = factory.CreateChannel()
            mException = ""

        Catch ex As System.Exception
            mException = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds liValidPayments from the active payment types; Debitor, Hotel and Training are
    ''' marked not valid, while Bar, Kreditkarte, Scheck, Gutschein, Paypal and any group not listed
    ''' (such as Depo) keep the default True.
    ''' </summary>
    Private Sub LoadPayments()

        If IsNothing(liValidPayments) Then
            liValidPayments = New List(Of clsPayments)()
        End If
        'Loading attached Payments
        liValidPayments.Clear()
        Dim pPayment As clsPayments
        Dim pStatement As String = pp.ConDB.ImplantSQL("Select Zahlartid, Zahlartgruppe from Zahlarten Where Inaktiv={!}", False)
        pp.ConDB.ReaderRead(pStatement)
        Do While pp.ConDB.Read
            pPayment = New clsPayments()
            With pPayment
                .Name = pp.ConDB.GetString(0)
                Dim pbool As Boolean = True
                Select Case pp.ConDB.GetInt(1)
                    Case eZahlArtGruppen.Bar
                        pbool = True
                    Case eZahlArtGruppen.Kreditkarte
                        pbool = True
                    Case eZahlArtGruppen.Debitor
                        pbool = False
                    Case eZahlArtGruppen.Scheck
                        pbool = True
                    Case eZahlArtGruppen.Gutschein
                        pbool = True
                    Case eZahlArtGruppen.Hotel
                        pbool = False
                    Case eZahlArtGruppen.Training
                        pbool = False
                    Case eZahlArtGruppen.Paypal
                        pbool = True
                End Select
                .Valid = pbool
            End With
            liValidPayments.Add(pPayment)
        Loop
        pp.ConDB.ReaderClos()

    End Sub

    Private Sub CreateRequest()

        reqdata = Nothing
        reqdata = New ReceiptRequest

    End Sub

    ''' <summary>
    ''' Fills liItem from Billitems and liPayment from Billzahlarten for one bill number, both with
    ''' the same WHERE clause; the lists are cleared first so they hold only this bill.
    ''' </summary>
    Private Sub CreateProcessTrust(ByVal pBillnr As String)

        Dim billitem As ChargeItem
        If IsNothing(liItem) Then
            liItem = New List(Of ChargeItem)()
        End If
        ClearList(liItem)
        Dim pDaten As String = "Bondate,Billtext, Anzahl, EPreis, GPreis, MwStProzent,HauptGruppenID,ArtikelNr,Buchart,ZahlartaKonto "
        Dim pWhere As String = pp.ConDB.ImplantSQL(" WHERE BillNr={$} ", pBillnr)
        Dim pStatement As String = "SELECT " & pDaten & " FROM Billitems " & pWhere
        pp.ConDB.ReaderRead(pStatement)
        Do While pp.ConDB.Read
            billitem = New ChargeItem
            With billitem
                '*Wenn Buchart= aConto, kann Rechnung erst geschrieben werden, wenn
                '*bezahlt ist, daher hier zuerst die Zahlarten checken.
                If pp.ConDB.GetInt(8) = eBuchArten.aConto AndAlso Not ValidPayment(pp.ConDB.GetString(9)) Then Continue Do

                .Quantity = pp.ConDB.GetInt(2)
                .Description = pp.ConDB.GetString(1) 'Bontext
                ' Amount takes GPreis, the line total, not the unit price EPreis.
                .Amount = pp.ConDB.GetDec(4)
                .VATRate = pp.ConDB.GetDec(5)  'MwstProzent
                .ftChargeItemCase = GetChargeItemCase(pp.ConDB.GetInt(8)) 'Buchart
                .ProductGroup = pp.ConDB.GetString(6)
                .ProductNumber = pp.ConDB.GetString(7)  'ArtikelNr
                .Moment = pp.ConDB.GetDate(0)   'Bondate
            End With
            liItem.Add(billitem)
        Loop
        pp.ConDB.ReaderClos()
        'Payment
        Dim pITem As PayItem
        ' Both lists are emptied before this bill's items and payments are added.
        If IsNothing(liPayment) Then
            liPayment = New List(Of PayItem)()
        End If
        ClearList(liPayment)
        pDaten = "Betrag,Zahlart,Zahlartgruppe,Zahlarttext,Fremdwaehrung,Fremdwaehrungsbetrag,Wechselkurs "
        pStatement = "SELECT " & pDaten & " FROM Billzahlarten " & pWhere
        pp.ConDB.ReaderRead(pStatement)
        Do While pp.ConDB.Read
            pITem = New PayItem()
            ' Each payment row becomes one PayItem with quantity 1 and the row's amount; its case
            ' comes from the payment group, while MoneyGroup keeps the payment name.
            pITem.Quantity = 1
            pITem.Amount = pp.ConDB.GetDec(0) 'Betrag
            pITem.ftPayItemCase = GetPayItemCase(pp.ConDB.GetInt(2)) 'Zahlartgruppe
            pITem.MoneyGroup = pp.ConDB.GetString(1) 'Zahlart
            pITem.Description = pp.ConDB.GetString(3) 'Zahlarttext
            liPayment.Add(pITem)
        Loop
        pp.ConDB.ReaderClos()

    End Sub

    Private Sub ClearList(ByVal pList As System.Collections.IList)
        If Not IsNothing(pList) Then
            pList.Clear()
        End If
    End Sub

    ''' <summary>
    ''' pWriteOver replaces the text; pAppend adds pInfo on a new line unless it is already
    ''' contained or the result would exceed 255 characters. If the field was empty, the first block
    ''' sets it and the append then finds it contained, so "Monatsbericht fällig" appears once, not
    ''' twice.
    ''' </summary>
    Private Sub SetInformation(ByVal pInfo As String, Optional ByVal pWriteOver As Boolean = False, Optional ByVal pAppend As Boolean = False)

        If mInformation = "" Or pWriteOver Then
            mInformation = pInfo
        End If

        If mInformation <> "" And pAppend Then
            If mInformation.Contains(pInfo) Then Exit Sub
            If mInformation.Length + pInfo.Length + vbCrLf.Length > 255 Then Exit Sub
            mInformation &= vbCrLf & pInfo
        End If

    End Sub

    Private Sub SetSignature(ByVal pSignature As String, Optional ByVal pWriteOver As Boolean = False)

        If mSignature = "" Or pWriteOver Then
            mSignature = pSignature
        End If

    End Sub

    Private Sub SetCaption(ByVal pCaption As String, Optional ByVal pWriteOver As Boolean = False, Optional ByVal pAppend As Boolean = False)

        If mCaption = "" Or pWriteOver Then
            mCaption = pCaption
        End If

        If mCaption <> "" And pAppend Then
            If mCaption.Contains(pCaption) Then Exit Sub
            If mCaption.Length + pCaption.Length + vbCrLf.Length > 255 Then Exit Sub
            mCaption &= vbCrLf & pCaption
        End If

    End Sub

    ''' <summary>
    ''' Stores the number as text, so SetException(1) leaves "1" in mException when nothing was set
    ''' before.
    ''' </summary>
    Private Sub SetException(ByVal pException As Integer, Optional ByVal pWriteOver As Boolean = False)

        If mException = "" Or pWriteOver Then
            mException = pException
        End If

    End Sub

    ''' <summary>
    ''' With pInfo True the message goes into Information and mException stays as it was; both
    ''' callers here pass True.
    ''' </summary>
    Private Sub SetException(ByVal pException As Exception, ByVal pInfo As Boolean, Optional ByVal pWriteOver As Boolean = False)

        If mException = "" Or pWriteOver Then
            Dim exmess As String = GetExceptionMessage(pException, 0)
            If pInfo Then
                SetInformation(exmess)
                Exit Sub
            End If
            mException = exmess
        End If

    End Sub

    ''' <summary>
    ''' Follows InnerException up to level 3 and prefers the deepest non-empty message; a message
    ''' longer than 255 characters is cut to its first 254.
    ''' </summary>
    Private Function GetExceptionMessage(ByVal pException As System.Exception, ByVal pLevel As Integer) As String

        Dim pmess As String = ""

        If Not IsNothing(pException.InnerException) AndAlso pLevel <= 2 Then
            pmess = GetExceptionMessage(pException.InnerException, pLevel + 1)
        End If

        If pmess = "" Then
            pmess = pException.Message.ToString
        End If

        If pmess.Length > 255 Then
            pmess = pmess.Remove(254)
        End If

        Return pmess

    End Function

    Private Sub SetMessage(ByVal pMessage As String)

        mMessage = pMessage
    End Sub

    ''' <summary>
    ''' Makes sure the single Status row exists, inserting zeros and a 1900-01-01 outage date when
    ''' the ID query returns 0, then writes the new status value.
    ''' </summary>
    Private Sub SetStatus(ByVal pStatus As eStatus)

        Dim pStatement As String = ""
        Dim pFehlerzaehler As Integer = 0
        Dim pStatusVal As Integer = 0
        pStatement = "Select ID from Status"
        If pp.ConDB.ExecuteSCInt(pStatement) = 0 Then
            Dim pdate As DateTime = Microsoft.VisualBasic.DateSerial(1900, 1, 1)
            pStatement = pp.ConDB.ImplantSQL("Insert Into Status (Fehlerzaehler,Sammelbeleg,Status,Ausfalldatum) VALUES ({#},{#},{#},{§})", 0, 0, 0, pdate)
            pp.ConDB.ExecuteNQ(pStatement)
        End If

        mStatus = pStatus

        Select Case pStatus
            Case eStatus.KeinFehler
                pStatusVal = 0
            Case eStatus.TempAusfall
                pStatusVal = 1
            Case eStatus.PerAusfall
                ' A permanent outage increments the stored error counter; the non-zero counter
                ' then selects the second update and marks mException with "1".
                pFehlerzaehler = pp.ConDB.ExecuteSCInt("Select Fehlerzaehler FROM Status")
                pFehlerzaehler += 1
                pStatusVal = 2
            Case eStatus.SammelBeleg
                pStatusVal = 3
        End Select

        If pFehlerzaehler = 0 Then
            ' Read before the update, so the stored status is still the one from the previous
            ' call; SAMMELBELEG is set True only when moving from another status to KeinFehler.
            Dim pPreviousStatus As eStatus = GetPreviousStatus()
            Dim pstats As Boolean = False
            If pPreviousStatus <> eStatus.KeinFehler AndAlso pStatusVal = eStatus.KeinFehler Then
                pstats = True
            End If
            pStatement = pp.ConDB.ImplantSQL("Update Status Set Status={#},SAMMELBELEG={!}", pStatusVal, pstats)

        Else
            pStatement = pp.ConDB.ImplantSQL("Update Status Set Fehlerzaehler={#}, Status={#}", pFehlerzaehler, pStatusVal)
            SetException(1)
        End If

        pp.ConDB.ExecuteNQ(pStatement)
    End Sub

    Private Sub SetBelegart(ByVal pBelegArt As Integer)
        mBelegArt = pBelegArt
    End Sub

    ''' <summary>
    ''' Builds the receipt case as sixteen hex digits: the country prefix from GetNation followed by
    ''' zeros. Only the digit at index 11 (length minus 5) is changed. For DE a cancellation gives
    ''' "4445000000040000", read as hex, so the low twelve digits are 0x40000 = 262144; with both
    ''' flags the digits 1 and 4 are added by AddCase to give 5.
    ''' </summary>
    Private Function SetReceiptCase( Optional ByVal pStorno As Boolean = False, Optional ByVal pAusfallerfassung As Boolean = False) As Long
        '                                                                 len=16
        '                                                     -------------------------------
        'ftReceiptCase                                         0               END
        '-----------------------------------------                          -
        'x100 (65536 oder 1 0000 0000 0000 000)                             -
        '-----------------------------------------                          -         -
        'x200 (131072 oder 2 0000 0000 0000 000)                            -         -      1 0000 0000 0000 000
        '-----------------------------------------                          -         -
        'x400 (262144 oder 4 0000 0000 0000 000)              --            -
        '-----------------------------------------               -          -
        Dim pReceiptCase As String = GetNation.PadRight(16, "0")
        Dim pCasePosition As Integer = pReceiptCase.Length - 1    'Buchart = Mehrwertsteuersatzuntereinteilung derzeit immer 0
        pCasePosition = pReceiptCase.Length - 2                  'Prozess = Bartransaktion-normal etc.
        pCasePosition = pReceiptCase.Length - 5                  'Buchhaltereigenschaft = Flag, Bit wird aktiviert
        ' The earlier assignments to pCasePosition are overwritten; only the index length minus 5
        ' is used by the two calls below.
        If pAusfallerfassung Then
            pReceiptCase = SetPosCase(pReceiptCase, "1", pCasePosition)
        End If
        If pStorno Then
            pReceiptCase = SetPosCase(pReceiptCase, "4", pCasePosition)
        End If
        pCasePosition = pReceiptCase.Length - 6                        'immer 0

        Return BuiltMessage(pReceiptCase)

    End Function

    ''' <summary>
    ''' Replaces one character of the case string; a position that is already non-zero gets the
    ''' numeric sum of old and new digit instead of the new digit.
    ''' </summary>
    Private Function SetPosCase(ByVal pCase As String, ByVal pNewCase As String, ByVal pPosition As Integer) As String

        Dim pReceiptCase As String = pCase
        Dim pNewVal As String = pCase.Chars(pPosition)
        If pNewVal <> "0" Then
            pNewVal = AddCase(pNewVal, pNewCase)
        Else
            pNewVal = pNewCase
        End If
        Return pReceiptCase.Remove(pPosition, 1).Insert(pPosition, pNewVal)

    End Function

    ''' <summary>
    ''' Non-numeric input counts as 0, so AddCase("1","4") returns 5 and AddCase("x","4") returns 4.
    ''' </summary>
    Private Function AddCase(ByVal pOldCase As String, ByVal pNewCase As String) As String
        Dim pOldNewId As Long = 0
        Dim pNewNewId As Long = 0
        If IsNumeric(pOldCase) Then
            pOldNewId = CLng(pOldCase)
        End If
        If IsNumeric(pNewCase) Then
            pNewNewId = CLng(pNewCase)
        End If

        Return pOldNewId + pNewNewId
    End Function

    ''' <summary>
    ''' Skips signatures of type 0, of format 0 and of formats outside 1 and 3 to 12. Format 1 is
    ''' stored as a message when the type's last hex digit is not 0. For formats 3 to 12 that last
    ''' digit chooses the path: 1 sets caption and signature, 2 or 3 stores a message.
    ''' </summary>
    Private Sub CheckSignatureMessagesNew(ByVal pResData As ReceiptResponse)

        For Each pSign As SignaturItem In pResData.ftSignatures
            Dim pTypPruef As String = Hex(pSign.ftSignatureType)
            If pSign.ftSignatureType = 0 Then GoTo nextSignatur
            Select Case pSign.ftSignatureFormat
                Case 0
                    GoTo nextSignatur
                Case 1
                    If pTypPruef.Chars(pTypPruef.Length - 1) = "0" Then GoTo nextSignatur
                    SaveNachricht(pSign)
                    GoTo nextSignatur
                Case 3 To 12
                Case Else
                    GoTo nextSignatur
            End Select

            Dim pValue As String = Hex(pSign.ftSignatureType)
            Select Case pValue.Chars(pValue.Length - 1)
                Case "0"
                Case "1"
                    ' Captions are appended, while SetSignature keeps the first signature data of
                    ' the search, because SearchBill empties both before the call.
                    SetCaption(pSign.Caption, , True)
                    SetSignature(pSign.Data)
                Case "2", "3"
                    SaveNachricht(pSign)
            End Select
nextSignatur:
        Next

    End Sub

    Private Sub SaveNachricht(ByVal pMeldung As SignaturItem)

        Dim pTypPruef As String = Hex(pMeldung.ftSignatureType)
        Dim pStatement As String = pp.ConDB.ImplantSQL("INSERT INTO Message (bezSignature,Caption,Data,Type,Format) VALUES ({#},{$},{$},{$},{#})", billanfrage.ID, pMeldung.Caption, pMeldung.Data, pTypPruef, pMeldung.ftSignatureFormat)
        pp.ConDB.ExecuteNQ(pStatement)

    End Sub

    ''' <summary>
    ''' Records in the Status table which special receipt the service asked for, taken from the
    ''' state's second-to-last hex digit.
    ''' </summary>
    Private Sub SaveSonderbeleg(ByVal pSBeleg As eSignierSonderBeleg)

        Dim pStatement As String = pp.ConDB.ImplantSQL("UPDATE STATUS Set Sonderbeleg={#}", pSBeleg)
        pp.ConDB.ExecuteNQ(pStatement)

    End Sub

    Private Function ValidPayment(ByVal pName As String) As Boolean
        Dim pValid As Boolean = False
        For Each pPayment As clsPayments In liValidPayments
            If pPayment.Name = pName Then
                pValid = pPayment.Valid
                Exit For
            End If
        Next
        Return pValid
    End Function

    ''' <summary>
    ''' Drops the four country digits of the hex state and reads the last two digits. For example
    ''' 0x4445000000000012 leaves "000000000012": the last digit 2 means a temporary outage, the
    ''' digit before it, 1, means the monthly report is due.
    ''' </summary>
    Private Function CheckRequestStateNew(ByVal pState As Long) As Boolean

        Dim pCheck As Boolean = False
        Dim pstring As String = Hex(pState).Substring(4)
        Select Case pstring.Chars(pstring.Length - 1)
            Case "0"
                pCheck = True
                SetStatus(eStatus.KeinFehler)
            Case "1"
                pCheck = False
                SetInformation("Außer Betrieb", , True)
            Case "2"
                pCheck = False
                SetInformation("SSCD Temporaer ausgefallen", , True)
                SetStatus(eStatus.TempAusfall)
            Case "4", "6"
                pCheck = False
                SetInformation("SSCD permanent ausgefallen")
                SetStatus(eStatus.PerAusfall)
                ' SetStatus runs first, so the caption shows the already incremented error
                ' counter; pWriteOver True replaces any earlier caption.
                SetCaption("Fehlernummer : " & GetFehlernummer() & " ", True)
            Case "8"
                pCheck = True
                SetStatus(eStatus.KeinFehler)
        End Select

        Select Case pstring.Chars(pstring.Length - 2)
            Case "1" : SetInformation("Monatsbericht fällig", , True) : SaveSonderbeleg(eSignierSonderBeleg.MonatsBeleg)
            Case "2" : SetInformation("Jahresbericht fällig", , True) : SaveSonderbeleg(eSignierSonderBeleg.JahresBeleg)
            Case "4" : SetInformation("Nachricht / Meldung anstehend", , True) : SaveSonderbeleg(eSignierSonderBeleg.NullBeleg)
            Case "5"
                ' 5 and 6 are the combinations 1+4 and 2+4, so both the report and the
                ' pending-message note are added.
                SetInformation("Monatsbericht fällig", , True) : SetInformation("Nachricht / Meldung anstehend", , True)
                SaveSonderbeleg(eSignierSonderBeleg.MonatsBeleg)
            Case "6"
                SetInformation("Jahresbericht fällig", , True) : SetInformation("Nachricht / Meldung anstehend", , True)
                SaveSonderbeleg(eSignierSonderBeleg.JahresBeleg)
        End Select

        Return pCheck
    End Function

    ''' <summary>
    ''' Reads the status value stored by SetStatus, not the in-memory mStatus.
    ''' </summary>
    Private Function GetPreviousStatus() As eStatus

        Dim pStatement As String = "SELECT STATUS FROM STATUS"
        Return pp.ConDB.ExecuteSCInt(pStatement)

    End Function

    ''' <summary>
    ''' Maps the payment group to a case number, prefixes the country and parses the hex; for DE
    ''' Kreditkarte 5 gives "4445000000000005", that is 0x4445000000000005. Groups not listed, such
    ''' as Training, stay 0.
    ''' </summary>
    Private Function GetPayItemCase(ByVal pZahlWegGruppe As Integer) As Long

        Dim pReceiptCase As Integer = 0

        Select Case pZahlWegGruppe
            Case eZahlArtGruppen.Bar : pReceiptCase = 0
            Case eZahlArtGruppen.Kreditkarte : pReceiptCase = 5
            Case eZahlArtGruppen.Debitor : pReceiptCase = 0
            Case eZahlArtGruppen.Scheck : pReceiptCase = 3
            Case eZahlArtGruppen.Gutschein : pReceiptCase = 0
            Case eZahlArtGruppen.Hotel : pReceiptCase = 0
            Case eZahlArtGruppen.Paypal : pReceiptCase = 7
            Case eZahlArtGruppen.Depo : pReceiptCase = 0
        End Select
        Return BuiltMessage(CreateHex(pReceiptCase, False))

    End Function

    ''' <summary>
    ''' Same construction as GetPayItemCase, keyed by booking type; unlisted types such as the
    ''' Fleurop ones keep 0.
    ''' </summary>
    Private Function GetChargeItemCase(ByVal pBuchart As Integer) As Long

        Dim pReceiptCase As Integer = 0

        Select Case pBuchart
            Case eBuchArten.Artikel : pReceiptCase = 0
            Case eBuchArten.Gutschrift : pReceiptCase = 0
            Case eBuchArten.Auslage : pReceiptCase = 0
            Case eBuchArten.Tip : pReceiptCase = 15
            Case eBuchArten.aConto : pReceiptCase = 0
            Case eBuchArten.Gutschein : pReceiptCase = 22
            Case eBuchArten.GutscheinAusstellen : pReceiptCase = 23
            Case eBuchArten.Lotto : pReceiptCase = 0
            Case eBuchArten.Schwund : pReceiptCase = 14
            Case eBuchArten.ServicePauschale : pReceiptCase = 0
            Case eBuchArten.Bonuscoupon : pReceiptCase = 0
        End Select

        Return BuiltMessage(CreateHex(pReceiptCase, False))

    End Function

    ''' <summary>
    ''' Returns the highest other bill number that is numerically smaller, so bill "105" links to
    ''' "104" even when number strings would sort differently; pUser is not used.
    ''' </summary>
    Private Function GetPreviousReceipt(ByRef pBillnr As String, ByVal pUser As String) As String

        Dim pStatement As String = pp.ConDB.ImplantSQL("SELECT Max(Bills.BillNr) AS X FROM Bills WHERE Bills.BillNr<>{$} AND Cast(Billnr as INT) < Cast({$} as INT);", pBillnr, pBillnr)
        Return pp.ConDB.ExecuteSCString(pStatement)

    End Function

    ''' <summary>
    ''' Any country other than AT falls back to the DE prefix.
    ''' </summary>
    Private Function GetNation() As String

        Dim pNation As String = "4445"

        Select Case pp.NationKurzzeichen.ToUpper
            Case "AT" : pNation = "4154"
            Case "DE" : pNation = "4445"
        End Select

        Return pNation
    End Function

    Private Function GetFehlernummer() As String

        Dim pStatement As String = ""
        Dim pFehlerzaehler As Long = 0

        pStatement = pp.ConDB.ImplantSQL("SELECT Fehlerzaehler FROM Status ")
        pFehlerzaehler = pp.ConDB.ExecuteSCInt(pStatement)

        Return pFehlerzaehler.ToString

    End Function

    ''' <summary>
    ''' Parses the whole string as hexadecimal, country prefix included.
    ''' </summary>
    Private Function BuiltMessage(ByVal pMessageHex As String) As Long
        Return Convert.ToInt64(pMessageHex, 16)
    End Function

    Private Function BuiltMessage(ByVal pMessageHex As Long, Optional ByVal pWithoutCountryEntry As Boolean = True) As Long

        Dim pCase As String = Hex(pMessageHex)
        Dim pReCase As Long = 0
        Dim pvalen As Integer = 4
        If Not pWithoutCountryEntry Then pvalen = 0
        If pCase.Length > pvalen Then
            pReCase = pCase.Substring(pvalen, pCase.Length - pvalen)
        Else
            pReCase = pCase
        End If

        Return pReCase

    End Function

    Private Function CreateHex(ByVal pSingleValue As Integer, Optional ByVal pWithoutCountryEntry As Boolean = False, Optional ByVal ptmplength As Integer = 12, Optional ByVal ptmpValue As String = "0") As String
        Return CreateHex(pSingleValue.ToString, pWithoutCountryEntry, ptmplength, ptmpValue)
    End Function

    ''' <summary>
    ''' Returns the country prefix (unless suppressed) plus the value left-padded to 12 characters;
    ''' CreateHex(2) for DE gives "4445000000000002".
    ''' </summary>
    Private Function CreateHex(ByVal pSingleValue As String, Optional ByVal pWithoutCountryEntry As Boolean = False, Optional ByVal ptmplength As Integer = 12, Optional ByVal ptmpValue As String = "0") As String

        Dim pNationHex As String = GetNation()
        Dim pReturnHex As String = ""
        If Not pWithoutCountryEntry Then pReturnHex = pNationHex
        pReturnHex &= pSingleValue.PadLeft(ptmplength, ptmpValue)
        Return pReturnHex

    End Function

    ''' <summary>
    ''' The bill's table name carries the kind of special receipt; asterisks are removed and case is
    ''' ignored, so "*Monatsbeleg*" selects case 5 and Belegart Monatsbeleg. Sammelbeleg uses the
    ''' same case 2 as Nullbeleg but is recorded as its own Belegart.
    ''' </summary>
    Private Function CreateNullBeleg(ByVal pBelegname As String) As Boolean

        Dim pReceiptCase As Long = 0
        Dim pCases As String = ""

        Select Case pBelegname.Replace("*", "").ToUpper
            Case "NULLBELEG" : pCases = CreateHex(2) : SetBelegart(eBelegart.Nullbeleg) 'Testbeleg
            Case "MONATSBELEG" : pCases = CreateHex(5) : SetBelegart(eBelegart.Monatsbeleg)
            Case "JAHRESBELEG" : pCases = CreateHex(6) : SetBelegart(eBelegart.Jahresbeleg)
            Case "STARTBELEG" : pCases = CreateHex(3) : SetBelegart(eBelegart.StartBeleg)
            Case "ENDBELEG" : pCases = CreateHex(4) : SetBelegart(eBelegart.EndBeleg)
            Case "SAMMELBELEG" : pCases = CreateHex(2) : SetBelegart(eBelegart.SammelBeleg)
        End Select
        pReceiptCase = BuiltMessage(pCases)
        Return CreateNullBelegTrust(pReceiptCase)

    End Function

    ''' <summary>
    ''' Returns without building anything when the Echo test fails. Otherwise it replaces reqdata
    ''' with a request that carries only the case and uses the cashbox ID as reference, and empties
    ''' both item lists so SendRequest sends empty arrays.
    ''' </summary>
    Private Function CreateNullBelegTrust(ByVal pReceiptCase As Long) As Boolean

        Dim pret As Boolean = Verbindungstest()
        If Not pret Then Exit Function

        reqdata = New ReceiptRequest
        With reqdata
            .ftCashBoxID = cashboxid
            .cbTerminalID = terminalid
            .cbReceiptReference = cashboxid
            .cbReceiptMoment = DateTime.UtcNow
            .ftReceiptCase = pReceiptCase
            ClearList(liItem)
            ClearList(liPayment)
        End With
        Return True

    End Function

    ''' <summary>
    ''' Sends reqdata with the current item lists and evaluates the answer; on any failure it writes
    ''' the outage text where still empty and records a temporary outage only when the stored status
    ''' is KeinFehler, so a recorded permanent outage is not lowered.
    ''' </summary>
    Private Function SendRequest() As Boolean

        Dim pret As Boolean = False

        pret = Verbindungstest()
        If Not pret Then GoTo lb_Ex

        If Not IsNothing(liItem) Then
            reqdata.cbChargeItems = liItem.ToArray
        End If
        If Not IsNothing(liPayment) Then
            reqdata.cbPayItems = liPayment.ToArray
        End If

        Try

            resdata = proxy.Sign(reqdata)

        Catch ex As Exception
            pp.ErrorBehandelt = True
            pret = False
            SetException(ex, True)
        End Try

        ' After a failed Sign call pret is already False, so this branch also adds the
        ' unknown-error note next to the exception text.
        If Not IsNothing(resdata) And pret Then
            pret = CheckRequestStateNew(resdata.ftState)
            CheckSignatureMessagesNew(resdata)
        Else
            SetInformation("Unbekannter Fehler ist aufgetreten", , True)
            pret = False
        End If
lb_Ex:
        If Not pret Then
            SetCaption(cAusfallSicherheitseinrichtung)
            SetSignature(cAusfallSicherheitseinrichtung)
            If GetPreviousStatus() = eStatus.KeinFehler Then
                SetStatus(eStatus.TempAusfall)
            End If
        End If
        Return pret

    End Function

    ''' <summary>
    ''' Signs one bill: resets the per-call fields, tests the connection, then reads the Bills
    ''' header. If several rows match, the last one wins; with none, the defaults are used. Either
    ''' the special receipt or a normal request is built, and SendRequest is called.
    ''' </summary>
    Friend Sub SearchBill(ByVal pBill As Anfragen)

        resdata = Nothing
        mSignature = ""
        mCaption = ""
        Dim pret As Boolean = Verbindungstest()
        If Not pret Then
            SetCaption(cAusfallSicherheitseinrichtung)
            SetSignature(cAusfallSicherheitseinrichtung)
            Exit Sub
        End If
        Dim pBillnr As String = pBill.Text
        billanfrage = pBill
        ' Exception and Belegart are reset here, Signature and Caption above. Information keeps
        ' earlier values on this instance, and its setter writes only when empty.
        mException = ""
        mBelegArt = 0

        Dim pDaten As String = "Tischname, Workstations_ID, Saldo, Berechnet, Arbeitsdatum, Billdate, Billowner, Zahlbetrag, Storno, NullBeleg "
        Dim pWhere As String = pp.ConDB.ImplantSQL(" WHERE BillNr={$} ", pBillnr)
        Dim pStatement As String = "Select " & pDaten & " FROM Bills " & pWhere
        pp.ConDB.ReaderRead(pStatement)
        ' Bill Data
        reqdata = Nothing
        reqdata = New ReceiptRequest
        terminalid = ""
        Dim pWorkstationID As String = ""
        Dim pNullBeleg As Boolean = False
        Dim pTischname As String = ""
        Dim pReceiptCase As Long = 0
        Dim pReceiptAmount As Decimal = 0D
        Dim pUser As String = ""
        Dim cbReceiptReference As String = ""
        Dim pZeiteintrag As DateTime = DateTime.UtcNow
        Dim pStorno As Boolean = False
        Do While pp.ConDB.Read
            pWorkstationID = pp.ConDB.GetString(1)
            pNullBeleg = pp.ConDB.GetBool(9)
            pTischname = pp.ConDB.GetString(0)
            pReceiptAmount = pp.ConDB.GetDec(2)
            pUser = pp.ConDB.GetString(6)
            cbReceiptReference = pBillnr
            pZeiteintrag = pp.ConDB.GetDate(5)
            pStorno = pp.ConDB.GetBool(8)
            ' A cancellation flag sets the digit 4 at index 11 of the case; the outage flag is
            ' always False here.
            pReceiptCase = SetReceiptCase(pStorno, False)

        Loop
        terminalid = pWorkstationID
        pp.ConDB.ReaderClos()

        If pNullBeleg Then
            'Nullbeleg gefunden, Sonderbehandlung
            CreateNullBeleg(pTischname)
            ' Set after CreateNullBeleg because CreateNullBelegTrust replaces reqdata.
            reqdata.cbUser = pUser
        Else
            With reqdata
                .ftCashBoxID = cashboxid
                .cbTerminalID = pWorkstationID
                .ftReceiptCase = pReceiptCase
                .cbReceiptAmount = pReceiptAmount
                .cbUser = pUser
                .cbReceiptReference = cbReceiptReference
                .cbReceiptMoment = pZeiteintrag
            End With
        End If

        ' Cancellations store negative totals; the amount is sent as a positive value while the
        ' case marks the cancellation.
        If Not pNullBeleg Then
            If reqdata.cbReceiptAmount < 0 Then
                'Bei StornoBeleg nur positive Beträge eintragen
                reqdata.cbReceiptAmount = reqdata.cbReceiptAmount * -1
            End If
            CreateProcessTrust(pBillnr) 'Struktur der Artikeln
            If Not IsNothing(reqdata.cbUser) Then
                reqdata.cbPreviousReceiptReference = GetPreviousReceipt(pBillnr, reqdata.cbUser)
            End If
        End If

        SendRequest()

    End Sub

    ''' <summary>
    ''' Builds the channel on first use and counts the service as reachable only when Echo returns
    ''' "test" unchanged; an exception fills Information, Caption and Signature and sets
    ''' pp.ErrorBehandelt.
    ''' </summary>
    Friend Function Verbindungstest() As Boolean

        Dim pret As Boolean = False

        If IsNothing(proxy) Then SetConnection()

        Try
            Dim ptext As String = "test"
            Dim pecho As String = proxy.Echo(ptext)
            If ptext = pecho Then
                pret = True
            End If
        Catch ex As System.Exception
            pp.ErrorBehandelt = True
            SetException(ex, True)
            SetCaption(cAusfallSicherheitseinrichtung)
            SetSignature(cAusfallSicherheitseinrichtung)
        End Try

        Return pret

    End Function
    ''' <summary>Fehlerbeschreibung</summary>
    Public ReadOnly Property Exception() As String
        Get
            Return mException
        End Get
    End Property
    ''' <summary>Liefert den Kassenname, ergibt sich aus dem PrintHeader abzüglich des Nation-Kürzels</summary>
    Public ReadOnly Property Header() As String
        Get
            Return mHeader
        End Get
    End Property
    ''' <summary>Liefert den Rechungssignatur zurück</summary>
    Public ReadOnly Property Signature() As String
        Get
            Return mSignature
        End Get
    End Property
    ''' <summary>Überzählige Informationen, die über kein eigenes Feld verfügen</summary>
    Public ReadOnly Property Information() As String
        Get
            Return mInformation
        End Get
    End Property
    ''' <summary>Liefert den Signaturtext</summary>
    Public ReadOnly Property Caption() As String
        Get
            Return mCaption
        End Get
    End Property
    ''' <summary>Liefert den Belegart zur Rechnung zurück</summary>
    Public ReadOnly Property Belegart() As Integer
        Get
            Return mBelegArt
        End Get
    End Property
    ''' <summary>Liefert eine Fehlerbeschreibung, die aber nicht mit der Mitsignierten Rechnung verknüpft ist</summary>
    Public ReadOnly Property Message() As String
        Get
            Return mMessage
        End Get
    End Property
    ''' <summary>Zeigt an, ob eine Rückantwort erfolgt ist, wichtig, da sonst neu Versucht werden muss</summary>
    Public ReadOnly Property ResponseReceive() As Boolean
        Get
            ' resdata is Nothing until a Sign call of the current search returns.
            Return Not IsNothing(resdata)
        End Get
    End Property
    ''' <summary>Liefert den Status zurück</summary>
    Public ReadOnly Property Status() As Integer
        Get
            Return mStatus
        End Get
    End Property
End Class
