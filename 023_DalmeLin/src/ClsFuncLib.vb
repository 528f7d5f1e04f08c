' Reads typed values from OleDb readers and DataRows without failing on DBNull, cleans up numeric
' strings, rounds halves away from zero, and writes hash-chained protocol rows to the database.
' Each Get overload returns a fixed default (empty string, 0, False or MinDatum) when the column
' holds DBNull, and otherwise returns the column value converted to the requested type. Both
' protocol writers follow the same order: insert the row, take its new key, look up the highest ID
' below it, build an SHA-1 hash over both IDs and the row data, and store that hash back into the
' new row. SignaturBistDuDa reads the company's configured signature unit to decide whether a
' check is needed. For DE it inserts a request row of its own and polls it, waiting between polls
' with waitSeconds.
Imports System.IO
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Data
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading


Public Class ClsFuncLib

    Dim mSQLServer As Boolean = False

    ' Ermittelt einen String  aus dem OleDb-Reader (bei null -> "")
    Public Shared Function GetString(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As String
        ' The reader overloads read the current row, so Read must already have returned True on
        ' DataOj; an index outside the column range or an unknown field name makes the reader
        ' throw rather than return the default.
        Dim ReSt As String
        ReSt = ""
        If Not IsDBNull(DataOj.Item(Index)) Then
            ' GetString requires a text column and throws on any other type, whereas the
            ' field-name overload goes through ToString and turns a number such as 42 into "42".
            ReSt = DataOj.GetString(Index)
        End If

        Return ReSt
    End Function

    ' Ermittelt einen String  aus dem OleDb-Reader (bei null -> "")
    Public Shared Function GetString(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As String
        Dim ReSt As String

        ReSt = ""
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            ReSt = DataOj.Item(FeldName).ToString
        End If

        Return ReSt
    End Function

    ' Ermittelt einen Int32 aus dem OleDb-Reader (bei null -> 0)
    Public Shared Function GetInt(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Integer
        Dim ReInt As Integer


        ReInt = 0
        If Not IsDBNull(DataOj.Item(Index)) Then
            ReInt = DataOj.GetInt32(Index)
        End If

        Return ReInt
    End Function

    ' Ermittelt einen Int32 aus dem OleDb-Reader (bei null -> 0)
    Public Shared Function GetInt(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Integer
        Dim ReInt As Integer

        ReInt = 0
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            ' The Object-to-Integer assignment uses Visual Basic conversion rules, so a fractional
            ' column value is rounded to even: 2.5 gives 2 and 3.5 gives 4. A text value such as
            ' "12" is parsed to 12.
            ReInt = DataOj.Item(FeldName)
        End If

        Return ReInt
    End Function

    ' Ermittelt einen Int16 aus dem OleDb-Reader (bei null -> 0)
    Friend Function GetInt16(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Integer
        Dim ReInt As Integer


        ReInt = 0
        If Not IsDBNull(DataOj.Item(Index)) Then
            ReInt = DataOj.GetInt16(Index)
        End If

        Return ReInt
    End Function

    ' Ermittelt einen Int16 aus dem OleDb-Reader (bei null -> 0)
    Friend Function GetInt16(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Integer
        Dim ReInt As Integer

        ReInt = 0
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            ReInt = DataOj.Item(FeldName)
        End If

        Return ReInt
    End Function

    ' Ermittelt einen Double aus dem OleDb-Reader (bei null -> 0)
    Public Shared Function GetDbl(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Double
        Dim ReDbl As Double
        ReDbl = 0
        If Not IsDBNull(DataOj.Item(Index)) Then
            ReDbl = DataOj.GetDouble(Index)
        End If

        Return ReDbl
    End Function

    ' Ermittelt einen Double aus dem OleDb-Reader (bei null -> 0)
    Public Shared Function GetDbl(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Double
        Dim ReDbl As Double

        ReDbl = 0
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            ReDbl = DataOj.Item(FeldName)
        End If
        Return ReDbl
    End Function


    ' Ermittelt einen Decimal aus dem OleDb-Reader (bei null -> 0)
    Public Shared Function GetDec(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Decimal
        Dim ReDec As Decimal
        ReDec = 0
        If Not IsDBNull(DataOj.Item(Index)) Then
            ReDec = DataOj.GetDecimal(Index)
        End If

        Return ReDec
    End Function

    ' Ermittelt einen Decimal aus dem OleDb-Reader (bei null -> 0)
    Public Shared Function GetDec(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Decimal
        Dim ReDec As Decimal

        ReDec = 0
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            ReDec = DataOj.Item(FeldName)
        End If

        Return ReDec
    End Function

    ' Ermittelt einen Single aus dem OleDb-Reader (bei null -> 0)
    Public Shared Function GetSng(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Single
        Dim ReSng As Single
        ReSng = 0
        If Not IsDBNull(DataOj.Item(Index)) Then
            ReSng = DataOj.GetFloat(Index)
        End If

        Return ReSng
    End Function

    ' Ermittelt einen Single aus dem OleDb-Reader (bei null -> 0)
    Public Shared Function GetSng(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Single
        Dim ReSng As Single

        ReSng = 0
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            ReSng = DataOj.Item(FeldName)
        End If

        Return ReSng
    End Function


    ' Ermittelt einen Boolean aus dem OleDb-Reader (bei null -> False)
    Public Shared Function GetBool(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Boolean
        Dim ReBo As Boolean
        ReBo = False
        If Not IsDBNull(DataOj.Item(Index)) Then
            ReBo = DataOj.GetBoolean(Index)
        End If

        Return ReBo
    End Function

    ' Ermittelt einen Boolean aus dem OleDb-Reader (bei null -> False)
    Public Shared Function GetBool(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Boolean
        Dim ReBo As Boolean

        ReBo = False
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            ReBo = DataOj.Item(FeldName)
        End If

        Return ReBo
    End Function

    ' Ermittelt einen Date aus dem OleDb-Reader (bei null -> MinDatum)
    Public Shared Function GetDate(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Date
        Dim ReDat As Date

        ' A DBNull date comes back as MinDatum, so callers detect an empty date column by
        ' comparing the result with MinDatum.
        ReDat = MinDatum
        If Not IsDBNull(DataOj.Item(Index)) Then
            ReDat = DataOj.GetDateTime(Index)
        End If

        Return ReDat
    End Function

    ' Ermittelt einen Date aus dem OleDb-Reader (bei null -> MinDatum)
    Public Shared Function GetDate(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Date
        Dim ReDat As Date

        ReDat = MinDatum
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            ReDat = DataOj.Item(FeldName)
        End If

        Return ReDat
    End Function

    ' Ermittelt einen String  aus dem DataRow (bei null -> "")
    Public Shared Function GetString(ByVal Index As Integer, ByVal DataOj As DataRow) As String
        Dim ReSt As String

        ReSt = ""
        If Not IsDBNull(DataOj.Item(Index)) Then
            ReSt = DataOj.Item(Index)
        End If

        Return ReSt
    End Function

    ' Ermittelt einen String  aus dem DataRow (bei null -> "")
    Public Shared Function GetString(ByVal FeldName As String, ByVal DataOj As DataRow) As String
        Dim ReSt As String
        ReSt = ""
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            ReSt = DataOj.Item(FeldName).ToString
        End If

        Return ReSt
    End Function

    ' Ermittelt einen Int32 aus dem DataRow (bei null -> 0)
    Public Shared Function GetInt(ByVal Index As Integer, ByVal DataOj As DataRow) As Integer
        Dim ReInt As Integer


        ReInt = 0
        If Not IsDBNull(DataOj.Item(Index)) Then
            ' Like the reader's field-name overloads, the DataRow getters convert the boxed value
            ' by Visual Basic rules, so a Decimal 7.5 read through an Integer getter becomes 8.
            ReInt = DataOj.Item(Index)
        End If

        Return ReInt
    End Function

    ' Ermittelt einen Int32 aus dem DataRow (bei null -> 0)
    Public Shared Function GetInt(ByVal FeldName As String, ByVal DataOj As DataRow) As Integer
        Dim ReInt As Integer
        ReInt = 0
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            ReInt = DataOj.Item(FeldName)
        End If

        Return ReInt
    End Function

    ' Ermittelt einen Decimal aus dem DataRow (bei null -> 0)
    Public Shared Function GetDec(ByVal Index As Integer, ByVal DataOj As DataRow) As Decimal
        Dim ReDec As Decimal

        ReDec = 0
        If Not IsDBNull(DataOj.Item(Index)) Then
            ReDec = DataOj.Item(Index)
        End If

        Return ReDec
    End Function

    ' Ermittelt einen Decimal aus dem DataRow (bei null -> 0)
    Public Shared Function GetDec(ByVal FeldName As String, ByVal DataOj As DataRow) As Decimal
        Dim ReDec As Decimal
        ReDec = 0
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            ReDec = DataOj.Item(FeldName)
        End If

        Return ReDec
    End Function

    ' Ermittelt einen Single aus dem DataRow (bei null -> 0)
    Public Shared Function GetSng(ByVal Index As Integer, ByVal DataOj As DataRow) As Single
        Dim ReSng As Single


        ReSng = 0
        If Not IsDBNull(DataOj.Item(Index)) Then
            ReSng = DataOj.Item(Index)
        End If

        Return ReSng
    End Function

    ' Ermittelt einen Single aus dem DataRow (bei null -> 0)
    Public Shared Function GetSng(ByVal FeldName As String, ByVal DataOj As DataRow) As Single
        Dim ReSng As Single


        ReSng = 0
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            ReSng = DataOj.Item(FeldName)
        End If

        Return ReSng
    End Function


    ' Ermittelt einen Boolean aus dem DataRow (bei null -> False)
    Public Shared Function GetBool(ByVal Index As Integer, ByVal DataOj As DataRow) As Boolean
        Dim ReBo As Boolean


        ReBo = False
        If Not IsDBNull(DataOj.Item(Index)) Then
            ReBo = DataOj.Item(Index)
        End If

        Return ReBo
    End Function

    ' Ermittelt einen Boolean aus dem DataRow (bei null -> False)
    Public Shared Function GetBool(ByVal FeldName As String, ByVal DataOj As DataRow) As Boolean
        Dim ReBo As Boolean
        ReBo = False
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            ReBo = DataOj.Item(FeldName)
        End If

        Return ReBo
    End Function

    ' Ermittelt einen Date aus dem DataRow (bei null -> MinDatum)
    Public Shared Function GetDate(ByVal Index As Integer, ByVal DataOj As DataRow) As Date
        Dim ReDat As Date


        ReDat = MinDatum
        If Not IsDBNull(DataOj.Item(Index)) Then
            ReDat = DataOj.Item(Index)
        End If

        Return ReDat
    End Function

    ' Ermittelt einen Date aus dem DataRow (bei null -> MinDatum)
    Public Shared Function GetDate(ByVal FeldName As String, ByVal DataOj As DataRow) As Date
        Dim ReDat As Date
        ReDat = MinDatum
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            ReDat = DataOj.Item(FeldName)
        End If

        Return ReDat
    End Function

    ''' <summary>
    ''' Keeps only digits, dots, commas and minus signs, then collapses each repeated run of one of
    ''' them into a single character; e.g. "EUR -1.,,234..5" becomes "-1.,234.5". The result is not
    ''' checked for being a number, so mixed separators and a minus in the middle, as in "5-3",
    ''' stay. InSt must not be Nothing, because its Length is read first; an empty input returns "".
    ''' </summary>
    Public Shared Function ClearNumericStringToFload(ByVal InSt As String) As String
        ' Static, so the expression is built on the first call and reused by every later call of
        ' this function.
        Static mRegEx As New Regex("[^0-9.,-]")
        Dim ReSt As String = ""

        If InSt.Length > 0 Then
            ReSt = mRegEx.Replace(InSt, "")
            ' Replace works in one non-overlapping pass, so "---" only shrinks to "--"; the loop
            ' repeats until no doubled sign is left, giving "-".
            While ReSt.IndexOf("--") > -1
                ReSt = ReSt.Replace("--", "-")
            End While
            While ReSt.IndexOf(",,") > -1
                ReSt = ReSt.Replace(",,", ",")
            End While
            While ReSt.IndexOf("..") > -1
                ReSt = ReSt.Replace("..", ".")
            End While
        End If

        Return ReSt
    End Function

    Public Shared Function ClearNumericStringToInt(ByVal InSt As String) As String
        Static mRegEx As New Regex("[^0-9-]")
        Dim ReSt As String = ""

        If InSt.Length > 0 Then
            ReSt = mRegEx.Replace(InSt, "")
            While ReSt.IndexOf("--") > -1
                ReSt = ReSt.Replace("--", "-")
            End While
        End If

        Return ReSt
    End Function

    ''' <summary>
    ''' Drops everything but digits, so the sign and separators vanish: "-12,5" gives "125".
    ''' </summary>
    Public Shared Function ClearNumericStringToAbs(ByVal InSt As String) As String
        Static mRegEx As New Regex("[^0-9]")
        Dim ReSt As String = ""

        If InSt.Length > 0 Then
            ReSt = mRegEx.Replace(InSt, "")
        End If

        Return ReSt
    End Function

    ''' <summary>
    ''' True for Nothing, for "" and for text made only of whitespace such as "  "; any visible
    ''' character gives False.
    ''' </summary>
    Public Shared Function IsLeerStr(ByVal TestString As String) As Boolean
        Dim ReBo As Boolean
        If Not IsNothing(TestString) Then
            If TestString.Trim.Length = 0 Then
                ReBo = True
            Else
                ReBo = False
            End If
        Else
            ReBo = True
        End If
        Return ReBo
    End Function

    ''' <summary>
    ''' Cuts TString to at most SLen characters, e.g. "abcdef" with 3 gives "abc"; an SLen of 0 or
    ''' below means no limit. And evaluates both sides, so TString must not be Nothing even when
    ''' SLen is 0.
    ''' </summary>
    Public Function TeststringLen(ByVal TString As String, ByVal SLen As Integer) As String
        If SLen > 0 And TString.Length > SLen Then
            TString = TString.Substring(0, SLen)
        End If

        Return TString
    End Function

    ''' <summary>
    ''' Returns True straight away when the company has neither an AT nor a DE unit. For AT the
    ''' result is True only with pOnlyDECheck; otherwise the Select falls through and ok stays
    ''' False. For DE a test request is written and its answer polled.
    ''' </summary>
    Public Function SignaturBistDuDa(Optional ByVal pOnlyDECheck As Boolean = False) As Boolean
        Dim ok As Boolean = False
        Dim SigUnit As eSignaturUnit = ModStart.Fl.TSE_GetSignaturUnitCompany()

        If Not SigUnit = eSignaturUnit.SignaturAT And Not SigUnit = eSignaturUnit.SignaturDE Then
            Return True
        End If

        Select Case SigUnit
            Case eSignaturUnit.SignaturAT
                ' The till's check (pOnlyDECheck, its only call) asks only the German TSE, as in 019's copy.
                If pOnlyDECheck Then Return True

            Case eSignaturUnit.SignaturDE
                'Test ob SignaturService läuft
                Dim vSQL = ConDB.ImplantSQL("INSERT INTO TSESignatur (Signatur) VALUES ({$});", "**EXEPRUEFUNG**")
                ' The request row goes through ConSig, while the company setting came through
                ' ConDB; its key SigID is the row the loop below polls, and that row's Signatur is
                ' read only once its Erledigt flag is True.
                Dim SigID = ConSig.ExecuteQKey(vSQL)
                Dim SigString As String
                Dim z As Integer = 0

                ' Each empty answer waits 0.1 s and counts one try; after 70 such tries, roughly
                ' seven seconds, the check gives up with False.
                Do
                    vSQL = ConDB.ImplantSQL("SELECT Signatur FROM TSESignatur WHERE ID={#} AND Erledigt={!}", SigID, True)
                    SigString = ConSig.ExecuteSCString(vSQL)

                    If SigString <> "" Then
                        ' The comparison ignores case, so "ok" or "Ok" also count as success.
                        If SigString.ToUpper = "OK" Then
                            ok = True
                            Return ok
                        End If
                        ' An answer "FAIL - no device" shows "no device" to the user and returns
                        ' False; a bare "FAIL - " returns False without a message.
                        Dim VonSt As String = "FAIL - "
                        If SigString.StartsWith(VonSt) Then
                            Dim TextSt As String = ""
                            TextSt = SigString.Remove(0, VonSt.Length)
                            If Not TextSt.Trim = "" Then
                                Mel.Message(TextSt)
                            End If
                            ok = False
                            Return ok
                        End If
                    Else
                        Me.waitSeconds(0.1)
                        z = z + 1
                    End If
                Loop Until z >= 70

                ok = False
                Return ok

            Case eSignaturUnit.None
                ok = True
        End Select
        Return ok
    End Function


    Public Function TSE_GetSignaturUnitCompany() As eSignaturUnit
        ' Takes the scalar from Companys and casts it by the enum's order: 0 is None, 1
        ' SignaturAT, 2 SignaturDE.
        Dim vSQL As String = ConDB.ImplantSQL("SELECT SignaturUnit FROM Companys")
        Return CType(ConDB.ExecuteSCInt(vSQL), eSignaturUnit)

    End Function

    Friend Sub waitSeconds(ByVal Second As Single)
        'Test auf Mitternacht
        If TimeOfDay < #11:59:55 PM# Then
            ' Spins on DateAndTime.Timer, the seconds since midnight, calling DoEvents so the
            ' window keeps handling messages meanwhile. Timer restarts at 0 at midnight, so a wait
            ' spanning it would not end until Timer climbs back the next day. The check above
            ' therefore skips the wait entirely in the last five seconds of the day: at 23:59:57
            ' the call returns at once.
            Dim TimeAkt As Double = DateAndTime.Timer + Second
            While DateAndTime.Timer < TimeAkt
                Application.DoEvents()
            End While
        End If
    End Sub

    Friend Sub SchreibProblemLog(ByVal LogText As String)
        Dim FS As StreamWriter


        ' Appends one line of short date, long time and text to ProblemLog.txt, creating the file
        ' when it is absent; AppPfad is joined directly, so it must end with a path separator.
        FS = File.AppendText(AppPfad & "ProblemLog.txt")
        FS.WriteLine("{0} {1} {2}", Date.Now.ToShortDateString(),
                    Date.Now.ToLongTimeString(), LogText)
        FS.Flush()
        FS.Close()
    End Sub

#Region "SignaturDE-Arbeitsprotokoll schreiben "
    ''' <summary>
    ''' Writes to the DE protocol with an empty user, so the default user name is stored, and with
    ''' message type Andere.
    ''' </summary>
    Friend Sub Schreib_TSE_Eintrag(ByVal pText As String)
        Schreibe_TSEEintrag(pText, "", eSignaturProtokollDB.SignaturDE, eSignaturMessage.Andere)
    End Sub
#End Region

    ''' <summary>
    ''' Does nothing for an empty pWorkText. The AT and DE protocol tables use different column
    ''' names, so each branch builds its own insert. With pErfassungDaten the AT branch also records
    ''' product version, cash box ID, signing type and key taken from Fiskal.
    ''' </summary>
    Private Sub Schreibe_TSEEintrag(ByVal pWorkText As String, ByVal pUser As String, ByVal pDBType As eSignaturProtokollDB,
                                     Optional ByVal pMessageTyp As eSignaturMessage = eSignaturMessage.Andere,
                                     Optional ByVal pErfassungDaten As Boolean = True)
        Dim PVersion As String = ""
        Dim CashBoxID As String = ""
        Dim SignaturTyp As eSignierTyp = eSignierTyp.Kein
        Dim AESKey As String = ""
        Dim MySql As String
        Dim MyUser As String = ""

        'User
        If pUser <> "" Then
            MyUser = pUser
        Else
            MyUser = "SyreRio Dialog"
        End If
        'pWorkText 255 Zeichen max
        If Not pWorkText = "" Then
            ' Long text is cut to 255 characters before both the insert and the hash, so the
            ' stored text and the hashed text match.
            pWorkText = ModStart.Fl.TeststringLen(pWorkText, 255)
            Dim MessageDB As String = Get_MessageDB(pDBType)

            Dim MyDate As Date = Now
            MySql = ""
            If pDBType = eSignaturProtokollDB.SignaturAT Then
                If pErfassungDaten Then
                    ConDB.ExecuteSCString("SELECT CASHBOXID FROM Fiskal")
                    CashBoxID = ConDB.ExecuteSCString("SELECT CASHBOXID FROM Fiskal")
                    PVersion = Application.ProductVersion
                    SignaturTyp = CType(ConDB.ExecuteSCInt("SELECT Fiskaltyp FROM Fiskal"), eSignierTyp)
                    AESKey = ConDB.ExecuteSCString("SELECT Aeskey FROM Fiskal")
                End If

                MySql = "INSERT INTO " & MessageDB & " (Worktext,UsersID,Datum,MessageTyp,PVersion,CashboxID,SignaturTyp,AesKey)" &
                        " VALUES ({$},{$},{§},{#},{$},{$},{#},{$})"
                MySql = ConDB.ImplantSQL(MySql, pWorkText, MyUser, MyDate, pMessageTyp, PVersion, CashBoxID, SignaturTyp, AESKey)

            ElseIf pDBType = eSignaturProtokollDB.SignaturDE Then
                If pErfassungDaten Then
                    CashBoxID = ConDB.ExecuteSCString(ConDB.ImplantSQL("SELECT TOP 1 CRSerialnumber FROM Fiskal"))

                    PVersion = Application.ProductVersion
                End If
                'ACHTUNG - Abweichende DB-Bezeichnungen zu AT-Signatur
                MySql = "INSERT INTO " & MessageDB & " (WORKTEXT,USERID,DATUM,PROTOKOLLTYPE,ANZEIGETYP,MESSAGENUMBER)" &
                        " VALUES ({$},{$},{§},{#},{#},{#})"
                MySql = ConDB.ImplantSQL(MySql, pWorkText, MyUser, MyDate, pMessageTyp, SignaturTyp, SignaturTyp)

            End If
            ' The key returned for the insert is taken as the new row's ID, used below both in the
            ' hash and in the final update.
            Dim newID As Integer = ConDB.ExecuteQKey(MySql)

            ' The chain link is the highest ID below the new one, not the row last written by
            ' time, so the hash ties each row to its direct predecessor by ID.
            MySql = "SELECT TOP 1 id FROM " & MessageDB & " WHERE id < {#} ORDER BY id DESC"
            MySql = ConDB.ImplantSQL(MySql, newID)
            Dim MessageNr As Integer = ConDB.ExecuteSCInt(MySql)

            ' MyDate.ToString follows the current culture, so checking a stored hash later needs
            ' the same culture and the same date value. For example, previous ID 41, new ID 42 and
            ' text "X" give "PosSig4142" followed by the date, the user and "X".
            Dim PreHash As String = "PosSig" & MessageNr.ToString & newID.ToString _
                                    & MyDate.ToString & MyUser & pWorkText
            Dim newHash As String = SHA1StringHash(PreHash)
            MySql = ConDB.ImplantSQL("UPDATE " & MessageDB & " SET Hashcode={$} WHERE ID={#}", newHash, newID)
            ConDB.ExecuteNQ(MySql)

        End If
    End Sub

    ''' <summary>
    ''' Leaves without writing when WorkText or Cnf.CID is empty. The text is cut to 255 characters,
    ''' and a missing ReservNr is fetched from Guests for a positive GastID. The row is then
    ''' inserted and chained by hash in the same order as the TSE protocol, with "PB16" as prefix
    ''' and with GastID, ReservNr and Konto also hashed.
    ''' </summary>
    Friend Sub SchreibArbeitsProtokoll(ByVal WorkText As String, Optional GastID As Integer = 0,
                                       Optional ByVal ReservNr As String = "", Optional ByVal Konto As Integer = 0)

        If WorkText = "" Or Cnf.CID = "" Then
            Exit Sub
        End If

        'Case - Text länger 255: kappen wegen DB-Typ
        WorkText = ModStart.Fl.TeststringLen(WorkText, 255)

        'Test-ob ReservNr leer ist und GastID > 1
        Dim MySql As String
        Dim ArbID As Integer, NewID As Integer
        Dim PreHash As String, newHash As String

        If ReservNr = "" And GastID > 0 Then
            MySql = "SELECT ReservNr FROM Guests WHERE GastID=" & GastID.ToString & ";"
            ReservNr = ConDB.ExecuteSCString(MySql)
            ' The stored reservation number loses its first two characters, e.g. "XY1234" becomes
            ' "1234"; a value shorter than two characters is kept as it is.
            If ReservNr.Length >= 2 Then ReservNr = ReservNr.Substring(2)
        End If

        Dim MyDate As Date = Date.Now
        MySql = "INSERT INTO ArbeitsProtokoll (CID, Datum, User_ID, ReservNr, GastID, WorkText,Konto)" &
                " VALUES({$},{§},{$},{$},{#},{$},{#});"
        MySql = ConDB.ImplantSQL(MySql, Cnf.CID, MyDate, "SyreRio Dialog", ReservNr, GastID, WorkText, Konto)
        NewID = ConDB.ExecuteQKey(MySql)

        MySql = "SELECT TOP 1 id FROM Arbeitsprotokoll WHERE id < {#} ORDER BY id DESC"
        MySql = ConDB.ImplantSQL(MySql, NewID)
        ArbID = ConDB.ExecuteSCInt(MySql)

        PreHash = "PB16" & ArbID.ToString & NewID.ToString & MyDate.ToString & "SyreRio Dialog" & ReservNr & GastID.ToString & WorkText & Konto.ToString
        newHash = SHA1StringHash(PreHash)
        MySql = ConDB.ImplantSQL("UPDATE ARBEITSPROTOKOLL SET Hashcode={$} WHERE ID={#}", newHash, NewID)
        ConDB.ExecuteNQ(MySql)
    End Sub

    ''' <summary>
    ''' Returns the SHA-1 digest as 40 uppercase hex digits. Encoding.ASCII turns every non-ASCII
    ''' character into "?", so texts differing only in umlauts, e.g. "ä" and "ö", give the same
    ''' hash.
    ''' </summary>
    Public Function SHA1StringHash(ByVal strString As String) As String
        Dim SHA1Obj As New System.Security.Cryptography.SHA1CryptoServiceProvider
        Dim bytesToHash() As Byte
        Dim bytHash() As Byte
        Dim strHash As String = ""
        Dim strMyHash As String = ""

        bytesToHash = System.Text.Encoding.ASCII.GetBytes(strString)
        bytHash = SHA1Obj.ComputeHash(bytesToHash)

        For Z As Integer = 0 To bytHash.Length - 1
            ' Hex drops leading zeros, so byte 10 gives "A" and is padded to "0A", keeping two
            ' digits per byte.
            strMyHash = Hex(bytHash(Z))
            If Len(strMyHash) = 1 Then
                strMyHash = "0" & strMyHash
            End If
            strHash = strHash & strMyHash
        Next
        Return strHash
    End Function

    ''' <summary>
    ''' Kaufmännisches Runden, da MS-Round nur auf Null rundet
    ''' </summary>
    Friend Function CommercialRound(ByVal value As Decimal, ByVal dec As Integer) As Decimal

        Return Runden(value, dec)

    End Function
    Private Function Runden(ByVal value As Decimal, ByVal dec As Integer) As Decimal

        Dim valShift As Decimal
        Dim valFloor As Decimal

        ' dec shifts the decimal point: with dec 2 the factor is 100. A negative dec rounds to
        ' tens and beyond, e.g. dec -1 turns 1234.5 into 123.45, floor 123, result 1230. Zero
        ' stays zero because Math.Sign(0) is 0, and a product beyond Decimal's range throws
        ' OverflowException.
        valShift = value * CDec(10 ^ dec)
        valFloor = Math.Floor(Math.Abs(valShift))

        ' Rounds halves away from zero: 2.345 with dec 2 gives 234.5, floor 234, remainder 0.5, so
        ' 2.35, where Math.Round's default gives 2.34; -2.345 becomes -2.35.
        If Math.Abs(valShift) - valFloor >= 0.5 Then
            Runden = Math.Sign(valShift) * (valFloor + 1) / CDec(10 ^ dec)
        Else
            Runden = Math.Sign(valShift) * valFloor / CDec(10 ^ dec)
        End If

    End Function

    ''' <summary>
    ''' Looks up CRSerialNumber of the Workstations row whose Workstations_ID equals pWorkstationId.
    ''' </summary>
    Public Function TSE_GETSerialnumberFromWorkstationID(ByVal pWorkstationId As String) As String
        Dim vSQL = ConDB.ImplantSQL("SELECT CRSerialNumber FROM Workstations WHERE Workstations_ID={$}", pWorkstationId)
        Return ConDB.ExecuteSCString(vSQL)
    End Function

    ''' <summary>
    ''' Maps the protocol type to its table name, FiskalMessage for AT and SignaturDEProtokoll for
    ''' DE; any other value gives "".
    ''' </summary>
    Private Function Get_MessageDB(ByVal pDBType As eSignaturProtokollDB) As String
        Dim back As String = ""

        Select Case pDBType
            Case eSignaturProtokollDB.SignaturAT
                back = "FiskalMessage"
            Case eSignaturProtokollDB.SignaturDE
                back = "SignaturDEProtokoll"
        End Select

        Return back
    End Function

End Class
