''' <summary>
''' Collects, for each guest Kurzname, the booked revenue per main group in a date range, and moves
''' arrangement components to the main group of their additional article. cUmsatzHauptgruppeGaeste
''' loads on construction. A grouped query creates one cUmsatzHauptgruppeGast per Kurzname, each
''' holding a cUmsatzHauptgruppen list of cUmsatzHauptgruppe amounts. A second query per guest then
''' passes each arrangement line to AdiereWerte, which adds the amount to the split group and
''' subtracts it from the stem group. The customer fields come from a LEFT JOIN and can be empty.
''' </summary>
Class cUmsatzHauptgruppeGast
    Friend Kurzname As String = ""
    Friend Vorname As String = ""
    Friend Name1 As String
    Friend PLZ As String
    Friend Ort As String
    Friend Hauptgruppen As New cUmsatzHauptgruppen
End Class

Class cUmsatzHauptgruppe
    Friend Betrag As Decimal
    ''' <summary>
    ''' Compared by plain string equality in AdiereWerte, so IDs must match exactly.
    ''' </summary>
    Friend Hauptgruppen_ID As String
End Class

Class cUmsatzHauptgruppen
    Inherits CollectionBase

    Friend Sub New()
        List.Clear()
    End Sub
    
    ''' <summary>
    ''' Appends a new empty entry and returns it, so the caller fills Betrag and Hauptgruppen_ID
    ''' after the entry is already in the list.
    ''' </summary>
    Friend Function AddNew() As cUmsatzHauptgruppe
        Dim c As New cUmsatzHauptgruppe
        List.Add(c)
        Return c
    End Function
End Class


Class cUmsatzHauptgruppeGaeste
    Inherits CollectionBase

    Private mVon As Date, mBis As Date
    ''' <summary>
    ''' Loads everything at construction; the range is used in every Between clause.
    ''' </summary>
    Friend Sub New(ByVal von As Date, ByVal bis As Date)
        List.Clear()
        mVon = von
        mBis = bis
        LadeDaten()
    End Sub

    Private Sub LadeDaten()
        Dim sql As String
        Dim rdr As OleDb.OleDbDataReader
        Dim uhg As cUmsatzHauptgruppeGast = Nothing

        sql = "SELECT Reservations.Kurzname, Sum(GPreis) AS Betrag, Buchungen.Hauptgruppen_ID, " & _
              "Kunden.Vorname, Kunden.Name1, Kunden.PLZ, Kunden.Ort " & _
              "FROM (Reservations INNER JOIN ((Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID) INNER JOIN " & _
              "Buchungen ON Konten.KontoID = Buchungen.KontenID) ON Reservations.ReservNr = Guests.ReservNr) LEFT JOIN Kunden ON Reservations.Kurzname = Kunden.Kurzname " & _
              "WHERE (Buchungen.BuchDatum Between {@} And {@}) AND Buchungen.Storno={!} AND Buchungen.BuchArt=0  AND " & _
              "Reservations.CID={$} AND GInaktiv={!} AND Reservations.RInaktiv={!} " & _
              "GROUP BY Reservations.Kurzname, Buchungen.Hauptgruppen_ID, Kunden.Vorname, Kunden.Name1, Kunden.PLZ, Kunden.Ort " & _
              "ORDER BY Reservations.Kurzname DESC;"
        ' Sorting by Kurzname keeps all rows of one guest next to each other, and the change check
        ' below depends on that.
        sql = Fl.ImplantSQL(sql, mVon, mBis, False, Cnf.CID, False, False)

        Dim Gast As String = ""
        ' Starts as a single space so that, for any other Kurzname, the first row opens a new
        ' guest item before uhg is used.
        Dim GastLeer As String = " "
        rdr = Con.ReaderRead(sql)
        Do While rdr.Read
            Gast = Fl.GetString(0, rdr)
            ' A new guest item is created only when the Kurzname differs from the previous row,
            ' and its name fields come from that first row.
            If Gast <> GastLeer Then
                GastLeer = Gast
                uhg = New cUmsatzHauptgruppeGast
                uhg.Kurzname = Fl.GetString(0, rdr)
                uhg.Vorname = Fl.GetString(3, rdr)
                uhg.Name1 = Fl.GetString(4, rdr)
                uhg.PLZ = Fl.GetString(5, rdr)
                uhg.Ort = Fl.GetString(6, rdr)
                List.Add(uhg)
            End If
            Dim b As cUmsatzHauptgruppe
            ' Each row adds one group entry holding the summed amount for that Hauptgruppen_ID.
            b = uhg.Hauptgruppen.AddNew
            b.Betrag = Fl.GetDec(1, rdr)
            b.Hauptgruppen_ID = Fl.GetString(2, rdr)
        Loop
        Con.ReaderClos(rdr)

        ' Second pass: one query per guest for arrangement components booked in the range.
        ' StammGruppe is the main group of the booked article, SplittGruppe that of the additional
        ' article.
        For Each uhg In List
            Gast = uhg.Kurzname
            sql = "SELECT Artikel.HauptGruppen_ID AS StammGruppe, Arrangement.Gpreis AS Betrag, " & _
                  "Artikel_1.HauptGruppen_ID AS SplittGruppe, Buchungen.Anzahl " & _
                  "FROM Reservations INNER JOIN ((Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID) INNER JOIN " & _
                  "((Buchungen INNER JOIN Artikel ON Buchungen.Artikel_ID = Artikel.Artikel_ID) INNER JOIN (Arrangement INNER JOIN Artikel AS Artikel_1 ON " & _
                  "Arrangement.ZusatzArtikel_ID = Artikel_1.Artikel_ID) ON Artikel.Artikel_ID = " & _
                  "Arrangement.Artikel_ID) ON Konten.KontoID = Buchungen.KontenID) ON Reservations.ReservNr = Guests.ReservNr " & _
                  "WHERE (Buchungen.BuchDatum Between {@} And {@}) AND Buchungen.Storno={!} AND " & _
                  "Reservations.CID={$} AND Reservations.Kurzname={$} AND GInaktiv={!} AND Reservations.RInaktiv={!};"
            sql = Fl.ImplantSQL(sql, mVon, mBis, False, Cnf.CID, Gast, False, False)
            rdr = Con.ReaderRead(sql)
            Dim Anz As Single = 0.0F, Betrag As Decimal = 0
            Dim Hauptgruppe As String = "", Artikelgruppe As String = ""
            Do While rdr.Read
                Anz = Fl.GetSng(3, rdr)
                Betrag = Fl.GetDec(1, rdr)
                Artikelgruppe = Fl.GetString(2, rdr) 'Splittgruppe
                Hauptgruppe = Fl.GetString(0, rdr)   'Stammgruppe
                AdiereWerte(uhg, Anz, Betrag, Hauptgruppe, Artikelgruppe, Gast)
            Loop
            Con.ReaderClos(rdr)
        Next
        
    End Sub

    ''' <summary>
    ''' Moves Betrag times Anz from the stem group to the split group, and creates an entry for any
    ''' group not yet listed, negative on the stem side. Example: Betrag 15 and Anz 3 add 45 to the
    ''' split group and take 45 from the stem group, so the guest's sum over all groups stays the
    ''' same. The product is formed as a Single before it is converted to Decimal.
    ''' </summary>
    Private Sub AdiereWerte(ByVal uhg As cUmsatzHauptgruppeGast, _
                            ByVal Anz As Single, ByVal Betrag As Decimal, _
                            ByVal HauptgruppeStamm As String, ByVal HauptgruppeSplitt As String, _
                            ByVal Kurzname As String)
        Dim gefunden As Boolean = False
        Dim uhgs As cUmsatzHauptgruppe

        For Each uhgs In uhg.Hauptgruppen
            If uhgs.Hauptgruppen_ID = HauptgruppeSplitt Then
                gefunden = True
                uhgs.Betrag += CDec(CType(Betrag, Single) * Anz)
                Exit For
            End If
        Next
        If Not gefunden Then
            uhgs = uhg.Hauptgruppen.AddNew
            uhgs.Betrag = CDec(CType(Betrag, Single) * Anz)
            uhgs.Hauptgruppen_ID = HauptgruppeSplitt
        End If

        ' Reset so that the stem search does not reuse the result of the split search; when both
        ' IDs are equal, the same entry gains and loses the amount.
        gefunden = False
        For Each uhgs In uhg.Hauptgruppen
            If uhgs.Hauptgruppen_ID = HauptgruppeStamm Then
                gefunden = True
                uhgs.Betrag -= CDec(CType(Betrag, Single) * Anz)
                Exit For
            End If
        Next
        If Not gefunden Then
            uhgs = uhg.Hauptgruppen.AddNew
            uhgs.Betrag = -CDec(CType(Betrag, Single) * Anz)
            uhgs.Hauptgruppen_ID = HauptgruppeStamm
        End If
    End Sub
    
End Class
