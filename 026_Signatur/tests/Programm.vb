Imports System.IO

''' <summary>
''' The signature program as installed: ResiGoSignatur.exe with its libraries in a folder of its
''' own, beside ResiGo.mdb, ResiGoSystem.mdb and ResiGoSignatur.mdb that the Jet stand-in makes from
''' the main program's schema scripts, started under Mono with the argument "w" as the main program
''' starts it. The tests write the main program's side into the databases and wait for the answer.
''' </summary>
Friend Class Programm
    Implements IDisposable

    Friend ReadOnly Ordner As String = Path.Combine(Path.GetTempPath(), "ResiGoSignatur." & Guid.NewGuid.ToString("N"))
    Friend ReadOnly DB As clsConnection.clsConnectionOleDB
    Friend ReadOnly Sig As clsConnection.clsConnectionOleDB
    Private mProzess As Process
    Private mDienst As Process

    Friend Sub New()
        Directory.CreateDirectory(Ordner)
        For Each f As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            If f.EndsWith(".dll") OrElse f.EndsWith(".exe") OrElse f.EndsWith(".config") OrElse f.EndsWith(".sql") Then
                File.Copy(f, Path.Combine(Ordner, Path.GetFileName(f)))
            End If
        Next
        DB = Datenbank("ResiGo")
        Sig = Datenbank("ResiGoSignatur")
        Sig.ExecuteSCInt("SELECT COUNT(*) FROM Signatur")
    End Sub

    Friend Sub Starten()
        Dim psi As New ProcessStartInfo("mono", "ResiGoSignatur.exe w") With {.UseShellExecute = False, .WorkingDirectory = Ordner}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        mProzess = Process.Start(psi)
    End Sub

    ''' <summary>The signing service (stubs/Fiskaltrust) on a free port of this machine; its address.</summary>
    Friend Function Dienst() As String
        Dim frei As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        frei.Start()
        Dim port As Integer = CType(frei.LocalEndpoint, Net.IPEndPoint).Port
        frei.Stop()
        Dim adresse As String = "http://127.0.0.1:" & port & "/fiskaltrust"
        mDienst = Process.Start(New ProcessStartInfo("mono", "fiskaltrust.ifPOS.exe " & adresse) With {.UseShellExecute = False, .WorkingDirectory = Ordner, .RedirectStandardOutput = True})
        mDienst.StandardOutput.ReadLine()
        Return adresse
    End Function

    ''' <summary>A database of the folder, the file that the program's clsConnection opens without a Conn.cfg.</summary>
    Private Function Datenbank(ByVal name As String) As clsConnection.clsConnectionOleDB
        Dim con As New clsConnection.clsConnectionOleDB("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(Ordner, name & ".mdb"))
        con.OpenConnection()
        Return con
    End Function

    Friend Sub Schreibe(ByVal con As clsConnection.clsConnectionOleDB, ByVal sql As String, ByVal ParamArray werte As Object())
        con.ExecuteNQ(sql, werte)
    End Sub

    Friend Function Neu(ByVal con As clsConnection.clsConnectionOleDB, ByVal sql As String, ByVal ParamArray werte As Object()) As Integer
        Return con.ExecuteQKey(sql, werte)
    End Function

    ''' <summary>The row once the program has marked it done (within a minute).</summary>
    Friend Function Erledigt(ByVal tabelle As String, ByVal id As Integer) As DataRow
        Dim bis As Date = Now.AddMinutes(1)
        Do
            Dim t As DataTable = Sig.TableRead(tabelle, "SELECT * FROM " & tabelle & " WHERE ID=? AND Erledigt=?", id, True)
            If t.Rows.Count > 0 Then Return t.Rows(0)
            If mProzess.HasExited Then Throw New InvalidOperationException("ResiGoSignatur.exe has ended (" & mProzess.ExitCode & ")")
            If Now > bis Then Throw New TimeoutException(tabelle & " " & id & " not done")
            Threading.Thread.Sleep(100)
        Loop
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If mProzess IsNot Nothing AndAlso Not mProzess.HasExited Then
            mProzess.Kill()
            mProzess.WaitForExit()
        End If
        If mDienst IsNot Nothing AndAlso Not mDienst.HasExited Then
            mDienst.Kill()
            mDienst.WaitForExit()
        End If
        DB.CloseConnection()
        Sig.CloseConnection()
        Directory.Delete(Ordner, True)
    End Sub
End Class
