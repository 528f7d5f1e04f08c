' Wraps the Windows kernel32 ANSI profile functions to read and write INI values by file, section
' and key. The setters hand strings straight to WritePrivateProfileString. The getters read into a
' 255-character buffer, cut it to the returned length, and convert the text to an integer, a
' Boolean or a cleaned string. A missing key reads as an empty string, so each getter then returns
' 0, False or empty text.
Imports System.Text
Imports System.Runtime.InteropServices
''' <summary>
''' Has no fields, so a single instance can be shared freely.
''' </summary>
Public Class clsIniDateien

#Region " Deklarationen "
    ''' <summary>
    ''' Ansi declarations bind the A entry points, so strings are marshaled as ANSI text.
    ''' </summary>
    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, _
                                                                                                              ByVal lpKeyName As String, _
                                                                                                              ByVal lpString As String, _
                                                                                                              ByVal lpFileName As String) As Integer

    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, _
                                                                                                           ByVal lpKeyName As String, _
                                                                                                           ByVal lpDefault As String, _
                                                                                                           ByVal lpReturnedString As StringBuilder, _
                                                                                                           ByVal nSize As Integer, _
                                                                                                           ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Section-level counterparts that write or read a whole section as key=value lines at once.
    ''' </summary>
    Private Declare Ansi Function WritePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileSectionA" (ByVal lpAppName As String, _
                                                                                                                 ByVal lpString As String, _
                                                                                                                 ByVal lpFileName As String) As Integer

    Private Declare Ansi Function GetPrivateProfileSection Lib "kernel32" Alias "GetPrivateProfileSectionA" (ByVal lpAppName As String, _
                                                                                                             ByVal lpReturnedString As StringBuilder, _
                                                                                                             ByVal nSize As Integer, _
                                                                                                             ByVal lpFileName As String) As Integer

#End Region

#Region " Figuren "

    ''' <summary>
    ''' Creates the section and key if they do not yet exist; the Integer result of the API is
    ''' discarded.
    ''' </summary>
    Friend Sub INISetValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String, ByVal Value As String)
        WritePrivateProfileString(Sect, Key, Value, IniName)
    End Sub

    ''' <summary>
    ''' Stores 1 or 0, which INIGetBool reads back as True or False.
    ''' </summary>
    Public Sub INISetBoolValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String, ByVal Value As Boolean)
        Dim strValue As String = ""
        If Value Then
            strValue = "1"
        Else
            strValue = "0"
        End If
        WritePrivateProfileString(Sect, Key, strValue, IniName)
    End Sub

    ''' <summary>
    ''' Passing Nothing as the value makes the API remove the key.
    ''' </summary>
    Friend Sub INIDeleteKey(ByVal IniName As String, ByVal Sect As String, ByVal Key As String)
        Dim Value As String = Nothing
        WritePrivateProfileString(Sect, Key, Value, IniName)
    End Sub

    ''' <summary>
    ''' Passing Nothing as the key makes the API remove the whole section, and the value is ignored.
    ''' </summary>
    Friend Sub INIDeleteSection(ByVal IniName As String, ByVal Sect As String)
        Dim Key As String = Nothing
        Dim Value As String = ""
        WritePrivateProfileString(Sect, Key, Value, IniName)
    End Sub

    Public Function INIGetInt(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As Integer
        Dim RetVal As New StringBuilder(255)
        Dim strTemp As String = ""
        Dim Size As Integer
        ' The API returns the number of characters copied, and a value longer than 254 characters
        ' comes back cut to that length; Substring drops the rest of the buffer.
        Size = GetPrivateProfileString(Sect, Key, "", RetVal, RetVal.Capacity, IniName)
        strTemp = RetVal.ToString.Substring(0, Size).ToLower
        If strTemp <> "" Then
            ' IsNumeric also accepts text such as 2.5, which CInt rounds to even, giving 2; any
            ' text that IsNumeric rejects yields 0.
            If IsNumeric(strTemp) = True Then
                Return CInt(strTemp)
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function

    Public Function INIGetBool(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As Boolean
        Dim RetVal As New StringBuilder(255)
        Dim strTemp As String = ""
        Dim ergebnis As Boolean
        Dim Size As Integer
        Size = GetPrivateProfileString(Sect, Key, "", RetVal, RetVal.Capacity, IniName)
        strTemp = RetVal.ToString.Substring(0, Size).ToLower
        ' Accepts 0 or false and 1, -1 or true after lowercasing, so TRUE reads as True. Any other
        ' text, such as yes, falls through to ergebnis, which is still False.
        If strTemp <> "" Then
            If strTemp = "0" Or _
            strTemp = "false" Then
                Return False
            ElseIf strTemp = "1" Or _
            strTemp = "-1" Or _
            strTemp = "true" Then
                Return True
            End If
        Else
            Return False
        End If
        Return ergebnis
    End Function

    Public Function INIGetValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As String

        Dim ergebnis As String = ""
        Dim strSize As Integer
        Dim sb As StringBuilder = New StringBuilder(255)
        strSize = GetPrivateProfileString(Sect, Key, "", sb, sb.Capacity, IniName)
        ergebnis = sb.ToString.Substring(0, strSize)
        ' Each double quote becomes a space, so a"b reads as a b and the length stays the same.
        Return ergebnis.Replace("""", " ")

    End Function

#End Region

End Class
