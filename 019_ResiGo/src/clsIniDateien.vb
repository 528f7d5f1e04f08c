' Reads and writes values in INI files through the ANSI Windows profile functions from kernel32,
' addressed by file path, section and key. The setters pass strings straight through. The getters
' read into a 255-character buffer, cut it to the returned length, and then read the text as an
' integer, a boolean or a plain string. Booleans are written as "1" or "0", which INIGetBool reads
' back as False or True. Keys and sections are deleted by passing Nothing for the value or the
' key.
Imports System.Text

Public Class clsIniDateien
	Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
	Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
	Private Declare Function WritePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
	Private Declare Function GetPrivateProfileSection Lib "kernel32" Alias "GetPrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

	Friend Sub INISetValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String, ByVal Value As String)
		WritePrivateProfileString(Sect, Key, Value, IniName)
	End Sub

	Public Sub INISetBoolValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String, ByVal Value As Boolean)
		Dim wValue As String = ""
		If Value Then
			wValue = "1"
		Else
			wValue = "0"
		End If
		WritePrivateProfileString(Sect, Key, wValue, IniName)
	End Sub


	''' <summary>
	''' Passing Nothing as the value makes WritePrivateProfileString remove the key instead of
	''' writing an empty entry.
	''' </summary>
	Friend Sub INIDeleteKey(ByVal IniName As String, ByVal Sect As String, ByVal Key As String)
		Dim Value As String = Nothing

		WritePrivateProfileString(Sect, Key, Value, IniName)
	End Sub

	''' <summary>
	''' With Nothing as the key, the whole section and all its keys are removed, and the value
	''' string is ignored.
	''' </summary>
	Friend Sub INIDeleteSection(ByVal IniName As String, ByVal Sect As String)
		Dim Key As String = Nothing
		Dim Value As String = ""

		WritePrivateProfileString(Sect, Key, Value, IniName)
	End Sub


	Public Function INIGetInt(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As Integer
		Dim iNIValueNum As Integer
		Dim Retvar As String = ""
		Dim Chars As Integer
		Dim s_iniValue As New StringBuilder(255)
		Dim neutralVar As String = ""

		' The return value is the number of characters copied, without the terminating null. A
		' missing key yields the empty default and 0, so the Substring below gives "".
		Chars = GetPrivateProfileString(Sect, Key, neutralVar, s_iniValue, s_iniValue.Capacity, IniName)

		Retvar = s_iniValue.ToString.Substring(0, Chars).ToLower

		If Retvar <> "" Then
			' CInt rounds text that is not a whole number, so "2.7" gives 3. Empty or non-numeric
			' text gives 0.
			If IsNumeric(Retvar) Then
				iNIValueNum = CInt(Retvar)
			Else
				iNIValueNum = 0
			End If
		Else
			iNIValueNum = 0
		End If
		Return iNIValueNum
	End Function

	Public Function INIGetBool(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As Boolean
		Dim iNIValueBoolean As Boolean
		Dim Retvar As String = ""
		Dim Chars As Integer
		Dim s_iniValue As New StringBuilder(255)
		Dim neutralVar As String = ""
		Chars = GetPrivateProfileString(Sect, Key, neutralVar, s_iniValue, s_iniValue.Capacity, IniName)
		Retvar = s_iniValue.ToString.Substring(0, Chars).ToLower
		' "-1" counts as true because it is the numeric value of True in VB. Any other text, such
		' as "yes", matches no branch and leaves the result False.
		If Retvar <> "" Then
			If Retvar = "0" Or Retvar = "false" Then
				iNIValueBoolean = False
			ElseIf Retvar = "1" Or Retvar = "-1" Or Retvar = "true" Then
				iNIValueBoolean = True
			End If
		Else
			iNIValueBoolean = False
		End If
		Return iNIValueBoolean
	End Function

	Public Function INIGetValue(ByVal IniName As String, ByVal Sect As String, ByVal Key As String) As String
		Dim Retvar As String = ""
		Dim Chars As Integer
		Dim s_iniValue As New StringBuilder(255)
		Dim neutralVar As String = ""

		Chars = GetPrivateProfileString(Sect, Key, neutralVar, s_iniValue, s_iniValue.Capacity, IniName)
		''9.11.14
		Retvar = s_iniValue.ToString.Substring(0, Chars).Replace("""", " ")
		Return Retvar
	End Function


End Class
