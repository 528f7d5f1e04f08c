''' <summary>
''' Wraps the ANSI private-profile functions of kernel32 to read and write keys in INI files. Every
''' method receives the file path, section and key, so no state is kept between calls. The writers
''' pass text through unchanged, except INISetBoolValue, which writes 1 or 0. The readers copy at
''' most 255 characters into a buffer and turn that text into an integer, a boolean or a cleaned
''' string.
''' </summary>
Public Class clsIniDateien

    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function WritePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Private Declare Function GetPrivateProfileSection Lib "kernel32" Alias "GetPrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Friend Sub INISetValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String, ByVal Value As String)
        'Writes an Value into an INI File
        WritePrivateProfileString(Sect, Key, Value, IniName)
    End Sub

    Public Sub INISetBoolValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String, ByVal Value As Boolean)
        'Writes a True/False Value(checkstate) into an INI File
        Dim Wert As String = ""
        If Value = True Then
            Wert = "1"
        Else
            Wert = "0"
        End If
        WritePrivateProfileString(Sect, Key, Wert, IniName)
    End Sub

    Friend Sub INIDeleteKey(ByVal IniName As String, ByVal Sect As String, ByVal Key As String)
        'delete an Key from an INI File
        Dim X As Integer
        ' Passing Nothing as the value makes the profile API remove the key.
        X = WritePrivateProfileString(Sect, Key, Nothing, IniName)
    End Sub

    Friend Sub INIDeleteSection(ByVal IniName As String, ByVal Sect As String)
        'delete a Section(Key and Value) from an INI File
        Dim X As Integer, Tmp As String = ""
        ' Passing Nothing as the key makes the profile API remove the whole section.
        X = WritePrivateProfileString(Sect, Nothing, Nothing, IniName)
    End Sub

    Public Function INIGetInt(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As Integer
        'Reads an Integer Value from an INI File.
        Dim BufferSize As Integer, Buffer As System.Text.StringBuilder, Tmp As String, Default_Renamed As String
        Buffer = New System.Text.StringBuilder(255)
        Tmp = ""
        Default_Renamed = ""
        ' The call returns the number of characters copied, without the terminator. A missing key
        ' yields the empty default and 0. Longer values are cut to fit the buffer.
        BufferSize = GetPrivateProfileString(Sect, Key, Default_Renamed, Buffer, Buffer.Capacity, IniName)
        Tmp = Buffer.ToString.Substring(0, BufferSize).ToLower
        If Tmp <> "" Then
            ' IsNumeric accepts decimals, so "12.6" passes and CInt rounds it to 13. Non-numeric
            ' text and missing keys both give 0, so a stored 0 cannot be told apart from a missing
            ' key.
            If IsNumeric(Tmp) Then
                Return CInt(Tmp)
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function

    Public Function INIGetBool(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As Boolean
        'Reads a True/False Value from an INI File.
        Dim BufferSize As Integer, Buffer As System.Text.StringBuilder, Tmp As String, Default_Renamed As String
        Buffer = New System.Text.StringBuilder(255)
        Tmp = ""
        Default_Renamed = ""
        BufferSize = GetPrivateProfileString(Sect, Key, Default_Renamed, Buffer, Buffer.Capacity, IniName)
        Tmp = Buffer.ToString.Substring(0, BufferSize).ToLower
        If Tmp <> "" Then
            ' ToLower makes matching case-insensitive, so "TRUE" counts as true. Text that matches
            ' neither list reaches the end without a Return and gives Boolean's default False.
            If (Tmp = "0") Or (Tmp = "false") Then
                Return False
            ElseIf (Tmp = "1") Or (Tmp = "-1") Or (Tmp = "true") Then
                Return True
            End If
        Else
            Return False
        End If
    End Function

    Public Function INIGetValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As String
        'Reads an String Value from an INI File.
        Dim BufferSize As Integer, Buffer As System.Text.StringBuilder, Default_Renamed As String
        Buffer = New System.Text.StringBuilder(255)
        Default_Renamed = ""
        BufferSize = GetPrivateProfileString(Sect, Key, Default_Renamed, Buffer, Buffer.Capacity, IniName)
        ' Every double quote is replaced by a space rather than removed, so the length stays the
        ' same: "a"b" comes back as "a b".
        Return Buffer.ToString.Substring(0, BufferSize).Replace("""", " ")
    End Function

End Class
