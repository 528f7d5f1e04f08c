''' <summary>
''' Chooses a free room for a stay by building a day-by-day guest count for each room from Rooms and
''' Base, then preferring rooms whose neighbouring days are occupied. Every search function sets the
''' shared fields Von and AnzTag and fills a query. It then calls Autozimmer to turn the rows into
''' ZimmerTage entries in ar, and SucheZimmer to pick one and store it in GefundenesZimmer and
''' GefundeneKategorie. The overloads differ only in their room filter: waiting rooms or normal
''' rooms, by category or bed count, excluding a room list or one guest's bookings. All of this is
''' instance state, so the properties describe the last search only.
''' </summary>
Class ClsAutoZimmer
    ''' <summary>
    ''' Candidate rooms collected by Autozimmer; SucheZimmer scans them in the order they were
    ''' added, which follows the query's sort by category, priority and room.
    ''' </summary>
    Private ar As ArrayList
    ''' <summary>
    ''' Entry for the room currently being read; SucheZimmer also uses it as its loop variable.
    ''' </summary>
    Private ZT As ZimmerTage
    ''' <summary>
    ''' Days from Von to departure; ZimTage holds AnzTag + 1 slots, slot 0 being the day before
    ''' arrival and slot AnzTag the departure day.
    ''' </summary>
    Private AnzTag As Integer

    ''' <summary>
    ''' ZimTage(i) sums the guest counts for day Von + i. Because it is an array, a boxed copy added
    ''' to ar shares it with ZT, so counts added after the copy was stored still show in ar.
    ''' </summary>
    Private Structure ZimmerTage
        Dim Zimmer As String
        Dim Kategorie As String
        Dim ZimTage As Integer()
    End Structure
    ''' <summary>
    ''' Day before arrival, the zero point for ZimTage indexes.
    ''' </summary>
    Private Von As Date
    ''' <summary>
    ''' When True, Autozimmer adds a room to ar only once every night of the stay is free; when
    ''' False, one free night is enough.
    ''' </summary>
    Private mNurDurchgehendFreie As Boolean = False

    ''' <summary>
    ''' Autozimmersuche nur nach durchgehend freien Zimmern
    ''' </summary>
    Friend Property NurDurchgehendFrei() As Boolean
        Get
            Return mNurDurchgehendFreie
        End Get
        Set(ByVal value As Boolean)
            mNurDurchgehendFreie = value
        End Set
    End Property

    Private mGefundeneKategorie As String = "" 'Speicher für die gefundene Kategorie

    Friend ReadOnly Property GefundeneKategorie() As String
        Get
            Return mGefundeneKategorie
        End Get
    End Property
    Private mGefundenesZimmer As String = "" 'Speicher Zimmer des letzten Aufrufs

    Friend ReadOnly Property GefundenesZimmer() As String
        Get
            Return mGefundenesZimmer
        End Get
    End Property
    ''' <summary>
    ''' Searches waiting rooms (WarteZimmer filled with 1) of the given category, skipping the IDs
    ''' in Zimmerliste. If none fits, the ID comes from Blog.Zimmer.GetNewWaitRoom, and
    ''' GefundenesZimmer and GefundeneKategorie stay empty. Zimmerliste is pasted into NOT IN(...)
    ''' as is, so it must be a non-empty, comma-separated list written as SQL values.
    ''' </summary>
    Friend Function GetAutoWartezimmer(ByVal Kategorie As String, ByVal Anreise As Date, ByVal Abreise As Date, ByVal Zimmerliste As String) As String
        Dim SQL As String
        Dim AbreiseDatum As Date = Abreise
        ' Category IDs are matched with Cnf.CID put in front of the category name.
        Dim Katcode As String = Cnf.CID & Kategorie
        Dim Zimmer As String = ""
        ' Von is one day before arrival so slot 0 shows whether the room is occupied the day
        ' before. Arrival 10th and departure 13th give Von = 9th and AnzTag = 4: slots 0..4 cover
        ' the 9th to the 13th, and the nights 10th-12th fall in slots 1..3.
        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = DateDiff(DateInterval.Day, Von, AbreiseDatum)

        ' The first SELECT lists each matching room once with date MinTest and 0 guests, so rooms
        ' without any booking still appear. The second counts Base rows per room and day from Von
        ' to departure. The ORDER BY keeps each room's rows together, which Autozimmer depends on.
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " & _
                "FROM Rooms z WHERE WarteZimmer = {!} AND Categorys_ID = {$} AND CID = {$} " & _
                "AND (Z.Rooms_ID NOT IN(" & Zimmerliste & ")) " & _
                "UNION " & _
                "SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " & _
                "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " & _
                "WHERE (Z.WarteZimmer = {!}) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Categorys_ID = {$}) " & _
                "AND B.CID = {$} AND BInaktiv={!} " & _
                "AND (Z.Rooms_ID NOT IN(" & Zimmerliste & ")) " & _
                " GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum " & _
                "ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"
        ' The arguments fill the placeholders one by one in the order they appear in the text, so
        ' a new placeholder needs its value inserted at the same position.
        SQL = Fl.ImplantSQL(SQL, MinTest, 1, Katcode, Cnf.CID, 1, Von, AbreiseDatum, Katcode, Cnf.CID, False)
        Autozimmer(SQL)
        Zimmer = SucheZimmer()
        ' An empty result from SucheZimmer means no waiting room fits.
        If Zimmer.Length = 0 Then
            Zimmer = Blog.Zimmer.GetNewWaitRoom(Kategorie) 'ZimmerID warteliste holen
        End If
        Return Zimmer
    End Function

    ''' <summary>
    ''' Same waiting-room search as above, without an excluded room list.
    ''' </summary>
    Friend Function GetAutoWartezimmer(ByVal Kategorie As String, ByVal Anreise As Date, ByVal Abreise As Date) As String
        Dim SQL As String
        Dim AbreiseDatum As Date = Abreise
        Dim Katcode As String = Cnf.CID & Kategorie
        Dim Zimmer As String = ""
        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = DateDiff(DateInterval.Day, Von, AbreiseDatum)

        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " & _
                "FROM Rooms z WHERE WarteZimmer = {!} AND Categorys_ID = {$} AND CID = {$} " & _
                "UNION " & _
                "SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " & _
                "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " & _
                "WHERE (Z.WarteZimmer = {!}) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Categorys_ID = {$}) " & _
                "AND B.CID = {$} AND BInaktiv={!} " & _
                " GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum " & _
                "ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"
        SQL = Fl.ImplantSQL(SQL, MinTest, 1, Katcode, Cnf.CID, 1, Von, AbreiseDatum, Katcode, Cnf.CID, False)
        Autozimmer(SQL)
        Zimmer = SucheZimmer()
        If Zimmer.Length = 0 Then
            Zimmer = Blog.Zimmer.GetNewWaitRoom(Kategorie) 'ZimmerID warteliste holen
        End If
        Return Zimmer
    End Function

    'holt das Minimaldatum, von dem an Base gezählt wird
    Private MinTest As Date = DateAdd(DateInterval.Day, 1, MinDatum)

    ''' <summary>
    ''' Overloads are told apart by parameter types: a String argument is an exclusion list and an
    ''' Integer one a guest ID. BelegungGrGleich asks for at least that many beds. Only rooms that
    ''' are not waiting rooms and whose VerfuegbarAB is empty or not after arrival qualify.
    ''' </summary>
    Friend Function GetAutozimmer(ByVal Anreise As Date, ByVal Abreise As Date, ByVal Zimmerliste As String, ByVal BelegungGrGleich As Integer) As String
        ' Matches normal rooms of any category with at least BelegungGrGleich beds; the category
        ' of the chosen room is reported through GefundeneKategorie.
        Dim SQL As String
        Dim AbreiseDatum As Date = Abreise
        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = DateDiff(DateInterval.Day, Von, AbreiseDatum)
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " & _
               "FROM Rooms z WHERE WarteZimmer = 0 AND (VerfuegbarAB <= {@} OR VerfuegbarAb IS NULL) AND Betten >= {#} AND CID = {$} " & _
               "AND (Z.Rooms_ID NOT IN(" & Zimmerliste & ")) " & _
               "UNION " & _
               "SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " & _
               "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " & _
               "WHERE (Z.WarteZimmer = 0) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Betten >= {#}) AND B.CID = {$} " & _
               "AND BInaktiv={!}  AND (Z.Rooms_ID NOT IN(" & Zimmerliste & ")) " & _
               "GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum " & _
               "ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"
        ' Anreise fills the VerfuegbarAB test, and BelegungGrGleich and Cnf.CID appear twice
        ' because each half of the UNION has its own placeholders.
        SQL = Fl.ImplantSQL(SQL, MinTest, Anreise, BelegungGrGleich, Cnf.CID, Von, AbreiseDatum, BelegungGrGleich, Cnf.CID, False)
        Autozimmer(SQL)
        Return SucheZimmer()
    End Function

    ''' <summary>
    ''' Instead of excluding rooms, drops one guest's Base rows from the counts, so that guest's own
    ''' bookings do not mark days as occupied.
    ''' </summary>
    Friend Function GetAutozimmer(ByVal Anreise As Date, ByVal Abreise As Date, ByVal GastID As Integer, ByVal BelegungGrGleich As Integer) As String
        Dim SQL As String
        Dim AbreiseDatum As Date = Abreise
        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = DateDiff(DateInterval.Day, Von, AbreiseDatum)
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " & _
               "FROM Rooms z WHERE WarteZimmer = 0 AND (VerfuegbarAB <= {@} OR VerfuegbarAb IS NULL) AND Betten >= {#} AND CID = {$} " & _
               "UNION " & _
               "SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " & _
               "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " & _
               "WHERE (Z.WarteZimmer = 0) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Betten >= {#}) AND B.GastID <>{#} AND B.CID = {$} " & _
               "AND BInaktiv={!}  " & _
               "GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum " & _
               "ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"
        SQL = Fl.ImplantSQL(SQL, MinTest, Anreise, BelegungGrGleich, Cnf.CID, Von, AbreiseDatum, BelegungGrGleich, GastID, Cnf.CID, False)
        Autozimmer(SQL)
        Return SucheZimmer()
    End Function

    ''' <summary>
    ''' Like the GastID overload above, but the room must have exactly Belegung beds rather than at
    ''' least that many.
    ''' </summary>
    Friend Function GetAutozimmer(ByVal Belegung As Integer, ByVal Anreise As Date, ByVal Abreise As Date, ByVal GastID As Integer) As String
        Dim SQL As String
        Dim AbreiseDatum As Date = Abreise
        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = DateDiff(DateInterval.Day, Von, AbreiseDatum)
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " & _
               "FROM Rooms z WHERE WarteZimmer = 0 AND (VerfuegbarAB <= {@} OR VerfuegbarAb IS NULL) AND Betten = {#} AND CID = {$} " & _
               "UNION " & _
               "SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " & _
               "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " & _
               "WHERE (Z.WarteZimmer = 0) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Betten = {#}) AND B.GastID <>{#} AND B.CID = {$} " & _
               "AND BInaktiv={!} " & _
               "GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum " & _
               "ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"
        SQL = Fl.ImplantSQL(SQL, MinTest, Anreise, Belegung, Cnf.CID, Von, AbreiseDatum, Belegung, GastID, Cnf.CID, False)
        Autozimmer(SQL)
        Return SucheZimmer()
    End Function

    ''' <summary>
    ''' Exact bed count with an excluded room list; Zimmerliste must be a non-empty, SQL-ready list
    ''' as in GetAutoWartezimmer.
    ''' </summary>
    Friend Function GetAutozimmer(ByVal Belegung As Integer, ByVal Anreise As Date, ByVal Abreise As Date, ByVal Zimmerliste As String) As String
        Dim SQL As String
        Dim AbreiseDatum As Date = Abreise
        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = DateDiff(DateInterval.Day, Von, AbreiseDatum)
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " & _
               "FROM Rooms z WHERE WarteZimmer = 0 AND (VerfuegbarAB <= {@} OR VerfuegbarAb IS NULL) AND Betten = {#} AND CID = {$}  " & _
               "AND (Z.Rooms_ID NOT IN(" & Zimmerliste & ")) " & _
               "UNION " & _
               "SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " & _
               "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " & _
               "WHERE (Z.WarteZimmer = 0) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Betten = {#}) AND B.CID = {$} " & _
               "AND BInaktiv={!}  AND (Z.Rooms_ID NOT IN(" & Zimmerliste & ")) " & _
               "GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum " & _
               "ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"
        SQL = Fl.ImplantSQL(SQL, MinTest, Anreise, Belegung, Cnf.CID, Von, AbreiseDatum, Belegung, Cnf.CID, False)
        Autozimmer(SQL)
        Return SucheZimmer()
    End Function

    ''' <summary>
    ''' Normal rooms of one category, ignoring the given guest's bookings; the category is matched
    ''' with the Cnf.CID prefix as in GetAutoWartezimmer.
    ''' </summary>
    Friend Function GetAutozimmer(ByVal Kategorie As String, ByVal Anreise As Date, ByVal Abreise As Date, ByVal GastID As Integer) As String
        Dim SQL As String
        Dim AbreiseDatum As Date = Abreise
        Dim Katcode As String = Cnf.CID & Kategorie
        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = DateDiff(DateInterval.Day, Von, AbreiseDatum)
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " & _
               "FROM Rooms z WHERE WarteZimmer = 0 AND (VerfuegbarAB <= {@} OR VerfuegbarAb IS NULL) AND Categorys_ID = {$} AND CID = {$} " & _
               "UNION " & _
               "SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " & _
               "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " & _
               "WHERE (Z.WarteZimmer = 0) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Categorys_ID = {$}) AND B.GastID <>{#} AND B.CID = {$} " & _
               "AND BInaktiv={!} " & _
               "GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum " & _
               "ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"
        SQL = Fl.ImplantSQL(SQL, MinTest, Anreise, Katcode, Cnf.CID, Von, AbreiseDatum, Katcode, GastID, Cnf.CID, False)
        Autozimmer(SQL)
        Return SucheZimmer()
    End Function

    ''' <summary>
    ''' Normal rooms of one category, skipping the rooms in Zimmerliste.
    ''' </summary>
    Friend Function GetAutozimmer(ByVal Kategorie As String, ByVal Anreise As Date, ByVal Abreise As Date, ByVal Zimmerliste As String) As String
        Dim SQL As String
        Dim AbreiseDatum As Date = Abreise
        Dim Katcode As String = Cnf.CID & Kategorie
        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = DateDiff(DateInterval.Day, Von, AbreiseDatum)
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " & _
               "FROM Rooms z WHERE WarteZimmer = 0 AND (VerfuegbarAB <= {@} OR VerfuegbarAb IS NULL) AND Categorys_ID = {$} AND CID = {$} " & _
               "AND (Z.Rooms_ID NOT IN(" & Zimmerliste & ")) " & _
               "UNION " & _
               "SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " & _
               "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " & _
               "WHERE (Z.WarteZimmer = 0) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Categorys_ID = {$}) " & _
               "AND (B.CID = {$}) AND BInaktiv={!} AND (Z.Rooms_ID NOT IN(" & Zimmerliste & ")) " & _
               "GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum " & _
               "ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"
        SQL = Fl.ImplantSQL(SQL, MinTest, Anreise, Katcode, Cnf.CID, Von, AbreiseDatum, Katcode, Cnf.CID, False)
        Autozimmer(SQL)
        Return SucheZimmer()
    End Function

    ''' <summary>
    ''' Builds one ZimmerTage per room and adds each row's guest count to the slot for its date.
    ''' After every row it decides whether to add the current entry to ar, so one room can be added
    ''' several times. All such entries share one ZimTage array and look alike to SucheZimmer.
    ''' </summary>
    Private Sub Autozimmer(ByVal SQL As String)
        Dim Rdr As OleDb.OleDbDataReader
        Dim Pos As Integer
        Dim z As String
        Dim Zim As String = ""
        Rdr = Con.ReaderRead(SQL)
        ' ar is replaced on every search, so entries from an earlier call never mix in.
        ar = New ArrayList
        While Rdr.Read()
            z = Fl.GetString(1, Rdr)
            ' A new entry starts whenever Rooms_ID changes, so this relies on the ORDER BY keeping
            ' a room's rows adjacent; otherwise one room would be split into several entries.
            If Zim <> z Then
                ZT = New ZimmerTage
                ' ReDim with AnzTag gives AnzTag + 1 slots, all starting at 0.
                ReDim ZT.ZimTage(AnzTag)
                ZT.Zimmer = z
                ' Drops the first two characters of Categorys_ID before storing the category.
                ZT.Kategorie = Fl.GetString(2, Rdr).Substring(2)
                Zim = z
            End If
            Dim Datum As Date = Fl.GetDate(3, Rdr)
            ' Rows dated MinTest (MinDatum plus one day) come from the first SELECT and carry no
            ' guests; skipping them leaves a room without bookings with every slot at 0.
            If Datum > MinTest Then
                ' A date before Von would give a negative index and is ignored; the query already
                ' limits dates to the range Von to departure.
                Pos = DateDiff(DateInterval.Day, Von, Datum)
                If Pos > -1 Then ZT.ZimTage(Pos) += Fl.GetInt(4, Rdr)
            End If
            Dim jj As Integer = 0
            ' Only slots 1 to AnzTag - 1, the nights of the stay, are tested here. If arrival
            ' equals departure, AnzTag is 1 and the loop does not run, so the room is added only
            ' when NurDurchgehendFrei is True, where jj = 0 equals AnzTag - 1.
            For i = 1 To AnzTag - 1 Step 1
                If ZT.ZimTage(i) = 0 Then
                    If mNurDurchgehendFreie = False Then
                        ar.Add(ZT)
                        Exit For
                    End If
                    jj += 1
                End If
            Next
            ' jj counts free nights, and all AnzTag - 1 must be free, e.g. 3 for a stay from the
            ' 10th to the 13th.
            If mNurDurchgehendFreie = True AndAlso jj = AnzTag - 1 Then
                ar.Add(ZT)
            End If
        End While
        Con.ReaderClos(Rdr)
    End Sub

    ''' <summary>
    ''' Takes the first entry in ar whose nights (slots 1 to AnzTag - 1) all have zero guests,
    ''' trying four passes in order of preference. It wants a room occupied on both the day before
    ''' arrival and the departure day, then only the day before, then only the departure day, then
    ''' any. With AnzTag 4, a room with slots 2,0,0,0,1 wins over 0,0,0,0,0 even if the latter comes
    ''' earlier.
    ''' </summary>
    Private Function SucheZimmer() As String
        Dim Ok As Boolean = False
        ' Results of a previous call are cleared first, so if nothing is found both properties end
        ' up empty.
        mGefundenesZimmer = ""
        mGefundeneKategorie = ""
        ' For Each assigns into the class field ZT, so after this function ZT holds the last entry
        ' scanned.
        For Each ZT In ar     'erst Zimmer suchen, die den Zeitraum zu At und Ab abdecken
            If ZT.ZimTage(0) > 0 And ZT.ZimTage(AnzTag) > 0 Then
                Ok = True
                For i = 1 To AnzTag - 1 Step 1
                    If ZT.ZimTage(i) > 0 Then
                        Ok = False
                        Exit For
                    End If
                Next
                If Ok = True Then
                    mGefundenesZimmer = ZT.Zimmer
                    mGefundeneKategorie = ZT.Kategorie
                    Ok = True
                    Exit For
                End If
            End If
        Next
        ' Second pass: only the day before arrival has to be occupied.
        If Ok = False Then   'nur bis Abreise
            For Each ZT In ar
                If ZT.ZimTage(0) > 0 Then
                    Ok = True
                    For i = 1 To AnzTag - 1 Step 1
                        If ZT.ZimTage(i) > 0 Then
                            Ok = False
                            Exit For
                        End If
                    Next
                    If Ok = True Then
                        mGefundenesZimmer = ZT.Zimmer
                        mGefundeneKategorie = ZT.Kategorie
                        Ok = True
                        Exit For
                    End If
                End If
            Next
        End If
        ' Third pass: only the departure day has to be occupied.
        If Ok = False Then   'nur ab Anreise
            For Each ZT In ar
                If ZT.ZimTage(AnzTag) > 0 Then
                    Ok = True
                    For i = 1 To AnzTag - 1 Step 1
                        If ZT.ZimTage(i) > 0 Then
                            Ok = False
                            Exit For
                        End If
                    Next
                    If Ok = True Then
                        mGefundenesZimmer = ZT.Zimmer
                        mGefundeneKategorie = ZT.Kategorie
                        Ok = True
                        Exit For
                    End If
                End If
            Next
        End If
        ' Last pass: any room with free nights, whatever its neighbouring days.
        If Ok = False Then   'nur Stay-over
            For Each ZT In ar
                Ok = True
                For i = 1 To AnzTag - 1 Step 1
                    If ZT.ZimTage(i) > 0 Then
                        Ok = False
                        Exit For
                    End If
                Next
                If Ok = True Then
                    mGefundenesZimmer = ZT.Zimmer
                    mGefundeneKategorie = ZT.Kategorie
                    Ok = True
                    Exit For
                End If
            Next
        End If
        ' The returned ID drops the first two characters of Rooms_ID, while GefundenesZimmer keeps
        ' the full value; a value of two characters or fewer counts as not found and clears both
        ' properties.
        If mGefundenesZimmer.Length > 2 Then
            Return mGefundenesZimmer.Substring(2)
        Else
            mGefundenesZimmer = ""
            mGefundeneKategorie = ""
            Return ""
        End If
    End Function
End Class
