' Keeps the arrangement lines of one master article (StammArtikel) in memory. The constructor that
' takes an ID loads them from the Arrangement table, and SaveAll writes them back as a whole. IDs
' are stored in the database with StartWEB.pp.CID in front and are held here without it; SaveAll
' adds it back. SaveAll and DeleteArrangement do nothing while StammArtikel is empty.
Imports System.Data

Friend Class clsArrangements
    Inherits System.Collections.CollectionBase
    Private mStammArtikel As String

    ''' <summary>
    ''' Starts empty with no master article, so SaveAll and DeleteArrangement do nothing until
    ''' StammArtikel is set.
    ''' </summary>
    Friend Sub New()
        List.Clear()
        mStammArtikel = ""
    End Sub

    Friend Sub New(ByVal StammArtikel As String)
        Dim SStmt As String
        Dim Reader As OleDb.OleDbDataReader
        Dim ArrZeile As clsArrangement
        mStammArtikel = StammArtikel
        List.Clear()
        SStmt = StartWEB.pp.ConDB.ImplantSQL("SELECT Artikel_ID, ZusatzArtikel_ID, AbwBezeichnung, EPreis, Anzahl, Typ, GPreis FROM Arrangement WHERE Artikel_ID = {$};", StartWEB.pp.CID & StammArtikel)
        Reader = StartWEB.pp.ConDB.ReaderRead(SStmt)
        While Reader.Read
            ArrZeile = New clsArrangement
            ' Substring(2) drops the first two characters of the stored ID and throws if the value
            ' is shorter than two characters.
            ArrZeile.Artikel = StartWEB.pp.ConDB.GetString(0, Reader).Substring(2)
            ArrZeile.ZusatzArtikel = StartWEB.pp.ConDB.GetString(1, Reader).Substring(2)
            ArrZeile.AbwBezeichnung = StartWEB.pp.ConDB.GetString(2, Reader)
            ArrZeile.EPreis = StartWEB.pp.ConDB.GetDec(3, Reader)
            ArrZeile.Anzahl = StartWEB.pp.ConDB.GetSng(4, Reader)
            ArrZeile.Typ = StartWEB.pp.ConDB.GetInt(5, Reader)
            ' GPreis is set last so that the stored total replaces the one the EPreis and Anzahl
            ' setters just computed.
            ArrZeile.GPreis = StartWEB.pp.ConDB.GetDec(6, Reader)
            List.Add(ArrZeile)
        End While
        StartWEB.pp.ConDB.ReaderClos(Reader)
    End Sub

    Friend Function AddNew() As clsArrangement

        Dim ArrZeile As clsArrangement
        ArrZeile = New clsArrangement
        List.Add(ArrZeile)
        Return (ArrZeile)
    End Function

    Friend Sub Remove(ByVal ArrZeile As clsArrangement)
        List.Remove(ArrZeile)
    End Sub

    Friend Default ReadOnly Property Item(ByVal Index As Integer) As clsArrangement
        Get
            Item = DirectCast(List.Item(Index), clsArrangement)
        End Get
    End Property

    Friend Sub SaveAll()
        Dim SStmt As String
        Dim ArrZeile As clsArrangement
        ' Replaces all stored lines: the old rows are deleted first, then one row is inserted per
        ' item, so an empty list leaves no rows. Each row takes its article ID from mStammArtikel,
        ' not from the item's Artikel.
        If mStammArtikel <> "" Then
            DeleteArrangement()
            For Each ArrZeile In List
                SStmt = StartWEB.pp.ConDB.ImplantSQL("INSERT INTO Arrangement (Artikel_ID, ZusatzArtikel_ID, AbwBezeichnung, EPreis, Anzahl, Typ, GPreis) VALUES ({$},{$},{$},{€},{#},{#},{€})", StartWEB.pp.CID & mStammArtikel, StartWEB.pp.CID & ArrZeile.ZusatzArtikel, ArrZeile.AbwBezeichnung, ArrZeile.EPreis, ArrZeile.Anzahl, ArrZeile.Typ, ArrZeile.GPreis)
                    StartWEB.pp.ConDB.ExecuteNQ(SStmt)
            Next
        End If
    End Sub

    Friend Sub DeleteArrangement()
        Dim SStmt As String

        If mStammArtikel <> "" Then
            SStmt = StartWEB.pp.ConDB.ImplantSQL("DELETE FROM Arrangement WHERE Artikel_ID={$};", StartWEB.pp.CID & mStammArtikel)
            StartWEB.pp.ConDB.ExecuteNQ(SStmt)
        End If
    End Sub

    Public Property StammArtikel() As String
        Get
            Return (mStammArtikel)
        End Get
        Set(ByVal Value As String)
            mStammArtikel = Value
        End Set
    End Property
End Class
