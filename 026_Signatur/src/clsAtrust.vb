' Signs receipt text through an RKWrapper as the payload of a JWS compact string with an ES256
' header, and tracks the signing device's failure state in a single-row Status table.
' StartSignature completes the text with certificate serial and provider prefix, builds
' header.payload, times the Sign call and fills the Anfragen item, then passes the outcome to
' SetStatus. SetStatus moves between no error, temporary failure and permanent failure using the
' stored Ausfalldatum and a two-day limit. It raises the error counter and caption on permanent
' failure and flags a Sammelbeleg on recovery. A missing provider ID or serial is read from the
' FISKAL table.
Imports System.Text
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports Registrierkasse
Public Class clsAtrust
    ''' <summary>
    ''' Used as caption and item information on failure; its Base64url form stands in as the item's
    ''' signature when signing fails.
    ''' </summary>
    Public Const cAusfallSicherheitseinrichtung As String = "Sicherheitseinrichtung ausgefallen"

    Private Sub LoadConfig()
    End Sub

    Public Function Base64url(ByVal input As String) As String
        Return Base64url(Encoding.UTF8.GetBytes(input))
    End Function
    ''' <summary>
    ''' Makes the URL-safe Base64 variant: padding is removed and + and / become - and _. Example:
    ''' bytes FB FF give "+/8=" in standard Base64 and "-_8" here.
    ''' </summary>
    Public Function Base64url(ByVal inputBytes As Byte()) As String
        Dim ret As New Text.StringBuilder(Convert.ToBase64String(inputBytes).TrimEnd("="))
        ret.Replace("+", "-")
        ret.Replace("/", "_")
        Return ret.ToString()
    End Function
    ''' <summary>
    ''' Works out the new device state from pAusfall and the state stored before, writes it to
    ''' Status only when something changed, and sets Caption and Status on pitem. Returns the
    ''' caption, which is empty when no failure is active.
    ''' </summary>
    Private Function SetStatus(pAusfall As Boolean, ByRef pitem As Anfragen) As String
        Dim cap As String = ""
        Dim mstatus As eStatus = eStatus.KeinFehler
        Dim mDate As Date = DateSerial(1900, 1, 1)
        Dim mSammelbeleg = False
        Dim mResult As Boolean = False
        ' Read before the row is created or updated below, so it holds the state left by the
        ' previous call.
        Dim statusChanged As eStatus = Me.GetPreviousStatus
        ' mAusfall0 stays at 1 Jan 1900 and serves as the "no date" marker compared against the
        ' stored Ausfalldatum.
        Dim mAusfall0 As Date = DateSerial(1900, 1, 1)
        Dim mAusfall1 As Date = DateSerial(1900, 1, 1)
        Dim mNow As Date = Now
        Dim sql As String
        mAusfall1 = DateSerial(1900, 1, 1)
        sql = "Select Count(ID) FROM Status"
        ' Creates the single Status row on first use, with counter and status zero and the current
        ' time as failure date. The reads and the UPDATEs without WHERE below rely on this row.
        If pp.ConDB.ExecuteSCInt(sql) = 0 Then
            mAusfall1 = DateSerial(Now.Year, 1, 1)
            sql = pp.ConDB.ImplantSQL("Insert Into Status (Fehlerzaehler,Sammelbeleg,Status,Ausfalldatum) VALUES ({#},{#},{#},{§})", 0, 0, 0, Now)
            pp.ConDB.ExecuteNQ(sql)
        End If
        sql = "Select Ausfalldatum FROM Status"
        mAusfall1 = pp.ConDB.ExecuteSCDate(sql)
        If (pAusfall) Then
            ' First failure after normal operation: temporary failure starting now.
            If (statusChanged = eStatus.KeinFehler) Then
                'Offline auf Temporär geändert
                mstatus = eStatus.TempAusfall
                mDate = mNow
                cap = cAusfallSicherheitseinrichtung
                mResult = True
            ElseIf (mAusfall0 <> mAusfall1) Then

                ' A failure lasting more than two days turns permanent. For example, a failure
                ' stored on Monday at 10:00 is still temporary on Wednesday at 10:00 and permanent
                ' just after.
                If mAusfall1.AddDays(2) < mNow Then
                    'Offline
                    If statusChanged <> eStatus.PerAusfall Then
                        mstatus = eStatus.PerAusfall
                        cap = cAusfallSicherheitseinrichtung
                        ' Each call in permanent failure raises the stored counter by one, and the
                        ' caption gets the new number on a second line. mDate keeps the original
                        ' failure start.
                        Dim nr As Integer = pp.ConDB.ExecuteSCInt("Select Fehlerzaehler FROM Status")
                        nr += 1
                        Me.SetFehlernummer(nr)
                        Me.SetCaption(cap, " Fehlernummer : " & GetFehlernummer, False, True)
                        mResult = True
                        mDate = mAusfall1
                    Else
                        'Nur Caption Fehlernummer ändern
                        mstatus = eStatus.PerAusfall
                        cap = cAusfallSicherheitseinrichtung
                        Dim nr As Integer = pp.ConDB.ExecuteSCInt("Select Fehlerzaehler FROM Status")
                        nr += 1
                        Me.SetFehlernummer(nr)
                        Me.SetCaption(cap, " Fehlernummer : " & GetFehlernummer, False, True)
                        mResult = True
                        mDate = mAusfall1
                    End If
                Else
                    ' Temporär hat sich nicht geändert 
                    mstatus = eStatus.TempAusfall
                    cap = cAusfallSicherheitseinrichtung
                    mDate = mAusfall1
                    mResult = True
                End If
            End If
        ElseIf (statusChanged <> eStatus.KeinFehler) Then
            mSammelbeleg = True
            mResult = True
            mstatus = eStatus.KeinFehler
            mDate = mNow
        End If

        If mResult Then
            ' On recovery Ausfalldatum is left as it was; only failure states write mDate.
            If mstatus = eStatus.KeinFehler Then
                sql = pp.ConDB.ImplantSQL("UPDATE Status SET Sammelbeleg={!}, Status={#}",
                                          mSammelbeleg, mstatus)
            Else
                sql = pp.ConDB.ImplantSQL("UPDATE Status SET Sammelbeleg={!}, Status={#}, Ausfalldatum={§}",
                                          mSammelbeleg, mstatus, mDate)
            End If
            pp.ConDB.ExecuteNQ(sql)
        End If
        pitem.Caption = cap
        pitem.Status = mstatus
        Return cap
    End Function

    ''' <summary>
    ''' Casts the stored integer straight to eStatus, so the table values must match the enum's
    ''' numbering.
    ''' </summary>
    Private Function GetPreviousStatus() As eStatus
        Dim sql As String
        sql = "SELECT STATUS FROM STATUS"
        Dim res As Integer = pp.ConDB.ExecuteSCInt(sql)
        Return CType(res, eStatus)
    End Function
    ''' <summary>
    ''' Called after SetFehlernummer, this yields the number just written.
    ''' </summary>
    Private Function GetFehlernummer() As String
        Dim myReturn As Long = 0
        Dim sql As String = pp.ConDB.ImplantSQL("SELECT Fehlerzaehler FROM Status ")
        myReturn = pp.ConDB.ExecuteSCInt(sql)
        Return myReturn.ToString()
    End Function
    Private Sub SetFehlernummer(pZeahler As Integer)
        Dim sql As String = pp.ConDB.ImplantSQL("UPDATE Status SET Fehlerzaehler={#}", pZeahler)
        pp.ConDB.ExecuteNQ(sql)
    End Sub
    ''' <summary>
    ''' Changes mcaption in place and also returns it. pWriteOver replaces it; pAppend adds pCaption
    ''' on a new line unless it is already contained or the result would pass 255 characters.
    ''' Example: appending " Fehlernummer : 3" to the 34-character failure text gives 34+2+17=53
    ''' characters.
    ''' </summary>
    Private Function SetCaption(ByRef mcaption As String, pCaption As String,
              Optional pWriteOver As Boolean = False, Optional pAppend As Boolean = False)
        If (mcaption = "" Or pWriteOver) Then
            mcaption = pCaption
        End If
        If mcaption <> "" And pAppend Then
            If Not mcaption.Contains(pCaption) Then
                If (mcaption.Length + pCaption.Length + vbNewLine.Length) <= 255 Then
                    mcaption &= vbNewLine & pCaption
                End If
            End If
        End If
        Return mcaption
    End Function
    ''' <summary>
    ''' An empty argument falls back to the ZertifikatKennung stored in FISKAL.
    ''' </summary>
    Private Function GetAnbieter(zpda As String) As String
        Dim rr As String = zpda
        If rr = "" Then
            Dim sql As String = "SELECT ZertifikatKennung FROM FISKAL"
            rr = pp.ConDB.ExecuteSCString(sql)
        End If
        Return rr
    End Function
    ''' <summary>
    ''' An empty argument falls back to the ZertifikatSeriennummer stored in FISKAL.
    ''' </summary>
    Private Function GetZertifikat(pZig As String) As String
        Dim rr As String = pZig
        If rr = "" Then
            Dim sql As String = "SELECT ZertifikatSeriennummer FROM FISKAL"
            rr = pp.ConDB.ExecuteSCString(sql)
        End If
        Return rr

    End Function
    ''' <summary>
    ''' Signs item.Text and fills the item's header, payload, duration and signature fields. Returns
    ''' True when signing failed and the failure state was recorded, and False on success.
    ''' </summary>
    Friend Function StartSignature(item As Anfragen, rkw As RKWrapper, zdaId As String, sigCertSerial As String) As Boolean
        Dim Result As Boolean = False
        Dim sql As String = ""
        zdaId = GetAnbieter(zdaId)
        sigCertSerial = GetZertifikat(sigCertSerial)
        ' Only texts still holding the certificate placeholder are completed and written back to
        ' Signatur by ID. A text that was already completed is signed as stored.
        If item.Text.Contains("|*|ZertifikatID|*|") = True Then
            item.Text = item.Text.Replace("|*|ZertifikatID|*|", sigCertSerial)
            If zdaId = "" Then
                ' The provider ID defaults to AT1 when neither the argument nor FISKAL supplies
                ' one.
                zdaId = "AT1"
            End If
            item.Text = "_R1-" & zdaId & "_" & item.Text

            sql = pp.ConSig.ImplantSQL("UPDATE Signatur SET Txt={$} WHERE ID={#}",
                                       item.Text, item.ID)
            pp.ConSig.ExecuteNQ(sql)
        End If

        ' The signing input is the JWS compact form header.payload, with both parts
        ' Base64url-encoded; the UTF-8 bytes of that string go to Sign.
        Dim hdr As String = Me.Base64url("{""alg"":""ES256""}")
        Dim data As String = Me.Base64url(item.Text)
        Dim jws As String = String.Format("{0}.{1}", hdr, data)
        Dim sha As Byte() = Encoding.UTF8.GetBytes(jws)
        Dim retBytes As Byte()
        Dim ts1 As TimeSpan
        Dim ts2 As TimeSpan
        Dim difference As Double
        Dim errCode As Integer = 0
        ' Measures the elapsed time around Sign in milliseconds, stored in item.Differenz.
        ts1 = New TimeSpan(Now.Ticks)
        Try
            errCode = rkw.Sign(sha, retBytes)
        Catch ex As Exception
            ' An exception from Sign is mapped to code 99 so that it takes the failure path below.
            errCode = 99
            pp.ErrorBehandelt = True
        End Try

        ts2 = New TimeSpan(Now.Ticks)
        difference = ts2.TotalMilliseconds - ts1.TotalMilliseconds

        item.Header = hdr
        item.Differenz = difference
        item.Payload = data

        If errCode = 0 Then

            Dim signature As String = Me.Base64url(retBytes)
            Dim siga1 As String = Convert.ToBase64String(retBytes)
            item.Signatur = signature
            item.Fehler = ""
            item.Information = ""
            Me.SetStatus(False, item)
            Result = False
        Else
            Try
                ' The code is shown as four hex digits, so 99 becomes 0x0063, followed by the
                ' wrapper's last error.
                item.Information = "**FEHLER** 0x" & errCode.ToString("X4") & ";" & rkw.LastError
                item.Fehler = "0x" & errCode.ToString("X4") & ";" & rkw.LastError
            Catch ex As Exception
                pp.ErrorBehandelt = True
            End Try
            ' Information is then replaced by the failure text, while Fehler keeps the code.
            item.Information = cAusfallSicherheitseinrichtung
            item.Signatur = Me.Base64url(cAusfallSicherheitseinrichtung)
            Me.SetStatus(True, item)    'AUSFALL!!!!
            Result = True
        End If
        Return Result
    End Function
    Private Function Sha256(ByVal Text As String) As Byte()
        'SHA256 hashing
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(Text)
        ' Returns the SHA-256 digest of the UTF-8 bytes of Text.
        Return System.Security.Cryptography.SHA256.Create.ComputeHash(bytes)
    End Function

End Class
