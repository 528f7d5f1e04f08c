''' <summary>
''' Loads booking rows from the Buchungen table into a typed CollectionBase of ClsBuchung objects
''' and writes them back through each item's SaveBuchung. Three loaders share one 32-column select
''' list and one field-by-field mapping. They select by KontenID (LadeAlleOffenenTSEBuchungen, also
''' run by the two-integer constructor), by guest and Berechnet flag through a join with Konten, or
''' by account number ordered by Buchdatum and Artikel_ID. Each loader clears the list, reads every
''' row through the shared Rdr field and passes it to ConDB.ReaderClos after the loop. SaveAll and
''' SaveAllNew then persist all items or only those with BuchID 0.
''' </summary>
Friend Class ClsBuchungen
    Inherits CollectionBase
#Region "Variablen"
    ''' <summary>
    ''' Reused by every loader, each of which assigns it from ConDB.ReaderRead and passes it to
    ''' ConDB.ReaderClos after the last row.
    ''' </summary>
    Private Rdr As OleDb.OleDbDataReader
#End Region
#Region "Konstruktoren"
    ''' <summary>
    ''' Starts empty; fill it with Add or by calling LadeAlleOffenenTSEBuchungen afterwards.
    ''' </summary>
    Friend Sub New()
        List.Clear()
    End Sub

    Friend Sub New(ByVal ProcessID As Integer, ProcessID2 As Integer)
        List.Clear()
        ' Delegates to the KontenID loader, so this instance ends up holding every booking row
        ' whose KontenID equals ProcessID.
        Call LadeAlleOffenenTSEBuchungen(ProcessID)
    End Sub
#End Region
#Region "Eigenschaften"
    ''' <summary>
    ''' Replaces the current contents, so calling it on a filled collection discards earlier items,
    ''' including unsaved ones added through Add. The query has no ORDER BY, so item order is
    ''' whatever the database returns.
    ''' </summary>
    Friend Sub LadeAlleOffenenTSEBuchungen(ByVal ProcessID As Integer)
        List.Clear()
        Dim mTemp As String
        Dim SQL As String
        ' The column order here defines the ordinals 0 to 31 read below. Inserting, removing or
        ' moving a column without shifting every index maps values into the wrong properties, and
        ' the trailing space keeps the following FROM apart from the last column.
        Dim SqlBefehl As String = "BuchID,BuchGastID,Buchungen.KontenID,Rooms_ID,Artikel_ID,Hauptgruppen_ID,Bezeichnung,Anzahl,EPreis,Buchdatum,MwStKey,MwStKeyZusatz,Users_ID,Storno,StorniertAm,StorniertVon,BuchArt,HauptgruppenArt,Event,AbweichenderPreis,Pauschale,Preisliste,Verlaengerung,ZahlartAconto,BelegNr,BelegDatum,Zusatztext,FixPreis,GPreis,isBettensteuer,isKurtaxe,TSESTATE "

        ' The {#} marker and ProcessID are both handed to ConDB.ImplantSQL, whose result is the
        ' query text that is run.
        SQL = "SELECT  " & SqlBefehl & "FROM Buchungen  WHERE Buchungen.KontenID={#};"
        SQL = ConDB.ImplantSQL(SQL, ProcessID)
        Rdr = ConDB.ReaderRead(SQL)
        ' Each row becomes a new ClsBuchung; when no row matches, the collection simply stays
        ' empty.
        Do While Rdr.Read()
            Dim mBuchung As New ClsBuchung
            ' Inside With Fl only the two .GetInt16 calls resolve against Fl; every other column
            ' is read through ClsFuncLib directly.
            With Fl
                mBuchung.BuchID = ClsFuncLib.GetInt(0, Rdr)
                mBuchung.GastID = ClsFuncLib.GetInt(1, Rdr)
                mBuchung.KontoNr = ClsFuncLib.GetInt(2, Rdr)
                ' Rooms_ID, Artikel_ID and Hauptgruppen_ID keep only the text from index 2 on. A
                ' five-character value such as "ab101" yields "101", while a value of length 0, 1
                ' or 2 yields "".
                mTemp = ClsFuncLib.GetString(3, Rdr) : If mTemp.Length > 2 Then mBuchung.Zimmer = mTemp.Substring(2) Else mBuchung.Zimmer = ""
                mTemp = ClsFuncLib.GetString(4, Rdr) : If mTemp.Length > 2 Then mBuchung.Artikel = mTemp.Substring(2) Else mBuchung.Artikel = ""
                mTemp = ClsFuncLib.GetString(5, Rdr) : If mTemp.Length > 2 Then mBuchung.Hauptgruppe = mTemp.Substring(2) Else mBuchung.Hauptgruppe = ""
                mBuchung.Bezeichnung = ClsFuncLib.GetString(6, Rdr)
                mBuchung.Anzahl = ClsFuncLib.GetSng(7, Rdr)
                mBuchung.EPreis = ClsFuncLib.GetDec(8, Rdr)
                mBuchung.Buchdatum = ClsFuncLib.GetDate(9, Rdr)
                mBuchung.MwStKey = .GetInt16(10, Rdr)
                mBuchung.MwStKeyZusatz = .GetInt16(11, Rdr)
                mBuchung.UserID = ClsFuncLib.GetString(12, Rdr)
                mBuchung.Storniert = ClsFuncLib.GetBool(13, Rdr)
                mBuchung.StorniertAm = ClsFuncLib.GetDate(14, Rdr)
                mBuchung.StorniertVon = ClsFuncLib.GetString(15, Rdr)
                mBuchung.BuchArt = ClsFuncLib.GetInt(16, Rdr)
                mBuchung.HauptgruppenArt = ClsFuncLib.GetInt(17, Rdr)
                mBuchung.EventText = ClsFuncLib.GetString(18, Rdr)
                mBuchung.AbweichenderPreis = ClsFuncLib.GetBool(19, Rdr)
                mBuchung.Pauschale = ClsFuncLib.GetBool(20, Rdr)
                mBuchung.Preisliste = ClsFuncLib.GetString(21, Rdr)
                mBuchung.Verlaengerung = ClsFuncLib.GetBool(22, Rdr)
                mBuchung.ZahlartAconto = ClsFuncLib.GetString(23, Rdr)
                mBuchung.BelegNr = ClsFuncLib.GetString(24, Rdr)
                mBuchung.BelegDatum = ClsFuncLib.GetDate(25, Rdr)
                mBuchung.Zusatztext = ClsFuncLib.GetString(26, Rdr)
                mBuchung.FixPreis = ClsFuncLib.GetBool(27, Rdr)
                mBuchung.GPreis = ClsFuncLib.GetDec(28, Rdr)
                mBuchung.Bettensteuer = ClsFuncLib.GetBool(29, Rdr)
                mBuchung.Kurtaxe = ClsFuncLib.GetBool(30, Rdr)
                mBuchung.TSESendState = ClsFuncLib.GetInt(31, Rdr)
            End With
            ' Items are appended in read order, so Item(0) is the first row the reader returned.
            List.Add(mBuchung)
        Loop
        ' Reached only after Read returns False, so the reader is handed back once every row has
        ' been consumed.
        ConDB.ReaderClos(Rdr)
    End Sub
    ''' <summary>
    ''' Selects the bookings of every Konten row for this guest whose Berechnet column matches the
    ''' flag. Because of the inner join, bookings whose KontenID has no matching Konten row are not
    ''' returned, and without ORDER BY the item order is left to the database.
    ''' </summary>
    Friend Sub New(ByVal GastID As Integer, ByVal Berechnet As Boolean)
        List.Clear()
        Dim mTemp As String
        Dim SQL As String
        ' Must keep the same column order as the list in LadeAlleOffenenTSEBuchungen, because the
        ' mapping below repeats the same ordinals. KontenID carries the Buchungen prefix since two
        ' tables appear in the FROM clause.
        Dim SqlBefehl As String = "BuchID,BuchGastID,Buchungen.KontenID,Rooms_ID,Artikel_ID,Hauptgruppen_ID,Bezeichnung,Anzahl,EPreis,Buchdatum,MwStKey,MwStKeyZusatz,Users_ID,Storno,StorniertAm,StorniertVon,BuchArt,HauptgruppenArt,Event,AbweichenderPreis,Pauschale,Preisliste,Verlaengerung,ZahlartAconto,BelegNr,BelegDatum,Zusatztext,FixPreis,GPreis,isBettensteuer,isKurtaxe,TSESTATE "

        SQL = "SELECT  " & SqlBefehl & "FROM Konten INNER JOIN Buchungen ON Konten.KontoID = Buchungen.KontenID WHERE Konten.GastID={#} AND Konten.Berechnet={!};"
        ' GastID and Berechnet are passed in the same order as the {#} and {!} markers appear in
        ' the query text.
        SQL = ConDB.ImplantSQL(SQL, GastID, Berechnet)
        Rdr = ConDB.ReaderRead(SQL)
        Do While Rdr.Read()
            Dim mBuchung As New ClsBuchung
            With Fl
                mBuchung.BuchID = ClsFuncLib.GetInt(0, Rdr)
                mBuchung.GastID = ClsFuncLib.GetInt(1, Rdr)
                mBuchung.KontoNr = ClsFuncLib.GetInt(2, Rdr)
                mTemp = ClsFuncLib.GetString(3, Rdr) : If mTemp.Length > 2 Then mBuchung.Zimmer = mTemp.Substring(2) Else mBuchung.Zimmer = ""
                mTemp = ClsFuncLib.GetString(4, Rdr) : If mTemp.Length > 2 Then mBuchung.Artikel = mTemp.Substring(2) Else mBuchung.Artikel = ""
                mTemp = ClsFuncLib.GetString(5, Rdr) : If mTemp.Length > 2 Then mBuchung.Hauptgruppe = mTemp.Substring(2) Else mBuchung.Hauptgruppe = ""
                mBuchung.Bezeichnung = ClsFuncLib.GetString(6, Rdr)
                mBuchung.Anzahl = ClsFuncLib.GetSng(7, Rdr)
                mBuchung.EPreis = ClsFuncLib.GetDec(8, Rdr)
                mBuchung.Buchdatum = ClsFuncLib.GetDate(9, Rdr)
                mBuchung.MwStKey = .GetInt16(10, Rdr)
                mBuchung.MwStKeyZusatz = .GetInt16(11, Rdr)
                mBuchung.UserID = ClsFuncLib.GetString(12, Rdr)
                mBuchung.Storniert = ClsFuncLib.GetBool(13, Rdr)
                mBuchung.StorniertAm = ClsFuncLib.GetDate(14, Rdr)
                mBuchung.StorniertVon = ClsFuncLib.GetString(15, Rdr)
                mBuchung.BuchArt = ClsFuncLib.GetInt(16, Rdr)
                mBuchung.HauptgruppenArt = ClsFuncLib.GetInt(17, Rdr)
                mBuchung.EventText = ClsFuncLib.GetString(18, Rdr)
                mBuchung.AbweichenderPreis = ClsFuncLib.GetBool(19, Rdr)
                mBuchung.Pauschale = ClsFuncLib.GetBool(20, Rdr)
                mBuchung.Preisliste = ClsFuncLib.GetString(21, Rdr)
                mBuchung.Verlaengerung = ClsFuncLib.GetBool(22, Rdr)
                mBuchung.ZahlartAconto = ClsFuncLib.GetString(23, Rdr)
                mBuchung.BelegNr = ClsFuncLib.GetString(24, Rdr)
                mBuchung.BelegDatum = ClsFuncLib.GetDate(25, Rdr)
                mBuchung.Zusatztext = ClsFuncLib.GetString(26, Rdr)
                mBuchung.FixPreis = ClsFuncLib.GetBool(27, Rdr)
                mBuchung.GPreis = ClsFuncLib.GetDec(28, Rdr)
                mBuchung.Bettensteuer = ClsFuncLib.GetBool(29, Rdr)
                mBuchung.Kurtaxe = ClsFuncLib.GetBool(30, Rdr)
                mBuchung.TSESendState = ClsFuncLib.GetInt(31, Rdr)
            End With
            List.Add(mBuchung)
        Loop
        ConDB.ReaderClos(Rdr)
    End Sub

    ''' <summary>
    ''' Loads the bookings of one account. The number is concatenated straight into the query
    ''' instead of going through ConDB.ImplantSQL, and rows come ordered by Buchdatum, then
    ''' Artikel_ID, so Item(0) has the earliest Buchdatum.
    ''' </summary>
    Friend Sub New(ByVal KontoNr As Integer)
        List.Clear()
        Dim mTemp As String
        Dim SQL As String
        ' Same columns as the other loaders, with KontenID unprefixed because only Buchungen is
        ' queried here.
        Dim SqlBefehl As String = "BuchID,BuchGastID,KontenID,Rooms_ID,Artikel_ID,Hauptgruppen_ID,Bezeichnung,Anzahl,EPreis,Buchdatum,MwStKey,MwStKeyZusatz,Users_ID,Storno,StorniertAm,StorniertVon,BuchArt,HauptgruppenArt,Event,AbweichenderPreis,Pauschale,Preisliste,Verlaengerung,ZahlartAconto,BelegNr,BelegDatum,Zusatztext,FixPreis,GPreis,isBettensteuer,isKurtaxe,TSESTATE "

        SQL = "Select " & SqlBefehl & " From Buchungen WHERE KontenID = " & KontoNr.ToString & " ORDER BY Buchdatum, Artikel_ID;"

        Rdr = ConDB.ReaderRead(SQL)
        Do While Rdr.Read()
            Dim mBuchung As New ClsBuchung
            With Fl
                mBuchung.BuchID = ClsFuncLib.GetInt(0, Rdr)
                mBuchung.GastID = ClsFuncLib.GetInt(1, Rdr)
                mBuchung.KontoNr = ClsFuncLib.GetInt(2, Rdr)
                mTemp = ClsFuncLib.GetString(3, Rdr) : If mTemp.Length > 2 Then mBuchung.Zimmer = mTemp.Substring(2) Else mBuchung.Zimmer = ""
                mTemp = ClsFuncLib.GetString(4, Rdr) : If mTemp.Length > 2 Then mBuchung.Artikel = mTemp.Substring(2) Else mBuchung.Artikel = ""
                mTemp = ClsFuncLib.GetString(5, Rdr) : If mTemp.Length > 2 Then mBuchung.Hauptgruppe = mTemp.Substring(2) Else mBuchung.Hauptgruppe = ""
                mBuchung.Bezeichnung = ClsFuncLib.GetString(6, Rdr)
                mBuchung.Anzahl = ClsFuncLib.GetSng(7, Rdr)
                mBuchung.EPreis = ClsFuncLib.GetDec(8, Rdr)
                mBuchung.Buchdatum = ClsFuncLib.GetDate(9, Rdr)
                mBuchung.MwStKey = .GetInt16(10, Rdr)
                mBuchung.MwStKeyZusatz = .GetInt16(11, Rdr)
                mBuchung.UserID = ClsFuncLib.GetString(12, Rdr)
                mBuchung.Storniert = ClsFuncLib.GetBool(13, Rdr)
                mBuchung.StorniertAm = ClsFuncLib.GetDate(14, Rdr)
                mBuchung.StorniertVon = ClsFuncLib.GetString(15, Rdr)
                mBuchung.BuchArt = ClsFuncLib.GetInt(16, Rdr)
                mBuchung.HauptgruppenArt = ClsFuncLib.GetInt(17, Rdr)
                mBuchung.EventText = ClsFuncLib.GetString(18, Rdr)
                mBuchung.AbweichenderPreis = ClsFuncLib.GetBool(19, Rdr)
                mBuchung.Pauschale = ClsFuncLib.GetBool(20, Rdr)
                mBuchung.Preisliste = ClsFuncLib.GetString(21, Rdr)
                mBuchung.Verlaengerung = ClsFuncLib.GetBool(22, Rdr)
                mBuchung.ZahlartAconto = ClsFuncLib.GetString(23, Rdr)
                mBuchung.BelegNr = ClsFuncLib.GetString(24, Rdr)
                mBuchung.BelegDatum = ClsFuncLib.GetDate(25, Rdr)
                mBuchung.Zusatztext = ClsFuncLib.GetString(26, Rdr)
                mBuchung.FixPreis = ClsFuncLib.GetBool(27, Rdr)
                mBuchung.GPreis = ClsFuncLib.GetDec(28, Rdr)
                mBuchung.Bettensteuer = ClsFuncLib.GetBool(29, Rdr)
                mBuchung.Kurtaxe = ClsFuncLib.GetBool(30, Rdr)
                mBuchung.TSESendState = ClsFuncLib.GetInt(31, Rdr)
            End With
            List.Add(mBuchung)
        Loop
        ConDB.ReaderClos(Rdr)
    End Sub

    ''' <summary>
    ''' Casts the stored object back to ClsBuchung; an index outside 0 to Count - 1 throws
    ''' ArgumentOutOfRangeException from the underlying list.
    ''' </summary>
    Friend ReadOnly Property Item(ByVal Index As Integer) As ClsBuchung
        Get
            Return CType(List.Item(Index), ClsBuchung)
        End Get
    End Property
#End Region
#Region "Methoden"
    ''' <summary>
    ''' Appends without a duplicate check, so adding the same object twice makes SaveAll call its
    ''' SaveBuchung twice.
    ''' </summary>
    Friend Sub Add(ByVal Buchung As ClsBuchung)
        List.Add(CType(Buchung, ClsBuchung))
    End Sub

    ''' <summary>
    ''' Saves every item in list order regardless of BuchID. The loop enumerates List, so
    ''' SaveBuchung must not add or remove items of this collection while it runs, or the
    ''' enumeration fails.
    ''' </summary>
    Friend Sub SaveAll()
        For Each mItem As Object In List
            DirectCast(mItem, ClsBuchung).SaveBuchung()
        Next mItem
    End Sub

    ''' <summary>
    ''' Saves only items whose BuchID is 0; loaded items carry the BuchID read from column 0, so
    ''' they are skipped whenever that value is nonzero.
    ''' </summary>
    Friend Sub SaveAllNew()
        Dim mBuchung As ClsBuchung
        For Each mItem As Object In List
            mBuchung = DirectCast(mItem, ClsBuchung)
            If mBuchung.BuchID = 0 Then
                mBuchung.SaveBuchung()
            End If
        Next mItem
    End Sub
#End Region
End Class
