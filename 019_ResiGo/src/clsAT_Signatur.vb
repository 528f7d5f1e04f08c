' Builds the receipt record for a fiscal signature, stores it in a signature table to be signed,
' and builds a local fallback marked as a failed security device when no signature arrives. The
' constructor reads settings from FISKAL, assembles an underscore-separated record ending in a
' hash of the previous receipt's signature, and passes it to Eintragen, which polls for the signed
' row. The fallback path fills the same result fields itself and updates the failure state in
' FiskalSTATUS through SetStatus. Callers read the results through the read-only properties once
' the constructor returns.
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography
Imports ResiGo.modResiStart
Public Class clsAT_Signatur


#Region "Enum"

#End Region

#Region "Constanten"
    ''' <summary>
    ''' On fallback this text becomes the caption and the information, and its Base64url form
    ''' becomes the signature.
    ''' </summary>
    Public Const cAusfallSicherheitseinrichtung = "Sicherheitseinrichtung ausgefallen"
#End Region

#Region "Privat"

    ''' <summary>
    ''' Filled by EinstellungenLesen before the record is built; the serial number holds a
    ''' placeholder that EintragenAusfall replaces.
    ''' </summary>
    Private eKassenID As String = ""
    Private eZertifikatSeriennummer As String = ""
    Private ePasswort As String = ""

    Private iSignatur As String
    Private iPayload As String
    Private iHeader As String
    Private iValue As String
    Private iCaption As String
    Private iInformation As String
    ''' <summary>
    ''' Starts as KeinFehler and is overwritten by the Status column of the signed row or by
    ''' SetStatus on fallback.
    ''' </summary>
    Private iStatus As eStatus = eStatus.KeinFehler

#End Region

#Region "Public"
    ''' <summary>
    ''' The amounts arrive as null, normal, ermäßigt 1, ermäßigt 2 and special, but the record lists
    ''' them as normal, ermäßigt 1, ermäßigt 2, null and special.
    ''' </summary>
    Public Sub New(ByVal BillNr As String, ByVal AESTotalAktuell As String, ByVal LastSignatur As String, MwStNull As Decimal, MwStNormal As Decimal, MwStErm1 As Decimal, MwStErm2 As Decimal, MwStSonder As Decimal, Optional pSignaturZerstoeren As Boolean = True)
        ' Problem bei Umlauten wenn Sitespid als normale Bill gemacht wird keine Tabelle Fiskal InstanceID,CashBoxID,ZertifikatSeriennummer,Passwort
        Dim Seperator As String = "_"

        Call EinstellungenLesen()

        Dim Pos2Sig As New System.Text.StringBuilder()

        Dim MwStSumme(4) As String                         '' 0 normal ,1 ermäßigt 1 , 2 ermäßigt 2, 3 = Null , 4 = Besonderer Steuersatz
        Dim DatumUhrzeit As String
        MwStSumme(0) = ConvertDecimal(MwStNormal)
        MwStSumme(1) = ConvertDecimal(MwStErm1)
        MwStSumme(2) = ConvertDecimal(MwStErm2)
        MwStSumme(3) = ConvertDecimal(MwStNull)
        MwStSumme(4) = ConvertDecimal(MwStSonder)
        Dim Jetzt As Date = Now
        ' The timestamp is the local time at construction, zero-padded as yyyy-MM-ddTHH:mm:ss,
        ' with no fractions and no offset.
        DatumUhrzeit = Jetzt.Year.ToString & "-" & Jetzt.Month.ToString.PadLeft(2, "0"c) & "-" & Jetzt.Day.ToString.PadLeft(2, "0"c)
        DatumUhrzeit &= "T" & Jetzt.Hour.ToString.PadLeft(2, "0"c) & ":" & Jetzt.Minute.ToString.PadLeft(2, "0"c) & ":" & Jetzt.Second.ToString.PadLeft(2, "0"c)

        ' The record has eleven fields joined by ten underscores: cash box ID, bill number, time,
        ' the five amounts, counter, serial placeholder and chained hash. Only the last field has
        ' no trailing separator.
        Pos2Sig.Append(eKassenID & Seperator) ' ID der zur Signaturgenerierung herangezogenen Sicherheitseinrichtung
        Pos2Sig.Append(BillNr & Seperator)
        Pos2Sig.Append(DatumUhrzeit & Seperator)     'Vollständiges Datum und vollständige Uhrzeit des Belegausstellungszeitpunktes
        Pos2Sig.Append(MwStSumme(0) & Seperator)     'Betrag gesamt inkl. USt. USt Satz 20 % 
        Pos2Sig.Append(MwStSumme(1) & Seperator)     'Betrag gesamt inkl. USt. USt Satz 10 %
        Pos2Sig.Append(MwStSumme(2) & Seperator)     'Betrag gesamt inkl. USt. USt Satz 13 %
        Pos2Sig.Append(MwStSumme(3) & Seperator)     'Betrag gesamt inkl. USt. USt Satz 0%
        Pos2Sig.Append(MwStSumme(4) & Seperator)     'Betrag gesamt inkl. USt. USt Satz besonderer Steuersatz

        Pos2Sig.Append(AESTotalAktuell & Seperator)  'Aktueller Wert des AES-256-ICM-Signaturzählers
        Pos2Sig.Append(eZertifikatSeriennummer & Seperator) ' 'Zertifikatsseriennummer aus dem Verschlüsselungszertifikat in hexadezimaler Formatierung
        ' Each record carries a short hash of the previous receipt's signature. A first receipt
        ' with no predecessor hashes the cash box ID instead.
        If LastSignatur <> "" Then
            Pos2Sig.Append(HashSigVorigerBeleg(LastSignatur)) ' Sig Vorgängerbeleg 
        Else
            Pos2Sig.Append(HashSigVorigerBeleg(eKassenID))     ' Hash der Kassenid für erste Rechnung
        End If

        Dim QRCode As String = encode(Pos2Sig.ToString)

        ' The signed result, or the fallback result, becomes the value of the signatur property.
        iSignatur = Eintragen(Pos2Sig.ToString)
    End Sub


#End Region

#Region "Privat"
    ''' <summary>
    ''' Encodes the input as UTF-8, hashes it with SHA-256 and keeps the first 8 of the 32 bytes.
    ''' Eight bytes Base64-encode to 12 characters, ending in one "=" pad.
    ''' </summary>
    Private Function HashSigVorigerBeleg(ByVal pKassenID As String) As String
        Dim payloadBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(pKassenID)

        ' Hash the bytes with SHA256
        Dim shaM = New SHA256Managed()
        Dim hashBytes = shaM.ComputeHash(payloadBytes)

        ' Copy the first 8 bytes of the hash into a new byte array
        Dim halfHashBytes(7) As Byte
        Array.Copy(hashBytes, halfHashBytes, halfHashBytes.Length)

        ' Convert the result bytes to base 64
        Return Convert.ToBase64String(halfHashBytes)
    End Function

    ''' <summary>
    ''' Inserts the record, flags the row OK, then polls up to 200 times for it to be finished. On
    ''' success, separate queries copy each result column, including Status, into the private
    ''' fields. If no signature arrives after the last poll, the same text goes to the local
    ''' fallback.
    ''' </summary>
    Private Function Eintragen(ByVal Text As String) As String
        Dim SQL As String
        SQL = Fl.ImplantSQL("INSERT INTO Signatur (Txt) VALUES ({$});", Text)
        Dim ID As Integer = ConSig.ExecuteQKey(SQL)
        SQL = Fl.ImplantSQL("UPDATE Signatur SET OK={!} WHERE ID={#}", True, ID)
        ConSig.ExecuteNQ(SQL)
        Dim i As Integer
        Do
            ' A row counts as finished only when Erledigt is true and Signatur is non-empty. An
            ' empty result means the loop keeps waiting.
            SQL = Fl.ImplantSQLAccess(True, "SELECT Signatur FROM Signatur WHERE ID={#} AND Erledigt={!}", ID, True)
            Dim Signatur As String = ConSig.ExecuteSCString(SQL)
            If Signatur <> "" Then

                SQL = Fl.ImplantSQLAccess(True, "SELECT Payload FROM Signatur WHERE ID={#} AND Erledigt={!}", ID, True)
                iPayload = ConSig.ExecuteSCString(SQL)

                SQL = Fl.ImplantSQLAccess(True, "SELECT Header FROM Signatur WHERE ID={#} AND Erledigt={!}", ID, True)
                iHeader = ConSig.ExecuteSCString(SQL)

                SQL = Fl.ImplantSQLAccess(True, "SELECT Txt FROM Signatur WHERE ID={#} AND Erledigt={!}", ID, True)
                iValue = ConSig.ExecuteSCString(SQL)

                SQL = Fl.ImplantSQLAccess(True, "SELECT Caption FROM Signatur WHERE ID={#} AND Erledigt={!}", ID, True)
                iCaption = ConSig.ExecuteSCString(SQL)

                SQL = Fl.ImplantSQLAccess(True, "SELECT Information FROM Signatur WHERE ID={#} AND Erledigt={!}", ID, True)
                iInformation = ConSig.ExecuteSCString(SQL)

                SQL = Fl.ImplantSQLAccess(True, "SELECT Status FROM Signatur WHERE ID={#} AND Erledigt={!}", ID, True)
                iStatus = ConSig.ExecuteSCInt(SQL)
                Return Signatur
            End If
            Fl.waitSeconds(0.2)
            i += 1
        Loop Until i >= 200
        Return EintragenAusfall(Text)
    End Function
    ''' <summary>
    ''' Replaces the serial placeholder with ZertifikatSeriennummer from FISKAL and adds the prefix
    ''' "_R1-", ZertifikatKennung (or "AT1" when that is empty) and "_". The prefix is added only
    ''' when the placeholder is present. Header and payload are Base64url parts as in a JWS token.
    ''' The signature is always the Base64url form of cAusfallSicherheitseinrichtung.
    ''' </summary>
    Private Function EintragenAusfall(ByVal Text As String) As String
        Dim Signatur As String = Text
        Dim Anbieter As String = ""
        Dim Zertifikat As String = ""
        Anbieter = GetAnbieter(Anbieter)
        Zertifikat = GetZertifikat(Zertifikat)
        If Signatur.Contains("|*|ZertifikatID|*|") Then
            Signatur = Signatur.Replace("|*|ZertifikatID|*|", Zertifikat)
            If Anbieter = "" Then Anbieter = "AT1"
            Signatur = "_R1-" & Anbieter & "_" & Signatur
        End If
        Dim JWSHeader As String = Base64url("{""alg"":""ES256""}")
        Dim JWSPayload As String = Base64url(Signatur)
        Dim TokenWODS As String = String.Format("{0}.{1}", JWSHeader, JWSPayload)
        Dim bToken As Byte() = Nothing
        bToken = System.Text.Encoding.UTF8.GetBytes(TokenWODS)

        Dim t1 As TimeSpan = Now.TimeOfDay


        Dim t2 As TimeSpan = Now.TimeOfDay
        Dim zeit As Double = t2.TotalMilliseconds - t1.TotalMilliseconds

        iPayload = JWSPayload
        iHeader = JWSHeader
        ' The caption must be set before SetStatus, because a permanent failure appends the error
        ' number to it.
        iCaption = cAusfallSicherheitseinrichtung
        iInformation = cAusfallSicherheitseinrichtung
        iSignatur = Base64url(cAusfallSicherheitseinrichtung)
        iValue = Signatur
        Signatur = String.Format("{0}_{1}", Signatur, iSignatur)

        SetStatus(True)
        Return iSignatur

    End Function

    ''' <summary>
    ''' Sets iStatus and returns the caption, which is empty when there is no failure. Without a
    ''' failure the status is KeinFehler. With a failure, a previous KeinFehler becomes TempAusfall.
    ''' Otherwise an Ausfalldatum more than two days old gives PerAusfall and a new error number,
    ''' and a younger one gives TempAusfall. Example: Ausfalldatum three days back and previous
    ''' TempAusfall; AddDays(2) is still before now, so the result is PerAusfall.
    ''' </summary>
    Private Function SetStatus(ByVal pAusfall As Boolean) As String
        Dim Temp_Caption As String = ""
        Dim Status As eStatus = eStatus.KeinFehler
        Dim Ausfalldatum As Date = DateSerial(1900, 1, 1)
        Dim Status_V As eStatus = GetPreviousStatus()
        Dim latest_hinweisdatum As Date = DateSerial(1900, 1, 1)
        Dim hinweisdatum As Date = DateSerial(1900, 1, 1)
        Dim aktuellesdatum As Date = Now

        hinweisdatum = DateSerial(1900, 1, 1)
        ' Creates a FiskalSTATUS row with zero counters and the current time when the table is
        ' empty. Later statements here use no WHERE clause.
        Dim SQL As String = "Select Count(ID) FROM FiskalSTATUS"
        If Con.ExecuteSCInt(SQL) = 0 Then
            SQL = Fl.ImplantSQL("Insert Into FiskalSTATUS (Fehlerzaehler,Sammelbeleg,Status,Ausfalldatum) VALUES ({#},{#},{#},{§})", 0, 0, 0, Now)
            Con.ExecuteNQ(SQL)
        End If
        SQL = "Select Ausfalldatum FROM FiskalSTATUS"
        hinweisdatum = Con.ExecuteSCDate(SQL)

        If pAusfall Then
            If Status_V = eStatus.KeinFehler Then
                Status = eStatus.TempAusfall
                Temp_Caption = cAusfallSicherheitseinrichtung
            ElseIf latest_hinweisdatum <> hinweisdatum Then
                If hinweisdatum.AddDays(2) < aktuellesdatum Then

                    If Status_V <> eStatus.PerAusfall Then
                        Status = eStatus.PerAusfall
                        Temp_Caption = cAusfallSicherheitseinrichtung
                        ' The incremented counter is stored before GetFehlernummer reads it back,
                        ' so with Fehlerzaehler 2 the caption shows 3.
                        Dim Fehlerzahler As Integer = Con.ExecuteSCInt("Select Fehlerzaehler FROM FiskalSTATUS")
                        Fehlerzahler += 1
                        SetFehlernummer(Fehlerzahler)
                        SetCaption(iCaption, " Fehlernummer : " & GetFehlernummer, False, True)
                    Else
                        Status = eStatus.PerAusfall
                        Temp_Caption = cAusfallSicherheitseinrichtung
                        Dim Fehlerzahler As Integer = Con.ExecuteSCInt("Select Fehlerzaehler FROM FiskalSTATUS")
                        Fehlerzahler += 1
                        SetFehlernummer(Fehlerzahler)
                        SetCaption(iCaption, " Fehlernummer : " & GetFehlernummer, False, True)
                    End If
                Else
                    Status = eStatus.TempAusfall
                    Temp_Caption = cAusfallSicherheitseinrichtung
                End If
            End If
        Else
            If Status_V <> eStatus.KeinFehler Then
                Status = eStatus.KeinFehler
            End If
        End If
        iStatus = Status
        Return Temp_Caption

    End Function

    Private Function GetFehlernummer() As String
        Dim fehlernummer As Long = 0
        Dim SQL As String = Fl.ImplantSQL("SELECT Fehlerzaehler FROM FiskalSTATUS ")
        fehlernummer = Con.ExecuteSCInt(SQL)
        Return fehlernummer.ToString
    End Function
    Private Sub SetFehlernummer(ByVal pZeahler As Integer)
        Dim SQL As String = Fl.ImplantSQL("UPDATE FiskalSTATUS SET Fehlerzaehler={#}", pZeahler)
        Con.ExecuteNQ(SQL)

    End Sub

    ''' <summary>
    ''' Replaces mcaption when it is empty or pWriteOver is set. With pAppend, it then adds pCaption
    ''' on a new line unless the text is already contained or the total would exceed 255. Example:
    ''' 34 characters of failure text, plus CRLF and " Fehlernummer : 3" (17 characters), gives 53,
    ''' so the number is appended.
    ''' </summary>
    Private Function SetCaption(ByRef mcaption As String, ByVal pCaption As String, Optional ByVal pWriteOver As Boolean = False, Optional ByVal pAppend As Boolean = False) As String
        If mcaption = "" Or pWriteOver Then
            mcaption = pCaption
        End If
        If mcaption <> "" And pAppend Then
            If mcaption.Contains(pCaption) = False Then
                If mcaption.Length + pCaption.Length + vbCrLf.Length <= 255 Then
                    mcaption = mcaption & vbCrLf & pCaption
                End If
            End If
        End If
        Return mcaption
    End Function

    Private Function GetPreviousStatus() As eStatus
        Dim SQL As String = "SELECT STATUS FROM FiskalSTATUS"
        Return Con.ExecuteSCInt(SQL)
    End Function

    Public Function Base64url(input As String) As String
        Return Base64url(System.Text.Encoding.UTF8.GetBytes(input))
    End Function

    ''' <summary>
    ''' Makes standard Base64 URL-safe: padding is dropped, "+" becomes "-" and "/" becomes "_". For
    ''' example, "ab+/==" becomes "ab-_".
    ''' </summary>
    Public Function Base64url(inputBytes As Byte()) As String
        Dim output = New StringBuilder(Convert.ToBase64String(inputBytes).TrimEnd("="c))
        output.Replace("+"c, "-"c)
        output.Replace("/"c, "_"c)
        Return output.ToString()
    End Function
    Private Function GetAnbieter(ByVal zpda As String) As String
        Dim zertifikatspda As String = zpda
        If zertifikatspda = "" Then
            Dim SQL As String = "SELECT ZertifikatKennung FROM FISKAL"
            zertifikatspda = Con.ExecuteSCString(SQL)
        End If
        Return zertifikatspda
    End Function

    Private Function GetZertifikat(ByVal pZig As String) As String
        Dim zertifikat As String = pZig
        If zertifikat = "" Then
            Dim SQL As String = "SELECT ZertifikatSeriennummer FROM FISKAL"

            zertifikat = Con.ExecuteSCString(SQL)
        End If
        Return zertifikat
    End Function
    ''' <summary>
    ''' Reads every FISKAL row and keeps the last row's values. The serial number is set to a
    ''' placeholder instead of a column value.
    ''' </summary>
    Private Sub EinstellungenLesen()
        Dim EinstellungSQL = "SELECT CASHBOXID,ZERTIFIKATSERIENNUMMER,PASSWORT FROM FISKAL"
        Dim RD As OleDb.OleDbDataReader = Con.ReaderRead(EinstellungSQL)
        Do While RD.Read
            eKassenID = Fl.GetString(0, RD)
            eZertifikatSeriennummer = "|*|ZertifikatID|*|"
            ePasswort = Fl.GetString(2, RD)
        Loop
        Con.ReaderClos(RD)
    End Sub


    ''' <summary>
    ''' Encodes the text as UTF-8 and decodes it again. GetString emits no byte-order mark, so
    ''' well-formed text comes back unchanged.
    ''' </summary>
    Private Function encode(ByVal str As String) As String
        Dim utf8 As New System.Text.UTF8Encoding(True)
        Dim utfBytes As Byte() = utf8.GetBytes(str)
        Return utf8.GetString(utfBytes)
    End Function

#End Region

    ''' <summary>
    ''' "F" follows the current culture, so with two decimals 7.5 becomes "7.50", or "7,50" under a
    ''' culture that uses a comma.
    ''' </summary>
    Private Function ConvertDecimal(ByVal Value As Decimal) As String
        Dim dblFormat As String = "F"

        Return Value.ToString(dblFormat)
    End Function


    Public ReadOnly Property signatur As String
        Get
            Return iSignatur
        End Get
    End Property
    Public ReadOnly Property Payload As String
        Get
            Return iPayload
        End Get
    End Property
    Public ReadOnly Property Header As String
        Get
            Return iHeader
        End Get
    End Property
    Public ReadOnly Property Value As String
        Get
            Return iValue
        End Get
    End Property
    Public ReadOnly Property Caption As String
        Get
            Return iCaption
        End Get
    End Property
    Public ReadOnly Property Information As String
        Get
            Return iInformation
        End Get
    End Property
    Friend ReadOnly Property Status As eStatus
        Get
            Return iStatus
        End Get
    End Property
    Private Function Sha256(ByVal Text As String) As Byte()

        Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(Text)

        Dim s As Byte() = System.Security.Cryptography.SHA256.Create().ComputeHash(bytes)
        Array.Resize(s, 16)
        Return s
    End Function

End Class
