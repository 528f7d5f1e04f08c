Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>The start on a new database, the first-start wizard, the login and the room plan.</summary>
Public Class StartTests

    ''' <summary>
    ''' NeueDatenbank leaves an empty database at schema version 120 with no company row; NeuesHotel
    ''' then runs the wizard and login, and only after that does Cnf hold the company, CID and user.
    ''' </summary>
    <Fact>
    Public Sub NeueDatenbank_WizardUndAnmeldung_SetzenFirmaUndBenutzer()
        Hotel.NeueDatenbank()
        Assert.Equal(120, Cnf.DBVersion)
        Assert.Equal(0, Con.ExecuteSCInt("SELECT Count(*) FROM Companys;"))
        Hotel.NeuesHotel()
        Assert.Equal(Hotel.Firma, Cnf.Companys_ID)
        ' CID "01" prefixes keys elsewhere, such as Cnf.CID & "DZ" for categories.
        Assert.Equal("01", Cnf.CID)
        Assert.Equal("Hotel Test", Cnf.CompanyName1)
        Assert.Equal(Hotel.Benutzer, Cnf.Users_ID)
        Assert.Equal("MANAGER", Cnf.Usergroups_ID)
        Assert.True(Lz.ModulRechte("Zimmerspiegel"))
        ' No key in Resi.cfg: the program runs as the demo LizensTest lets through.
        Assert.Equal(DemoPrivatKey, Xlz.PrivatKey)
    End Sub

    <Fact>
    Public Sub Rechte_ModulNachIndex()
        Hotel.NeueDatenbank()
        Dim m As Object = Lz.AlleModule(0)
        Assert.Equal("Backoffice", CType(m, cbasModul).Name)
    End Sub

    <Fact>
    Public Sub Anmeldung_LeeresUndFalschesPasswortAbgewiesen()
        Hotel.NeuesHotel()
        Cnf.Users_IDOhneGetUser = ""
        Dim Abgewiesen As New List(Of Boolean)
        ' Bediene registers this handler for when the dialog appears; it tries an empty, a wrong
        ' and the right password in that order.
        Hotel.Bediene(Of FrmAnmeldung)(Sub(f)
                                           f.cbUser.SelectedItem = Hotel.Benutzer
                                           For Each pw As String In {"", "RESIGO", Hotel.Passwort}
                                               f.tbPasswort.Text = pw
                                               f.btnOK.PerformClick()
                                               ' After OK, a DialogResult still at None means the
                                               ' dialog stayed open, so that password was rejected.
                                               Abgewiesen.Add(f.DialogResult = DialogResult.None)
                                           Next
                                       End Sub)
        ' The handler above runs inside StarteAnmeldung, so Abgewiesen is only filled once this
        ' returns.
        Assert.True(New FrmAnmeldung().StarteAnmeldung())
        ' Expected: empty and wrong rejected, correct accepted, giving {True, True, False}.
        Assert.Equal({True, True, False}, Abgewiesen.ToArray)
        Assert.Equal(Hotel.Benutzer, Cnf.Users_ID)
    End Sub

    <Fact>
    Public Sub Zimmerspiegel_ZeigtDieZimmerDesAssistenten()
        Hotel.NeuesHotel()
        Assert.Equal(2, Con.ExecuteSCInt("SELECT Count(*) FROM Rooms;"))
        ' Snapshot of the open forms, so that Except below yields only the windows StarteFenster
        ' opened.
        Dim Vorher As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
        StarteFenster()
        Dim Neu As List(Of Form) = Application.OpenForms.Cast(Of Form)().Except(Vorher).ToList()
        Try
            Dim Plan As FrmBLP = Neu.OfType(Of FrmBLP)().Single()
            ' dtZim is non-public, so it is read by reflection as the list of rooms the plan
            ' loaded.
            Dim Zimmer = CType(GetType(FrmBLP).GetField("dtZim", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Plan), List(Of clsZimmer))
            Assert.Equal({101, 102}, Zimmer.Select(Function(z) z.ZimmerNr).OrderBy(Function(n) n).ToArray)
            Assert.True(Application.OpenForms.OfType(Of FrmBackLeiste)().Single().Visible)
        Finally
            ' The main menu is closed in Finally so its windows do not stay open into later tests.
            Neu.OfType(Of FrmHauptmenu)().Single().Close()
        End Try
    End Sub

    ' The programs beside the main program start from its folder; Reparieren compacts.
    <Fact>
    Public Sub Startordner_ProgrammeDanebenStartenAusDemExeOrdner()
        Hotel.NeueDatenbank()
        Con.CloseConection()
        ConSys.CloseConection()
        ConSig.CloseConection()
        ' The exe folder as Application.StartupPath gives it, without a separator at its end.
        Dim Ordner As String = Hotel.Datenordner.TrimEnd(Path.DirectorySeparatorChar)
        ' StarteDaten must succeed on a folder path without a trailing separator.
        Assert.True(StarteDaten(Ordner))
        ' A program beside it is started as gbl_LokalerExeStartPfad & "<name>.exe": the path of a
        ' file in that folder (Mono takes its folder as the started program's base folder).
        Assert.Contains(gbl_LokalerExeStartPfad & "ResiGo.sql", Directory.GetFiles(Ordner))
    End Sub

    <Fact>
    Public Sub Reparieren_KomprimiertResiGoMdb()
        Hotel.NeuesHotel()
        Dim Datei As String = Hotel.Datenordner & "ResiGo.mdb"
        ' Free pages: text blocks written and deleted again.
        For i As Integer = 1 To 50
            ' 50 blocks of 4000 characters, deleted right after, leave free space that compaction
            ' can remove.
            Con.ExecuteNQ("INSERT INTO TextBlock (TextName, Textblock) VALUES (?, ?);", "T" & i, New String("x"c, 4000))
        Next
        Con.ExecuteNQ("DELETE FROM TextBlock;")
        Dim Vorher As Long = New FileInfo(Datei).Length
        ' The handler answers the confirmation message with Button1 before the menu action runs.
        Hotel.Bediene(Of FrmMessage)(Sub(m) m.Button1.PerformClick())
        FrmHauptmenu.Eintraege().Single(Function(m) m.Aufgabe = "Reparieren").Aktion()
        Assert.True(New FileInfo(Datei).Length < Vorher)
        ' After repairing, no tmp.mdb remains in the data folder.
        Assert.False(File.Exists(Hotel.Datenordner & "tmp.mdb"))
        ' The data survives compaction: the single company row is still there.
        Assert.Equal(1, Con.ExecuteSCInt("SELECT Count(*) FROM Companys;"))
    End Sub

    <Fact>
    Public Sub Assistent_ErsteKategorieLeer_SpeichertDieAnderen()
        Hotel.NeueDatenbank()
        ' The user moves DZ from the first category box to the third.
        Hotel.Bediene(Of FrmErststart)(Sub(f)
                                           ' The first category box is emptied and DZ is typed
                                           ' into the third; FuelleAssistent then fills the
                                           ' remaining fields.
                                           f.tbKat1.Text = ""
                                           f.tbKat3.Text = "DZ"
                                           Hotel.FuelleAssistent(f)
                                       End Sub)
        Hotel.Bediene(Of FrmAnmeldung)(Sub(f)
                                           f.cbUser.SelectedItem = Hotel.Benutzer
                                           f.tbPasswort.Text = Hotel.Passwort
                                           f.btnOK.PerformClick()
                                       End Sub)
        Assert.True(StarteAnmeldung())
        ' Both DZ and EZ are stored under the CID prefix, so an empty first box does not stop the
        ' later categories from being saved.
        Assert.Equal(2, Con.ExecuteSCInt("SELECT Count(*) FROM Categorys WHERE Categorys_ID IN (?, ?);", Cnf.CID & "DZ", Cnf.CID & "EZ"))
    End Sub

End Class
