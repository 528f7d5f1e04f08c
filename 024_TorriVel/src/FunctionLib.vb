' Collects shared helpers for the program. It reads and writes INI entries through the Win32
' profile-string API and strips strings down to numeric characters. It converts fonts to and from
' a "name;size;style" string and rounds amounts either to a number of decimals or to multiples of
' 0.05. It also compacts the Access database file and writes work-log rows, each with a SHA-1 hash
' over its values and the id of the row before it. The rounding mode is an instance flag set
' through IsRappenrundung, so it must be set on the same instance before CommercialRound is
' called.
Imports System.IO
Imports JRO
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports System.Security.Cryptography
Imports System.Text

Public Class FunctionLib

#Region "Declarations"
    ''' <summary>
    ''' Captured once per instance from the current culture. CreateFont rewrites both '.' and ',' in
    ''' a stored size to this separator so that the implicit string-to-Single conversion parses it
    ''' under this culture.
    ''' </summary>
    Private iDecimalSeparator As String = CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
    ''' <summary>
    ''' Selects the rounding in CommercialRound: False rounds to the requested decimals, True rounds
    ''' to the nearest 0.05.
    ''' </summary>
    Private iRappenrundung As Boolean = False

    Public Property IsRappenrundung() As Boolean
        Get
            Return iRappenrundung
        End Get
        Set(ByVal Value As Boolean)
            iRappenrundung = Value
        End Set
    End Property

#End Region 'Declarations

#Region "INI-Funktions"

    ''' <summary>
    ''' The returned integer is the number of characters copied into the buffer, without the
    ''' terminator, so the INIGet functions cut the buffer to exactly that length.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileString" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileString" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    Public Sub INISetBoolValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String, ByVal Value As Boolean)
        'schreibt einen BoolWert in IniFile
        Dim OutString As String = ""
        ' Booleans are stored as "1" or "0", which INIGetBool reads back along with "true",
        ' "false" and "-1".
        If Value Then OutString = "1" Else OutString = "0"
        WritePrivateProfileString(Sect, Key, OutString, IniName)

    End Sub

    Public Sub INISetValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String, ByVal Value As String)
        'schreibt einen String in IniFile
        WritePrivateProfileString(Sect, Key, Value, IniName)

    End Sub

    ''' <summary>
    ''' The default passed is "", so a missing key, section or file yields an empty string. The
    ''' 255-character buffer limits values to 254 characters. Double quotes are turned into spaces
    ''' rather than removed, so the length is kept.
    ''' </summary>
    Public Function INIGetValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As String
        'ermittelt Wert aus einer INI-Datei und liefert ihn als String zurück
        Dim CountChar As Integer
        Dim OutString As New System.Text.StringBuilder(255)
        CountChar = GetPrivateProfileString(Sect, Key, "", OutString, OutString.Capacity, IniName)
        'Wenn Text enthalten, den Wert zurueckgeben, wenn nicht, soll nichts passieren ""
        Return OutString.ToString.Substring(0, CountChar).Replace("""", " ")

    End Function

    Public Function INIGetBool(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As Boolean
        'ermittelt Wert aus einer INI-Datei und liefert ihn als BOOLEsche Variable zurück
        Dim CountChar As Integer
        Dim OutString As New System.Text.StringBuilder(255)
        Dim MyString As String = ""

        CountChar = GetPrivateProfileString(Sect, Key, "", OutString, OutString.Capacity, IniName)

        'Wenn Text enthalten, den Wert zurueckgeben, wenn nicht, soll nichts passieren ""
        MyString = OutString.ToString.Substring(0, CountChar).ToLower
        If MyString <> "" Then
            ' Comparison is on the lower-cased text, so "TRUE" counts as true. Any other text,
            ' such as "2" or "yes", matches neither branch, and the function returns its default
            ' of False.
            If MyString = "0" Or MyString = "false" Then
                INIGetBool = False
            ElseIf MyString = "1" Or MyString = "-1" Or MyString = "true" Then
                INIGetBool = True
            End If
        Else
            INIGetBool = False
        End If

    End Function

    Public Function INIGetInt(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As Integer
        'ermittelt Wert aus einer INI-Datei und liefert ihn als INTEGER-Variable zurück
        Dim CountChar As Integer
        Dim OutString As New System.Text.StringBuilder(255)
        Dim MyString As String = ""

        CountChar = GetPrivateProfileString(Sect, Key, "", OutString, OutString.Capacity, IniName)

        'Wenn Text enthalten, den Wert zurueckgeben, wenn nicht, soll nichts passieren ""
        MyString = OutString.ToString.Substring(0, CountChar).ToLower
        If MyString <> "" Then
            ' IsNumeric also accepts text like "3.7", which CType then rounds to an Integer. A
            ' number outside the Integer range, such as 3000000000, passes IsNumeric but makes the
            ' conversion throw.
            If IsNumeric(MyString) Then
                Return CType(MyString, Integer)
            Else
                INIGetInt = 0
            End If
        Else
            INIGetInt = 0
        End If

    End Function

    Public Sub INIDeleteKey(ByVal IniName As String, ByVal Sect As String, ByVal Key As String)
        'delete key in ini file
        WritePrivateProfileString(Sect, Key, "", IniName)

    End Sub

    Public Sub INIDeleteSection(ByVal IniName As String, ByVal Sect As String)
        'delete Section in ini file
        WritePrivateProfileString(Sect, "", "", IniName)

    End Sub

#End Region 'INI-Funktions

#Region "sonstige Funktionen"

    ''' <summary>
    ''' Nothing, "" and whitespace-only text such as "   " all count as empty.
    ''' </summary>
    Public Function IsLeerStr(ByVal Text As String) As Boolean
        'Der leere String ("") wird ausserdem auf null getestet und im selben Sinn behandelt
        'Die Bezeichnung der Funktion sollte darueber hinaus deren Anwendung dokumentieren
        If Text IsNot Nothing Then
            If Text.Trim.Length = 0 Then Return True
        Else
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Keeps only digits, '.', ',' and '-' and collapses repeated separators without checking the
    ''' result is a valid number. For example, "Fr. 1..250,--" becomes ".1..250,--" after the regex
    ''' and then ".1.250,-". The input must not be Nothing, because Length is read first. The Static
    ''' regex is built once and reused on later calls.
    ''' </summary>
    Public Function ClearNumericStringToFload(ByVal InSt As String) As String
        'alle Nichtnummerischen Zeichen aus einem String abhalten
        Static myRegex As New System.Text.RegularExpressions.Regex("[^0-9.,-]")
        Dim OutString As String = ""

        If InSt.Length > 0 Then
            OutString = myRegex.Replace(InSt, "")
            ' A loop is needed because one Replace pass is not enough: "---" becomes "--" after
            ' the first pass and "-" only after the second.
            While OutString.IndexOf("--") > -1 : OutString = OutString.Replace("--", "-") : End While
            While OutString.IndexOf(",,") > -1 : OutString = OutString.Replace(",,", ",") : End While
            While OutString.IndexOf("..") > -1 : OutString = OutString.Replace("..", ".") : End While
        End If
        Return OutString

    End Function

    Public Function ClearNumericStringToInt(ByVal InSt As String) As String
        'alle Nichtnummerischen Zeichen aus einem String abhalten
        Static myRegex As New System.Text.RegularExpressions.Regex("[^0-9-]")
        Dim OutString As String = ""

        If InSt.Length > 0 Then
            OutString = myRegex.Replace(InSt, "")
            While OutString.IndexOf("--") > -1 : OutString = OutString.Replace("--", "-") : End While
        End If
        Return OutString

    End Function

    ''' <summary>
    ''' Keeps digits only, so the sign and decimal separator are lost. For example, "-12,5" gives
    ''' "125".
    ''' </summary>
    Public Function ClearNumericStringToAbs(ByVal InSt As String) As String
        'alle Nichtnummerischen Zeichen aus einem String abhalten
        Static myRegex As New System.Text.RegularExpressions.Regex("[^0-9]")
        Dim OutString As String = ""

        If InSt.Length > 0 Then OutString = myRegex.Replace(InSt, "")
        Return OutString

    End Function

    Public Function IsValidEmail(ByVal EmailText As String) As Boolean
        If System.Text.RegularExpressions.Regex.IsMatch(EmailText, "^([\w-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$") Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Produces text like "Arial;8.25;1". The size always uses '.', so the stored text does not
    ''' depend on culture. The style is written as its numeric flag value, which CreateFont decodes
    ''' bit by bit.
    ''' </summary>
    Public Function MachFontstring(ByVal XFont As Font) As String
        If (XFont Is Nothing) = False Then
            Dim MySb As New System.Text.StringBuilder(128)
            Dim CurrentDecimalSeparator As String
            MySb.Append(XFont.Name)
            MySb.Append(";")
            CurrentDecimalSeparator = XFont.Size.ToString
            CurrentDecimalSeparator = CurrentDecimalSeparator.Replace(",", ".")
            MySb.Append(CurrentDecimalSeparator)
            MySb.Append(";")
            MySb.Append(CType(XFont.Style, String))
            Return MySb.ToString
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Fields that are missing fall back to 8 pt and Regular. St(0) is always used as the family
    ''' name, so an empty FontString asks for a font named "".
    ''' </summary>
    Public Function CreateFont(ByVal FontString As String) As Font
        Dim St() As String = Split(FontString, ";")
        Dim MyFontSize As Single
        Dim FontSize As Single
        Dim MyFontType As FontStyle
        Dim FontType As Integer

        If St.GetUpperBound(0) > 0 Then
            FontSize = St(1).Replace(".", iDecimalSeparator).Replace(",", iDecimalSeparator)
            ' Sizes above 100 are taken as hundredths, so "825" becomes 8.25 pt.
            If FontSize > 100 Then FontSize = FontSize / 100
            MyFontSize = FontSize
        Else
            MyFontSize = 8.0!
        End If
        If St.GetUpperBound(0) > 1 Then
            FontType = CType(St(2), Integer)
            MyFontType = FontStyle.Regular
            ' Bits 1, 2, 4 and 8 are tested one by one and combined into the style. For example, 3
            ' gives Bold and Italic.
            If (FontType And 1) > 0 Then MyFontType = MyFontType Or FontStyle.Bold
            If (FontType And 2) > 0 Then MyFontType = MyFontType Or FontStyle.Italic
            If (FontType And 4) > 0 Then MyFontType = MyFontType Or FontStyle.Underline
            If (FontType And 8) > 0 Then MyFontType = MyFontType Or FontStyle.Strikeout
        Else
            MyFontType = FontStyle.Regular
        End If
        Return New Font(St(0), MyFontSize, MyFontType, GraphicsUnit.Point)
    End Function

    ''' <summary>
    ''' An SLen of zero or less means no limit. Nothing is returned as "". For example, "Zimmer"
    ''' with SLen 3 gives "Zim".
    ''' </summary>
    Public Function TeststringLen(ByVal TString As String, ByVal SLen As Integer) As String
        'Begrenzt den String auf die angegebenen Stellen
        If IsNothing(TString) Then TString = ""
        If SLen > 0 And TString.Length > SLen Then TString = TString.Substring(0, SLen)
        Return TString

    End Function

#End Region

#Region "Kaufmännishces Runden"
    ''' <summary>
    ''' Sends the value to one of the two rounding methods according to the IsRappenrundung flag.
    ''' </summary>
    Friend Function CommercialRound(ByVal value As Decimal, ByVal dec As Integer) As Decimal
        If iRappenrundung = True Then
            Return Rappenrundung(value, dec)
        Else
            Return Runden(value, dec)
        End If

    End Function

    Private Function Runden(ByVal value As Decimal, ByVal dec As Integer) As Decimal
        ' Halves round away from zero. 2.345 with dec 2 becomes 234.5, then 235, then 2.35;
        ' -2.345 gives -2.35.
        Dim x As Decimal = value * System.Convert.ToDecimal(Math.Pow(10, dec))
        Dim y As Decimal = Math.Floor(Math.Abs(x))

        ' Only the fractional part of the magnitude is tested, which is why the rounding is
        ' symmetric around zero.
        If System.Convert.ToDouble(Math.Abs(x) - y) >= 0.5 Then y += 1
        ' Math.Sign restores the sign, and a zero value gives 0.
        Return Math.Sign(x) * y / System.Convert.ToDecimal(Math.Pow(10, dec))

    End Function

    ''' <summary>
    ''' Scales by 20, rounds half away from zero, and scales back. For example, 12.37 becomes 247.4,
    ''' then 247, then 12.35. Likewise, 12.375 becomes 247.5, then 248, then 12.40. The dec argument
    ''' is not used.
    ''' </summary>
    Private Function Rappenrundung(ByVal value As Decimal, ByVal dec As Integer) As Decimal
        ' veraendert die Rappenstellen auf 5 oder 0
        Dim X As Decimal
        X = value * 20
        X = Runden(X, 0)
        X = X / 20
        Return X

    End Function

#End Region ' CommercialRound

    ''' <summary>
    ''' The order matters. The connection is closed before the file is moved, and it is reopened on
    ''' every path, including each Catch block. DBStop.dat is removed after a successful compaction
    ''' and in every Catch block.
    ''' </summary>
    Friend Sub CompactDatabaseJet()
        ' Compress database in MS Access 2000
        Dim Fulltemp As String = pp.Path & "tmp.mdb"
        Dim FullName As String = pp.Path & "Lanlavik.mdb"
        Dim ConnectString1, ConnectString2 As String
        Dim jro As IJetEngine

        Try
            Cursor.Current = Cursors.WaitCursor
            pp.ConD21DB.CloseConnection()

            If DarfGepacktWerden() = True Then
                ' The database is renamed to tmp.mdb first, so that CompactDatabase writes the
                ' compacted copy under the original name.
                File.Move(FullName, Fulltemp)
                ConnectString1 = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Fulltemp
                ConnectString2 = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & FullName
                jro = New JRO.JetEngine
                jro.CompactDatabase(ConnectString1, ConnectString2)
                ' The temporary copy is deleted only after compaction returns without error.
                File.Delete(Fulltemp)
                pp.ConD21DB.OpenConnection()
                Cursor.Current = Cursors.Default
                SperrdateiHandling(False)
            Else
                ' DarfGepacktWerden returned False without creating DBStop.dat, so there is
                ' nothing to remove here.
                pp.ConD21DB.OpenConnection()
                Cursor.Current = Cursors.Default

            End If

        Catch ex As System.IO.IOException
            ' This branch does not move tmp.mdb back, unlike the two branches below.
            pp.ErrorBehandelt = True
            SperrdateiHandling(False)
            Cursor.Current = Cursors.Default
            pp.ConD21DB.OpenConnection()
            Mel.Message(91)

        Catch ex As System.Runtime.InteropServices.COMException
            pp.ErrorBehandelt = True
            SperrdateiHandling(False)
            Cursor.Current = Cursors.Default
            ' If compaction failed while the renamed file still exists, it is moved back under the
            ' original name before reconnecting.
            If File.Exists(Fulltemp) = True Then File.Move(Fulltemp, FullName)
            pp.ConD21DB.OpenConnection()
            Mel.Message(92)

        Catch ex As Exception
            pp.ErrorBehandelt = True
            SperrdateiHandling(False)
            Cursor.Current = Cursors.Default
            If File.Exists(Fulltemp) = True Then File.Move(Fulltemp, FullName)
            pp.ConD21DB.OpenConnection()
            Mel.Message(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Any existing marker file is deleted first. With True, a new one containing a single space is
    ''' written, so the file's presence is the signal.
    ''' </summary>
    Friend Sub SperrdateiHandling(ByVal Sperren As Boolean)
        Dim Sperrfile As String = pp.Path & "DBStop.dat"
        If File.Exists(Sperrfile) Then File.Delete(Sperrfile)
        If Sperren = True Then
            Dim sw As New StreamWriter(Sperrfile)
            sw.Write(" ")
            sw.Close()
        End If

    End Sub

    ''' <summary>
    ''' Checks up to three times, 500 ms apart, for Lanlavik.lbl to disappear, then gives up with
    ''' False after about 1.5 s. On success it creates DBStop.dat and waits 1 s before returning
    ''' True.
    ''' </summary>
    Private Function DarfGepacktWerden() As Boolean
        Dim ix As Integer = 0
        Dim leaveloop As Boolean = True

        While leaveloop
            If ix > 2 Then
                leaveloop = False
                Return leaveloop
            End If
            If File.Exists(pp.Path & "Lanlavik.lbl") = False Then
                Exit While
            End If
            System.Threading.Thread.Sleep(500)
            ix = ix + 1
        End While
        SperrdateiHandling(True)
        System.Threading.Thread.Sleep(1000)
        leaveloop = True
        Return leaveloop

    End Function

    ''' <summary>
    ''' Appends one work-log row and then stores a hash over that row's values and the id of the row
    ''' before it. The insert and the hash update are two separate statements.
    ''' </summary>
    Friend Sub SchreibArbeitsProtokoll(ByVal WorkText As String, Optional ByVal GastID As Integer = 0, Optional ByVal ReservNr As String = "")
        Dim SQ, hc, hc2 As String
        Dim rc, lfd As Integer
        Dim Jetzt As Date = Now

        ' Nothing is logged when either the text or the CID value is empty.
        If WorkText = "" Or pp.CID = "" Then
            Exit Sub
        Else
            ' The text is cut to 255 characters before insertion. The same cut text also goes into
            ' the hash.
            If WorkText.Length > 255 Then WorkText = WorkText.Substring(0, 255)
            If ReservNr = "" And GastID > 0 Then
                SQ = "SELECT ReservNr FROM Guests WHERE GastID=" & GastID.ToString & ";"
                ReservNr = pp.ConDB.ExecuteSCString(SQ)
                ' The looked-up number loses its first two characters, so a two-character value
                ' ends up as "".
                If ReservNr.Length >= 2 Then ReservNr = ReservNr.Substring(2)
            End If
            SQ = "INSERT INTO ArbeitsProtokoll (CID, Datum, User_ID, ReservNr, GastID, WorkText) " & _
                 "VALUES({$},{§},{$},{$},{#},{$});"
            SQ = pp.ConDB.ImplantSQL(SQ, pp.CID, Jetzt, "LANLAVIK", ReservNr, GastID, WorkText)
            ' The value returned here is used below as the id of the new row.
            rc = pp.ConDB.ExecuteQKey(SQ)
            'Hashcode erstellen und schreiben
            SQ = "SELECT TOP 1 id FROM Arbeitsprotokoll WHERE id < {#} ORDER BY id DESC"
            SQ = pp.ConDB.ImplantSQL(SQ, rc)   'SQL-String aufbauen
            lfd = pp.ConDB.ExecuteSCInt(SQ)    'SQL-statement
            ' The fields are joined without separators. Jetzt.ToString follows the current
            ' culture's date format, so recomputing the hash needs the same format.
            hc = "PB16" & lfd.ToString & rc.ToString & Jetzt.ToString & "LANLAVIK" & ReservNr & GastID.ToString & WorkText
            hc2 = SHA1StringHash(hc)
            SQ = pp.ConDB.ImplantSQL("UPDATE ARBEITSPROTOKOLL SET Hashcode={$} WHERE ID={#}", hc2, rc)
            pp.ConDB.ExecuteNQ(SQ)
        End If

    End Sub

    ''' <summary>
    ''' Returns 40 upper-case hex characters. ASCII encoding turns non-ASCII characters such as 'ä'
    ''' into '?', so such texts hash as if they contained '?'.
    ''' </summary>
    Public Function SHA1StringHash(ByVal strString As String) As String
        Dim SHA1Obj As New SHA1CryptoServiceProvider
        Dim bytesToHash() As Byte
        Dim bytHash() As Byte
        Dim sOut As String = ""
        Dim sTemp As String = ""

        bytesToHash = System.Text.Encoding.ASCII.GetBytes(strString)
        bytHash = SHA1Obj.ComputeHash(bytesToHash)
        For i As Integer = 0 To bytHash.Length - 1
            sTemp = Hex(bytHash(i))
            ' Hex drops the leading zero, so byte 10 gives "A", which is padded to "0A" to keep
            ' two characters per byte.
            If Len(sTemp) = 1 Then sTemp = "0" & sTemp
            sOut = sOut & sTemp
        Next
        SHA1StringHash = sOut
    End Function

    Friend Sub waitSeconds(ByVal Second As Single)
        ' Skipped from 23:59:55 on, because Timer restarts at zero at midnight and a later
        ' deadline would then not be reached.
        If TimeOfDay < #11:59:55 PM# Then
            Dim d As Double = DateAndTime.Timer + Second
            While (DateAndTime.Timer < d)
                ' Keeps the UI processing messages while the wait runs.
                Application.DoEvents()
            End While
        End If
    End Sub

End Class
