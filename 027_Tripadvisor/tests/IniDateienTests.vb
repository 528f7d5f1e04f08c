Imports Xunit
Imports Tripadvisor

''' <summary>
''' The ini class reads and writes through the kernel32 profile functions, which stubs/Win32
''' stands in for under Mono.
''' </summary>
Public Class IniDateienTests

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own random ini file.
    ''' </summary>
    Private ReadOnly iDatei As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & ".ini")

    <Fact>
    Public Sub ValueWrittenInASectionReadsBack()
        Dim ini As New clsIniDateien
        ini.INISetBoolValue(iDatei, "Daten", "scenario", True)
        ini.INISetBoolValue(iDatei, "Andere", "scenario", True)
        ' Overwriting the key in section Daten must leave the same key in section Andere
        ' untouched.
        ini.INISetBoolValue(iDatei, "Daten", "scenario", False)
        Assert.False(ini.INIGetBool(iDatei, "Daten", "scenario"))
        Assert.True(ini.INIGetBool(iDatei, "Andere", "scenario"))
    End Sub

    <Fact>
    Public Sub MissingKeyReadsAsItsDefault()
        Dim ini As New clsIniDateien
        ini.INISetBoolValue(iDatei, "Daten", "scenario", True)
        ' A missing key reads as an empty string, and a key in a missing section reads as 0.
        Assert.Equal("", ini.INIGetValue(iDatei, "Daten", "apikey"))
        Assert.Equal(0, ini.INIGetInt(iDatei, "Andere", "scenario"))
    End Sub

    <Fact>
    Public Sub ConfigFileAsSavedOnWindowsIsRead()
        ' A German Windows saves the file in code page 1252.
        Dim inhalt As String = "[daten]" & vbCrLf & " Scenario = TRUE " & vbCrLf & "location=Köln" & vbCrLf & "apikey=""a""b""" & vbCrLf & "partner=4711" & vbCrLf
        ' Written as code page 1252 bytes, so "ö" is a single byte in the file, as Windows would
        ' save it.
        IO.File.WriteAllBytes(iDatei, Text.Encoding.GetEncoding(1252).GetBytes(inhalt))
        Dim ini As New clsIniDateien
        ' The lookup must find section "daten" and key " Scenario " despite the different case and
        ' the spaces, and "TRUE" must read as True.
        Assert.True(ini.INIGetBool(iDatei, "Daten", "scenario"))
        Assert.Equal("Köln", ini.INIGetValue(iDatei, "Daten", "location"))
        Assert.Equal("a b", ini.INIGetValue(iDatei, "Daten", "apikey"))
        Assert.Equal(4711, ini.INIGetInt(iDatei, "Daten", "partner"))
    End Sub

End Class
