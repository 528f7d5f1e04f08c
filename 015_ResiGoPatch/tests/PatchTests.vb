Imports System.IO
Imports System.Reflection
Imports System.Reflection.Emit
Imports Xunit

''' <summary>
''' The patch run as the user runs it: from a patch folder with the texts and a Data\ payload, on a
''' made-up install that its search does not find under Program Files (Mono has none), so it is
''' picked in the search box. The install has ResiGo.exe 9.2, PayPal.exe and Layouts\a.DAT; the
''' payload ResiGo.exe 9.3, XPAYPAL.EXE and Layouts\a.DAT.
''' </summary>
Public Class PatchTests
    Implements IDisposable

    Private ReadOnly Ausgabe As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly Wurzel As String = Path.Combine(Path.GetTempPath(), "ResiGoPatch." & Guid.NewGuid.ToString("N"))
    Private ReadOnly Installation As String = Path.Combine(Wurzel, "ZenlaZo", "Resigo9")
    Private ReadOnly Patch As String = Path.Combine(Wurzel, "Patch")
    Private ReadOnly Daten As String = Path.Combine(Patch, "Data")

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Installation, "Layouts"))
        Directory.CreateDirectory(Path.Combine(Daten, "Layouts"))
        For Each Datei As String In {"ResiGoPatch.Tests.exe", "ResiGoPatch.Tests.exe.config", "ConfigDE.TXT", "ConfigEN.TXT"}
            File.Copy(Path.Combine(Ausgabe, Datei), Path.Combine(Patch, Datei))
        Next
        MacheResiGo(Installation, "9.2.0.0")
        File.WriteAllText(Path.Combine(Installation, "PayPal.exe"), "alt")
        File.WriteAllText(Path.Combine(Installation, "Layouts", "a.DAT"), "alt")
        MacheResiGo(Daten, "9.3.0.0")
        File.WriteAllText(Path.Combine(Daten, "XPAYPAL.EXE"), "neu")
        File.WriteAllText(Path.Combine(Daten, "Layouts", "a.DAT"), "neu")
    End Sub

    ''' <summary>An empty program ResiGo.exe in the folder, with this file version.</summary>
    Private Shared Sub MacheResiGo(ByVal Ordner As String, ByVal Version As String)
        Dim ab As AssemblyBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName("ResiGo") With {.Version = New Version(Version)}, AssemblyBuilderAccess.Save, Ordner)
        ab.SetCustomAttribute(New CustomAttributeBuilder(GetType(AssemblyFileVersionAttribute).GetConstructor({GetType(String)}), {Version}))
        ab.DefineDynamicModule("ResiGo.exe", "ResiGo.exe")
        ab.DefineVersionInfoResource()
        File.Delete(Path.Combine(Ordner, "ResiGo.exe"))
        ab.Save("ResiGo.exe")
    End Sub

    ''' <summary>Runs the patch in this culture; gives lblAktion, the error shown and the message box text.</summary>
    Private Function Lauf(ByVal Kultur As String) As String()
        Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}""", Path.Combine(Patch, "ResiGoPatch.Tests.exe"), Path.Combine(Installation, "ResiGo.exe"))) With {.UseShellExecute = False, .WorkingDirectory = Patch}
        psi.EnvironmentVariables("MONO_PATH") = Ausgabe.TrimEnd(Path.DirectorySeparatorChar)
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        psi.EnvironmentVariables("LANG") = Kultur
        psi.EnvironmentVariables("LC_ALL") = Kultur
        ' Mono's file dialog opens on the desktop (Program Files is empty here) and refuses Open
        ' while that folder is missing, as ~/Desktop is on a server: the made-up root stands as it.
        psi.EnvironmentVariables("XDG_DESKTOP_DIR") = Wurzel
        Using p As Process = Process.Start(psi)
            Dim Beendet As Boolean = p.WaitForExit(60000)
            If Not Beendet Then p.Kill()
            Assert.True(Beendet, "the patch did not end")
        End Using
        Return File.ReadAllLines(Path.Combine(Patch, "Ergebnis.txt"))
    End Function

    ''' <summary>Line n of the German texts (ConfigDE.TXT) that the window shows.</summary>
    Private Function Text(ByVal n As Integer) As String
        Return File.ReadAllLines(Path.Combine(Patch, "ConfigDE.TXT"))(n)
    End Function

    Private Function Version(ByVal Ordner As String) As String
        Dim v As FileVersionInfo = FileVersionInfo.GetVersionInfo(Path.Combine(Ordner, "ResiGo.exe"))
        Return v.FileMajorPart & "." & v.FileMinorPart
    End Function

    Private Function Inhalt(ByVal ParamArray Teile() As String) As String
        Return File.ReadAllText(Path.Combine({Installation}.Concat(Teile).ToArray))
    End Function

    <Fact>
    Public Sub PatchCopiesThePayloadOverTheInstallAfterABackup()
        Dim Anzeige() As String = Lauf("de_AT.UTF-8")

        Assert.Equal({Text(11), "", ""}, Anzeige)
        Assert.Equal("9.3", Version(Installation))
        Assert.Equal("neu", Inhalt("Layouts", "a.DAT"))
        ' The X file takes the place of the program it names.
        Assert.Equal("neu", Inhalt("PayPal.exe"))
        Assert.False(File.Exists(Path.Combine(Installation, "XPAYPAL.EXE")))
        Assert.Equal("9.2", Version(Path.Combine(Installation, "RGBA")))
        Assert.Equal("alt", Inhalt("RGBA", "PayPal.exe"))
    End Sub

    <Fact>
    Public Sub FailedCopyRestoresTheInstallFromTheBackup()
        ' Vorlagen is a file in the install, so the payload's folder of that name cannot be made;
        ' the files of the top folder have been replaced by then.
        File.WriteAllText(Path.Combine(Installation, "Vorlagen"), "alt")
        Directory.CreateDirectory(Path.Combine(Daten, "Vorlagen"))
        File.WriteAllText(Path.Combine(Daten, "Vorlagen", "c.DAT"), "neu")

        Dim Anzeige() As String = Lauf("de_AT.UTF-8")

        Assert.Equal({Text(20), Text(9)}, Anzeige.Take(2))
        Assert.Equal("9.2", Version(Installation))
        Assert.Equal("alt", Inhalt("PayPal.exe"))
        Assert.Equal("alt", Inhalt("Layouts", "a.DAT"))
    End Sub

    <Fact>
    Public Sub PatchRefusesACultureOutsideAustria()
        Dim Anzeige() As String = Lauf("de_DE.UTF-8")

        Assert.Equal("Der Patch kann nur in Österreich installiert werden.", Anzeige(2))
        Assert.False(Directory.Exists(Path.Combine(Installation, "RGBA")))
        Assert.Equal("9.2", Version(Installation))
    End Sub

    <Fact>
    Public Sub PatchRefusesAnInstallNewerThanItself()
        MacheResiGo(Installation, "10.0.0.0")

        Dim Anzeige() As String = Lauf("de_AT.UTF-8")

        Assert.Equal(Text(21), Anzeige(1))
        Assert.False(Directory.Exists(Path.Combine(Installation, "RGBA")))
        Assert.Equal("alt", Inhalt("PayPal.exe"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Wurzel, True)
    End Sub
End Class
