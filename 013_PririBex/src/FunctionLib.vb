' Collects helpers used across the program: typed reads and writes of INI files through the
' Windows profile-string API, small string checks, compacting of the Access database file and a
' work log whose rows are chained by SHA-1 hashes. Compacting coordinates through two marker files
' in pp.Path: it waits for Nordanex.lbl to vanish, holds DBStop.dat while working and removes it
' afterwards. The work log relies on pp.ConDB to fill placeholder SQL, insert the row and return
' its key. It then hashes the row together with the id of the row before it.
Imports System.IO
Imports JRO
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Shared helpers for INI access, text checks, database compacting and the work log.
''' </summary>
Public Class FunctionLib

#Region "INI-Funktions"

    ''' <summary>
    ''' The API copies at most nSize characters into the buffer and returns how many it copied; a
    ''' missing key or file yields the default "".
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileString" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileString" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Stores True as "1" and False as "0", forms that INIGetBool reads back.
    ''' </summary>
    Public Sub INISetBoolValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String, ByVal Value As Boolean)
        'schreibt einen BoolWert in IniFile
        Dim OutString As String = ""
        If Value Then OutString = "1" Else OutString = "0"
        WritePrivateProfileString(Sect, Key, OutString, IniName)

    End Sub

    Public Sub INISetValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String, ByVal Value As String)
        'schreibt einen String in IniFile
        WritePrivateProfileString(Sect, Key, Value, IniName)

    End Sub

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
            ' Non-numeric text gives 0. Numeric text beyond the Integer range passes IsNumeric and
            ' then makes CType throw an OverflowException.
            If IsNumeric(MyString) Then
                Return CType(MyString, Integer)
            Else
                INIGetInt = 0
            End If
        Else
            INIGetInt = 0
        End If

    End Function

#End Region 'INI-Funktions

#Region "sonstige Funktionen"

    ''' <summary>
    ''' True for Nothing, for "" and for text made only of white space, e.g. "   ".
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
    ''' Nothing becomes "", and an SLen of zero or less means no limit, e.g. ("Hallo", 3) gives
    ''' "Hal" and ("Hallo", 0) gives "Hallo".
    ''' </summary>
    Public Function TeststringLen(ByVal TString As String, ByVal SLen As Integer) As String
        'Begrenzt den String auf die angegebenen Stellen
        If IsNothing(TString) Then TString = ""
        If SLen > 0 And TString.Length > SLen Then TString = TString.Substring(0, SLen)
        Return TString

    End Function

#End Region

    ''' <summary>
    ''' The open connection is closed first because the file is renamed and rewritten. The compactor
    ''' writes into a new file, so the database is moved to tmp.mdb, compacted back under its own
    ''' name, and then the temporary copy is deleted. Every path reopens the connection and restores
    ''' the default cursor, so callers can keep using pp.ConNordanexDB afterwards.
    ''' </summary>
    Friend Sub CompactDatabaseJet()
        ' Compress database in MS Access 2000
        Dim Fulltemp As String = pp.Path & "tmp.mdb"
        Dim FullName As String = pp.Path & "Nordanex.mdb"
        Dim ConnectString1, ConnectString2 As String
        Dim jro As IJetEngine

        Try
            Cursor.Current = Cursors.WaitCursor
            pp.ConNordanexDB.CloseConnection()

            If DarfGepacktWerden() = True Then
                File.Move(FullName, Fulltemp)
                ConnectString1 = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Fulltemp
                ConnectString2 = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & FullName
                jro = New JRO.JetEngine
                jro.CompactDatabase(ConnectString1, ConnectString2)
                File.Delete(Fulltemp)
                pp.ConNordanexDB.OpenConnection()
                Cursor.Current = Cursors.Default
                SperrdateiHandling(False)
            Else
                pp.ConNordanexDB.OpenConnection()
                Cursor.Current = Cursors.Default

            End If

        Catch ex As System.IO.IOException
            pp.ErrorBehandelt = True
            SperrdateiHandling(False)
            Cursor.Current = Cursors.Default
            pp.ConNordanexDB.OpenConnection()
            Mel.Message(91)

        Catch ex As System.Runtime.InteropServices.COMException
            pp.ErrorBehandelt = True
            SperrdateiHandling(False)
            Cursor.Current = Cursors.Default
            If File.Exists(Fulltemp) = True Then File.Move(Fulltemp, FullName)
            pp.ConNordanexDB.OpenConnection()
            Mel.Message(92)

        Catch ex As Exception
            pp.ErrorBehandelt = True
            SperrdateiHandling(False)
            Cursor.Current = Cursors.Default
            If File.Exists(Fulltemp) = True Then File.Move(Fulltemp, FullName)
            pp.ConNordanexDB.OpenConnection()
            Mel.Message(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Any existing DBStop.dat is deleted first, and with Sperren True a fresh one-space file is
    ''' written, so True sets the lock and False clears it.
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
    ''' Checks up to three times, 500 ms apart, for Nordanex.lbl to disappear, then gives up with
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
            If File.Exists(pp.Path & "Nordanex.lbl") = False Then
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
    ''' Does nothing when WorkText or pp.CID is empty, and texts over 255 characters are cut to 255.
    ''' Without a ReservNr but with a GastID above zero, the guest's ReservNr is read and its first
    ''' two characters removed, e.g. a stored value of six characters keeps its last four.
    ''' </summary>
    Friend Sub SchreibArbeitsProtokoll(ByVal WorkText As String, Optional ByVal GastID As Integer = 0, Optional ByVal ReservNr As String = "")
        Dim SQ, hc, hc2 As String
        Dim rc, lfd As Integer

        If WorkText = "" Or pp.CID = "" Then
            Exit Sub
        Else
            If WorkText.Length > 255 Then WorkText = WorkText.Substring(0, 255)
            If ReservNr = "" And GastID > 0 Then
                SQ = "SELECT ReservNr FROM Guests WHERE GastID=" & GastID.ToString & ";"
                ReservNr = pp.ConDB.ExecuteSCString(SQ)
                If ReservNr.Length >= 2 Then ReservNr = ReservNr.Substring(2)
            End If
            SQ = "INSERT INTO ArbeitsProtokoll (CID, Datum, User_ID, ReservNr, GastID, WorkText) " & _
                 "VALUES({$},{§},{$},{$},{#},{$});"
            ' The timestamp is captured once, so the inserted row and the hash use the same value.
            Dim Datum As Date = Now
            SQ = pp.ConDB.ImplantSQL(SQ, pp.CID, Datum, "NORDANEX", ReservNr, GastID, WorkText)
            ' ExecuteQKey's result serves as the new row's id in the queries below.
            rc = pp.ConDB.ExecuteQKey(SQ)
            'Hashcode erstellen und schreiben
            SQ = "SELECT TOP 1 id FROM Arbeitsprotokoll WHERE id < {#} ORDER BY id DESC"
            SQ = pp.ConDB.ImplantSQL(SQ, rc)   'SQL-String aufbauen
            lfd = pp.ConDB.ExecuteSCInt(SQ)    'SQL-statement
            hc = "PB16" & lfd.ToString & rc.ToString & Datum.ToString & "NORDANEX" & ReservNr & GastID.ToString & WorkText
            hc2 = SHA1StringHash(hc)
            SQ = pp.ConDB.ImplantSQL("UPDATE ARBEITSPROTOKOLL SET Hashcode={$} WHERE ID={#}", hc2, rc)
            pp.ConDB.ExecuteNQ(SQ)
        End If

    End Sub

    ''' <summary>
    ''' Returns 40 uppercase hex digits, with each byte padded to two digits, e.g. 10 becomes "0A".
    ''' The text is encoded as ASCII, so characters outside it, such as umlauts, all map to "?" and
    ''' hash alike.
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
            If Len(sTemp) = 1 Then sTemp = "0" & sTemp
            sOut = sOut & sTemp
        Next
        SHA1StringHash = sOut
    End Function

End Class
