''' <summary>
''' Holds the arrangement lines of one master article (each an add-on article with its own name,
''' unit price, quantity, type and total) as a list in memory. The constructor with a master article
''' loads the Arrangement rows whose Artikel_ID is Cnf.CID followed by that article, and drops the
''' first two characters of both stored IDs, so the loaded IDs come out right only when that prefix
''' is two characters long. AddNew and Remove change only the list. SaveAll deletes all of the
''' master article's rows and then inserts every list entry again, putting Cnf.CID back in front of
''' each ID. While StammArtikel is empty, as after the parameterless constructor, SaveAll and
''' DeleteArrangement do nothing, so StammArtikel must be set before saving.
''' </summary>
Friend Class clsArrangements
    Inherits CollectionBase
    Private mStammArtikel As String
    Friend Sub New()
        List.Clear()
        mStammArtikel = ""
    End Sub

    Friend Sub New(ByVal StammArtikel As String)
        Dim mSql As String
        Dim mAccReader As OleDb.OleDbDataReader


        Dim mArr As clsArrangement
        mStammArtikel = StammArtikel
        List.Clear()

        ' Stored keys carry the company ID in front, so the filter value is Cnf.CID & StammArtikel.
        mSql = Fl.ImplantSQL("SELECT Artikel_ID, ZusatzArtikel_ID, AbwBezeichnung, EPreis, Anzahl, Typ, GPreis FROM Arrangement WHERE Artikel_ID = {$};", Cnf.CID & StammArtikel)
        mAccReader = Con.ReaderRead(mSql)

        While mAccReader.Read
            mArr = New clsArrangement
            mArr.Artikel = Fl.GetString(0, mAccReader).Substring(2)
            mArr.ZusatzArtikel = Fl.GetString(1, mAccReader).Substring(2)
            mArr.AbwBezeichnung = Fl.GetString(2, mAccReader)
            mArr.EPreis = Fl.GetDec(3, mAccReader)
            mArr.Anzahl = Fl.GetSng(4, mAccReader)
            mArr.Typ = Fl.GetInt(5, mAccReader)
            mArr.GPreis = Fl.GetDec(6, mAccReader)

            List.Add(mArr)
        End While
        Con.ReaderClos(mAccReader)
    End Sub

    Friend Function AddNew() As clsArrangement
        Dim AddItem As New clsArrangement
        List.Add(AddItem)
        Return AddItem
    End Function

    Friend Sub Remove(ByVal ArrZeile As clsArrangement)

        List.Remove(ArrZeile)

    End Sub

    Default Friend ReadOnly Property Item(ByVal Index As Integer) As clsArrangement
        Get
            Return CType(List(Index), clsArrangement)
        End Get
    End Property

    Friend Sub SaveAll()
        Dim mArr As clsArrangement
        Dim mSql As String
        If mStammArtikel <> "" Then
            DeleteArrangement()

            For Each mArr In List
                mSql = Fl.ImplantSQL("INSERT INTO Arrangement (Artikel_ID, ZusatzArtikel_ID, AbwBezeichnung, EPreis, Anzahl, Typ, GPreis) VALUES ({$},{$},{$},{€},{#},{#},{€})", Cnf.CID & mStammArtikel, Cnf.CID & mArr.ZusatzArtikel, mArr.AbwBezeichnung, mArr.EPreis, mArr.Anzahl, mArr.Typ, mArr.GPreis)
                Con.ExecuteNQ(mSql)
            Next

        End If
    End Sub
    Friend Sub DeleteArrangement()
        Dim mSql As String
        If mStammArtikel <> "" Then
            mSql = Fl.ImplantSQL("DELETE FROM Arrangement WHERE Artikel_ID={$};", Cnf.CID & mStammArtikel)
            Con.ExecuteNQ(mSql)
        End If
    End Sub

    Public Property StammArtikel() As String
        Get
            Return mStammArtikel

        End Get
        Set(ByVal value As String)
            mStammArtikel = value
        End Set
    End Property


End Class
