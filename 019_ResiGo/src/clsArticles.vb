''' <summary>
''' Loads the current CID's articles, joined with their main group, into a list of clsArticle
''' objects. Each constructor first builds the extra WHERE fragment Einschub, filtering by Bereich
''' and optionally by a main group and the Pauschale flag, then calls lesealle. lesealle wraps that
''' fragment into a full SELECT, fills the CID placeholder and copies each row's columns into a new
''' clsArticle before adding it. The resulting list is read-only apart from what CollectionBase
''' itself offers.
''' </summary>
Friend Class clsArticles
    Inherits CollectionBase

    Private Rdr As OleDb.OleDbDataReader
    Private Einschub As String = ""

    Friend Sub New()
        MyBase.New()
        List.Clear()
    End Sub

    Friend Sub New(Bereich As HauptgruppenArten, Optional MitPauschale As Boolean = True)
        MyBase.New()
        List.Clear()
        ' MitPauschale True adds no Pauschale filter, so flat-rate and other articles are both
        ' loaded; False restricts the query to rows whose Pauschale equals False.
        If MitPauschale Then
           'alle innerhalb Bereich
            Einschub = "AND Hauptgruppen.Bereich =" & Bereich
        Else
            'alle innerhalb Bereich
            Einschub = "AND Hauptgruppen.Bereich =" & Bereich & " AND Pauschale={!} "
            ' The fragment's own placeholder is filled here, so that in lesealle only the CID
            ' placeholder is left to fill.
            Einschub = Fl.ImplantSQL(Einschub, MitPauschale)
        End If
        lesealle()
    End Sub

    Friend Sub New(Bereich As HauptgruppenArten, Hauptgruppe As String, Optional MitPauschale As Boolean = True)
        MyBase.New()
        List.Clear()
        ' An empty group name falls back to the Bereich-only filter and ignores MitPauschale
        ' entirely.
        If (Fl.IsLeerStr(Hauptgruppe) = False) Then
            If (MitPauschale) Then
                Einschub = "AND Hauptgruppen.Bereich =" & Bereich & " AND Artikel.Hauptgruppen_ID = {$} "
                ' Main group keys are stored with Cnf.CID in front, so the filter value is built
                ' the same way.
                Einschub = Fl.ImplantSQL(Einschub, (Cnf.CID & Hauptgruppe))
            Else
                Einschub = "AND Hauptgruppen.Bereich =" & Bereich & " AND Artikel.Hauptgruppen_ID = {$} AND Pauschale={!}"
                Einschub = Fl.ImplantSQL(Einschub, (Cnf.CID & Hauptgruppe), MitPauschale)
            End If
        Else
            Einschub = "AND Hauptgruppen.Bereich =" & Bereich
        End If
        lesealle()
    End Sub

    Private Sub lesealle()
        Dim sql As String = "SELECT Artikel.*, Hauptgruppen.Bereich, Hauptgruppen.Bezeichnung AS HGRechtext " &
                                    "FROM Hauptgruppen INNER JOIN Artikel ON Hauptgruppen.Hauptgruppen_ID = Artikel.HauptGruppen_ID " &
                                    "WHERE Artikel.CID={$} " & Einschub & " ORDER BY Artikel_ID;"
        sql = Fl.ImplantSQL(sql, Cnf.CID)
        Rdr = Con.ReaderRead(sql)
        While Rdr.Read
            With Fl
                Dim Obj As New clsArticle()
                ' Stored keys have their first two characters cut off, keeping only the part after
                ' the stored prefix.
                Obj.Artikel = .GetString("Artikel_ID", Rdr).Substring(2)
                Obj.Hauptgruppe = .GetString("Hauptgruppen_ID", Rdr).Substring(2)
                Obj.Bezeichnung = .GetString("Bezeichnung", Rdr)
                Obj.HauptgruppenRechnungsText = .GetString("HGRechtext", Rdr)
                Obj.HauptgruppenBereich = .GetInt("Bereich", Rdr)
                Obj.MwStSchluessel = .GetInt("MwstKey", Rdr)
                Obj.MwStSchluesselZusatz = .GetInt("MwstKeyZusatz", Rdr)
                Obj.BasisPreis = .GetDec("Basispreis", Rdr)
                Obj.BasisPreisAbDatum = .GetDec("BasispreisAb", Rdr)
                Obj.NeuerPreisAbDatum = .GetDate("AbDatum", Rdr)
                Obj.RabattElaubt = .GetBool("Rabatt", Rdr)
                Obj.Fixpreis = .GetBool("Fixpreis", Rdr)
                Obj.ProPerson = .GetBool("ProPerson", Rdr)
                Obj.MitFruestueck = .GetBool("FS", Rdr)
                Obj.MittagAmAnreiseTag = .GetBool("MEan", Rdr)
                Obj.MittagAmAbreiseTag = .GetBool("MEab", Rdr)
                Obj.MitSonderleistung = .GetBool("SO", Rdr)
                Obj.Pauschale = .GetBool("Pauschale", Rdr)
                ' Called only after every column has been copied into the object.
                Obj.SetzZusatzPropertys()
                List.Add(Obj)
            End With
        End While
        Con.ReaderClos(Rdr)
    End Sub

    ''' <summary>
    ''' Index is positional in load order, which follows Artikel_ID.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal Index As Integer) As clsArticle
        Get
            Return CType(List.Item(Index), clsArticle)
        End Get
    End Property
End Class
