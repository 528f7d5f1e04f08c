Imports System.IO
Imports Xunit

Public Class ConnectionTests

    ' A new folder with the script of the test database; the Jet stand-in makes Kasse.mdb from it.
    Private Shared Function NeuerOrdner() As String
        ' A random folder under temp gives each test its own Conn.cfg and database, and the
        ' trailing separator lets later code append file names directly, as in dir & "Kasse.mdb".
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(dir)
        File.Copy(Path.Combine(AppContext.BaseDirectory, "Data", "Kasse.sql"), dir & "Kasse.sql")
        Return dir
    End Function

    <Fact>
    Public Sub NeueDatenbankSchreibtUndLiestMitPlatzhaltern()
        Dim dir As String = NeuerOrdner()
        ' The new folder has no Conn.cfg, so clsConnection opens the file dir & "Kasse.mdb"
        ' through clsConnectionOleDB, and iError "" shows that this worked.
        Dim con As New clsConnection(dir, "Kasse")
        Assert.Equal("", con.iError)
        ' A second, direct connection writes with "?" parameters, which are bound in order, so
        ' "O'Neil" needs no doubled quote here, unlike {$} in ImplantSQL.
        Dim acc As New clsConnectionOleDB("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dir & "Kasse.mdb")
        acc.OpenConnection()
        Assert.Equal(1, acc.ExecuteNQ("INSERT INTO Buchung (Bezeichnung, Anzahl, Storno, Datum, Preis) VALUES (?,?,?,?,?)",
                                      "O'Neil", 3, True, New Date(2024, 3, 5, 14, 30, 0), 12.5D))

        con.ReaderRead("SELECT Bezeichnung, Anzahl, Storno, Datum, Preis FROM Buchung")
        Assert.True(con.Read())
        Assert.Equal("O'Neil", con.GetString(0))
        Assert.Equal(3, con.GetInt(1))
        Assert.True(con.GetBool(2))
        ' Reading back through clsConnection checks the shared Get functions against what the
        ' parameterised insert stored: the apostrophe, True, the date with its time and 12.5 as
        ' Decimal.
        Assert.Equal(New Date(2024, 3, 5, 14, 30, 0), con.GetDate(3))
        Assert.Equal(12.5D, con.GetDec(4))
        ' A second Read giving False shows that exactly one row was written.
        Assert.False(con.Read())
        con.ReaderClos()

        ' Datum>= a date without time still counts the row from 14:30 on that day, so the count is
        ' 1.
        Assert.Equal(1, acc.ExecuteSCInt("SELECT COUNT(*) FROM Buchung WHERE Storno=? AND Datum>=?", True, New Date(2024, 3, 5)))
        acc.CloseConnection()
        con.CloseConection()
    End Sub

    <Fact>
    Public Sub FehlendeDatenbankMeldetSichInIError()
        Dim con As New clsConnection(NeuerOrdner(), "Fehlt")
        Assert.NotEqual("", con.iError)
    End Sub

    <Fact>
    Public Sub TransaktionSchreibtIhreZeilenMitTransactionEnde()
        Dim conStr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & NeuerOrdner() & "Kasse.mdb"
        Dim con As New clsConnectionOleDB(conStr)
        Dim andere As New clsConnectionOleDB(conStr)
        Assert.True(con.OpenConnection())
        ' A second OpenConnection on a connection that is already open returns False.
        Assert.False(con.OpenConnection())
        andere.OpenConnection()

        con.TransactionStart()
        Dim key As Integer = con.ExecuteQKey("INSERT INTO Buchung (Bezeichnung) VALUES ('B')")
        Assert.True(con.IsTransaction)
        con.TransactionEnde()
        Assert.False(con.IsTransaction)
        ' The other connection reads the row only after TransactionEnde, with the key from
        ' ExecuteQKey bound as the ID.
        Assert.Equal("B", andere.ExecuteSCString("SELECT Bezeichnung FROM Buchung WHERE ID=?", key))
        con.CloseConnection()
        andere.CloseConnection()
    End Sub

    <Fact>
    Public Sub ImplantSQLSchreibtWerteWieAccessUndSQLServerSieLesen()
        ' The data source need not exist, because ImplantSQL only builds text and never opens the
        ' connection.
        Dim acc As New clsConnectionOleDB("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=x.mdb")
        ' Traced: "x'y" gets its quote doubled; 12.5D gives 12.5 with a dot; "1-2" is still "1-2"
        ' after cleaning and is not numeric, so ERROR; "abc" cleans to "" and becomes 0;
        ' DateSerial(1900,1,1) gives NULL; {@} drops the time; True gives -1 for Access; {xy} has
        ' two characters and stays.
        Assert.Equal("A='x''y' AND B=12.5 AND C=ERROR AND D=0 AND E=NULL AND F=#3/5/2024# AND G=-1 AND H={xy}",
                     acc.ImplantSQL("A={$} AND B={€} AND C={#} AND D={#} AND E={§} AND F={@} AND G={!} AND H={xy}",
                                    "x'y", 12.5D, "1-2", "abc", DateSerial(1900, 1, 1), New Date(2024, 3, 5, 10, 0, 0), True))
        Dim sql As New clsConnectionOleDB("Provider=SQLOLEDB;Data Source=.")
        Assert.True(sql.IsSQLServer)
        ' "Provider=SQLOLEDB" counts as SQL Server once upper-cased with spaces removed, so True
        ' is written as 1.
        Assert.Equal("G=1", sql.ImplantSQL("G={!}", True))
    End Sub

    <Fact>
    Public Sub ConnCfgWirdVerschluesseltGespeichertUndGeladen()
        Dim dir As String = NeuerOrdner()
        Dim cfg As New clsConCFG(dir, "Kasse")
        cfg.DBVerbindungsart = "Access"
        cfg.DBDatenbank = "Kasse"
        cfg.DBUser = "admin"
        cfg.SaveEinstellungen()
        ' The user name must not appear in clear text in the saved file.
        Assert.DoesNotContain("admin", File.ReadAllText(dir & "Conn.cfg"))

        Dim geladen As New clsConCFG(dir, "Kasse")
        ' The first entry saved gets the ID "1".
        Assert.Equal("1", geladen.ID)
        Assert.Equal("Access", geladen.DBVerbindungsart)
        Assert.Equal("admin", geladen.DBUser)
        Assert.Equal("", New clsConnection(dir, "Kasse").iError)
    End Sub

    <Fact>
    Public Sub LeeresDatumKommtAlsMinDatumZurueck()
        Dim acc As New clsConnectionOleDB("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & NeuerOrdner() & "Kasse.mdb")
        acc.OpenConnection()
        acc.ExecuteNQ("INSERT INTO Buchung (Bezeichnung) VALUES ('A')")
        ' The row has no Datum, so the NULL comes back as DateSerial(1900,1,1).
        Assert.Equal(DateSerial(1900, 1, 1), acc.ExecuteSCDate("SELECT Datum FROM Buchung"))
        acc.CloseConnection()
    End Sub

    <Fact>
    Public Sub LoeschenEinesFehlendenEintragsLegtKeinenAn()
        Dim dir As String = NeuerOrdner()
        Dim cfg As New clsConCFG(dir, "Kasse")
        cfg.DBVerbindungsart = "Access"
        cfg.DBDatenbank = "Kasse"
        cfg.SaveEinstellungen()
        Dim fehlt As New clsConCFG(dir, "Fehlt")
        ' Saving with True for a name that has no entry in Conn.cfg must leave the one entry for
        ' Kasse as it was.
        fehlt.SaveEinstellungen(True)
        Assert.Equal(1, New clsConCFG(dir, "Kasse").DBListe.Count)
    End Sub

    <Fact>
    Public Sub CRC32IstDieUeblichePruefsumme()
        ' As a VB literal, &HCBF43926 is a negative Integer, which matches what CRC32OfString
        ' returns for results from 80000000 on.
        Assert.Equal(&HCBF43926, PBUtilitys.CRC32.CRC32OfString("123456789", True))
    End Sub

    <Fact>
    Public Sub VerschluesselterTextKommtMitDemSchluesselZurueck()
        ' Each call makes a new IV and puts it in front of the cipher text, and decryption reads
        ' it back from the first 16 bytes.
        Dim krypto As String = PBUtilitys.cEncryptDecrypt.StringVerschluesseln("Zertifikat 1", "Schlüssel")
        Assert.DoesNotContain("Zertifikat", krypto)
        Assert.Equal("Zertifikat 1", PBUtilitys.cEncryptDecrypt.StringEntschluesseln(krypto, "Schlüssel"))
    End Sub

End Class
