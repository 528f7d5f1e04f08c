Imports Xunit

Public Class VDatenTests

    <Fact>
    Public Sub SavedFileLoadsBackItsSettings()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(dir)
        Dim v As New clsVDaten
        v.FTP.Hostname = "127.0.0.1"
        v.FTP.Username = "hotel"
        v.DBSystem.Databasename = "ResiGoSystem.mdb"
        v.ERROR_.SMTPPort = 587
        v.DBSystem.Password = "neu"
        v.DBSystem.PasswordOld = "alt"
        v.Save(IO.Path.Combine(dir, "vdaten.dat"))

        ' A separate new instance is loaded, so each value asserted below must have come back
        ' through the file rather than from the object that saved it.
        Dim geladen As New clsVDaten
        ' Load takes the folder and the file name as two arguments, while Save took one combined
        ' path.
        geladen.Load(dir, "vdaten.dat")
        Assert.Equal("127.0.0.1", geladen.FTP.Hostname)
        Assert.Equal("hotel", geladen.FTP.Username)
        Assert.Equal("ResiGoSystem.mdb", geladen.DBSystem.Databasename)
        Assert.Equal(587, geladen.ERROR_.SMTPPort)
        Assert.Equal("neu", geladen.DBSystem.Password)
        Assert.Equal("alt", geladen.DBSystem.PasswordOld)
        ' The database name was saved yet does not appear as plain text in the file, so Save
        ' writes it in a form that Load turns back.
        Assert.DoesNotContain("ResiGoSystem", IO.File.ReadAllText(IO.Path.Combine(dir, "vdaten.dat")))
    End Sub

End Class
