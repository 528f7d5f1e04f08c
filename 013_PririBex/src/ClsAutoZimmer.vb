''' <summary>
''' Picks a room for a stay by loading, per room, the number of bookings on each day from the day
''' before arrival through the departure day, then ranking the rooms that are free on the stay days.
''' Each public Get method builds its own two-part UNION query: one dummy row per matching room so
''' that unbooked rooms still appear, plus booking counts per room and date. It fills the
''' placeholders through ImplantSQL and then calls Autozimmer and SucheZimmer, which share Von,
''' AnzTag and ar and must run in that order. SucheZimmer prefers a room booked on both neighbouring
''' days, then one booked the day before, then the day after, then any free room, taking the first
''' hit in query order. The waiting-room variant creates a new waiting room when none is free.
''' </summary>
Friend Class ClsAutoZimmer

    ''' <summary>
    ''' Candidate rooms collected by Autozimmer for the latest query, stored as boxed ZimmerTage
    ''' values; SucheZimmer scans them in insertion order, which follows the query's ORDER BY
    ''' category, priority, room.
    ''' </summary>
    Private ar As ArrayList

    ' Baut eine Liste freier Zimmer auf, schreibt die für den gewünschten Anreise-Abreisezeitraum verfügbaren Zimmer
    ' in die Arraylist und sucht darin das 'beste' freie Zimmer, unbelegt für den gewünschten Zeitraum und unbelegt davor
    ' und unbelegt danach. Wenn Zimmer mit paralleler Vor- Nachbelegung im Hotel vorhanden sind, wird irgendein paralleles
    ' davorbelegtes Zimmer gefunden, irgendein unbelegtes zuerst gefunden.
    '---------------------------------------------------------------------------------

    Private ZT As ZimmerTage
    ''' <summary>
    ''' One room's day grid: ZimTage(k) counts the bookings on Von plus k days, so index 0 is the
    ''' day before arrival, 1 to AnzTag-1 run from arrival through the last night, and AnzTag is the
    ''' departure day. Zimmer keeps the stored room ID with its prefix, while Kategorie has its
    ''' first two characters removed.
    ''' </summary>
    Private Structure ZimmerTage
        Dim Zimmer As String
        Dim Kategorie As String
        Dim ZimTage() As Integer
    End Structure

    ''' <summary>
    ''' Days from Von to the departure date; for example, arrival on the 10th and departure on the
    ''' 13th give Von on the 9th and AnzTag 4, so ZimTage has indices 0 to 4.
    ''' </summary>
    Private AnzTag As Integer
    ''' <summary>
    ''' Day before arrival, set by each Get method before Autozimmer runs; all day indices are
    ''' counted from it.
    ''' </summary>
    Private Von As Date
    ''' <summary>
    ''' When True, Autozimmer keeps only rooms that are free on every stay day; when False, one free
    ''' stay day is enough to enter the candidate list.
    ''' </summary>
    Private mNurDurchgehendFreie As Boolean = False
    Private mGefundeneKategorie As String = ""
    Private mGefundenesZimmer As String = ""
    ''' <summary>
    ''' Dummy date one day after MinDatum: the first SELECT part tags its no-booking rows with it,
    ''' and Autozimmer ignores rows whose date is not later, so those rows only register the room.
    ''' </summary>
    Private MinTest As Date = DateAdd(DateInterval.Day, 1.0, StartModulNordanex.MinDatum)

    ''' <summary>
    ''' Must be set before a Get method is called, since Autozimmer reads it while building the
    ''' candidate list.
    ''' </summary>
    Friend Property NurDurchgehendFrei() As Boolean
        Get
            Return mNurDurchgehendFreie
        End Get
        Set(ByVal Value As Boolean)
            mNurDurchgehendFreie = Value
        End Set
    End Property

    ''' <summary>
    ''' Category of the last SucheZimmer hit, already without its first two characters; empty when
    ''' nothing was found.
    ''' </summary>
    Friend ReadOnly Property GefundeneKategorie() As String
        Get
            Return mGefundeneKategorie
        End Get
    End Property

    ''' <summary>
    ''' Full stored room ID of the last SucheZimmer hit, while the Get methods return it without its
    ''' first two characters; creating a new waiting room does not set it.
    ''' </summary>
    Friend ReadOnly Property GefundenesZimmer() As String
        Get
            Return mGefundenesZimmer
        End Get
    End Property

    'Suche leeres Wartezimmer für Kategorie. Wird kein leeres gefunden, wird ein neues Wartezimmer angelegt.
    Friend Function GetAutoWartezimmer(ByVal Kategorie As String, ByVal Anreise As Date, ByVal Abreise As Date) As String
        Dim AbreiseDat As Date = Abreise
        ' Stored category IDs carry the CID in front, so the query compares against CID plus the
        ' given name.
        Dim Kat As String = StartModulNordanex.pp.CID & Kategorie
        Dim SQL As String
        Dim ZidZimmer As String = ""

        '-1 um auch An- bzw Abfahrtstag zu checken
        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = CInt(DateDiff(DateInterval.Day, Von, AbreiseDat))

        ' Restricted to waiting rooms of this one category; both {!} markers receive 1.
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " & _
        "FROM Rooms z WHERE WarteZimmer = {!} AND Categorys_ID = {$} AND CID = {$} " & _
        "UNION SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " & _
        "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " & _
        "WHERE (Z.WarteZimmer = {!}) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Categorys_ID = {$}) AND B.CID = {$} " & _
        "GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"

        ' Arguments fill the placeholders one by one in order of appearance: MinTest, 1, Kat and
        ' CID for the first part, then 1, Von, departure, Kat and CID for the second.
        SQL = StartModulNordanex.pp.ConDB.ImplantSQL(SQL, MinTest, 1, Kat, StartModulNordanex.pp.CID, 1, Von, AbreiseDat, Kat, StartModulNordanex.pp.CID)
        Autozimmer(SQL)
        ZidZimmer = SucheZimmer()
        ' An empty result means no existing waiting room of the category is free on the stay days,
        ' so a new one is created and its ID returned.
        If ZidZimmer.Length = 0 Then ZidZimmer = GetNewWaitRoom(Kategorie)
        Return ZidZimmer
    End Function

    ' Holt keiner bedeutet Prio, zuerst Zimmer mit grössten Prioritäten
    Friend Function GetAutozimmer(ByVal Anreise As Date, ByVal Abreise As Date, ByVal Zimmerliste As String, ByVal BelegungGrGleich As Integer) As String
        Dim AbreiseDat As Date = Abreise
        Dim SQL As String

        ' -1 um auch An- Bzw. Abfahrtstag zu checken
        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = CInt(DateDiff(DateInterval.Day, Von, AbreiseDat))

        ' Rooms in Zimmerliste are excluded in both parts; the list is pasted in verbatim, so it
        ' must already be a non-empty SQL value list matching Rooms_ID.
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " & _
        "FROM Rooms z WHERE WarteZimmer = 0 AND (VerfuegbarAB <= {@} OR VerfuegbarAb IS NULL) AND Betten >= {#} AND CID = {$} " & _
        "AND (Z.Rooms_ID NOT IN(" & Zimmerliste & ")) " & _
        "UNION SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " & _
        "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " & _
        "WHERE (Z.WarteZimmer = 0) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Betten >= {#}) AND B.CID = {$} " & _
         "AND (Z.Rooms_ID NOT IN(" & Zimmerliste & ")) " & _
        "GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"

        ' Only the first part filters on VerfuegbarAB against the arrival date; BelegungGrGleich
        ' sets the minimum Betten in both parts.
        SQL = StartModulNordanex.pp.ConDB.ImplantSQL(SQL, MinTest, Anreise, BelegungGrGleich, StartModulNordanex.pp.CID, Von, AbreiseDat, BelegungGrGleich, StartModulNordanex.pp.CID)
        Autozimmer(SQL)
        Return SucheZimmer()
    End Function

    ' Holt keiner bedeutet Prio, zuerst Zimmer mit grössten Prioritäten
    Friend Function GetAutozimmer(ByVal Anreise As Date, ByVal Abreise As Date, ByVal GastID As Integer, ByVal BelegungGrGleich As Integer) As String
        Dim AbreiseDat As Date = Abreise
        Dim SQL As String

        ' -1 um auch An- Bzw. Abfahrtstag zu checken
        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = CInt(DateDiff(DateInterval.Day, Von, AbreiseDat))

        ' Bookings of GastID are left out of the counts, so that guest's own stay does not make a
        ' room look occupied.
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " & _
        "FROM Rooms z WHERE WarteZimmer = 0 AND (VerfuegbarAB <= {@} OR VerfuegbarAb IS NULL) AND Betten >= {#} AND CID = {$} " & _
        "UNION SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " & _
        "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " & _
        "WHERE (Z.WarteZimmer = 0) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Betten >= {#}) AND B.GastID <>{#} AND B.CID = {$} " & _
        "GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"

        SQL = StartModulNordanex.pp.ConDB.ImplantSQL(SQL, MinTest, Anreise, BelegungGrGleich, StartModulNordanex.pp.CID, Von, AbreiseDat, BelegungGrGleich, GastID, StartModulNordanex.pp.CID)
        Autozimmer(SQL)
        Return SucheZimmer()
    End Function

    Friend Function GetAutozimmer(ByVal Belegung As Integer, ByVal Anreise As Date, ByVal Abreise As Date, ByVal GastID As Integer) As String
        Dim AbreiseDat As Date = Abreise
        Dim SQL As String

        ' -1 um auch An- Bzw. Abfahrtstag zu checken
        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = CInt(DateDiff(DateInterval.Day, Von, AbreiseDat))

        ' Same search as the GastID overload above, but a room must have exactly Belegung beds
        ' rather than at least that many.
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " & _
        "FROM Rooms z WHERE WarteZimmer = 0 AND (VerfuegbarAB <= {@} OR VerfuegbarAb IS NULL) AND Betten = {#} AND CID = {$} " & _
        "UNION SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " & _
        "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " & _
        "WHERE (Z.WarteZimmer = 0) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Betten = {#}) AND B.GastID <>{#} AND B.CID = {$} " & _
        "GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"

        SQL = StartModulNordanex.pp.ConDB.ImplantSQL(SQL, MinTest, Anreise, Belegung, StartModulNordanex.pp.CID, Von, AbreiseDat, Belegung, GastID, StartModulNordanex.pp.CID)
        Autozimmer(SQL)
        Return SucheZimmer()
    End Function

    Friend Function GetAutozimmer(ByVal Kategorie As String, ByVal Anreise As Date, ByVal Abreise As Date, ByVal GastID As Integer) As String
        Dim AbreiseDat As Date = Abreise
        Dim Kat As String = StartModulNordanex.pp.CID & Kategorie
        Dim SQL As String

        ' -1 um auch An- Bzw. Abfahrtstag zu checken
        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = CInt(DateDiff(DateInterval.Day, Von, AbreiseDat))

        ' Limits the search to one category, compared as CID plus name, while still ignoring
        ' GastID's own bookings.
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " & _
        "FROM Rooms z WHERE WarteZimmer = 0 AND (VerfuegbarAB <= {@} OR VerfuegbarAb IS NULL) AND Categorys_ID = {$} AND CID = {$} " & _
        "UNION SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " & _
        "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " & _
        "WHERE (Z.WarteZimmer = 0) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Categorys_ID = {$}) AND B.GastID <>{#} AND B.CID = {$} " & _
        "GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"

        SQL = StartModulNordanex.pp.ConDB.ImplantSQL(SQL, MinTest, Anreise, Kat, StartModulNordanex.pp.CID, Von, AbreiseDat, Kat, GastID, StartModulNordanex.pp.CID)
        Autozimmer(SQL)
        Return SucheZimmer()
    End Function

    ' Holt keiner bedeutet Prio, zuerst Zimmer mit grössten Prioritäten
    Private Sub Autozimmer(ByVal SQL As String)
        ' Rows arrive grouped by room because of the ORDER BY; a new ZimmerTage with a zeroed grid
        ' of AnzTag+1 entries starts whenever the room ID changes.
        Dim Datum As Date, i As Integer, z As Integer, Zimmer As String
        Dim Rdr As OleDb.OleDbDataReader, letztesZimmer As String = ""
        Rdr = StartModulNordanex.pp.ConDB.ReaderRead(SQL)
        ar = New ArrayList
        Do While Rdr.Read
            Zimmer = StartModulNordanex.pp.ConDB.GetString(1, Rdr)
            If letztesZimmer <> Zimmer Then
                ZT = New ZimmerTage
                ReDim ZT.ZimTage(AnzTag)
                ZT.Zimmer = Zimmer
                ' Drops the first two characters of the stored category ID, the prefix the queries
                ' compare against.
                ZT.Kategorie = StartModulNordanex.pp.ConDB.GetString(2, Rdr).Substring(2)
                letztesZimmer = Zimmer
            End If
            Datum = StartModulNordanex.pp.ConDB.GetDate(3, Rdr)
            ' Dummy rows carry MinTest and are skipped here; a booking row adds its guest count at
            ' its day index, e.g. the 11th with Von on the 9th lands in index 2.
            If Datum > MinTest Then
                i = CInt(DateDiff(DateInterval.Day, Von, Datum))
                If i > -1 Then ZT.ZimTage(i) += StartModulNordanex.pp.ConDB.GetInt(4, Rdr)
            End If
            ' Only days 1 to AnzTag-1 decide entry, while days 0 and AnzTag are left for
            ' SucheZimmer's ranking. Each Add boxes a copy of ZT, but the copy shares the ZimTage
            ' array, so counts from later rows of the same room still show in the listed entry.
            Dim Frei As Integer = 0
            For z = 1 To AnzTag - 1 ' Belegte Zimmer nicht in ArrayList aufnehmen
                If ZT.ZimTage(z) = 0 Then
                    If Not mNurDurchgehendFreie Then
                        ar.Add(ZT)
                        Exit For
                    Else : Frei += 1
                    End If
                End If
            Next z
            ' With AnzTag 4, a room needs all 3 stay days at zero for Frei to reach 3.
            If mNurDurchgehendFreie AndAlso Frei = AnzTag - 1 Then ar.Add(ZT)
        Loop
        StartModulNordanex.pp.ConDB.ReaderClos(Rdr)
    End Sub

    ''' <summary>
    ''' Four passes over ar with falling preference, each taking the first room whose days 1 to
    ''' AnzTag-1 are all zero: booked on both day 0 and day AnzTag, then booked on day 0, then
    ''' booked on day AnzTag, then any. Frei stays True only after a hit, which skips the later
    ''' passes.
    ''' </summary>
    Private Function SucheZimmer() As String
        Dim z As Integer
        Dim Frei As Boolean = False
        ' This local shadows the ZT field, so the scan leaves the room last filled by Autozimmer
        ' untouched.
        Dim ZT As ZimmerTage
        ' Reset so that a failed search leaves no result from an earlier call.
        mGefundenesZimmer = ""
        mGefundeneKategorie = ""

        For Each ZT In ar
            ' A room booked both the day before arrival and on the departure day fits between two
            ' stays and ranks first.
            If ZT.ZimTage(0) > 0 And ZT.ZimTage(AnzTag) > 0 Then
                Frei = True
                For z = 1 To AnzTag - 1
                    If ZT.ZimTage(z) > 0 Then
                        Frei = False : Exit For
                    End If
                Next z
                If Frei Then
                    mGefundenesZimmer = ZT.Zimmer
                    mGefundeneKategorie = ZT.Kategorie
                    Frei = True : Exit For
                End If
            End If
        Next

        If Not Frei Then ' wenn kein richtiges Zimmer gefunden wurde freies Zimmer suchen, das Tag vorher belegt ist 
            For Each ZT In ar
                If ZT.ZimTage(0) > 0 Then
                    Frei = True
                    For z = 1 To AnzTag - 1
                        If ZT.ZimTage(z) > 0 Then Frei = False : Exit For
                    Next z
                    If Frei Then
                        mGefundenesZimmer = ZT.Zimmer
                        mGefundeneKategorie = ZT.Kategorie
                        Frei = True : Exit For
                    End If
                End If
            Next
        End If

        If Not Frei Then ' wenn immer noch kein richtiges Zimmer gefunden wurde freies Zimmer suchen, das Tag nachher belegt ist 
            For Each ZT In ar
                If ZT.ZimTage(AnzTag) > 0 Then
                    Frei = True
                    For z = 1 To AnzTag - 1
                        If ZT.ZimTage(z) > 0 Then Frei = False : Exit For
                    Next z
                    If Frei Then
                        mGefundenesZimmer = ZT.Zimmer
                        mGefundeneKategorie = ZT.Kategorie
                        Frei = True : Exit For
                    End If
                End If
            Next
        End If

        If Not Frei Then ' wenn immer noch kein richtiges Zimmer gefunden wurde freies Zimmer suchen
            For Each ZT In ar
                Frei = True
                For z = 1 To AnzTag - 1
                    If ZT.ZimTage(z) > 0 Then Frei = False : Exit For
                Next z
                If Frei Then
                    mGefundenesZimmer = ZT.Zimmer
                    mGefundeneKategorie = ZT.Kategorie
                    Frei = True : Exit For
                End If
            Next
        End If
        ' Returns the room ID without its first two characters; an ID of two characters or fewer
        ' counts as not found and clears both results.
        If mGefundenesZimmer.Length > 2 Then Return mGefundenesZimmer.Substring(2)
        mGefundenesZimmer = ""
        mGefundeneKategorie = ""
        Return ""
    End Function


    ''' <summary>
    ''' Creates a waiting room for the category, named CID, then "#", then the lowest counter from 1
    ''' whose ID is not yet in Rooms.
    ''' </summary>
    Private Function GetNewWaitRoom(ByVal Kategorie As String) As String
        Dim SQL As String = ""
        Dim WZimmer As String = ""
        Dim ACount As Integer = 0
        Dim Betten As Integer = 0

        ' Checked before any database access: the category may have at most 20 characters and must
        ' pass IsLeerStr.
        If Kategorie.Length > 20 Then
            Throw New Exception("Kategoriebezeichnung zu lang. Wartezimmer kann nicht erzeugt werden.")
        End If
        If StartModulNordanex.Fl.IsLeerStr(Kategorie) Then
            Throw New Exception("Wartezimmer ohne Kategorie kann nicht erzeugt werden.")
        End If

        Do
            ACount += 1
            ' The limit of 9999 keeps the counter suffix at four digits or fewer.
            If ACount > 9999 Then
                WZimmer = ""
                Throw New Exception("Überlauf bei laufender Nummer. Wartezimmer kann nicht erzeugt werden.")
            End If
            WZimmer = StartModulNordanex.pp.CID & "#" & ACount.ToString

            SQL = "SELECT TOP 1 Rooms_ID FROM Rooms WHERE Rooms_ID={$};"
            ' Leaves the loop at the first ID that the lookup does not return, i.e. one not yet
            ' stored.
            If StartModulNordanex.pp.ConDB.ExecuteSCString(StartModulNordanex.pp.ConDB.ImplantSQL(SQL, WZimmer)) <> WZimmer Then Exit Do
            ' neue Wartezimmer ID
        Loop

        ' If the CID has two characters, the longest ID XY#9999 has 7 characters, so every counter
        ' value passes this check.
        If WZimmer.Length > 0 And WZimmer.Length < 8 Then ' nur wenn Zimmernummer gefunden dann neuen Datenatz anlegen
            Dim i As Integer = 1
            SQL = StartModulNordanex.pp.ConDB.ImplantSQL("Select Betten From Categorys WHERE Categorys_ID={$};", StartModulNordanex.pp.CID & Kategorie)
            ' The category's bed count goes into the new room's Betten column.
            i = StartModulNordanex.pp.ConDB.ExecuteSCInt(SQL) ' Bettenzahl übernehmen
            ' This negative counter is written to RoomNr, not to Betten, despite the variable
            ' name; for example, counter 3 gives RoomNr -3.
            Betten = ACount * -1 ' immer negativ, keine Überschneidungen mit Prios
            ' Wartezimmer is stored as True, so later GetAutoWartezimmer queries for the same
            ' category find this room.
            SQL = StartModulNordanex.pp.ConDB.ImplantSQL("INSERT INTO Rooms (Rooms_ID, CID, Categorys_ID, Wartezimmer, Betten, RoomNr ) VALUES ({$},{$},{$},{!},{#},{#});", WZimmer, StartModulNordanex.pp.CID, StartModulNordanex.pp.CID & Kategorie, True, i, Betten)
            StartModulNordanex.pp.ConDB.ExecuteNQ(SQL)
        End If
        ' For example, prefix XY and counter 3 give the stored ID XY#3, returned as #3.
        If WZimmer.Length > 2 Then Return WZimmer.Substring(2)
        Return ""
    End Function

End Class
