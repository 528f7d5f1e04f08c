''' <summary>
''' Builds, when given a date range, a list of revenue records, one per guest Kurzname that has
''' bookings in that range, plus the overall totals returned by the read-only properties. LadeDaten
''' runs its queries in a fixed order. It first gets the overall total, the logis total and the
''' night count. It then loads the guest list sorted by revenue, and every later query adds data to
''' those items by matching Kurzname. Arrangement components are then moved from logis to other
''' revenue, and after that nights, per-night figures, persons and rooms are filled in.
''' </summary>
Class ClsGastGesamtUmsaetze
    Inherits CollectionBase

    ''' <summary>
    ''' Reused by every query in LadeDaten; each reader is closed with Con.ReaderClos before the
    ''' field is given the next one.
    ''' </summary>
    Dim Rdr As OleDb.OleDbDataReader

    ''' <summary>
    ''' The overall booked total and its logis part (HauptgruppenArt=0) for the range; mTotalLogis
    ''' is later lowered by the arrangement components moved to other revenue.
    ''' </summary>
    Private mTotal As Decimal, mTotalLogis As Decimal
    Private mNaechteTotal As Int32
    ''' <summary>
    ''' Average logis per night, mTotalLogis divided by mNaechteTotal, set before the arrangement
    ''' loop changes mTotalLogis.
    ''' </summary>
    Private mSchnittRM As Decimal

    Private mVon As Date

    Private mBis As Date


    ''' <summary>
    ''' Leaves the list empty and every total at zero; no query runs.
    ''' </summary>
    Friend Sub New()
        List.Clear()
    End Sub

    ''' <summary>
    ''' Stores the range used in every Between clause and loads all data at once, so the object is
    ''' complete when construction returns.
    ''' </summary>
    Friend Sub New(ByVal von As Date, ByVal bis As Date)
        List.Clear()
        mVon = von
        mBis = bis
        LadeDaten()
    End Sub

    ''' <summary>
    ''' Converts the Decimal average to Single for callers.
    ''' </summary>
    Friend ReadOnly Property SchnittRM() As Single
        Get
            Return CType(mSchnittRM, Single)
        End Get
    End Property

    ReadOnly Property UmsatzTotal() As Decimal
        Get
            Return mTotal
        End Get
    End Property

    ReadOnly Property UmsatzLogis() As Decimal
        Get
            Return mTotalLogis
        End Get
    End Property

    ''' <summary>
    ''' Computed, not stored: the total minus the current logis total, so it grows when the
    ''' arrangement loop lowers mTotalLogis.
    ''' </summary>
    ReadOnly Property UmsatzSonst() As Decimal
        Get
            Return mTotal - mTotalLogis
        End Get
    End Property

    ReadOnly Property NaechteTotal() As Int32
        Get
            Return mNaechteTotal
        End Get
    End Property


    ''' <summary>
    ''' Running sum of the revenue of guests already ranked; it is compared with one third and two
    ''' thirds of mTotal to assign A, B or C.
    ''' </summary>
    Dim ABCCounter As Decimal = 0
    Dim AKlasse As Decimal = 0
    Dim BKlasse As Decimal = 0

    Private mDataTable As DataTable

    ''' <summary>
    ''' The order of steps matters. mTotal must exist before the ABC thresholds and percentages, the
    ''' guest list must exist before every later query that looks up items by Kurzname, and the
    ''' arrangement shift must come before the per-night figures that read UmsatzLogis.
    ''' </summary>
    Private Sub LadeDaten()
        Dim gv As New ClsGastGesamtUmsatz
        Dim sql As String = "SELECT Sum(GPreis) AS Total " & _
               "FROM Buchungen " & _
               "WHERE (BuchDatum Between {@} And {@}) AND Storno={!} AND CID={$};"
        ' The arguments follow the order of the placeholders in the string: two dates, the Storno
        ' flag, then the company id.
        sql = Fl.ImplantSQL(sql, mVon, mBis, False, Cnf.CID)
        Rdr = Con.ReaderRead(sql)
        If Rdr.Read Then mTotal = Fl.GetDec(0, Rdr)
        Con.ReaderClos(Rdr)

        sql = "SELECT Sum(GPreis) AS Total " & _
                "FROM Buchungen" & _
                " WHERE (BuchDatum Between {@} And {@}) AND Storno={!} AND CID={$} AND Buchungen.HauptgruppenArt=0;"
        sql = Fl.ImplantSQL(sql, mVon, mBis, False, Cnf.CID)
        Rdr = Con.ReaderRead(sql)
        If Rdr.Read Then mTotalLogis = Fl.GetDec(0, Rdr)
        Con.ReaderClos(Rdr)


        ' Counts active Base rows dated in the range for the company; here the placeholders are
        ' ordered dates, company id, flag, so the arguments differ in order from the queries
        ' above.
        sql = "SELECT Count(BaseID) AS AnzahlNaechte FROM Base WHERE (Datum Between {@} And {@}) AND CID={$} AND BInaktiv={!} ;"
        sql = Fl.ImplantSQL(sql, mVon, mBis, Cnf.CID, False)
        mNaechteTotal = Con.ExecuteSCInt(sql)
        ' Guards the division, giving an average of zero when there are no nights. Example: logis
        ' 5000 over 50 nights gives 100.
        If mNaechteTotal <> 0 Then
            mSchnittRM = mTotalLogis / mNaechteTotal
        Else
            mSchnittRM = 0
        End If

        ' Thresholds for the ABC classes. Example: mTotal 900 gives A up to 300 and B up to 600.
        AKlasse = mTotal / 3
        BKlasse = (mTotal / 3) * 2

        '*********Umsatz/Gruppierung nach Kurznamen
        sql = "SELECT Reservations.Kurzname, Sum(Gpreis) AS Umsatz, " & _
                "Kunden.Vorname, Kunden.Name1,Kunden.Name2, Kunden.PLZ, Kunden.Ort, Kunden.Strasse, Kunden.Anrede, Kunden.Titel " & _
              "FROM (Reservations LEFT JOIN Kunden ON Reservations.Kurzname = Kunden.Kurzname) INNER JOIN ((Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID) INNER JOIN " & _
              "Buchungen ON Konten.KontoID = Buchungen.KontenID) ON Reservations.ReservNr = Guests.ReservNr " & _
              "WHERE (Buchungen.BuchDatum Between {@} And {@}) AND Buchungen.Storno={!} AND Buchungen.BuchArt=0 AND Reservations.CID={$} AND Reservations.RInaktiv={!} AND GInaktiv={!} " & _
              "GROUP BY Reservations.Kurzname, Kunden.Vorname, Kunden.Name1 , Kunden.Name2, Kunden.PLZ, Kunden.Ort, Kunden.Strasse, Kunden.Anrede, Kunden.Titel " & _
              "ORDER BY Sum(Gpreis) DESC;"
        ' Only customer bookings (BuchArt=0) of active reservations and guests count. The LEFT
        ' JOIN keeps guests without a Kunden row. The descending sort by revenue lets the ABC step
        ' below rank the biggest guests first.
        sql = Fl.ImplantSQL(sql, mVon, mBis, False, Cnf.CID, False, False)
        Rdr = Con.ReaderRead(sql)

        Dim s As String
        Dim betrag As Decimal = 0
        Do While Rdr.Read
            gv = New ClsGastGesamtUmsatz
            gv.Kurzname = Fl.GetString(0, Rdr)
            betrag = Fl.GetDec(1, Rdr)
            gv.UmsatzTotal = betrag
            ' Shares of the overall and logis totals in percent; each is zero when its total is
            ' not positive, which avoids dividing by zero.
            If mTotal > 0 Then gv.AnteilProzentTotal = CType(betrag / mTotal * 100, Single) Else gv.AnteilProzentTotal = 0.0F
            If mTotalLogis > 0 Then gv.AnteilProzentLogis = CType(betrag / mTotalLogis * 100, Single) _
            Else gv.AnteilProzentLogis = 0.0F

            ' Reads the Kunden columns by name from the current row, so they must stay in the
            ' SELECT list.
            gv.Adresse = MachAdresse(Rdr)

            '*********** ABC
            If ABCCounter > BKlasse Then
                gv.ABC = "C"
            ElseIf ABCCounter > AKlasse Then
                gv.ABC = "B"
            Else
                gv.ABC = "A"
            End If
            ' The counter is increased only after the class is set, so a guest's class depends
            ' only on the revenue of guests ranked above it. Example with mTotal 900 and rows of
            ' 400, 300 and 200: the counters 0, 400 and 700 give A, B and C.
            ABCCounter += betrag
            List.Add(gv)
        Loop
        Con.ReaderClos(Rdr)

        '*********Umsatz Logis/Gruppierung nach Kurzname
        sql = "SELECT Reservations.Kurzname, Sum(Gpreis ) AS Betrag " & _
               "FROM (Reservations LEFT JOIN Kunden ON Reservations.Kurzname = Kunden.Kurzname) INNER JOIN ((Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID) INNER JOIN " & _
               "Buchungen ON Konten.KontoID = Buchungen.KontenID) ON Reservations.ReservNr = Guests.ReservNr " & _
               "WHERE (Buchungen.BuchDatum Between {@} And {@}) AND Buchungen.Storno={!} AND " & _
               "Buchungen.BuchArt=0 AND Reservations.CID={$} AND Buchungen.HauptgruppenArt=0 AND Reservations.RInaktiv={!} AND GInaktiv={!} " & _
               "GROUP BY Reservations.Kurzname;"
        ' Logis revenue per Kurzname. Rows are matched to list items by a linear search, and names
        ' not in the list are ignored.
        sql = Fl.ImplantSQL(sql, mVon, mBis, False, Cnf.CID, False, False)
        Rdr = Con.ReaderRead(sql)
        Do While Rdr.Read
            s = Fl.GetString(0, Rdr)
            For Each gv In List
                If gv.Kurzname = s Then
                    gv.UmsatzLogis = Fl.GetDec(1, Rdr)
                    Exit For
                End If
            Next
        Loop
        Con.ReaderClos(Rdr)

        '*********Umsatz Übrige/Gruppierung nach Kurzname
        sql = "SELECT Reservations.Kurzname, Sum(GPreis) AS Betrag " & _
               "FROM (Reservations LEFT JOIN Kunden ON Reservations.Kurzname = Kunden.Kurzname) INNER JOIN ((Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID) INNER JOIN " & _
               "Buchungen ON Konten.KontoID = Buchungen.KontenID) ON Reservations.ReservNr = Guests.ReservNr " & _
               "WHERE (Buchungen.BuchDatum Between {@} And {@}) AND Buchungen.Storno={!} AND " & _
               "Buchungen.BuchArt=0 AND Reservations.CID={$} AND Buchungen.HauptgruppenArt>0 AND Reservations.RInaktiv={!} AND GInaktiv={!} " & _
               "GROUP BY Reservations.Kurzname;"
        ' The same matching, for revenue of main groups with HauptgruppenArt greater than zero.
        sql = Fl.ImplantSQL(sql, mVon, mBis, False, Cnf.CID, False, False)
        Rdr = Con.ReaderRead(sql)
        Do While Rdr.Read
            s = Fl.GetString(0, Rdr)
            For Each gv In List
                If gv.Kurzname = s Then
                    gv.UmsatzSonst = Fl.GetDec(1, Rdr)
                    Exit For
                End If
            Next
        Loop
        Con.ReaderClos(Rdr)

        ' Runs one query per guest for the arrangement component lines booked in the range. When
        ' the component's Hauptgruppen.Bereich is not zero and the booking line is logis
        ' (HauptgruppenArt 0), its amount moves from the guest's logis to the guest's other
        ' revenue and is removed from the overall logis total.
        For Each gv In List
            s = gv.Kurzname
            sql = "SELECT Arrangement.Gpreis AS Betrag, Buchungen.Anzahl, Buchungen.HauptgruppenArt, Hauptgruppen.Bereich " & _
            "FROM (Reservations INNER JOIN ((Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID) INNER JOIN ((Buchungen INNER JOIN " & _
            "Artikel ON Buchungen.Artikel_ID = Artikel.Artikel_ID) INNER JOIN (Arrangement INNER JOIN Artikel AS Artikel_1 ON " & _
            "Arrangement.ZusatzArtikel_ID = Artikel_1.Artikel_ID) ON Artikel.Artikel_ID = " & _
            "Arrangement.Artikel_ID) ON Konten.KontoID = Buchungen.KontenID) ON Reservations.ReservNr = Guests.ReservNr) INNER JOIN Hauptgruppen ON Artikel_1.HauptGruppen_ID = Hauptgruppen.Hauptgruppen_ID " & _
            "WHERE (Buchungen.BuchDatum Between {@} And {@}) AND Buchungen.Storno={!} AND " & _
            "Reservations.CID={$} AND Reservations.Kurzname={$} AND GInaktiv={!} AND Reservations.RInaktiv={!} ;"
            sql = Fl.ImplantSQL(sql, mVon, mBis, False, Cnf.CID, s, False, False)
            Rdr = Con.ReaderRead(sql)

            Dim uml As Decimal = 0

            Do While Rdr.Read
                ' The component amount is its price times the booked quantity, rounded to two
                ' decimals by CommercialRound.
                uml = Fl.CommercialRound(CType(Fl.GetDec(0, Rdr) * Fl.GetSng(1, Rdr), Decimal), 2)
                Dim z As Integer = Fl.GetInt(2, Rdr)
                Dim bereichArt As Integer = Fl.GetInt(3, Rdr)
                If bereichArt <> 0 And z = 0 Then
                    gv.UmsatzSonst += uml
                    gv.UmsatzLogis -= uml
                    ' mSchnittRM and each guest's AnteilProzentLogis were computed earlier and
                    ' keep their values from before this shift.
                    mTotalLogis -= uml
                End If
            Loop
            Con.ReaderClos(Rdr)
        Next

        sql = "SELECT Reservations.Kurzname, Count(Base.BaseID) AS AnzahlNaechte " & _
        "FROM Reservations INNER JOIN (Guests INNER JOIN Base ON Guests.GastID = Base.GastID) ON Reservations.ReservNr = Guests.ReservNr " & _
        "WHERE (Base.Datum Between {@} And {@}) AND Reservations.CID={$} AND GInaktiv={!} AND RInaktiv={!} AND BInaktiv={!} " & _
        "GROUP BY Reservations.Kurzname;"
        ' Night counts per guest; the placeholders are ordered dates, company id, then three
        ' flags.
        sql = Fl.ImplantSQL(sql, mVon, mBis, Cnf.CID, False, False, False)
        Rdr = Con.ReaderRead(sql)
        Do While Rdr.Read
            s = Fl.GetString(0, Rdr)
            For Each gv In List
                If gv.Kurzname = s Then
                    Dim anz As Integer = Fl.GetInt(1, Rdr)
                    ' Per-night figures are set only when the guest has nights; they use
                    ' UmsatzLogis as changed by the arrangement loop.
                    If anz > 0 Then
                        gv.Naechte = anz
                        gv.AnteilLogisJeNacht = gv.UmsatzLogis / anz
                        gv.AnteilTotalJeNacht = gv.UmsatzTotal / anz
                    End If
                    ' AbweichungRM is the guest's logis per night compared with the average, in
                    ' percent. It is 100 when the guest's logis per night is zero and 0 when the
                    ' average is zero. Example: an average of 100 and a guest value of 120 give
                    ' (100-120)/1*-1 = 20, and a guest value of 80 gives -20.
                    If gv.AnteilLogisJeNacht = 0 Then
                        gv.AbweichungRM = 100
                    ElseIf mSchnittRM <> 0 Then
                        gv.AbweichungRM = CType((mSchnittRM - gv.AnteilLogisJeNacht) / (mSchnittRM / 100) * -1, Single)
                    Else
                        gv.AbweichungRM = 0
                    End If
                    Exit For
                End If
            Next
        Loop
        Con.ReaderClos(Rdr)

        '*********Anzahl Personen 
        '***********Gäste(tatsächlich)
        sql = "SELECT Reservations.Kurzname, Sum(Guests.PersonenZahl) AS SummevonPersonenZahl " & _
          "FROM Reservations INNER JOIN Guests ON Reservations.ReservNr = Guests.ReservNr " & _
          "WHERE Guests.GastArt=0 AND (Guests.Anreise Between {@} And {@}) AND Reservations.CID={$} AND GInaktiv={!} AND RInaktiv={!} " & _
          "GROUP BY Reservations.Kurzname;"
        ' Persons of guest records of type 0 arriving in the range; unlike the booking queries,
        ' this date filter is on Anreise.
        sql = Fl.ImplantSQL(sql, mVon, mBis, Cnf.CID, False, False)
        Rdr = Con.ReaderRead(sql)
        Do While Rdr.Read
            s = Fl.GetString(0, Rdr)
            For Each gv In List
                If gv.Kurzname = s Then
                    ' The sum is read as Integer on SQL Server and as Double otherwise, then
                    ' converted.
                    If Con.SQLServer Then
                        gv.AnzahlPersonen = Fl.GetInt(1, Rdr)
                    Else
                        gv.AnzahlPersonen = CType(Fl.GetDbl(1, Rdr), Integer)
                    End If
                    Exit For
                End If
            Next
        Loop
        Con.ReaderClos(Rdr)

        '*********Anzahl Zimmer/Gruppierung nach Kurzname
        sql = "SELECT Reservations.Kurzname, Count(Guests.GastID) AS AnzahlZimmer " & _
              "FROM Reservations LEFT JOIN Guests ON Reservations.ReservNr = Guests.ReservNr " & _
              "WHERE (Guests.Anreise Between {@} And {@}) AND Guests.GastArt=0 AND Reservations.CID={$} AND GInaktiv={!} AND RInaktiv={!} " & _
              "GROUP BY Reservations.Kurzname;"
        ' The room count is the number of matching guest records per Kurzname, with the same
        ' arrival filter.
        sql = Fl.ImplantSQL(sql, mVon, mBis, Cnf.CID, False, False)
        Rdr = Con.ReaderRead(sql)
        Do While Rdr.Read
            s = Fl.GetString(0, Rdr)
            For Each gv In List
                If gv.Kurzname = s Then
                    gv.AnzahlZimmer = Fl.GetInt(1, Rdr)
                    Exit For
                End If
            Next
        Loop
        Con.ReaderClos(Rdr)

    End Sub

    ''' <summary>
    ''' Joins salutation, title, first name, both names, street, postal code and place, each trimmed
    ''' and followed by one space, and skips empty parts. The result ends with a space when any part
    ''' is present and is empty otherwise. The current row must contain these columns by name.
    ''' </summary>
    Private Function MachAdresse(ByVal rdr As OleDb.OleDbDataReader) As String
        Dim sb As New Text.StringBuilder(200)

        Dim s As String = ""
        s = Fl.GetString("Anrede", rdr)
        If Not Fl.IsLeerStr(s) Then sb.Append(s.Trim & " ")

        s = Fl.GetString("Titel", rdr)
        If Not Fl.IsLeerStr(s) Then sb.Append(s.Trim & " ")

        s = Fl.GetString("Vorname", rdr)
        If Not Fl.IsLeerStr(s) Then sb.Append(s.Trim & " ")

        s = Fl.GetString("Name1", rdr)
        If Not Fl.IsLeerStr(s) Then sb.Append(s.Trim & " ")

        s = Fl.GetString("Name2", rdr)
        If Not Fl.IsLeerStr(s) Then sb.Append(s.Trim & " ")

        s = Fl.GetString("Strasse", rdr)
        If Not Fl.IsLeerStr(s) Then
            ' A street written over several lines is joined into one: carriage returns become
            ' spaces and line feeds are dropped, so each CR LF gives one space.
            Dim x As String = s.Replace(ChrW(13), " "c)
            x = x.Replace(vbLf, "")
            sb.Append(x.Trim & " ")
        End If

        s = Fl.GetString("PLZ", rdr)
        If Not Fl.IsLeerStr(s) Then sb.Append(s.Trim & " ")


        s = Fl.GetString("Ort", rdr)
        If Not Fl.IsLeerStr(s) Then sb.Append(s.Trim & " ")


        Return sb.ToString
    End Function


End Class
