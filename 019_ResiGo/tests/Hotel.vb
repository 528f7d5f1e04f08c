Imports System.IO
Imports System.Windows.Forms

' The program keeps its state in module globals (Con, Cnf, Lz, Mu ...): one test at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The test hotel, made by the program's own start steps (modResiStart.Main.vb) on a new data
''' folder that holds only the three schema scripts:
''' NeueDatenbank = StarteDaten (paths, databases, Fl, Xlz, Cnf, Lz, Mu, Mel, Blog, LizensTest,
''' DBSetup ...) with no company yet;
''' NeuesHotel = that, then StarteAnmeldung with the first-start wizard filled as below and the
''' login as its user, then StarteSitzung (lay, Bbl_Stm ...): company TEST, user TEST with password
''' "resigo", categories DZ and EZ, rooms 101 (DZ) and 102 (EZ); business classes and forms work
''' after it. Bediene answers a window the code shows modally (a dialog, a Mel.Message).
''' </summary>
Friend Module Hotel

    Friend Const Firma As String = "TEST"
    Friend Const Benutzer As String = "TEST"
    Friend Const Passwort As String = "resigo"

    ''' <summary>The data folder of the last NeueDatenbank/NeuesHotel (ends in a separator).</summary>
    Friend Datenordner As String

    ''' <summary>A new data folder holding only ResiGo.sql, ResiGoSystem.sql and ResiGoSignatur.sql.</summary>
    Friend Function NeuerDatenordner() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "ResiGo.Tests", Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(d)
        For Each n As String In {"ResiGo.sql", "ResiGoSystem.sql", "ResiGoSignatur.sql"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, n), d & n)
        Next
        Return d
    End Function

    ''' <summary>The program's data start on a new data folder (also its exe folder): an empty hotel, no company.</summary>
    Friend Sub NeueDatenbank()
        ' Windows an earlier test left open belong to the old database.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
        If Con IsNot Nothing Then
            Con.CloseConection()
            ConSys.CloseConection()
            ConSig.CloseConection()
            Try
                Directory.Delete(Datenordner, True)
            Catch ex As IOException
            End Try
        End If
        gbl_LizenzEndgültigAbgelaufen = False
        Datenordner = NeuerDatenordner()
        If Not StarteDaten(Datenordner) Then Throw New InvalidOperationException("StarteDaten")
    End Sub

    ''' <summary>New database, first-start wizard, login and session start, as the program runs them.</summary>
    Friend Sub NeuesHotel()
        NeueDatenbank()
        Bediene(Of FrmErststart)(AddressOf FuelleAssistent)
        Bediene(Of FrmAnmeldung)(Sub(f)
                                     f.cbUser.SelectedItem = Benutzer
                                     f.tbPasswort.Text = Passwort
                                     f.btnOK.PerformClick()
                                 End Sub)
        If Not StarteAnmeldung() Then Throw New InvalidOperationException("StarteAnmeldung")
        StarteSitzung()
    End Sub

    ''' <summary>Fills the wizard page by page as a user does and finishes it: company, user, rooms 101 and 102.</summary>
    Friend Sub FuelleAssistent(ByVal f As FrmErststart)
        f.tbFirma.Text = Firma
        f.tbFirmenname.Text = "Hotel Test"
        f.tbStrasse.Text = "Teststraße 1"
        f.tbPlz.Text = "80331"
        f.tbOrt.Text = "München"
        f.tbUser.Text = Benutzer
        f.tbUserName.Text = "Tester"
        f.tbPasswort.Text = Passwort
        While f.btmWeiter.Enabled
            f.btmWeiter.PerformClick()
        End While
        For Each z In {({"101", "DZ"}), ({"102", "EZ"})}
            f.ComboBox1.SelectedItem = z(1)
            f.tbZimmer.Text = z(0)
            f.tbZimmerName.Text = "Zimmer " & z(0)
            f.Button1.PerformClick()
        Next
        f.btmFertig.PerformClick()
    End Sub

    ''' <summary>
    ''' Runs Aktion once on the first visible window of type T, from a timer of the test's thread,
    ''' so it runs while the code waits in that window's ShowDialog. Call it before the code that
    ''' shows the window.
    ''' </summary>
    Friend Sub Bediene(Of T As Form)(ByVal Aktion As Action(Of T))
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                If f Is Nothing Then Return
                                tm.Stop()
                                tm.Dispose()
                                Aktion(f)
                            End Sub
        tm.Start()
    End Sub

End Module
