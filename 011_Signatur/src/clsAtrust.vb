' Signs receipt text through a signing-device wrapper in JWS compact style and keeps a persisted
' outage state. StartSignature fills in the certificate serial and provider prefix and writes the
' rewritten text to the Signatur table. It then base64url-encodes an ES256 header and the payload,
' calls rkw.Sign and times the call. On success the base64url signature goes onto the item; on
' failure a fixed placeholder is used. Either way SetStatus reads and updates FiskalSTATUS, which
' it treats as one row: the row is inserted when the table is empty, and every update has no WHERE
' clause.
Imports Registrierkasse
Imports System.Text
Imports Microsoft.VisualBasic.FileIO.FileSystem


Public Class clsAtrust
    ''' <summary>
    ''' Used as the caption and the information text when signing fails, and in base64url form as
    ''' the placeholder signature.
    ''' </summary>
    Public Const cAusfallSicherheitseinrichtung As String = "Sicherheitseinrichtung ausgefallen"

    Private Sub LoadConfig()

    End Sub
    Public Function Base64url(input As String) As String
        Return Base64url(Encoding.UTF8.GetBytes(input))
    End Function
    ''' <summary>
    ''' Standard Base64 with padding stripped and '+' and '/' swapped for '-' and '_'; for example
    ''' bytes FB FF give "+/8=", which becomes "-_8".
    ''' </summary>
    Public Function Base64url(inputBytes As Byte()) As String
        Dim retVal = New System.Text.StringBuilder(Convert.ToBase64String(inputBytes).TrimEnd("="))
        retVal.Replace("+", "-")
        retVal.Replace("/", "_")
        Return retVal.ToString()
    End Function
    ''' <summary>
    ''' Moves the stored state from the previous status and the signing outcome. Success after any
    ''' outage returns to KeinFehler and sets Sammelbeleg. A first failure starts TempAusfall dated
    ''' now. Continued failure stays TempAusfall until the stored outage start is more than two days
    ''' old, then becomes PerAusfall with the error counter raised.
    ''' </summary>
    Private Function SetStatus(pAusfall As Boolean, ByRef pitem As Anfragen) As String

        Dim mCaption As String = ""
        Dim mStatus As PBSignaturStartModul.eStatus = PBSignaturStartModul.eStatus.KeinFehler
        Dim mAusfalldatum As Date = DateSerial(1900, 1, 1)
        Dim mSammelbeleg As Boolean = False
        Dim mShouldUpdate As Boolean = False
        Dim mPreviousStatus As PBSignaturStartModul.eStatus = GetPreviousStatus()
        Dim letzte_Ausfalldatum As Date = DateSerial(1900, 1, 1)
        Dim vorletzte_Ausfalldatum As Date = DateSerial(1900, 1, 1)
        Dim jetzt As Date = Now
        vorletzte_Ausfalldatum = DateSerial(1900, 1, 1)

        Dim script As String = "Select Count(ID) FROM FiskalSTATUS"
        Dim anzahl As Integer = pp.ConDB.ExecuteSCInt(script)
        ' Creates the single status row so the reads and updates below always find one.
        If anzahl = 0 Then
            script = pp.ConDB.ImplantSQL("Insert Into FiskalSTATUS (Fehlerzaehler,Sammelbeleg,Status,Ausfalldatum) VALUES ({#},{#},{#},{§})", 0, 0, 0, Now)
            pp.ConDB.ExecuteNQ(script)
        End If
        script = "Select Ausfalldatum FROM FiskalSTATUS"
        ' Start date of the current outage, or the insert time if the row was just created.
        vorletzte_Ausfalldatum = pp.ConDB.ExecuteSCDate(script)

        If pAusfall = False Then

            If mPreviousStatus <> PBSignaturStartModul.eStatus.KeinFehler Then
                mSammelbeleg = True
                mShouldUpdate = True
                mStatus = PBSignaturStartModul.eStatus.KeinFehler
                mAusfalldatum = Now
            End If

        Else
            If mPreviousStatus = PBSignaturStartModul.eStatus.KeinFehler Then
                mStatus = PBSignaturStartModul.eStatus.TempAusfall
                mAusfalldatum = jetzt
                mCaption = cAusfallSicherheitseinrichtung
                mShouldUpdate = True
            Else
                ' letzte_Ausfalldatum keeps its initial 1900-01-01, so this branch runs whenever
                ' the stored date differs from that value.
                If letzte_Ausfalldatum <> vorletzte_Ausfalldatum Then    'neuer Ausfalltag
                    ' Example: outage stored Monday 10:00, now Wednesday 10:01; Monday plus two
                    ' days is Wednesday 10:00, which is earlier, so the status becomes PerAusfall.
                    If vorletzte_Ausfalldatum.AddDays(2) < jetzt Then  'Ausfall dauert schon länger als 2 tage
                        ' Both sub-branches raise the counter, append the error number and keep
                        ' the original outage date.
                        If mPreviousStatus <> PBSignaturStartModul.eStatus.PerAusfall Then ' vorher nicht schon Perausfall

                            mStatus = PBSignaturStartModul.eStatus.PerAusfall
                            mCaption = cAusfallSicherheitseinrichtung
                            Dim ausfallNr As Integer = pp.ConDB.ExecuteSCInt("Select Fehlerzaehler FROM FiskalSTATUS")
                            ausfallNr += 1
                            SetFehlernummer(ausfallNr)
                            ' mCaption is already non-empty, so the number is appended on a new
                            ' line, e.g. "Sicherheitseinrichtung ausgefallen", CRLF, "
                            ' Fehlernummer : 3".
                            SetCaption(mCaption, " Fehlernummer : " & GetFehlernummer(), False, True)
                            mShouldUpdate = True
                            mAusfalldatum = vorletzte_Ausfalldatum
                        Else   'es ist schon perausfall   
                            mStatus = PBSignaturStartModul.eStatus.PerAusfall
                            mCaption = cAusfallSicherheitseinrichtung
                            Dim ausfallNr As Integer = pp.ConDB.ExecuteSCInt("Select Fehlerzaehler FROM FiskalSTATUS")
                            ausfallNr += 1
                            SetFehlernummer(ausfallNr)
                            SetCaption(mCaption, " Fehlernummer : " & GetFehlernummer(), False, True)
                            mShouldUpdate = True
                            mAusfalldatum = vorletzte_Ausfalldatum

                        End If

                    Else 'Temp Ausfall
                        mStatus = PBSignaturStartModul.eStatus.TempAusfall
                        mCaption = cAusfallSicherheitseinrichtung
                        mAusfalldatum = vorletzte_Ausfalldatum
                        mShouldUpdate = True
                    End If
                End If
            End If
        End If
        If mShouldUpdate Then
            ' On recovery only the flag and the status are written, so the stored outage date
            ' stays as it was.
            If mStatus = PBSignaturStartModul.eStatus.KeinFehler Then
                script = pp.ConDB.ImplantSQL("UPDATE FiskalSTATUS SET Sammelbeleg={!}, Status={#}", mSammelbeleg, mStatus)
            Else
                script = pp.ConDB.ImplantSQL("UPDATE FiskalSTATUS SET Sammelbeleg={!}, Status={#}, Ausfalldatum={§}", mSammelbeleg, mStatus, mAusfalldatum)
            End If

            pp.ConDB.ExecuteNQ(script)
        End If
        ' The item gets the caption and status even when nothing was written to the database.
        pitem.Caption = mCaption
        pitem.Status = mStatus
        Return mCaption
    End Function

    Private Function GetPreviousStatus() As PBSignaturStartModul.eStatus
        Dim script As String = "SELECT STATUS FROM FiskalSTATUS"
        ' The stored integer is taken directly as the enum value.
        Dim status As PBSignaturStartModul.eStatus = pp.ConDB.ExecuteSCInt(script)
        Return status
    End Function
    Private Function GetFehlernummer() As String
        Dim zaehler As Long = 0
        Dim script As String = pp.ConDB.ImplantSQL("SELECT Fehlerzaehler FROM FiskalSTATUS ")
        zaehler = pp.ConDB.ExecuteSCInt(script)
        Return zaehler.ToString
    End Function
    Private Sub SetFehlernummer(pZeahler As Integer)
        Dim script As String = pp.ConDB.ImplantSQL("UPDATE FiskalSTATUS SET Fehlerzaehler={#}", pZeahler)
        pp.ConDB.ExecuteNQ(script)
    End Sub

    ''' <summary>
    ''' Replaces the caption when it is empty or pWriteOver is set. It appends on a new line only if
    ''' the text is not already contained and the result stays within 255 characters. When mcaption
    ''' starts empty, the first step copies pCaption, so the append check finds it and no duplicate
    ''' is added.
    ''' </summary>
    Private Function SetCaption(ByRef mcaption As String, pCaption As String, Optional pWriteOver As Boolean = False, Optional pAppend As Boolean = False)
        If mcaption = "" Or pWriteOver Then
            mcaption = pCaption
        End If
        If mcaption <> "" And pAppend Then
            If Not mcaption.Contains(pCaption) Then
                If mcaption.Length + pCaption.Length + vbCrLf.Length <= 255 Then
                    mcaption = mcaption & vbCrLf & pCaption
                End If
            End If
        End If
        Return mcaption
    End Function
    ''' <summary>
    ''' An empty provider id falls back to ZertifikatKennung from FISKAL.
    ''' </summary>
    Private Function GetAnbieter(ByVal zpda As String) As String

        Dim ret As String = zpda
        If ret = "" Then
            Dim script As String
            script = "SELECT ZertifikatKennung FROM FISKAL"
            ret = pp.ConDB.ExecuteSCString(script)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' An empty serial falls back to ZertifikatSeriennummer from FISKAL.
    ''' </summary>
    Private Function GetZertifikat(ByVal pZig As String) As String

        Dim ret As String = pZig
        If ret = "" Then
            Dim script As String
            script = "SELECT ZertifikatSeriennummer FROM FISKAL"
            ret = pp.ConDB.ExecuteSCString(script)
        End If

        Return ret

    End Function
    ''' <summary>
    ''' Returns True when signing failed and False when it succeeded. zdaId and sigCertSerial are
    ''' ByVal, so the database fallbacks only affect this call.
    ''' </summary>
    Friend Function StartSignature(item As Anfragen, rkw As Registrierkasse.RKWrapper, zdaId As String, sigCertSerial As String) As Boolean
        Dim Script As String = ""

        Dim ret As Boolean = False
        zdaId = GetAnbieter(zdaId)
        sigCertSerial = GetZertifikat(sigCertSerial)

        ' Only text carrying the placeholder is rewritten, prefixed "_R1-" plus the provider
        ' (default "AT1"), and stored back, so the saved text matches what is signed.
        If item.Text.Contains("|*|ZertifikatID|*|") Then
            item.Text = item.Text.Replace("|*|ZertifikatID|*|", sigCertSerial)
            If zdaId = "" Then zdaId = "AT1"
            item.Text = "_R1-" & zdaId & "_" & item.Text

            Script = pp.ConSig.ImplantSQL("UPDATE Signatur SET Txt={$} WHERE ID={#}", item.Text, item.ID)
            pp.ConSig.ExecuteNQ(Script)

        End If


        Dim jwsHeaderBase64 As String = Base64url("{""alg"":""ES256""}")
        Dim payloadBase64url As String = Base64url(item.Text)

        ' JWS signing input: base64url header, a dot, then the base64url payload, all as UTF-8
        ' bytes.
        Dim signatureString As String = String.Format("{0}.{1}", jwsHeaderBase64, payloadBase64url)
        Dim signatureBytes As Byte() = Encoding.UTF8.GetBytes(signatureString)

        Dim signatureValueBytes As Byte()
        Dim zp As System.TimeSpan
        ' Ticks are wrapped in TimeSpan only so the elapsed signing time can be taken in
        ' milliseconds.
        zp = New TimeSpan(Now.Ticks)
        Dim errCode As Integer = 0
        Try
            errCode = rkw.Sign(signatureBytes, signatureValueBytes)

        Catch ex As Exception
            ' An exception from Sign is mapped to code 99 so it takes the failure path below.
            errCode = 99
            pp.ErrorBehandelt = True
        End Try

        Dim zpBis As TimeSpan = New TimeSpan(Now.Ticks)
        Dim zpTS As Double = zpBis.TotalMilliseconds - zp.TotalMilliseconds

        item.Header = jwsHeaderBase64
        item.Differenz = zpTS
        item.Payload = payloadBase64url

        If errCode = 0 Then
            Dim signatureValueBase64url As String = Base64url(signatureValueBytes)
            Dim signatureValueBase64 As String = Convert.ToBase64String(signatureValueBytes)

            item.Signatur = signatureValueBase64url
            item.Fehler = ""
            item.Information = ""
            SetStatus(False, item)

            ret = False
        Else
            Try
                ' The code is formatted as four hex digits, e.g. 99 gives "0x0063". Information is
                ' overwritten two lines below, so only Fehler keeps the code and LastError.
                item.Information = "**FEHLER** 0x" + errCode.ToString("X4") + ";" + rkw.LastError
                item.Fehler = "0x" + errCode.ToString("X4") + ";" + rkw.LastError
            Catch ex As Exception
                pp.ErrorBehandelt = True
            End Try
            item.Information = cAusfallSicherheitseinrichtung
            ' A fixed base64url text stands in for the signature, so the item is never left
            ' without one.
            item.Signatur = Base64url(cAusfallSicherheitseinrichtung)
            SetStatus(True, item)
            ret = True
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Returns the SHA-256 hash of the UTF-8 bytes of Text.
    ''' </summary>
    Private Function Sha256(ByVal Text As String) As Byte()
        Dim bytes As Byte()
        Dim Sha As Security.Cryptography.SHA256
        bytes = Encoding.UTF8.GetBytes(Text)
        Sha = System.Security.Cryptography.SHA256.Create
        Return Sha.ComputeHash(bytes)
    End Function

End Class
