' Picks a room for a stay by counting, per room, the active bookings on each day from the day
' before arrival through the departure day, then choosing a room that is free on every night in
' between. Each public Get method sets the shared window fields Von and AnzTag and builds a query
' that joins every candidate room with its per-day booking counts. It then calls Autozimmer to
' fill the candidate list and SucheZimmer to choose from it, and these steps must run in that
' order because they share the class fields. For waiting rooms, a new room is created when no
' existing one fits.
Imports System.data.OleDb
Friend Class ClsAutoZimmer

    ''' <summary>
    ''' Candidate rooms collected by Autozimmer and scanned in order by SucheZimmer; replaced on
    ''' every query.
    ''' </summary>
    Private ar As ArrayList
    Private ZT As ZimmerTage
    ''' <summary>
    ''' Index of the departure day in ZimTage, counted in days from Von, so index 0 is the day
    ''' before arrival.
    ''' </summary>
    Private AnzTag As Integer
    Private Von As Date
    Private mNurDurchgehendFreie As Boolean = False
    Private mGefundeneKategorie As String = ""
    Private mGefundenesZimmer As String = ""
    ''' <summary>
    ''' Placeholder date for room-only query rows; Autozimmer counts only dates later than it, so
    ''' those rows list a room without adding bookings.
    ''' </summary>
    Private MinTest As Date

    Public Sub New()
        MinTest = DateAdd(DateInterval.Day, 1, StartWEB.MinDatum)
    End Sub

    Friend Property NurDurchgehendFrei() As Boolean
        Get
            Return mNurDurchgehendFreie
        End Get
        Set(ByVal value As Boolean)
            mNurDurchgehendFreie = value
        End Set
    End Property

    Friend ReadOnly Property GefundeneKategorie() As String
        Get
            Return mGefundeneKategorie
        End Get
    End Property

    Friend ReadOnly Property GefundenesZimmer() As String
        Get
            Return mGefundenesZimmer
        End Get
    End Property

    Friend Function GetAutoWartezimmer(ByVal Kategorie As String, ByVal Anreise As Date, ByVal Abreise As Date) As String
        Dim SQL As String
        Dim Abr As Date = Abreise
        Dim Kat As String = StartWEB.pp.CID & Kategorie
        Dim Erg As String = ""

        ' Example: arrival on day A and departure on day A+3 give Von = A-1 and AnzTag = 4, so
        ' indexes 1 to 3 are the three nights.
        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = DateDiff(DateInterval.Day, Von, Abr)

        ' The first part lists every waiting room of the category with zero guests on the
        ' placeholder date, so rooms without bookings still appear; the second adds active
        ' bookings per room and day. Sorting by room keeps each room's rows adjacent, which
        ' Autozimmer relies on.
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast FROM Rooms z " &
                "WHERE WarteZimmer = {!} AND Categorys_ID = {$} AND CID = {$} " &
                "UNION SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast FROM Base B " &
                "INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " &
                "WHERE (Z.WarteZimmer = {!}) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Categorys_ID = {$}) " &
                "AND B.CID = {$} AND BInaktiv={!} " &
                " GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum " &
                "ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"
        ' Arguments are matched to the placeholders in the order they appear in the text.
        SQL = StartWEB.pp.ConDB.ImplantSQL(SQL, MinTest, 1, Kat, StartWEB.pp.CID, 1, Von, Abr, Kat, StartWEB.pp.CID, False)
        Autozimmer(SQL)
        Erg = SucheZimmer()

        ' A new waiting room is created only when no existing one is free on all nights.
        If Erg.Length = 0 Then
            Erg = GetNewWaitRoom(Kategorie)
        End If

        Return Erg

    End Function

    ''' <summary>
    ''' Considers rooms that are not waiting rooms, have at least BelegungGrGleich beds and are
    ''' available from arrival; bookings of GastID are excluded so the guest's own stay does not
    ''' block its room.
    ''' </summary>
    Friend Function GetAutozimmer(ByVal Anreise As Date, ByVal Abreise As Date, ByVal GastID As Integer, ByVal BelegungGrGleich As Integer) As String
        Dim SQL As String
        Dim Abr As Date = Abreise

        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = DateDiff(DateInterval.Day, Von, Abr)

        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast FROM Rooms z " &
                "WHERE WarteZimmer = 0 AND (VerfuegbarAB <= {@} OR VerfuegbarAb IS NULL) AND Betten >= {#} AND CID = {$} " &
                "UNION SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast FROM Base B " &
                "INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " &
                "WHERE (Z.WarteZimmer = 0) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Betten >= {#}) AND B.GastID <>{#} AND B.CID = {$}  AND BInaktiv={!}" &
                " GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum " &
                "ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"
        SQL = StartWEB.pp.ConDB.ImplantSQL(SQL, MinTest, Anreise, BelegungGrGleich, StartWEB.pp.CID, Von, Abr, BelegungGrGleich, GastID, StartWEB.pp.CID, False)
        Autozimmer(SQL)
        Return SucheZimmer()

    End Function

    ''' <summary>
    ''' Same as the other overload, except that the room must have exactly Belegung beds.
    ''' </summary>
    Friend Function GetAutozimmer(ByVal Belegung As Integer, ByVal Anreise As Date, ByVal Abreise As Date, ByVal GastID As Integer) As String
        Dim SQL As String
        Dim Abr As Date = Abreise

        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = DateDiff(DateInterval.Day, Von, Abr)

        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast FROM Rooms z " &
                "WHERE WarteZimmer = 0 AND (VerfuegbarAB <= {@} OR VerfuegbarAb IS NULL) AND Betten = {#} AND CID = {$} " &
                "UNION SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast FROM Base B " &
                "INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " &
                "WHERE (Z.WarteZimmer = 0) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Betten = {#}) AND B.GastID <>{#} AND B.CID = {$} AND BInaktiv={!}" &
                " GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum " &
                "ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"
        SQL = StartWEB.pp.ConDB.ImplantSQL(SQL, MinTest, Anreise, Belegung, StartWEB.pp.CID, Von, Abr, Belegung, GastID, StartWEB.pp.CID, False)
        Autozimmer(SQL)
        Return SucheZimmer()

    End Function

    Private Sub Autozimmer(ByVal SQL As String)

        Dim Dr As OleDbDataReader
        Dim Tage As Integer
        Dim Datum As Date
        Dim ZimTemp As String
        Dim Zim As String = ""

        Dr = StartWEB.pp.ConDB.ReaderRead(SQL)
        ar = New ArrayList

        Do While Dr.Read
            ZimTemp = StartWEB.pp.ConDB.GetString(1, Dr)

            ' A new entry starts whenever the room ID changes, which works only because the query
            ' returns each room's rows together.
            If Zim <> ZimTemp Then
                ZT = New ZimmerTage
                ' Sized for indexes 0 to AnzTag, covering the day before arrival through the
                ' departure day.
                ReDim ZT.ZimTage(AnzTag)
                ZT.Zimmer = ZimTemp
                ' Drops the first two characters of the stored category ID.
                ZT.Kategorie = StartWEB.pp.ConDB.GetString(2, Dr).Substring(2)
                Zim = ZimTemp
            End If

            Datum = StartWEB.pp.ConDB.GetDate(3, Dr)
            ' Skips the placeholder row, whose date equals MinTest.
            If Datum > MinTest Then
                Tage = DateDiff(DateInterval.Day, Von, Datum)
                If Tage > -1 Then
                    ZT.ZimTage(Tage) += StartWEB.pp.ConDB.GetInt(4, Dr)
                End If
            End If

            ' This check runs after every row, so a room may be added several times. ar holds
            ' boxed copies of the structure, but they share one ZimTage array, so counts from
            ' later rows still reach the stored entries and SucheZimmer sees the final totals.
            Dim AnzDurchF As Integer = 0
            ' Only nights 1 to AnzTag - 1 count. Without NurDurchgehendFrei one free night lists
            ' the room, and with it every night must be free. If arrival equals departure, AnzTag
            ' is 1 and the range is empty, so only the strict mode lists rooms.
            For I As Integer = 1 To AnzTag - 1
                If ZT.ZimTage(I) = 0 Then
                    If Not mNurDurchgehendFreie Then
                        ar.Add(ZT)
                        Exit For
                    Else
                        AnzDurchF += 1
                    End If
                End If
            Next
            If mNurDurchgehendFreie Then
                If AnzDurchF = AnzTag - 1 Then
                    ar.Add(ZT)
                End If
            End If

        Loop

        StartWEB.pp.ConDB.ReaderClos(Dr)

    End Sub

    ''' <summary>
    ''' Searches ar in query order (category, priority, room) in four passes, each needing all
    ''' nights free: first a room booked both the day before and on the departure day, so the stay
    ''' fills a gap exactly; then one booked only the day before; then one booked only on the
    ''' departure day; then any free room. The first match sets the found properties.
    ''' </summary>
    Private Function SucheZimmer() As String
        Dim ErgOK As Boolean = False
        Dim ERG As String
        Dim z As ZimmerTage
        ERG = ""
        mGefundenesZimmer = ""
        mGefundeneKategorie = ""
        For Each z In ar
            If z.ZimTage(0) > 0 And z.ZimTage(AnzTag) > 0 Then
                ErgOK = True
                For T As Integer = 1 To AnzTag - 1
                    If z.ZimTage(T) > 0 Then ErgOK = False : Exit For
                Next
                If ErgOK Then
                    mGefundenesZimmer = z.Zimmer
                    mGefundeneKategorie = z.Kategorie
                    ErgOK = True : Exit For
                End If
            End If
        Next
        If Not ErgOK Then
            For Each z In ar
                If z.ZimTage(0) > 0 Then
                    ErgOK = True
                    For T As Integer = 1 To AnzTag - 1
                        If z.ZimTage(T) > 0 Then ErgOK = False : Exit For
                    Next
                    If ErgOK Then
                        mGefundenesZimmer = z.Zimmer
                        mGefundeneKategorie = z.Kategorie
                        ErgOK = True : Exit For
                    End If
                End If
            Next
        End If
        If Not ErgOK Then
            For Each z In ar
                If z.ZimTage(AnzTag) > 0 Then
                    ErgOK = True
                    For T As Integer = 1 To AnzTag - 1
                        If z.ZimTage(T) > 0 Then ErgOK = False : Exit For
                    Next
                    If ErgOK Then
                        mGefundenesZimmer = z.Zimmer
                        mGefundeneKategorie = z.Kategorie
                        ErgOK = True : Exit For
                    End If
                End If
            Next
        End If
        If Not ErgOK Then
            For Each z In ar
                ErgOK = True
                For T As Integer = 1 To AnzTag - 1
                    If z.ZimTage(T) > 0 Then ErgOK = False : Exit For
                Next
                If ErgOK Then
                    mGefundenesZimmer = z.Zimmer
                    mGefundeneKategorie = z.Kategorie
                    ErgOK = True : Exit For
                End If
            Next
        End If

        ' A found ID of two characters or fewer counts as no result, and the returned ID loses its
        ' first two characters.
        If mGefundenesZimmer.Length > 2 Then
            Return mGefundenesZimmer.Substring(2)
        Else
            mGefundenesZimmer = ""
            mGefundeneKategorie = ""
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Creates a waiting room of the given category under the first unused running number and
    ''' returns its ID without the first two characters.
    ''' </summary>
    Private Function GetNewWaitRoom(ByVal Kategorie As String) As String
        Dim SQL As String = ""
        Dim ZimmerID As String = ""
        Dim WartezimmerInt As Integer = 0
        Dim WartezimmerPrimaryKey As Integer = 0

        If Kategorie.Length > 20 Then
            Throw New Exception("Kategoriebezeichnung zu lang. Wartezimmer kann nicht erzeugt werden.")
        End If
        If StartWEB.Fl.IsLeerStr(Kategorie) Then
            Throw New Exception("Wartezimmer ohne Kategorie kann nicht erzeugt werden.")
        End If

        ' Example: with client prefix AB and rooms AB#1 and AB#2 present, the loop stops at AB#3
        ' and the method returns #3.
        Do
            WartezimmerInt += 1
            If WartezimmerInt > 9999 Then
                ZimmerID = ""
                Throw New Exception("Überlauf bei laufender Nummer. Wartezimmer kann nicht erzeugt werden.")
            End If
            ZimmerID = StartWEB.pp.CID & "#" & WartezimmerInt.ToString
            SQL = "SELECT TOP 1 Rooms_ID FROM Rooms WHERE Rooms_ID={$};"
        Loop While StartWEB.pp.ConDB.ExecuteSCString(StartWEB.pp.ConDB.ImplantSQL(SQL, ZimmerID)) = ZimmerID

        ' The insert runs only for IDs of 1 to 7 characters; the ID is returned either way.
        If ZimmerID.Length > 0 And ZimmerID.Length < 8 Then
            Dim Betten As Integer = 1
            ' Bed count is read from the category record, keyed by client ID plus category.
            SQL = StartWEB.pp.ConDB.ImplantSQL("Select Betten From Categorys WHERE Categorys_ID={$};", StartWEB.pp.CID & Kategorie)
            Betten = StartWEB.pp.ConDB.ExecuteSCInt(SQL)
            ' RoomNr stores the negated running number, for example -3 for AB#3.
            WartezimmerPrimaryKey = WartezimmerInt * (-1)
            SQL = "INSERT INTO Rooms (Rooms_ID, CID, Categorys_ID, Wartezimmer, Betten, RoomNr ) VALUES ({$},{$},{$},{!},{#},{#});"
            SQL = StartWEB.pp.ConDB.ImplantSQL(SQL, ZimmerID, StartWEB.pp.CID, StartWEB.pp.CID & Kategorie, True, Betten, WartezimmerPrimaryKey)
            StartWEB.pp.ConDB.ExecuteNQ(SQL)
        End If

        If ZimmerID.Length > 2 Then
            Return ZimmerID.Substring(2)
        Else
            Return ""
        End If
    End Function


    Private Structure ZimmerTage
        Dim Zimmer As String
        Dim Kategorie As String
        Dim ZimTage() As Integer
    End Structure


End Class
