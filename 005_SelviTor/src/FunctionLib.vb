' Collects helpers for a larger application. It reads and writes INI files through the Win32
' private-profile API, cleans and checks strings, turns a font into a "name;size;style" string and
' back, and rounds decimals. Rounding is either half away from zero or to steps of 0.05, chosen by
' the IsRappenrundung flag. It also writes work-log rows to a database with an SHA-1 hash.
' Instance state is the culture decimal separator, the rounding flag and the SW stopwatch. Several
' members use StartWEB.pp (Path, CID, ConDB), so that must be set up before they are called.
#Region " Imports "
Imports System
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security
Imports System.Security.Cryptography

#End Region

#Region " Classes and Structures "
Public Class FunctionLib

#Region " Private Data "
    ''' <summary>
    ''' Only StopUhr(True) assigns this; calling StopUhr(False) first leaves it Nothing, and the
    ''' Stop call then throws a NullReferenceException.
    ''' </summary>
    Private SW As Stopwatch

#End Region

    ''' <summary>
    ''' Read once, when the instance is created, from the current culture. CreateFont and
    ''' CreateFontsyle turn both "." and "," into this character so that CSng can parse a stored
    ''' size.
    ''' </summary>
    Private iDecimalSeparator As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
    ''' <summary>
    ''' Chooses the rounding mode used by CommercialRound; False by default, so plain
    ''' half-away-from-zero rounding applies until the property is set.
    ''' </summary>
    Private iRappenrundung As Boolean = False

    Public Property IsRappenrundung() As Boolean
        Get
            Return iRappenrundung
        End Get
        Set(ByVal value As Boolean)
            iRappenrundung = value
        End Set
    End Property
#Region " Declarations "

    ''' <summary>
    ''' Copies the value into the buffer and returns the number of characters copied, without the
    ''' closing null. The callers pass "" as the default, so a missing key gives length 0.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetPrivateProfileString", SetLastError:=True)> _
        Private Shared Function GetPrivateProfileString _
        (ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As Text.StringBuilder, _
        ByVal nSize As Int32, _
        ByVal lpFileName As String) As Int32
    End Function

    <DllImport("kernel32.dll", EntryPoint:="WritePrivateProfileString", SetLastError:=True)> _
        Private Shared Function WritePrivateProfileString _
            (ByVal lpAppName As String, _
             ByVal lpKeyName As String, _
             ByVal lpString As String, _
             ByVal lpFileName As String) As Int32
    End Function

#End Region

#Region " INI Functions "


    ''' <summary>
    ''' Stores "1" or "0". INIGetBool reads both back and also accepts "-1", "true" and "false".
    ''' </summary>
    Public Sub INISetBoolValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String, ByVal Value As Boolean)

        Dim txValue As String = ""

        If Value Then
            txValue = "1"
        Else
            txValue = "0"
        End If

        WritePrivateProfileString(Sect, Key, txValue, IniName)

    End Sub

    Public Sub INISetValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String, ByVal Value As String)

        WritePrivateProfileString(Sect, Key, Value, IniName)

    End Sub

    Public Function INIGetValue(ByVal IniName As String, _
                                ByVal Sect As String, _
                                ByVal Key As String) As String

        'Read a String from an INI file
        Dim sLen As Int32
        ' The API cuts longer values to fit this 255-character buffer.
        Dim Buffer As New Text.StringBuilder(255)

        sLen = GetPrivateProfileString(Sect, Key, "", Buffer, Buffer.Capacity, IniName)

        ' sLen trims the buffer to what the API wrote. Each double quote becomes a space rather
        ' than being removed, so a stored "Text" comes back as " Text " with both spaces.
        Return Buffer.ToString.Substring(0, sLen).Replace(ControlChars.Quote, Chr(32))

    End Function

    Public Function INIGetBool(ByVal IniName As String, _
                               ByVal Sect As String, _
                               ByVal Key As String) As Boolean

        'Read a boolean value from an INI file
        Dim sLen As Int32
        Dim Buffer As New Text.StringBuilder(255)
        Dim temp As String = ""
        Dim Result As Boolean = False

        sLen = GetPrivateProfileString(Sect, Key, "", Buffer, Buffer.Capacity, IniName)
        ' Lower-cased so that "TRUE" or "False" match the literals below.
        temp = Buffer.ToString.Substring(0, sLen).ToLower
        If temp <> "" Then
            ' Any other text, such as "yes" or "2", matches neither branch and leaves Result
            ' False.
            If temp = "0" Or temp = "false" Then
                Result = False
            ElseIf temp = "1" Or temp = "-1" Or temp = "true" Then
                Result = True
            End If
        Else
            Result = False
        End If

        Return Result

    End Function

    Public Function INIGetInt(ByVal IniName As String, _
                              ByVal Sect As String, _
                              ByVal Key As String) As Integer

        'Read a Integer from an INI file
        Dim sLen As Int32 = 0
        Dim Buffer As New Text.StringBuilder(255)
        Dim temp As String = ""
        Dim Result As Integer = 0

        sLen = GetPrivateProfileString(Sect, Key, "", Buffer, Buffer.Capacity, IniName)
        temp = Buffer.ToString.Substring(0, sLen).ToLower
        If temp <> "" Then
            ' A value beyond Integer range still passes IsNumeric, and CInt then throws an
            ' OverflowException. CInt rounds a fractional value to the nearest integer, with ties
            ' to even, so "2.5" gives 2 where the culture uses "." as separator.
            If IsNumeric(temp) Then
                Result = CInt(temp)
            Else
                Result = 0
            End If
        Else
            Result = 0
        End If

        Return Result

    End Function

    Public Sub INIDeleteKey(ByVal IniName As String, _
                                ByVal Sect As String, _
                                ByVal Key As String)

        WritePrivateProfileString(Sect, Key, "", IniName)

    End Sub

    Public Sub INIDeleteSection(ByVal IniName As String, _
                                ByVal Sect As String)

        WritePrivateProfileString(Sect, "", "", IniName)

    End Sub

#End Region

#Region " String Functions "

    ''' <summary>
    ''' Nothing, an empty string and a whitespace-only string all count as empty.
    ''' </summary>
    Public Function IsLeerStr(ByVal Text As String) As Boolean

        If Text Is Nothing Then
            Return True
        ElseIf Text.Trim.Length = 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Keeps only digits, '.', ',' and '-', then squeezes runs of each sign down to one. The loops
    ''' are needed because a single Replace turns "---" into "--". Example: "ab--1..5,,0" becomes
    ''' "--1..5,,0", then "-1.5,0". Signs in the middle of the text stay. Nothing throws on .Length.
    ''' </summary>
    Public Function ClearNumericStringToFload(ByVal InSt As String) As String

        ' Static local, so the regex is built on the first call for each instance and then reused.
        Static iRegEx As New Regex("[^0-9.,-]")

        Dim Result As String = ""
        If InSt.Length > 0 Then
            Result = iRegEx.Replace(InSt, "")
            While Result.IndexOf("--") > -1
                Result = Result.Replace("--", "-")
            End While
            While Result.IndexOf(",,") > -1
                Result = Result.Replace(",,", ",")
            End While
            While Result.IndexOf("..") > -1
                Result = Result.Replace("..", ".")
            End While
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Keeps digits and '-' only, so "1.234,5" becomes "12345"; runs of minus signs are squeezed as
    ''' in ClearNumericStringToFload.
    ''' </summary>
    Public Function ClearNumericStringToInt(ByVal InSt As String) As String

        Static iRegEx As New Regex("[^0-9-]")

        Dim Result As String = ""
        If InSt.Length > 0 Then
            Result = iRegEx.Replace(InSt, "")
            While Result.IndexOf("--") > -1
                Result = Result.Replace("--", "-")
            End While
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Keeps digits only, so "-42" becomes "42".
    ''' </summary>
    Public Function ClearNumericStringToAbs(ByVal InSt As String) As String

        Static iRegEx As New Regex("[^0-9]")

        Dim Result As String = ""
        If InSt.Length > 0 Then
            Result = iRegEx.Replace(InSt, "")
        End If

        Return Result

    End Function

    Public Function IsValidEmail(ByVal EmailText As String) As Boolean

        Return Regex.IsMatch(EmailText, "^([\w-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$")

    End Function

    ''' <summary>
    ''' CStr on the FontStyle enum gives its number, so Arial at 9.75 pt in bold becomes
    ''' "Arial;9.75;1". Commas in the size are turned into '.' so the string does not depend on the
    ''' writer's culture.
    ''' </summary>
    Public Function MachFontstring(ByVal XFont As Drawing.Font) As String

        Dim Result As String

        If Not XFont Is Nothing Then
            Dim SB As New StringBuilder(128)
            SB.Append(XFont.Name)
            SB.Append(";")
            Dim DummyWert As String = XFont.Size.ToString
            DummyWert = DummyWert.Replace(",", ".")
            SB.Append(DummyWert)
            SB.Append(";")
            SB.Append(CStr(XFont.Style))
            Result = SB.ToString
        Else
            Result = ""
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Reverses MachFontstring. A size above 100 is divided by 100, so "975" gives 9.75. A missing
    ''' size gives 8. Style bits 1, 2, 4 and 8 map to Bold, Italic, Underline and Strikeout, so
    ''' "Arial;9.75;3" gives bold italic. Regular is 0, so ORing it changes nothing. A size or style
    ''' that is not a number makes CSng or CInt throw.
    ''' </summary>
    Public Function CreateFont(ByVal FontString As String) As Drawing.Font

        Dim MyFont As Drawing.Font
        Dim MyFontstyle As Drawing.FontStyle

        Dim Params() As String = Split(FontString, ";")
        Dim MySize As Single
        If Params.GetUpperBound(0) > 0 Then
            Dim DummyWert As Single = CSng(Params(1).Replace(".", Me.iDecimalSeparator).Replace(",", Me.iDecimalSeparator))
            If DummyWert > 100 Then
                DummyWert = DummyWert / 100
            End If
            MySize = DummyWert
        Else
            MySize = 8
        End If
        If Params.GetUpperBound(0) > 1 Then
            Dim Wert As Integer = CInt(Params(2))
            MyFontstyle = MyFontstyle Or Drawing.FontStyle.Regular
            If (Wert And 1) > 0 Then MyFontstyle = MyFontstyle Or Drawing.FontStyle.Bold
            If (Wert And 2) > 0 Then MyFontstyle = MyFontstyle Or Drawing.FontStyle.Italic
            If (Wert And 4) > 0 Then MyFontstyle = MyFontstyle Or Drawing.FontStyle.Underline
            If (Wert And 8) > 0 Then MyFontstyle = MyFontstyle Or Drawing.FontStyle.Strikeout
        Else
            MyFontstyle = MyFontstyle Or Drawing.FontStyle.Regular
        End If

        MyFont = New Drawing.Font(Params(0), MySize, MyFontstyle, Drawing.GraphicsUnit.Point, 0)

        Return MyFont

    End Function


    ''' <summary>
    ''' Cuts the text to SLen characters only when SLen is positive; 0 or less means no limit.
    ''' Nothing comes back as "".
    ''' </summary>
    Public Function TeststringLen(ByVal TString As String, ByVal SLen As Integer) As String

        If IsNothing(TString) Then TString = ""

        If SLen > 0 And TString.Length > SLen Then
            TString = TString.Substring(0, SLen)
        End If

        Return TString

    End Function
#End Region

    Friend Function CommercialRound(ByVal value As Decimal, ByVal dec As Integer) As Decimal

        If Me.iRappenrundung Then
            Return Rappenrundung(value, dec)
        Else
            Return Runden(value, dec)
        End If
    End Function

    Private Function Runden(ByVal value As Decimal, ByVal dec As Integer) As Decimal

        ' Rounds half away from zero on the scaled value. For 2.345 with dec 2: 234.5, floor 234, remainder
        ' 0.5, result 235, giving 2.35.
        Dim Hilfsvariable As Decimal = value * Convert.ToDecimal(Math.Pow(10, dec))
        Dim erg As Decimal = Math.Floor(Math.Abs(Hilfsvariable))

        If Convert.ToDouble(Math.Abs(Hilfsvariable) - erg) >= 0.5 Then erg = erg + 1

        ' The sign is restored at the end, so -2.345 with dec 2 gives -2.35, also away from zero.
        Return Math.Sign(value) * erg / Convert.ToDecimal(Math.Pow(10, dec))

    End Function

    ''' <summary>
    ''' Multiplying by 20 makes each 0.05 one unit, rounds to whole units, then divides back. 2.37
    ''' gives 47.4, then 47, then 2.35; 2.375 gives 47.5, then 48, then 2.40. dec is not used.
    ''' </summary>
    Private Function Rappenrundung(ByVal value As Decimal, ByVal dec As Integer) As Decimal

        Dim erg As Decimal = value * 20
        erg = Me.Runden(erg, 0)
        Return erg / 20

    End Function

    ''' <summary>
    ''' Always deletes DBStop.dat first, so False only removes it and True recreates it holding one
    ''' space. Path is joined directly, so it must end with a separator.
    ''' </summary>
    Friend Sub SperrdateiHandling(ByVal Sperren As Boolean)

        Dim SperrName As String = StartWEB.pp.Path & "DBStop.dat"

        If File.Exists(SperrName) Then
            File.Delete(SperrName)
        End If

        If Sperren Then
            Dim TF As StreamWriter = New StreamWriter(SperrName)
            TF.Write(" ")
            TF.Close()
        End If

    End Sub

    ''' <summary>
    ''' Checks for Lanlavik.lbl up to three times, sleeping 500 ms after each hit. If the file is
    ''' present all three times, counter reaches 3 and the method returns False without creating
    ''' DBStop.dat. Otherwise it creates DBStop.dat, waits one second and returns True.
    ''' </summary>
    Private Function DarfGepacktWerden() As Boolean

        Dim counter As Integer = 0
        Dim Result As Boolean = True

        While counter <= 2
            If File.Exists(StartWEB.pp.Path & "Lanlavik.lbl") Then
                System.Threading.Thread.Sleep(500)
                counter += 1
            Else
                Exit While
            End If
        End While

        If counter > 2 Then
            Result = False
        Else
            Call Me.SperrdateiHandling(True)
            System.Threading.Thread.Sleep(1000)
            Result = True
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Skips work when WorkText or CID is empty, and cuts WorkText to 255 characters before both
    ''' the insert and the hash so that they match.
    ''' </summary>
    Friend Sub SchreibArbeitsProtokoll(ByVal WorkText As String, Optional ByVal GastID As Integer = 0, Optional ByVal ReservNr As String = "")

        If WorkText = "" Or StartWEB.pp.CID = "" Then Exit Sub

        If WorkText.Length > 255 Then
            WorkText = WorkText.Substring(0, 255)
        End If

        Dim QR As String

        If ReservNr = "" And GastID > 0 Then
            QR = "SELECT ReservNr FROM Guests WHERE GastID=" & GastID.ToString & ";"
            ' Drops the first two characters of the scalar result; a result shorter than two
            ' characters makes Substring throw.
            ReservNr = StartWEB.pp.ConDB.ExecuteSCString(QR).Substring(2)
        End If

        ' Placeholders are filled in order with CID, Datum, "SelviTor", ReservNr, GastID and
        ' WorkText.
        QR = "INSERT INTO ArbeitsProtokoll (CID, Datum, User_ID, ReservNr, GastID, WorkText) VALUES({$},{§},{$},{$},{#},{$});"
        Dim Datum As Date = Now
        QR = StartWEB.pp.ConDB.ImplantSQL(QR, StartWEB.pp.CID, Datum, "SelviTor", ReservNr, GastID, WorkText)
        Dim newID As Integer = StartWEB.pp.ConDB.ExecuteQKey(QR)

        ' The hash includes the new row ID, so it can only be built after the insert; a second
        ' statement then stores it. Datum.ToString uses the current culture, so rebuilding this
        ' string later needs the same date format.
        Dim str As String = "PB16" & newID.ToString & Datum.ToString & "SelviTor" & ReservNr & GastID.ToString & WorkText
        Dim Hashvalue As String = Me.SHA1StringHash(str)
        QR = StartWEB.pp.ConDB.ImplantSQL("UPDATE ARBEITSPROTOKOLL SET Hashcode={$} WHERE ID={#}", Hashvalue, newID)
        StartWEB.pp.ConDB.ExecuteNQ(QR)

    End Sub

    ''' <summary>
    ''' Characters outside ASCII are encoded as '?' before hashing. The 20-byte digest becomes 40
    ''' uppercase hex characters.
    ''' </summary>
    Public Function SHA1StringHash(ByVal strString As String) As String
        'Create an encoding object to ensure the encoding standard for the source text
        Dim Ue As New System.Text.ASCIIEncoding()
        'Retrieve a byte array based on the source text
        Dim ByteSourceText As Byte() = Ue.GetBytes(strString)
        'Instantiate an SHA1 hash object
        Dim Sha1 As New System.Security.Cryptography.SHA1CryptoServiceProvider()
        'Compute the hash
        Dim ByteHash As Byte() = Sha1.ComputeHash(ByteSourceText)
        Dim Ergebnis As String = ""
        Dim HexWert As String = ""
        For i As Integer = 0 To ByteHash.Length - 1
            ' Hex gives no leading zero, so byte 0x0A gives "A" and is padded to "0A" to keep two
            ' characters per byte.
            HexWert = Hex(ByteHash(i))
            If Len(HexWert) = 1 Then
                HexWert = "0" & HexWert
            End If
            Ergebnis = Ergebnis & HexWert
        Next
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Parses the same format with the same defaults as CreateFont, so a change to the string
    ''' format has to be made in both.
    ''' </summary>
    Friend Function CreateFontsyle(ByVal Dummy As String) As System.Drawing.Font

        Dim MyFontstyle As Drawing.FontStyle

        Dim Params() As String = Split(Dummy, ";")
        Dim MySize As Single
        If Params.GetUpperBound(0) > 0 Then
            Dim DummyWert As Single = CSng(Params(1).Replace(".", Me.iDecimalSeparator).Replace(",", Me.iDecimalSeparator))
            If DummyWert > 100 Then
                DummyWert = DummyWert / 100
            End If
            MySize = DummyWert
        Else
            MySize = 8
        End If
        If Params.GetUpperBound(0) > 1 Then
            Dim Wert As Integer = CInt(Params(2))
            MyFontstyle = MyFontstyle Or Drawing.FontStyle.Regular
            If (Wert And 1) > 0 Then MyFontstyle = MyFontstyle Or Drawing.FontStyle.Bold
            If (Wert And 2) > 0 Then MyFontstyle = MyFontstyle Or Drawing.FontStyle.Italic
            If (Wert And 4) > 0 Then MyFontstyle = MyFontstyle Or Drawing.FontStyle.Underline
            If (Wert And 8) > 0 Then MyFontstyle = MyFontstyle Or Drawing.FontStyle.Strikeout
        Else
            MyFontstyle = MyFontstyle Or Drawing.FontStyle.Regular
        End If

        Return New Drawing.Font(Params(0), MySize, MyFontstyle, Drawing.GraphicsUnit.Point, 0)

    End Function

    ''' <summary>
    ''' True starts a new stopwatch. False stops it and appends a line "Text&lt;Tab&gt;milliseconds"
    ''' to Stopwatch.txt, which is created if it does not exist.
    ''' </summary>
    Public Sub StopUhr(ByVal start As Boolean, Optional ByVal Text As String = "")

        Dim UhrFile As String = StartWEB.pp.Path & "Stopwatch.txt"

        If start Then
            SW = Stopwatch.StartNew
        Else
            SW.Stop()
            Dim Ausgabe As String = Text & ControlChars.Tab & SW.ElapsedMilliseconds.ToString & ControlChars.NewLine
            My.Computer.FileSystem.WriteAllText(UhrFile, Ausgabe, True)
        End If

    End Sub
End Class
#End Region
