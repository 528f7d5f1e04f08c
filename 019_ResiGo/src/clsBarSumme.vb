' Keeps a chained cash register turnover record in the BarSummenList table. Construction reads the
' cash box ID and the newest row's running total and signature chain string, and Insert then
' writes a new row whose Total adds BetragBrutto to that stored total. Callers set BillNr,
' BetragBrutto and the encrypted turnover, payload, signature, key and value properties before
' Insert, because Insert only copies those fields into the row. GetTotalUmsatzAES256NEU sets both
' AESKEY and AES_Umsatz, so calling it before Insert puts its results into the same row. The
' remaining functions sum BetragBrutto by day, month or year, using the date parts Insert stores.
Imports System.Text
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports System.IO
Imports Registrierkasse

Public Class clsBarSumme

    Private mID As Integer = 0
    Private mSaveDate As DateTime
    Private mBillNr As String = ""
    Private mBillJahr As Integer = 0
    Private mBillMonat As Integer = 0
    Private mBillTag As Integer = 0
    Private mBetragBrutto As Decimal = 0
    ''' <summary>
    ''' Running total: the previous row's Total plus this BetragBrutto, or BetragBrutto alone for a
    ''' start receipt. Only Insert sets it.
    ''' </summary>
    Private mTotal As Decimal = 0
    Private mAES_Umsatz As String = ""
    'Neu
    Private mPayload As String = ""
    Private mSignatur As String = ""
    Private mAESKey As String = ""
    Private mHeader As String = ""
    Private mValue As String = ""

    ''' <summary>
    ''' Total of the row with the highest ID, read once in the constructor. Insert builds on it but
    ''' does not update it, so two Inserts on one instance both start from the same value.
    ''' </summary>
    Private iLastTotal As Decimal = 0
    ''' <summary>
    ''' getLast2 stores the whole header.payload.signature string of the last row here, not a
    ''' 10-character prefix.
    ''' </summary>
    Private iLastSignatur10Stellen As String = ""
    Private iLastID As Integer = 0
    Private iLastSignatur As String = ""
    Private eKassenID As String = ""
    Private eZertifikatSeriennummer As String = ""
    Private ePasswort As String = ""


    ''' <summary>
    ''' Both loads run here so that eKassenID and iLastTotal are ready before any encryption call or
    ''' Insert. Neither is refreshed afterwards.
    ''' </summary>
    Public Sub New()
        EinstellungenLesen()
        getLast2()
    End Sub
    Public ReadOnly Property LastTotal() As Decimal
        Get
            Return iLastTotal
        End Get
    End Property

    Public ReadOnly Property LastSignatur10Stellen() As String
        Get
            Return iLastSignatur10Stellen
        End Get
    End Property

    Public ReadOnly Property LastSignatur() As String
        Get
            Return iLastSignatur
        End Get
    End Property
    Public ReadOnly Property ID() As Integer
        Get
            Return mID
        End Get
    End Property

    Public Property BillNr() As String
        Get
            Return mBillNr
        End Get
        Set(ByVal value As String)
            mBillNr = Fl.TeststringLen(value, 10)
        End Set
    End Property
    Public ReadOnly Property BillJahr() As Integer
        Get
            Return mBillJahr
        End Get
    End Property
    Public ReadOnly Property BillMonat() As Integer
        Get
            Return mBillMonat
        End Get
    End Property
    Public ReadOnly Property BillTag() As Integer
        Get
            Return mBillTag
        End Get
    End Property
    Public Property BetragBrutto() As Decimal
        Get
            Return mBetragBrutto
        End Get
        Set(ByVal value As Decimal)
            mBetragBrutto = value
        End Set
    End Property
    Public ReadOnly Property Total() As Decimal
        Get
            Return mTotal
        End Get

    End Property
    Public Property AES_Umsatz() As String
        Get
            Return mAES_Umsatz
        End Get
        Set(ByVal value As String)
            mAES_Umsatz = value
        End Set

    End Property
    'Neu RES-185
    Public Property Payload() As String
        Get
            Return mPayload
        End Get
        Set(ByVal value As String)
            mPayload = Fl.TeststringLen(value, 255)
        End Set

    End Property
    Public Property Signatur() As String
        Get
            Return mSignatur
        End Get
        Set(ByVal value As String)
            mSignatur = Fl.TeststringLen(value, 255)
        End Set

    End Property
    Public Property AESKEY() As String
        Get
            Return mAESKey
        End Get
        Set(ByVal value As String)
            mAESKey = Fl.TeststringLen(value, 255)
        End Set

    End Property
    Public Property Header() As String
        Get
            Return mHeader
        End Get
        Set(ByVal value As String)
            mHeader = Fl.TeststringLen(value, 255)
        End Set

    End Property
    Public Property Value() As String
        Get
            Return mValue
        End Get
        Set(ByVal value As String)
            mValue = Fl.TeststringLen(value, 255)
        End Set

    End Property

    Private Sub EinstellungenLesen()

        ' The check skips the query once an ID is loaded. The query has no WHERE clause, so it
        ' relies on Fiskal holding the single cash box row.
        If eKassenID = "" Then
            'es gibt nur eine KassenID terminalID ist 1
            Dim sql As String = "SELECT CashboxID FROM Fiskal"
            eKassenID = Con.ExecuteSCString(sql)

        End If

    End Sub
    Private Sub getLast()
        'Wenn genügend Daten in der Tabelle vorhanden sind, können wir uns die
        'letzte Signatur von der Tabelle BarSummenList holen (RES-187)
        iLastID = GetMaxUmsatzzähler()
        If iLastID > 0 Then
            Dim sql As String = "SELECT Total FROM BarSummenList WHERE ID ={#};"
            sql = Fl.ImplantSQL(sql, {iLastID})
            iLastTotal = Con.ExecuteSCDec(sql)
            sql = "SELECT Signatur FROM BarSummenList WHERE ID ={#};"
            sql = Fl.ImplantSQL(sql, {iLastID})
            Dim Signatur As String = Con.ExecuteSCString(sql)
            If Signatur <> "" Then
                If Signatur.Length >= 10 Then
                    iLastSignatur = Signatur
                    iLastSignatur10Stellen = Signatur.Substring(0, 10)
                Else
                    ' UNSERE SIGNATURENLÄNGE VON 32 Zeichen wäre mir zu kurz
                    ' Ich mach mal weiter mit meiner Version RES-86

                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Treats the highest ID as the last row and rebuilds that row's chain value in compact JWS
    ''' form, header.payload.signature. The result is exposed through LastSignatur10Stellen.
    ''' </summary>
    Private Sub getLast2()
        'Wenn genügend Daten in der Tabelle vorhanden sind, können wir uns die
        'letzte Signatur von der Tabelle BarSummenList holen (RES-187)
        iLastID = GetMaxUmsatzzähler()
        ' When no ID above 0 comes back, iLastTotal and iLastSignatur10Stellen keep their initial
        ' 0 and empty string.
        If iLastID > 0 Then
            Dim sql As String = "SELECT Total FROM BarSummenList WHERE ID ={#};"
            sql = Fl.ImplantSQL(sql, {iLastID})
            iLastTotal = Con.ExecuteSCDec(sql)
            sql = "SELECT Payload,Signatur FROM BarSummenList WHERE ID={#}"
            ' Only this template is used; the assignment before it is overwritten. Replacing the
            ' asterisk with each column name below turns it into two single-column queries on the
            ' same row.
            sql = "SELECT * FROM BarSummenList WHERE ID={#}"
            sql = Fl.ImplantSQL(sql, {iLastID})

            ' The header segment is the base64url form of JSON naming ES256. Payload and Signatur
            ' are joined exactly as stored.
            Dim Header As String = Base64url("{""alg"":""ES256""}")
            Dim Payload As String = Con.ExecuteSCString(sql.Replace("*", "Payload"))
            Dim Signatur As String = Con.ExecuteSCString(sql.Replace("*", "Signatur"))
            'RES-203
            'signatur vorbereiten
            Dim WSig As String = $"{Header}.{Payload}.{Signatur}"
            iLastSignatur10Stellen = WSig

        End If
    End Sub
    Private Function Base64url(input As String) As String
        Return Base64url(Encoding.UTF8.GetBytes(input))
    End Function
    ''' <summary>
    ''' Converts standard Base64 to the URL-safe alphabet without padding. For example, bytes FB FF
    ''' give +/8=, which becomes -_8.
    ''' </summary>
    Private Function Base64url(inputBytes As Byte()) As String
        Dim base64 As StringBuilder = New StringBuilder(Convert.ToBase64String(inputBytes).TrimEnd("="c))
        base64.Replace("+"c, "-"c)
        base64.Replace("/"c, "_"c)
        Return base64.ToString()
    End Function

    Public Sub Insert(Optional pStartbeleg As Boolean = False)
        ' A single Now value supplies SaveDate and the year, month and day columns, so the date
        ' sums file the row under the same moment.
        mSaveDate = Now
        mBillJahr = mSaveDate.Year
        mBillMonat = mSaveDate.Month
        mBillTag = mSaveDate.Day
        Dim CashboxID As String = Fl.GetCashboxID
        'Neu 12.04.2022
        If pStartbeleg Then
            mTotal = mBetragBrutto
        Else
            mTotal = iLastTotal + mBetragBrutto
        End If


        ' Placeholders are filled in order from the array below, so the column list, placeholder
        ' list and array must stay aligned. The markers follow the value type: # with integers, $
        ' with strings, € with decimals and § with the date.
        Dim sql As String = "INSERT INTO BarSummenList (SaveDate,BillNr,BillJahr,BillMonat,BillTag,BetragBrutto,Total,AES_Umsatz,Payload,Signatur,AESKey,Header,SigValue,CashboxID) VALUES({§},{$},{#},{#},{#},{€},{€},{$},{$},{$},{$},{$},{$},{$});"
        ' Equals signs are stripped from the signature before it is stored, for example Base64
        ' padding at its end. mValue goes into the SigValue column.
        sql = Fl.ImplantSQL(sql, {mSaveDate, mBillNr, mBillJahr, mBillMonat, mBillTag, mBetragBrutto, mTotal, mAES_Umsatz, mPayload, mSignatur.Replace("=", ""), mAESKey, mHeader, mValue, CashboxID})

        ' The value returned here becomes this instance's ID property.
        mID = Con.ExecuteQKey(sql)


    End Sub

    Public Sub Delete(ByVal pBillNr As String)

        ' Removes every row with that bill number, duplicates included. The running Total of later
        ' rows is not recalculated.
        Dim sql As String = Fl.ImplantSQL("DELETE FROM BarsummenList WHERE BillNr={$}", {pBillNr})
        Con.ExecuteNQ(sql)


    End Sub


    Public Function GetTagessumme(ByVal Datum As DateTime) As Decimal
        ' Matches on the stored date-part columns rather than SaveDate, so the time portion of
        ' Datum has no effect.
        Dim sql As String = "SELECT Sum(BetragBrutto) AS X FROM BarSummenList WHERE BillJahr={#} AND BillMonat={#} AND BillTag={#};"
        sql = Fl.ImplantSQL(sql, {Datum.Year, Datum.Month, Datum.Day})

        Return Con.ExecuteSCDec(sql)


    End Function

    Public Function GetMonatsSumme(ByVal Jahr As Integer, ByVal Monat As Integer) As Decimal
        Dim sql As String = "SELECT Sum(BetragBrutto) AS X FROM BarSummenList WHERE BillJahr={#} AND BillMonat={#};"
        sql = Fl.ImplantSQL(sql, {Jahr, Monat})

        Return Con.ExecuteSCDec(sql)

    End Function

    Public Function GetJahresSumme(ByVal Jahr As Integer) As Decimal
        Dim sql As String = "SELECT Sum(BetragBrutto) AS X FROM BarSummenList WHERE BillJahr={#};"
        sql = Fl.ImplantSQL(sql, {Jahr})

        Return Con.ExecuteSCDec(sql)
    End Function

    Public Function TageslisteMonat(ByVal Jahr As Integer, ByVal Monat As Integer) As List(Of cBarUmsatzZyklus)
        Dim ItemL As New List(Of cBarUmsatzZyklus)
        ' Days without rows are absent from the result, so the list can be shorter than the month.
        ' Zyklus holds the day number, and the list is sorted by it.
        Dim sql As String = "SELECT Sum(BetragBrutto) AS x, BillTag FROM BarSummenList WHERE BillJahr = {#} And BillMonat ={#} GROUP BY BillTag ORDER BY BillTag;"
        sql = Fl.ImplantSQL(sql, {Jahr, Monat})
        Dim rsp As OleDb.OleDbDataReader = Con.ReaderRead(sql)

        Do While rsp.Read
            Dim x As New cBarUmsatzZyklus
            x.Umsatz = Fl.GetDec(0, rsp)
            x.Zyklus = Fl.GetInt(1, rsp)
            ItemL.Add(x)
        Loop

        Con.ReaderClos(rsp)

        Return ItemL

    End Function

    Public Function MonatslisteJahr(ByVal Jahr As Integer) As List(Of cBarUmsatzZyklus)
        Dim ItemL As New List(Of cBarUmsatzZyklus)
        ' Months without rows are absent from the result. Zyklus holds the month number, in
        ' ascending order.
        Dim sql As String = "SELECT Sum(BetragBrutto) AS x, BillMonat FROM BarSummenList WHERE BillJahr = {#} GROUP BY BillMonat ORDER BY BillMonat;"
        sql = Fl.ImplantSQL(sql, {Jahr})
        Dim rsp As OleDb.OleDbDataReader = Con.ReaderRead(sql)

        Do While rsp.Read
            Dim x As New cBarUmsatzZyklus
            x.Umsatz = Fl.GetDec(0, rsp)
            x.Zyklus = Fl.GetInt(1, rsp)
            ItemL.Add(x)
        Loop
        Con.ReaderClos(rsp)

        Return ItemL

    End Function

    ''' <summary>
    ''' The highest ID counts as the newest row, which holds only while IDs grow in insertion order.
    ''' </summary>
    Private Function GetMaxUmsatzzähler() As Integer
        'Neu: Die oberen Prozeduren sollten nicht verwendet werden. Sie sind ein Überbleibseln alter Versuche (Ver. 2.0)

        'Achtung: diese Abfrage ist nur für den Verbunden Versuch gültig
        'Bei eimem Server RES-187

        Dim sql As String = "Select MAX(ID) From BarSummenList;"

        Return Con.ExecuteSCInt(sql)

    End Function

    Public Function GetTotalUmsatzAES256(ByVal TotalNeu As Decimal) As String
        'NEU

        Dim L_Umsatz As Decimal = TotalNeu
        ' Turnover is reduced to whole hundreds. 1234.56 gives 12, 100 exactly gives 0 because the
        ' test is strictly greater than 100, and negative totals give 0.
        Dim L_UnZeroStellen As Integer = 0
        If L_Umsatz > 100 Then
            L_UnZeroStellen = CInt(Fix(L_Umsatz / 100))
        End If

        ' The result is kept in mAES_Umsatz as well as returned, so a later Insert writes it to
        ' the AES_Umsatz column.
        mAES_Umsatz = VerschlüsselnAES256(eKassenID, ePasswort, L_UnZeroStellen)


        Return mAES_Umsatz

    End Function
    Public Function GetTotalUmsatzAES256NEU(ByVal TotalNeu As Decimal, BillNr As String) As String
        'Neu: RES-170


        Dim L_AesKey As String = Fl.Signatur_GetAesKey

        Dim L_AesCBC As Byte()

        ' An empty stored key makes RKAesIcm.GenerateKey create a new one, kept Base64-encoded in
        ' AESKEY so that Insert saves it with the row. Otherwise the stored Base64 key is decoded
        ' and used.
        If L_AesKey = "" Then
            L_AesCBC = RKAesIcm.GenerateKey
            mAESKey = Convert.ToBase64String(L_AesCBC)
        Else
            mAESKey = L_AesKey
            L_AesCBC = Convert.FromBase64String(mAESKey)
        End If


        ' The amount is converted to cents as Int64: 12.34 gives 1234. Convert.ToInt64 rounds half
        ' to even, so 12.345 gives 1234. Substring(1) drops the first character of BillNr (R0042
        ' becomes 0042), and an empty BillNr throws.
        TotalNeu = TotalNeu * 100
        Dim L_res As Byte() = RKAesIcm.Encrypt(Convert.ToInt64(TotalNeu), eKassenID, BillNr.Substring(1), L_AesCBC)

        mAES_Umsatz = Convert.ToBase64String(L_res)

        Return mAES_Umsatz

    End Function

    '*****************************************
    ' Diese Funktionen werden für die VerschlüsselnVersuche der BMF verwendet
    Private Function VerschlüsselnAES256(ByVal KassenID As String, ByVal Password As String, ByVal UmsatzInHunderten As Integer) As String

        Dim L_Res As String = ""

        ' Five bytes of ciphertext are kept, and Base64 turns them into an 8-character string with
        ' one padding sign.
        Dim L_ResLength As Integer = 5          ' dh 40 Bit

        ' Die RFC wird für Key-Generierung benötigt ( anders kann man auch einen Key selber generieren)
        Dim L_Iterationen As Integer = 100
        Dim L_Keylen As Integer = 256                   ' 128
        Dim L_Salt As Byte() = New Byte(15) {}          ' ungenutzt (wird aber benötigt)

        'KassenID und Seriennummer werden aneinandergehängt, der SHA256-Hash berechnet und die ersten 16 Bytes des Hash-Werts entnommen. Dieser Wert ist der Initialization-Vector.
        Dim L_Sha256 As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create
        ' Builds one 16-byte AES block. The first 4 bytes hold the Int32 in the platform's byte
        ' order and the other 12 stay zero, so the block fits ECB without padding.
        Dim L_texTobeAESCrypted As Byte() = New Byte(15) {}
        Dim L_b As Byte() = BitConverter.GetBytes(UmsatzInHunderten)
        L_texTobeAESCrypted(0) = L_b(0)
        L_texTobeAESCrypted(1) = L_b(1)
        L_texTobeAESCrypted(2) = L_b(2)
        L_texTobeAESCrypted(3) = L_b(3)

        Using L_AESAlg As AesManaged = New AesManaged

            L_AESAlg.Mode = CipherMode.ECB
            L_AESAlg.Padding = PaddingMode.None

            ' Key Initialisieren
            L_AESAlg.KeySize = L_Keylen
            Dim L_KeyBytes As Integer = CInt(L_AESAlg.KeySize / 8)
            ' PBKDF2 over the password with 100 iterations yields the 32 key bytes required by the
            ' 256-bit key size set above.
            Dim L_RFC As New System.Security.Cryptography.Rfc2898DeriveBytes(Password, L_Salt, L_Iterationen)
            L_AESAlg.Key = L_RFC.GetBytes(L_KeyBytes)

            ' Initializingvector
            L_AESAlg.IV = HashSha256(KassenID + BillNr)

            ' Verschlüsseln 
            Using L_MSenc As MemoryStream = New MemoryStream
                ' Disposing the CryptoStream flushes the final block into the MemoryStream, so
                ' ToArray must come after its End Using.
                Using L_encryptor As CryptoStream = New CryptoStream(L_MSenc, L_AESAlg.CreateEncryptor, CryptoStreamMode.Write)
                    L_encryptor.Write(L_texTobeAESCrypted, 0, L_texTobeAESCrypted.Length)
                End Using

                Dim encrypted As Byte() = L_MSenc.ToArray

                ' Cuts the 16-byte ciphertext block down to its first L_ResLength bytes.
                ReDim Preserve encrypted(L_ResLength - 1)   ' nur ersten 40 Bit

                ' Konvertieren in ein BASE64 String
                L_Res = Convert.ToBase64String(encrypted)
            End Using

        End Using

        Return L_Res

    End Function
    ''' <summary>
    ''' Returns the first 16 bytes of the SHA-256 digest of the UTF-8 text, which is the size of an
    ''' AES IV.
    ''' </summary>
    Private Function HashSha256(ByVal Text As String) As Byte()
        Dim textA As Byte() = System.Text.Encoding.UTF8.GetBytes(Text)
        Dim hashText As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create
        Dim res As Byte() = hashText.ComputeHash(textA)
        ReDim Preserve res(15)                          ' die ersten 128 Bit
        Return res
    End Function

End Class

''' <summary>
''' One entry of a grouped turnover list: Zyklus is the day or month number and Umsatz is its
''' BetragBrutto sum.
''' </summary>
Public Class cBarUmsatzZyklus
    Public Zyklus As Integer
    Public Umsatz As Decimal
End Class
