' xUnit tests that run ClsConection against a Hotel.mdb in a fresh temporary folder, seeded only
' with a copy of Hotel.sql, which Dispose deletes afterwards. They check that opening creates the
' missing database from its script, that ImplantSQL placeholders round-trip typed values, that a
' rollback undoes changes, and that a failing statement throws OleDbException.
Imports System.IO
Imports Xunit

''' <summary>The Jet stand-in through ValsaRex's own ClsConection and its ImplantSQL literals.</summary>
Public Class JetTests
    Implements IDisposable

    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly mMdb As String

    Public Sub New()
        Directory.CreateDirectory(mDir)
        File.Copy("Hotel.sql", Path.Combine(mDir, "Hotel.sql"))
        mMdb = Path.Combine(mDir, "Hotel.mdb")
    End Sub

    Private Function Open() As ClsConection
        ' A Windows path as the programs build it; the password is not used.
        Dim con As New ClsConection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mDir & "\Hotel.mdb;Jet OLEDB:Database Password=geheim")
        con.OpenConection()
        Return con
    End Function

    <Fact>
    Public Sub MissingDatabaseIsMadeFromItsScript()
        Assert.False(File.Exists(mMdb))
        Dim con As ClsConection = Open()
        Assert.True(File.Exists(mMdb))
        Dim t As DataTable = con.TableRead("Gaeste", "SELECT * FROM Gaeste", True)
        Assert.Equal(1, con.LastFillCount)
        Assert.Equal("Erster Gast; Zimmer 1", t.Rows(0)("Name"))
        Assert.Equal(New Date(2024, 1, 2, 8, 0, 0), t.Rows(0)("Anreise"))
        Assert.Equal(True, t.Rows(0)("Bezahlt"))
        Assert.Equal(GetType(Decimal), t.Columns("Betrag").DataType)
        con.CloseConection()
    End Sub

    <Fact>
    Public Sub RowWrittenWithJetLiteralsReadsBackTyped()
        Dim con As ClsConection = Open()
        Dim anreise As New Date(2024, 3, 5, 14, 30, 15)
        Dim id As Integer = con.ExecuteQKey(con.ImplantSQL("INSERT INTO Gaeste (Name, Anreise, Bezahlt, Betrag) VALUES ({$}, {§}, {!}, {€});", "O'Neil", anreise, True, 1234.56D))
        Assert.Equal(2, id)
        Dim r As OleDbDataReader = con.ReaderRead(con.ImplantSQL("SELECT Name, Anreise, Bezahlt, Betrag FROM Gaeste WHERE Anreise >= {@} AND Bezahlt = {!} ORDER BY Anreise DESC", New Date(2024, 3, 5), True))
        Assert.True(r.Read())
        Assert.Equal("O'Neil", ClsFuncLib.GetString(0, r))
        Assert.Equal(anreise, ClsFuncLib.GetDate(1, r))
        Assert.True(ClsFuncLib.GetBool(2, r))
        Assert.Equal(1234.56D, ClsFuncLib.GetDec(3, r))
        Assert.False(r.Read())
        con.ReaderClos(r)
        con.CloseConection()
    End Sub

    <Fact>
    Public Sub RolledBackTransactionUndoesUpdateAndDelete()
        Dim con As ClsConection = Open()
        con.TransactionStart()
        con.ExecuteNQ("UPDATE Gaeste SET Name = 'Storno' WHERE GastID = 1")
        Assert.Equal(1, con.ExecuteSCInt("SELECT COUNT(*) FROM Gaeste WHERE Name = 'storno'"))
        con.ExecuteNQ("DELETE * FROM Gaeste")
        Assert.Equal(0, con.ExecuteSCInt("SELECT COUNT(*) FROM Gaeste"))
        con.TransactionRollBack()
        Assert.Equal("Erster Gast; Zimmer 1", con.ExecuteSCString("SELECT Name FROM Gaeste WHERE GastID = 1"))
        con.CloseConection()
    End Sub

    <Fact>
    Public Sub FailingStatementRaisesOleDbException()
        Dim con As ClsConection = Open()
        Assert.Throws(Of OleDbException)(Sub() con.ExecuteNQ("UPDATE Gaeste SET Abreise = #1/3/2024# WHERE GastID = 1"))
        con.CloseConection()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mDir, True)
    End Sub

End Class

''' <summary>What ValsaRex's start module holds for its ClsConection and ClsFuncLib.</summary>
Friend Module ValsaRexStart
    Friend MinDatum As Date = DateSerial(1900, 1, 1)
    Friend Cnf As Object
End Module
