' Bundles helper routines that other code reaches through the shared Fl instance: INI file access
' through the kernel32 profile functions, string trimming and filtering, an e-mail pattern check,
' a Font to text round trip, money rounding, a message-pumping wait, a reversible XOR transform,
' Base64 conversion, a ping check and a Hausbon text lookup. The INI readers share one pattern:
' fill a 255-character buffer, cut it to the returned length, then parse. IsRappenrundung is the
' only switch, and it selects the rounding that CommercialRound applies. iDecimalSeparator is
' fixed when the instance is created and lets CreateFont parse sizes that MachFontstring stores
' with a dot.
Imports System.Text
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Public Class FunctionLib
    ''' <summary>
    ''' Copies at most nSize-1 characters plus a terminating null into lpReturnedString and returns
    ''' the number of characters copied. When the key is missing, lpDefault is copied instead.
    ''' </summary>
    <DllImport("kernel32.dll", SetLastError:=True)>
    Private Shared Function GetPrivateProfileString(
        ByVal lpAppName As String,
        ByVal lpKeyName As String,
        ByVal lpDefault As String,
        ByVal lpReturnedString As System.Text.StringBuilder,
        ByVal nSize As Integer,
        ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Writes lpString under lpKeyName in the section and creates the file, section or key as
    ''' needed. A non-zero result means success.
    ''' </summary>
    <DllImport("kernel32.dll", SetLastError:=True)>
    Private Shared Function WritePrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Taken once from the culture that is current when the instance is created. CreateFont turns
    ''' both '.' and ',' into this separator, so CSng parses a stored size whichever separator was
    ''' saved.
    ''' </summary>
    Private iDecimalSeparator As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
    Private iRappenrundung As Boolean = False

    ''' <summary>
    ''' When True, CommercialRound rounds to multiples of 0.05 instead of to the requested number of
    ''' decimals.
    ''' </summary>
    Property IsRappenrundung() As Boolean
        Get
            Return iRappenrundung
        End Get
        Set(ByVal Value As Boolean)
            iRappenrundung = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike INIGetBool, any non-empty value other than "0" and "False" counts as true, and the
    ''' comparison is case-sensitive. So "yes" and "false" both give True, while a missing key gives
    ''' False.
    ''' </summary>
    Friend Function INIGetValueBool(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As Boolean
        ' Liesst ein beliebigen Wert aus der ini
        Dim BoolValue As Boolean
        Dim RV As Integer
        Dim Value As String
        Dim Prev As New Text.StringBuilder(255)
        ' RV is the count of characters actually copied, so Substring(0, RV) drops the unused
        ' buffer capacity. Values longer than 254 characters arrive truncated.
        RV = GetPrivateProfileString(Sect, Key, "", Prev, Prev.Capacity, IniName)
        Value = Prev.ToString.Substring(0, RV)
        If Value = "0" Or Value = "" Or Value = "False" Then BoolValue = False Else BoolValue = True
        Return BoolValue
    End Function

    Public Sub INISetBoolValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String, ByVal Value As Boolean)
        Dim boolString As String = ""            ' Schreibt einen beliebigen Wert in die Ini
        ' Stores 1 or 0, which both INIGetBool and INIGetValueBool read back as the same Boolean.
        If Value = True Then boolString = "1" Else boolString = "0"
        WritePrivateProfileString(Sect, Key, boolString, IniName)
    End Sub


    Public Sub INISetValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String, ByVal Value As String)
        ' Schreibt einen beliebigen Wert in die Ini
        WritePrivateProfileString(Sect, Key, Value, IniName)
    End Sub

    Public Function INIGetValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As String
        Dim RV As Integer
        Dim Prev As New System.Text.StringBuilder(255)
        Dim Value As String
        RV = GetPrivateProfileString(Sect, Key, "", Prev, Prev.Capacity, IniName)
        Value = Prev.ToString.Substring(0, RV)
        ' Every double quote becomes a space, so a value stored with surrounding quotes comes back
        ' with a space at each end.
        Value = Value.Replace("""", " ")
        Return Value
    End Function

    Public Function INIGetBool(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As Boolean
        Dim RV As Integer
        Dim Prev As New System.Text.StringBuilder(255)
        Dim Value As String = ""            ' Liesst ein BoolWert aus der Ini
        Dim BoolValue As Boolean
        RV = GetPrivateProfileString(Sect, Key, "", Prev, Prev.Capacity, IniName)
        Value = Prev.ToString.Substring(0, RV)
        ' After lower-casing, only "0", "false", "1", "-1" and "true" are recognised. Anything
        ' else, including "yes" or an empty or missing value, yields False.
        Value = Value.ToLower
        If Value <> "" Then
            If Value = "0" Or Value = "false" Then
                BoolValue = False
            ElseIf Value = "1" Or Value = "-1" Or Value = "true" Then
                BoolValue = True
            Else
                BoolValue = False
            End If
        Else
            BoolValue = False
        End If
        Return BoolValue
    End Function

    Public Function INIGetInt(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As Integer
        Dim RV As Integer
        Dim Prev As New System.Text.StringBuilder(255)
        Dim Value As String = ""            ' Liesst ein IntWert aus der Ini
        Dim IntValue As Integer
        RV = GetPrivateProfileString(Sect, Key, "", Prev, Prev.Capacity, IniName)
        Value = Prev.ToString.Substring(0, RV)
        Value = Value.ToLower
        If Value <> "" Then
            ' Non-numeric or missing values give 0. CInt rounds a fractional value to the nearest
            ' integer with halves going to even, so 2.5 gives 2. A number outside the Integer
            ' range raises OverflowException.
            If IsNumeric(Value) Then
                IntValue = CInt(Value)
            Else
                IntValue = 0
            End If
        Else
            IntValue = 0
        End If
        Return IntValue
    End Function

    ''' <summary>
    ''' Stores an empty string as the value. The readers here treat an empty value like a missing
    ''' key: False, 0 or an empty string.
    ''' </summary>
    Public Sub INIDeleteKey(ByVal IniName As String, ByVal Sect As String, ByVal Key As String)
        WritePrivateProfileString(Sect, Key, "", IniName)
    End Sub

    Public Sub INIDeleteSection(ByVal IniName As String, ByVal Sect As String)
        WritePrivateProfileString(Sect, "", "", IniName)
    End Sub


    ''' <summary>
    ''' Returns at most Len characters from the start. Text must not be Nothing and Len must not be
    ''' negative, otherwise Length or Substring throws.
    ''' </summary>
    Public Function TextCut(ByVal Text As String, ByVal Len As Integer) As String
        Dim result As String
        If Text.Length > Len Then
            result = Text.Substring(0, Len)
        Else
            result = Text
        End If
        Return result
    End Function

    ''' <summary>
    ''' True for Nothing, for an empty string and for whitespace only, so "  " counts as empty while
    ''' " a " does not.
    ''' </summary>
    Public Function IsLeerStr(ByVal Text As String) As Boolean
        Dim Result As Boolean
        If IsNothing(Text) = False Then
            If Text.Trim.Length = 0 Then
                Result = True
            Else
                Result = False
            End If
        Else
            Result = True
        End If
        Return Result
    End Function


    ''' <summary>
    ''' Removes every character except digits, '.', ',' and '-', then collapses runs of the same
    ''' separator: "CHF --12,,50 ." becomes "-12,50.". The result is filtered, not parsed, so "1-2"
    ''' stays "1-2". InSt must not be Nothing, and an empty input returns an empty string.
    ''' </summary>
    Public Function ClearNumericStringToFload(ByVal InSt As String) As String
        'Entfernt alles wo hinten und vorne steht was keine Zahl ist
        'deleted after and bevore Numeric all is not Numeric
        Static reNum As New Regex("[^0-9.,-]")
        ClearNumericStringToFload = ""
        If InSt.Length > 0 Then
            ClearNumericStringToFload = reNum.Replace(InSt, "")
            ' A single Replace turns "---" into "--", so each loop repeats until no doubled
            ' character is left.
            While ClearNumericStringToFload.IndexOf("--") > -1 : ClearNumericStringToFload = ClearNumericStringToFload.Replace("--", "-") : End While
            While ClearNumericStringToFload.IndexOf(",,") > -1 : ClearNumericStringToFload = ClearNumericStringToFload.Replace(",,", ",") : End While
            While ClearNumericStringToFload.IndexOf("..") > -1 : ClearNumericStringToFload = ClearNumericStringToFload.Replace("..", ".") : End While
        End If
    End Function

    ''' <summary>
    ''' Same filter but keeps only digits and '-'. The decimal point is dropped rather than ending
    ''' the number, so "12.5 kg" becomes "125".
    ''' </summary>
    Public Function ClearNumericStringToInt(ByVal InSt As String) As String
        'Entfernt alles wo hinten und vorne steht was keine Zahl ist
        'deleted after and bevore Numeric all is not Numeric
        Static reNum As New Regex("[^0-9-]")
        ClearNumericStringToInt = ""
        If InSt.Length > 0 Then
            ClearNumericStringToInt = reNum.Replace(InSt, "")
            While ClearNumericStringToInt.IndexOf("--") > -1 : ClearNumericStringToInt = ClearNumericStringToInt.Replace("--", "-") : End While
        End If
    End Function

    ''' <summary>
    ''' Keeps digits only, so the sign is lost as well: "-12.5" becomes "125".
    ''' </summary>
    Public Function ClearNumericStringToAbs(ByVal InSt As String) As String
        'Entfernt alles wo hinten und vorne steht was keine Zahl ist
        'deleted after and bevore Numeric all is not Numeric
        Static reNum As New Regex("[^0-9]")
        ClearNumericStringToAbs = ""
        If InSt.Length > 0 Then
            ClearNumericStringToAbs = reNum.Replace(InSt, "")
        End If
    End Function


    ''' <summary>
    ''' The local part allows word characters, '-' and '.'. The domain is either '[' with three
    ''' dotted numbers or one or more labels each ending in '.', followed by 2 to 4 letters or 1 to
    ''' 3 digits and an optional ']'. A plus sign or a five-letter ending fails the match, and
    ''' EmailText must not be Nothing.
    ''' </summary>
    Public Function IsValidEmail(ByVal EmailText As String) As Boolean
        ' Liefert true oder false, wenn einem regulären Ausdruck entsprechend
        Return System.Text.RegularExpressions.Regex.IsMatch(EmailText, "^([\w-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$")
    End Function

    ''' <summary>
    ''' Builds "Name;Size;Style" with the size always written with '.', and the style as the numeric
    ''' FontStyle flags. For example, a 9,75 pt bold italic font gives "Name;9.75;3". Nothing gives
    ''' an empty string, and CreateFont reads this format back.
    ''' </summary>
    Public Function MachFontstring(ByVal XFont As Font) As String
        ' Stellt ein Fontstring zusammen
        Dim fs As New StringBuilder(128)
        Dim FontLen As String
        If IsNothing(XFont) = False Then
            fs.Append(XFont.Name)
            fs.Append(";")
            FontLen = XFont.Size.ToString
            FontLen = FontLen.Replace(",", ".")
            fs.Append(FontLen)
            fs.Append(";")
            fs.Append(CInt(XFont.Style))
            Return fs.ToString
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Inverse of MachFontstring: part 0 is the name, the size defaults to 8 and the style to
    ''' Regular when their parts are absent. A size above 100 is divided by 100, so "850" gives 8.5.
    ''' Style bits 1, 2, 4 and 8 are added one by one, which equals the Bold, Italic, Underline and
    ''' Strikeout flags, so "Name;9.75;3" yields a bold italic 9.75 pt font.
    ''' </summary>
    Public Function CreateFont(ByVal FontString As String) As Font
        ' erstellt einen Font aus einem Fontstring
        Dim xFs As FontStyle
        Dim xFLen As Single
        Dim xArray() As String = Split(FontString, ";")
        If xArray.GetUpperBound(0) > 0 Then
            Dim Sw As Single = CSng(xArray(1).Replace(".", iDecimalSeparator).Replace(",", iDecimalSeparator))
            If Sw > 100 Then Sw = Sw / 100
            xFLen = Sw
        Else
            xFLen = 8
        End If
        If xArray.GetUpperBound(0) > 1 Then
            Dim lp As Integer = CInt(xArray(2))
            xFs = FontStyle.Regular
            If (lp And 1) > 0 Then xFs = xFs + FontStyle.Bold
            If (lp And 2) > 0 Then xFs = xFs + FontStyle.Italic
            If (lp And 4) > 0 Then xFs = xFs + FontStyle.Underline
            If (lp And 8) > 0 Then xFs = xFs + FontStyle.Strikeout
        Else
            xFs = FontStyle.Regular
        End If
        ' The unit is fixed to points and the character set to 0, so the stored size is always
        ' read as points.
        Return New Font(xArray(0), xFLen, xFs, GraphicsUnit.Point, 0)
    End Function

    ''' <summary>
    ''' Like TextCut, except that an SLen of zero or less returns the string unchanged.
    ''' </summary>
    Public Function TeststringLen(ByVal TString As String, ByVal SLen As Integer) As String
        If SLen > 0 And TString.Length > SLen Then
            TString = TString.Substring(0, SLen)
        End If
        TeststringLen = TString
    End Function

    ''' <summary>
    ''' Selects the rounding by the IsRappenrundung setting of this instance.
    ''' </summary>
    Friend Function CommercialRound(ByVal value As Decimal, ByVal dec As Integer) As Decimal
        If iRappenrundung = True Then
            Return Rappenrundung(value, dec)
        Else
            Return Runden(value, dec)
        End If
    End Function

    ''' <summary>
    ''' Halves round away from zero. With dec 2, 1.235 gives 1.24 and -1.235 gives -1.24.
    ''' </summary>
    Private Function Runden(ByVal value As Decimal, ByVal dec As Integer) As Decimal
        ' Math.Pow returns a Double, which is converted to Decimal for scaling. Example: -0.125
        ' with dec 2 scales to -12.5. Its absolute floor 12 becomes 13 because the remainder is
        ' 0.5, giving -0.13. Zero stays zero because Math.Sign(0) is 0.
        Dim MulterValue As Decimal = value * CType(Math.Pow(10, dec), Decimal)
        Dim Flo As Decimal = Math.Floor(Math.Abs(MulterValue))
        If Math.Abs(MulterValue) - Flo >= 0.5 Then
            Flo = Flo + 1S
        End If
        Return Math.Sign(MulterValue) * Flo / CType(Math.Pow(10, dec), Decimal)
    End Function

    ''' <summary>
    ''' Rounds to the nearest 0.05 by working in twentieths. 1.23 × 20 = 24.6 rounds to 25, giving
    ''' 1.25, and 1.22 gives 24.4, then 24 and 1.20. The result is a multiple of 0.05 whatever dec
    ''' is passed.
    ''' </summary>
    Private Function Rappenrundung(ByVal value As Decimal, ByVal dec As Integer) As Decimal
        Dim Nwert As Decimal
        Nwert = value * 20S
        Nwert = Runden(Nwert, 0)
        Nwert = Nwert / 20S
        Return Nwert
    End Function

    ''' <summary>
    ''' Busy-waits while calling DoEvents, so the form keeps repainting and handling input during
    ''' the pause, and event handlers can run in the meantime. Timer counts seconds since midnight
    ''' and restarts at zero, so the wait is skipped in the last five seconds of the day.
    ''' </summary>
    Friend Sub waitSeconds(ByVal Second As Single)
        If TimeOfDay < #11:59:55 PM# Then
            Dim t1 As Double = DateAndTime.Timer + Second
            While DateAndTime.Timer < t1 : Application.DoEvents() : End While
        End If
    End Sub

    ''' <summary>
    ''' Each character code is XORed with a key that runs 1, 2, … 31 and then starts again at 1, so
    ''' positions 0 and 31 both use 1. XOR with the same key restores the input, so one call encodes
    ''' and a second call decodes. For example, 'A' (65) at position 0 becomes '@' (64), and '@' at
    ''' position 0 becomes 'A'.
    ''' </summary>
    Public Function XOREncDec(ByVal CryptText As String) As String
        Dim sb As New StringBuilder(CryptText)
        Dim result As New StringBuilder(CryptText.Length)
        Dim i As Integer = 1
        For index As Integer = 0 To CryptText.Length - 1
            Dim c As Char = sb.Chars(index)
            c = Chr(Asc(c) Xor i)
            result.Append(c)
            i = i + 1
            If i > 31 Then
                i = 1
            End If
        Next
        Return result.ToString()
    End Function

    ''' <summary>
    ''' ID 0 returns "" without a query. Otherwise the first row of Hausbon is read: IDs 1 to 5 pick
    ''' Value1 to Value5, ID 6 returns the fixed text "Hausbon", and other IDs return "". If the
    ''' table has no row, IDs 1 to 5 also return "".
    ''' </summary>
    Friend Function GetHausbonText(ByVal ID As Integer) As String
        If ID = 0 Then
            Return ""
        End If
        Dim Ret As String = ""
        Dim Z1 As String = ""
        Dim Z2 As String = ""
        Dim Z3 As String = ""
        Dim Z4 As String = ""
        Dim Z5 As String = ""

        Dim Sql As String = "SELECT Value1,Value2,Value3,Value4,Value5 FROM Hausbon;"
        pp.ConDB.ReaderRead(Sql)

        If pp.ConDB.Read Then
            With pp.ConDB
                Z1 = .GetString(0)
                Z2 = .GetString(1)
                Z3 = .GetString(2)
                Z4 = .GetString(3)
                Z5 = .GetString(4)
            End With
        End If
        pp.ConDB.ReaderClos()

        Select Case ID
            Case 1 : Ret = Z1
            Case 2 : Ret = Z2
            Case 3 : Ret = Z3
            Case 4 : Ret = Z4
            Case 5 : Ret = Z5
            Case 6 : Ret = "Hausbon"
        End Select
        Return Ret
    End Function

    ''' <summary>
    ''' Decodes Base64. Malformed input raises FormatException.
    ''' </summary>
    Friend Function StringToByteArray(ByRef str As String) As Byte()
        Return System.Convert.FromBase64String(str)
    End Function

    ''' <summary>
    ''' Encodes to Base64, the inverse of StringToByteArray.
    ''' </summary>
    Friend Function ByteArrayToString(ByRef Barr As Byte()) As String
        Return System.Convert.ToBase64String(Barr)
    End Function

    ''' <summary>
    ''' Pings the given host name or address. A failed ping returns False, and any exception, such
    ''' as an unresolvable name or a string Ping cannot take, also becomes False.
    ''' </summary>
    Friend Function CheckURL(ByVal URL As String) As Boolean
        Dim Antwort As Boolean = False
        Try
            Antwort = My.Computer.Network.Ping(URL)
        Catch ex As Exception
            Antwort = False
        End Try
        Return Antwort
    End Function
End Class
