''' <summary>
''' Builds revenue statistics per agent for a date range, and two related reports: a day-by-day
''' booking list that splits package articles into component lines, and a monthly revenue forecast
''' from fixed services. Each collection loads everything in its constructor through database
''' queries and closes each reader before the next one opens. The agent statistic first computes
''' overall totals. It then creates one entry per agent customer record and fills it through a
''' series of grouped queries whose rows are matched to entries by short name. Package components
''' later move amounts from the Logis share to the other share, changing both agent and overall
''' Logis totals.
''' </summary>
Class ClsUmsatzStatistikVermittler
    Inherits CollectionBase

    ''' <summary>
    ''' Shared by every query in LadeVermittlerDaten; each reader is closed with Con.ReaderClos
    ''' before the field is assigned again.
    ''' </summary>
    Private Rdr As OleDb.OleDbDataReader
    ''' <summary>
    ''' Sum of GPreis over all non-cancelled bookings of the company in the range, whatever their
    ''' BuchArt or HauptgruppenArt; it is the denominator for AnteilProzentTotal.
    ''' </summary>
    Private mTotal As Decimal
    ''' <summary>
    ''' Starts as the GPreis sum of HauptgruppenArt 0 bookings and is then reduced by package
    ''' components moved to the other share; UmsatzSonst is derived from it.
    ''' </summary>
    Private mTotalLogis As Decimal
    Private mNaechteTotal As Integer
    Private mSchnittRM As Decimal
    Private mVon As Date
    Private mBis As Date

    Private mDataTable As DataTable


    ''' <summary>
    ''' Creates an empty collection without running any query, so every total stays zero.
    ''' </summary>
    Friend Sub New()
        List.Clear()
    End Sub

    ''' <summary>
    ''' Loads all data at once; von and bis are inclusive bounds for every Between filter below.
    ''' </summary>
    Friend Sub New(ByVal von As Date, ByVal bis As Date)
        List.Clear()
        mVon = von : mBis = bis

        LadeVermittlerDaten()

    End Sub

    Private Sub LadeVermittlerDaten()
        Dim Vermittler As New ClsVermittlerGesamtUmsatz



        ' Gesamten Umsatz  ermitteln ----------------------------------------------------
        Dim SQL, Vermn As String


        ' Gesamt ohne MwSt aller Umsaetze ermitteln -------------------------
        SQL = "SELECT Sum(GPreis) AS Total FROM Buchungen WHERE (BuchDatum Between {@} And {@})" & _
            " AND Storno={!} AND CID={$};"
        ' ImplantSQL fills the placeholders in argument order, so the arguments must follow the
        ' order of {@}, {!} and {$} in the text.
        SQL = Fl.ImplantSQL(SQL, mVon, mBis, False, Cnf.CID)
        Rdr = Con.ReaderRead(SQL)
        If Rdr.Read Then
            mTotal = Fl.GetDec(0, Rdr)
        End If
        Con.ReaderClos(Rdr)

        ' Total logis ---------------------------------
        SQL = "SELECT Sum(GPreis) AS Total FROM Buchungen WHERE (BuchDatum Between {@} And {@})" & _
            " AND Storno={!} AND CID={$} AND Buchungen.HauptgruppenArt=0;"
        SQL = Fl.ImplantSQL(SQL, mVon, mBis, False, Cnf.CID)
        Rdr = Con.ReaderRead(SQL)
        If Rdr.Read Then
            mTotalLogis = Fl.GetDec(0, Rdr)
        End If
        Con.ReaderClos(Rdr)

        ' Anzahl Naechte 
        SQL = "SELECT Count(BaseID) AS AnzahlNaechte FROM Base WHERE (Datum Between {@} And {@})" & _
             " AND CID={$} AND BInaktiv={!};"
        ' Here the company id comes before the flag, matching this query's placeholder order.
        SQL = Fl.ImplantSQL(SQL, mVon, mBis, Cnf.CID, False)
        mNaechteTotal = Con.ExecuteSCInt(SQL)

        ' Schnittzimmerpreis
        If mNaechteTotal <> 0 Then
            mSchnittRM = Decimal.Divide(mTotalLogis, CDec(mNaechteTotal))
            mSchnittRM = Fl.CommercialRound(mSchnittRM, 2)
        Else
            mSchnittRM = 0D
        End If




        ' Every customer with KundenArt 2 becomes an entry, even without bookings; its Kurzname is
        ' the key that all later queries match against Guests.Vermittler.
        SQL = "SELECT Kurzname, Anrede, Titel, Vorname, Name1, Name2, Strasse, PLZ, Ort FROM Kunden" & _
            " WHERE KundenArt=2;"
        Rdr = Con.ReaderRead(SQL)
        While Rdr.Read
            Vermittler = New ClsVermittlerGesamtUmsatz
            Vermittler.Vermittler = Fl.GetString(0, Rdr)
            ' MachAdresse reads the other columns of this row by name, so it must run before the
            ' next Read.
            Vermittler.Adresse = MachAdresse(Rdr)
            List.Add(Vermittler)
        End While
        Con.ReaderClos(Rdr)

        ' Logis
        SQL = "SELECT Guests.Vermittler, Sum(Gpreis) AS Umsatz FROM Guests INNER JOIN Buchungen ON" & _
        " Guests.GastID = Buchungen.BuchGastID" & _
        " WHERE Buchungen.BuchDatum Between {@} And {@} AND Buchungen.Storno={!}" & _
        " AND Buchungen.BuchArt=0 AND Buchungen.HauptgruppenArt=0 AND Guests.Vermittler > {$}" & _
            " AND Guests.CID ={$} AND GInaktiv={!}" & _
        " GROUP BY Guests.Vermittler" & _
        " ORDER BY Guests.Vermittler;"
        ' The empty string fills Vermittler > {$}, which drops guests without an agent name.
        SQL = Fl.ImplantSQL(SQL, mVon, mBis, False, "", Cnf.CID, False)
        Rdr = Con.ReaderRead(SQL)
        While Rdr.Read
            Vermn = Fl.GetString(0, Rdr)
            ' Linear search by name. A name with no entry is ignored, and if short names repeat
            ' only the first entry gets the value.
            For Each Vermittler In List
                If Vermittler.Vermittler = Vermn Then
                    ' Assigned rather than added because the GROUP BY returns one row per agent.
                    Vermittler.UmsatzLogis = Fl.GetDec(1, Rdr)
                    Exit For
                End If
            Next
        End While
        Con.ReaderClos(Rdr)

        ' Sonstiges
        SQL = "SELECT Guests.Vermittler, Sum(GPreis) AS Umsatz FROM Guests INNER JOIN" & _
        " Buchungen ON Guests.GastID = Buchungen.BuchGastID" & _
            " WHERE Buchungen.BuchDatum Between {@} And {@} AND Buchungen.Storno={!}" & _
        " AND Buchungen.BuchArt=0 AND Buchungen.HauptgruppenArt<>0" & _
        " AND Guests.Vermittler > {$} AND Guests.CID ={$} AND GInaktiv={!}" & _
        " GROUP BY Guests.Vermittler" & _
        " ORDER BY Guests.Vermittler;"
        ' Same as the Logis query except HauptgruppenArt<>0, so the two sums cover disjoint
        ' bookings.
        SQL = Fl.ImplantSQL(SQL, mVon, mBis, False, "", Cnf.CID, False)
        Rdr = Con.ReaderRead(SQL)
        While Rdr.Read
            Vermn = Fl.GetString(0, Rdr)
            For Each Vermittler In List
                If Vermittler.Vermittler = Vermn Then
                    Vermittler.UmsatzSonst = Fl.GetDec(1, Rdr)
                    Exit For
                End If
            Next
        End While
        Con.ReaderClos(Rdr)

        For Each Vermittler In List
            Vermn = Vermittler.Vermittler


            ' For each booking of this agent whose article is a package, lists every component
            ' together with the component's Hauptgruppen.Bereich and the booking's
            ' HauptgruppenArt.
            SQL = "SELECT Arrangement.Gpreis, Buchungen.Anzahl, Buchungen.HauptgruppenArt, Hauptgruppen.Bereich" & _
                " FROM Guests INNER JOIN ((Buchungen INNER JOIN Artikel ON Buchungen.Artikel_ID =" & _
                " Artikel.Artikel_ID) INNER JOIN ((Arrangement INNER JOIN Artikel AS Artikel_1 ON" & _
                " Arrangement.ZusatzArtikel_ID = Artikel_1.Artikel_ID) INNER JOIN Hauptgruppen ON" & _
                " Artikel_1.HauptGruppen_ID = Hauptgruppen.Hauptgruppen_ID) ON Artikel.Artikel_ID =" & _
                " Arrangement.Artikel_ID) ON Guests.GastID = Buchungen.BuchGastID WHERE" & _
                " Buchungen.BuchDatum Between {@} And {@} AND Buchungen.Storno={!}" & _
                " AND Guests.CID={$} AND Guests.Vermittler={$} AND GInaktiv={!};"
            ' One query runs per agent entry; the agent's short name fills Guests.Vermittler={$}.
            SQL = Fl.ImplantSQL(SQL, mVon, mBis, False, Cnf.CID, Vermn, False)
            Rdr = Con.ReaderRead(SQL)
            Dim PreisEinzel As Single = 0
            Dim PreisGes As Decimal = 0D
            Dim AnzNacht As Decimal = 0D
            Dim HGrID As Integer
            While Rdr.Read
                AnzNacht = Fl.GetDec(0, Rdr)
                PreisEinzel = Fl.GetSng(1, Rdr)
                ' The product is computed in Single and stored as Decimal. Example: 2 times 15.5
                ' gives 31.
                PreisGes = CSng(AnzNacht) * PreisEinzel
                HGrID = Fl.GetInt(2, Rdr)
                Dim HgrID2 As Integer = Fl.GetInt(3, Rdr)
                ' A component in a non-zero Bereich inside a booking counted as Logis moves from
                ' Logis to the other share, both for the agent and for the overall Logis total;
                ' the agent's combined revenue does not change.
                If HgrID2 <> 0 And HGrID = 0 Then
                    'logis
                    Vermittler.UmsatzSonst += PreisGes
                    Vermittler.UmsatzLogis -= PreisGes
                    mTotalLogis -= PreisGes
                End If
            End While
            Con.ReaderClos(Rdr)

            ' Set only after all shifts for this agent are applied.
            Vermittler.UmsatzTotal = Vermittler.UmsatzLogis + Vermittler.UmsatzSonst
        Next

        For Each Vermittler In List
            ' At this point mTotalLogis includes the shifts of all agents in the list, so the
            ' denominator is the same for every agent. A zero or negative
            ' total gives 0 instead of a division error.
            If mTotalLogis > 0D Then
                ' Example: UmsatzLogis 250 with mTotalLogis 1000 gives 25.
                Vermittler.AnteilProzentLogis = CSng(Vermittler.UmsatzLogis / mTotalLogis * 100D)
            Else
                Vermittler.AnteilProzentLogis = 0
            End If

            If mTotal > 0D Then
                ' mTotal is never reduced by the shifts, and a shift leaves an agent's total
                ' unchanged, so this percentage does not depend on them.
                Vermittler.AnteilProzentTotal = CSng(Vermittler.UmsatzTotal / mTotal * 100D)
            Else
                Vermittler.AnteilProzentTotal = 0
            End If
        Next

        ' Uebernachtungen je Vermittler
        SQL = "SELECT Guests.Vermittler, Count(Base.BaseID) AS AnzahlNaechte FROM Guests INNER" & _
        " JOIN Base ON Guests.GastID = Base.GastID WHERE Base.Datum Between {@} And {@}" & _
        " AND Guests.CID={$} AND Guests.Vermittler>{$} AND GInaktiv={!} AND BInaktiv={!}" & _
        " GROUP BY Guests.Vermittler;"
        ' Placeholder order here is dates, company id, empty agent name, then two flags.
        SQL = Fl.ImplantSQL(SQL, mVon, mBis, Cnf.CID, "", False, False)
        Rdr = Con.ReaderRead(SQL)
        While Rdr.Read
            Vermn = Fl.GetString(0, Rdr)
            For Each Vermittler In List
                If Vermittler.Vermittler = Vermn Then
                    Dim Naechte As Integer
                    Naechte = Fl.GetInt(1, Rdr)
                    Vermittler.Naechte = Naechte
                    ' Agents without a row keep their default night count and per-night values.
                    ' Example: 300 Logis over 4 nights gives 75.
                    Vermittler.AnteilLogisJeNacht = Decimal.Divide(Vermittler.UmsatzLogis, CDec(Naechte))
                    Vermittler.AnteilTotalJeNacht = Decimal.Divide(Vermittler.UmsatzTotal, CDec(Naechte))
                    Exit For
                End If
            Next
        End While
        Con.ReaderClos(Rdr)

        '  Anzahl  Personen

        SQL = "SELECT Vermittler, Sum(PersonenZahl) AS SummevonPersonenZahl FROM " & _
            " Guests  WHERE GastArt=0 AND Anreise Between {@} And {@}" & _
            " AND CID={$} AND Vermittler>{$} AND GInaktiv={!}" & _
            " GROUP BY Vermittler;"
        ' Selects guests by arrival date within the range and GastArt 0, not by stays that overlap
        ' it.
        SQL = Fl.ImplantSQL(SQL, mVon, mBis, Cnf.CID, "", False)
        Rdr = Con.ReaderRead(SQL)
        While Rdr.Read
            Vermn = Fl.GetString(0, Rdr)
            For Each Vermittler In List
                If Vermittler.Vermittler = Vermn Then
                    ' The Sum arrives as an integer type on SQL Server and is read as Double
                    ' otherwise; CInt converts the latter to Integer.
                    If Con.SQLServer Then
                        Vermittler.AnzahlPersonen = Fl.GetInt(1, Rdr)
                    Else
                        Vermittler.AnzahlPersonen = CInt(Fl.GetDbl(1, Rdr))
                    End If
                    Exit For
                End If
            Next
        End While
        Con.ReaderClos(Rdr)

        ' Anzahl Zimmer
        SQL = "SELECT Vermittler, Count(GastID) AS AnzahlZimmer FROM Guests WHERE" & _
        " (Anreise Between {@} And {@}) AND GastArt=0" & _
        " AND CID={$} AND Vermittler>{$} AND GInaktiv={!}" & _
        " GROUP BY Vermittler;"
        SQL = Fl.ImplantSQL(SQL, mVon, mBis, Cnf.CID, "", False)
        Rdr = Con.ReaderRead(SQL)
        While Rdr.Read
            Vermn = Fl.GetString(0, Rdr)
            For Each Vermittler In List
                If Vermittler.Vermittler = Vermn Then
                    ' Counts guest records per agent; each record with an arrival in the range
                    ' counts as one.
                    Vermittler.AnzahlZimmer = Fl.GetInt(1, Rdr)
                    Exit For
                End If
            Next
        End While
        Con.ReaderClos(Rdr)

    End Sub

    ''' <summary>
    ''' Joins salutation, title, first name, both names, street, postal code and town into one line,
    ''' each trimmed and followed by a space. Empty fields are skipped, so the result ends with a
    ''' space unless every field is empty.
    ''' </summary>
    Private Function MachAdresse(ByVal rdr As OleDb.OleDbDataReader) As String
        Dim SB As New System.Text.StringBuilder(200)
        Dim Str As String = ""

        Str = Fl.GetString("Anrede", rdr)
        If Fl.IsLeerStr(Str) = False Then
            SB.Append(Str.Trim & " ")
        End If
        Str = Fl.GetString("Titel", rdr)
        If Fl.IsLeerStr(Str) = False Then
            SB.Append(Str.Trim & " ")
        End If
        Str = Fl.GetString("Vorname", rdr)
        If Fl.IsLeerStr(Str) = False Then
            SB.Append(Str.Trim & " ")
        End If
        Str = Fl.GetString("Name1", rdr)
        If Fl.IsLeerStr(Str) = False Then
            SB.Append(Str.Trim & " ")
        End If
        Str = Fl.GetString("Name2", rdr)
        If Fl.IsLeerStr(Str) = False Then
            SB.Append(Str.Trim & " ")
        End If
        Str = Fl.GetString("Strasse", rdr)
        If Fl.IsLeerStr(Str) = False Then
            ' Carriage returns become spaces and line feeds are dropped, so a multi-line street
            ' stays on one line; a CR LF pair turns into a single space.
            Dim Str2 As String = Str.Replace(Chr(13), " "c)
            Str2 = Str2.Replace(Chr(10), "")
            SB.Append(Str2.Trim & " ")
        End If
        Str = Fl.GetString("PLZ", rdr)
        If Fl.IsLeerStr(Str) = False Then
            SB.Append(Str.Trim & " ")
        End If
        Str = Fl.GetString("Ort", rdr)
        If Fl.IsLeerStr(Str) = False Then
            SB.Append(Str.Trim & " ")
        End If
        Return SB.ToString
    End Function


    Friend ReadOnly Property SchnittRM() As Single
        Get
            ' Returns the rounded average as Single.
            Return CSng(mSchnittRM)
        End Get
    End Property

    Public ReadOnly Property UmsatzTotal() As Decimal
        Get
            Return mTotal
        End Get
    End Property

    Public ReadOnly Property UmsatzLogis() As Decimal
        Get
            Return mTotalLogis
        End Get
    End Property

    Public ReadOnly Property UmsatzSonst() As Decimal
        Get
            ' Derived rather than stored, so it reflects the Logis total after package shifts.
            Return mTotal - mTotalLogis
        End Get
    End Property

    Public ReadOnly Property NaechteTotal() As Integer
        Get
            ' Counted over all Base rows of the company in the range, not only guests that have an
            ' agent.
            Return mNaechteTotal
        End Get
    End Property

End Class

''' <summary>
''' One line of the daily booking list; lines created by splitting a package copy the parent
''' booking's account, guest, room, user and cancellation fields.
''' </summary>
Class ClsUmsatzTagesbuchung
    Friend KontenID As Integer
    Friend Rooms_ID As String
    Friend Artikel_ID As String
    Friend Bezeichnung As String
    Friend Anzahl As Single
    Friend EPreis As Decimal
    Friend BuchDatum As Date
    Friend Users_ID As String
    Friend Hauptgruppen_ID As String
    Friend AbweichenderPreis As Boolean
    Friend StorniertAm As Date
    Friend StorniertVon As String
    Friend Kurzname As String
    Friend Infozeile As String
    ''' <summary>
    ''' Read from the account; when true, split component lines get a negated unit price.
    ''' </summary>
    Friend IsGutschrift As Boolean
End Class

''' <summary>
''' Loads the booking lines for a range and then adds one line for each component of every package
''' article found.
''' </summary>
Class ClsUmsatzTagesbuchungen
    Inherits CollectionBase


    Private Rdr As OleDb.OleDbDataReader


    Private mVon As Date
    Private mBis As Date
    ''' <summary>
    ''' Distinct article ids of the loaded bookings in first-seen order; each is checked once for
    ''' package components.
    ''' </summary>
    Private ArtID As ArrayList

    Friend Sub New(ByVal von As Date, ByVal bis As Date)
        List.Clear()
        mVon = von : mBis = bis
        Ladedaten()
    End Sub

    Private Sub Ladedaten()
        ArtID = New ArrayList
        Dim SQL As String
        ' Only BuchArt 0, non-cancelled bookings of active guests are loaded, ordered by date and
        ' guest; split lines are appended after them, outside that order.
        SQL = "SELECT B.KontenID, B.Rooms_ID, B.Artikel_ID, B.Bezeichnung, B.Anzahl, B.EPreis," & _
            " B.BuchDatum, B.Users_ID, B.Hauptgruppen_ID, B.AbweichenderPreis, B.StorniertAm," & _
            " B.StorniertVon, Guests.Kurzname, Guests.Infozeile,Konten.IsGutschrift FROM Guests INNER JOIN (Konten INNER JOIN Buchungen" & _
            " AS B ON Konten.KontoID = B.KontenID) ON Guests.GastID = Konten.GastID WHERE" & _
            " B.BuchDatum Between {@} And {@} AND B.CID={$} AND B.BuchArt=0" & _
            " AND B.Storno={!} AND GInaktiv={!} ORDER BY B.BuchDatum, Guests.Kurzname;"
        SQL = Fl.ImplantSQL(SQL, mVon, mBis, Cnf.CID, False, False)
        Rdr = Con.ReaderRead(SQL)

        Dim UmsTB As ClsUmsatzTagesbuchung
        While Rdr.Read
            UmsTB = New ClsUmsatzTagesbuchung
            With UmsTB
                .KontenID = Fl.GetInt(0, Rdr)
                .Rooms_ID = Fl.GetString(1, Rdr)
                .Artikel_ID = Fl.GetString(2, Rdr)
                .Bezeichnung = Fl.GetString(3, Rdr)
                .Anzahl = Fl.GetSng(4, Rdr)
                .EPreis = Fl.GetDec(5, Rdr)
                .BuchDatum = Fl.GetDate(6, Rdr)
                .Users_ID = Fl.GetString(7, Rdr)
                .Hauptgruppen_ID = Fl.GetString(8, Rdr)
                .AbweichenderPreis = Fl.GetBool(9, Rdr)
                .StorniertAm = Fl.GetDate(10, Rdr)
                .StorniertVon = Fl.GetString(11, Rdr)
                .Kurzname = Fl.GetString(12, Rdr)
                .Infozeile = Fl.GetString(13, Rdr)
                .IsGutschrift = Fl.GetBool(14, Rdr)
            End With
            List.Add(UmsTB)
            InArtikelListe(UmsTB.Artikel_ID)
        End While
        Con.ReaderClos(Rdr)


        ' Nun eventuelle Arrangements zerlegen

        Dim ArtikelID, Bez, HgrID, ArtikelIDZus As String
        Dim preis As Decimal
        Dim Anzahl As Single
        ' One Arrangement query per distinct article; articles without Typ 0 rows return no rows
        ' and their bookings stay as they are.
        For Each ArtikelID In ArtID

            SQL = "SELECT Arrangement.Anzahl, Arrangement.EPreis, Arrangement.AbwBezeichnung," & _
            " Artikel.HauptGruppen_ID, Arrangement.ZusatzArtikel_ID" & _
            " FROM Arrangement INNER JOIN Artikel ON Arrangement.ZusatzArtikel_ID = Artikel.Artikel_ID" & _
            " WHERE Arrangement.Artikel_ID={$} AND Arrangement.Typ=0;"
            SQL = Fl.ImplantSQL(SQL, ArtikelID)
            Rdr = Con.ReaderRead(SQL)
            While Rdr.Read
                Anzahl = Fl.GetSng(0, Rdr)
                preis = Fl.GetDec(1, Rdr)
                Bez = Fl.GetString(2, Rdr)
                HgrID = Fl.GetString(3, Rdr)
                ArtikelIDZus = Fl.GetString(4, Rdr)

                ' The loop bound is fixed when the loop starts, so lines appended inside it are
                ' not visited again for this component.
                For I As Integer = 0 To List.Count - 1
                    UmsTB = CType(List(I), ClsUmsatzTagesbuchung)
                    If UmsTB.Artikel_ID = ArtikelID Then

                        Dim NewUMs As New ClsUmsatzTagesbuchung
                        NewUMs.AbweichenderPreis = False
                        ' The component quantity comes from the package definition and is
                        ' multiplied by the booking's Anzahl.
                        NewUMs.Anzahl = Anzahl * UmsTB.Anzahl
                        NewUMs.Artikel_ID = ArtikelIDZus
                        NewUMs.Bezeichnung = Bez
                        NewUMs.BuchDatum = UmsTB.BuchDatum
                        If UmsTB.IsGutschrift Then
                            ' On credit-note accounts the component price is negated.
                            NewUMs.EPreis = preis * -1
                        Else
                            NewUMs.EPreis = preis
                        End If
                        NewUMs.Hauptgruppen_ID = HgrID
                        NewUMs.Infozeile = UmsTB.Infozeile
                        NewUMs.KontenID = UmsTB.KontenID
                        NewUMs.Kurzname = UmsTB.Kurzname
                        NewUMs.Rooms_ID = UmsTB.Rooms_ID
                        NewUMs.Users_ID = UmsTB.Users_ID
                        NewUMs.StorniertAm = UmsTB.StorniertAm
                        NewUMs.StorniertVon = UmsTB.StorniertVon



                        If UmsTB.IsGutschrift Then
                            ' The parent keeps the remainder: its unit price drops by component
                            ' quantity times component price, rounded to 2 places, without the
                            ' booking's Anzahl. Example: component 2 at 15.50 lowers EPreis by
                            ' 31.00; on a credit note the negated price raises it by 31.00.
                            UmsTB.EPreis -= Fl.CommercialRound(CDec(Anzahl * CSng(preis * -1)), 2)
                        Else
                            UmsTB.EPreis -= Fl.CommercialRound(CDec(Anzahl * CSng(preis)), 2)
                        End If

                        List.Add(NewUMs)

                    End If
                Next
            End While
            Con.ReaderClos(Rdr)
        Next


    End Sub

    ''' <summary>
    ''' Linear search keeps ArtID free of duplicates while keeping the order of first appearance.
    ''' </summary>
    Private Sub InArtikelListe(ByVal Artikel As String)
        Dim BL As Boolean = False
        For Each S As String In ArtID
            If S = Artikel Then BL = True : Exit For
        Next
        If BL = False Then
            ArtID.Add(Artikel)
        End If
    End Sub
End Class

''' <summary>
''' One forecast month: revenue summed from fixed services dated in that calendar month.
''' </summary>
Class ClsUmsatzVorschauItem
    Friend Monat, Jahr As Integer
    Friend Umsatz As Decimal
End Class

''' <summary>
''' Revenue forecast per calendar month built from fixed services, loaded in the constructor.
''' </summary>
Class ClsUmsatzVorschau
    Inherits CollectionBase

    Friend Sub New()
        List.Clear()
        LadeDaten()
    End Sub


    Private Sub LadeDaten()
        ' uebernachtungen und Personen in die Vorschau eintragen
        ' Naechste Monate 3 Jahre
        Dim SQL As String = "SELECT Fixleistungen.Anzahl, Guests.PersonenZahl, Artikel.ProPerson," & _
            " Fixleistungen.EPreis FROM Guests INNER JOIN (Fixleistungen INNER JOIN Artikel ON" & _
            " Fixleistungen.Artikel_ID = Artikel.Artikel_ID) ON Guests.GastID = Fixleistungen.GastID" & _
            " WHERE Fixleistungen.Datum Between {@} And {@} AND GInaktiv={!} AND Guests.CID={$} ;"
        Dim Von, Bis As Date
        Dim SQLx As String
        Dim Rdr As OleDb.OleDbDataReader

        Dim Anzahl As Single
        Dim Personen As Integer
        Dim EPreis As Decimal
        Dim TageMonat, Monat, Jahr As Integer
        Dim U As ClsUmsatzVorschauItem

        ' Starts at January of the working date's year, not at its month, so the first months may
        ' lie before the working date.
        Jahr = Cnf.Arbeitsdatum.Year
        ' Months in the outer loop and years in the inner loop give 48 items ordered month by
        ' month: January for each of the four years first, then February.
        For Monat = 1 To 12 Step 1
            For J As Integer = Jahr To Jahr + 3 Step 1
                Von = DateSerial(J, Monat, 1)
                ' DateSerial turns month 13 into January of the next year, so one day back gives
                ' the 31st for December; for other months it gives the last day, such as 28 or 29
                ' for February.
                Bis = DateSerial(J, Monat + 1, 1)
                Bis = DateAdd(DateInterval.Day, -1, Bis)
                TageMonat = Bis.Day
                Bis = DateSerial(J, Monat, TageMonat)
                ' The template stays untouched and each month gets its own filled copy; Von and
                ' Bis are inclusive.
                SQLx = Fl.ImplantSQL(SQL, Von, Bis, False, Cnf.CID)
                Rdr = Con.ReaderRead(SQLx)
                U = New ClsUmsatzVorschauItem
                U.Jahr = Von.Year
                U.Monat = Monat
                Dim Umsatz As Decimal = 0D
                While Rdr.Read
                    Anzahl = Fl.GetSng(0, Rdr)
                    Personen = Fl.GetInt(1, Rdr)
                    Dim Art As Boolean = Fl.GetBool(2, Rdr)
                    EPreis = Fl.GetDec(3, Rdr)
                    ' ProPerson multiplies by the guest's PersonenZahl. Example: EPreis 20, Anzahl
                    ' 3 and 2 persons give 120, otherwise 60; each line is rounded before it is
                    ' added.
                    If Art = True Then
                        Umsatz += Fl.CommercialRound(CDec(CSng(EPreis) * Anzahl * Personen), 2)
                    Else
                        Umsatz += Fl.CommercialRound(CDec(CSng(EPreis) * Anzahl), 2)
                    End If
                End While
                Con.ReaderClos(Rdr)
                U.Umsatz = Umsatz
                List.Add(U)
            Next
        Next
    End Sub

End Class
