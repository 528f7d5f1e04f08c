' Chooses a room for a stay by loading, for each candidate room, the number of bookings on each
' day from the day before arrival through the departure day, and then picking the room that fits
' best around existing bookings. Each public lookup sets the shared fields Von and AnzTag, builds
' its query and then calls Autozimmer and SucheZimmer in that order, because both rely on those
' fields and on the list ar. The chosen room and category are kept for the GefundenesZimmer and
' GefundeneKategorie properties. GetAutoWartezimmer falls back to inserting a new Wartezimmer room
' when no existing one fits.
Imports System.Data.OleDb

Friend Class ClsAutoZimmer

    ''' <summary>
    ''' Candidate rooms collected by Autozimmer in query order and scanned by SucheZimmer.
    ''' </summary>
    Private ar As ArrayList

    ''' <summary>
    ''' Room being filled while Autozimmer reads consecutive rows of the same room.
    ''' </summary>
    Private ZT As ZimmerTage
    ''' <summary>
    ''' AnzTag is the day count from Von to departure, and ZimTage indices run from 0 to AnzTag.
    ''' Example: arrival on the 2nd and departure on the 5th give Von the 1st and AnzTag 4, so index
    ''' 0 is the 1st, indices 1 to 3 are the 2nd to the 4th, and index 4 is the departure day.
    ''' </summary>
    Private AnzTag As Integer
    Private Von As Date

    ''' <summary>
    ''' When True, Autozimmer keeps only rooms with no booking on any of indices 1 to AnzTag-1; when
    ''' False, one free day in that range is enough.
    ''' </summary>
    Private mNurDurchgehendFreie As Boolean = False

    Private mGefundeneKategorie As String = ""
    Private mGefundenesZimmer As String = ""

    ''' <summary>
    ''' Date written into the room-only union rows; Autozimmer ignores rows dated at or before it,
    ''' so those rows add a room without counting a booking.
    ''' </summary>
    Private MinTest As Date = DateAdd(DateInterval.Day, 1, MinDatum)


    ''' <summary>
    ''' Per room: its id, its category without the first two characters, and booking counts per day
    ''' index counted from Von.
    ''' </summary>
    Private Structure ZimmerTage
        Dim Zimmer As String
        Dim Kategorie As String
        Dim ZimTage() As Integer
    End Structure

    '----------------------------------------------------------------

    Friend Property NurDurchgehendFrei() As Boolean
        Get
            NurDurchgehendFrei = mNurDurchgehendFreie
        End Get
        Set(ByVal Value As Boolean)
            mNurDurchgehendFreie = Value
        End Set
    End Property

    Friend ReadOnly Property GefundeneKategorie() As String
        Get
            GefundeneKategorie = mGefundeneKategorie
        End Get
    End Property

    Friend ReadOnly Property GefundenesZimmer() As String
        Get
            GefundenesZimmer = mGefundenesZimmer
        End Get
    End Property

    ''' <summary>
    ''' Searches Wartezimmer rooms of the given category, whose key is pp.CID followed by the name;
    ''' unlike the other lookups it does not check VerfuegbarAB or the bed count. If SucheZimmer
    ''' finds nothing, a new Wartezimmer is created and its id is returned.
    ''' </summary>
    Friend Function GetAutoWartezimmer(ByVal Kategorie As String, ByVal Anreise As Date, ByVal Abreise As Date) As String
        Dim SQL As String
        Dim Abreis As Date = Abreise
        Dim Kat As String = pp.CID & Kategorie
        Dim RC As String = ""
        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = DateDiff(DateInterval.Day, Von, Abreis)
        ' The first union part lists every matching room once with zero bookings, so rooms with no
        ' bookings in the period still appear; the second counts bookings per room and date from
        ' Von to departure. The ordering keeps all rows of one room together, which Autozimmer
        ' needs to detect a change of room.
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " _
              & "FROM Rooms z " _
              & "WHERE WarteZimmer = {!} AND Categorys_ID = {$} AND CID = {$} " _
              & "UNION " _
              & "SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " _
              & "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " _
              & "WHERE (Z.WarteZimmer = {!}) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Categorys_ID = {$}) AND B.CID = {$}  AND BInaktiv={!} " _
              & "GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum " _
              & "ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"
        ' Arguments fill the placeholders from left to right, so their order must match the order
        ' of the braces in the query.
        SQL = pp.ConDB.ImplantSQL(SQL, MinTest, 1, Kat, pp.CID, 1, Von, Abreis, Kat, pp.CID, False)
        Call Autozimmer(SQL)
        RC = SucheZimmer()
        If RC.Length = 0 Then
            RC = GetNewWaitRoom(Kategorie)
        End If
        Return RC
    End Function

    ''' <summary>
    ''' Searches rooms that are not Wartezimmer, are available by arrival and have at least
    ''' BelegungGrGleich beds. Zimmerliste is inserted verbatim into both NOT IN clauses, so it must
    ''' be a non-empty SQL value list.
    ''' </summary>
    Friend Function GetAutozimmer(ByVal Anreise As Date, ByVal Abreise As Date, ByVal Zimmerliste As String, ByVal BelegungGrGleich As Integer) As String

        Dim SQL As String
        Dim Abreis As Date = Abreise

        Von = DateAdd(DateInterval.Day, -1, Anreise) 'weil 1 Tag frei sein muss bis zur nächsten Beleg
        AnzTag = DateDiff(DateInterval.Day, Von, Abreis)
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " _
              & "FROM Rooms z " _
              & "WHERE WarteZimmer = 0 AND (VerfuegbarAB <= {@} OR VerfuegbarAb IS NULL) AND Betten >= {#} AND CID = {$} AND (Z.Rooms_ID NOT IN(" & Zimmerliste & ")) " _
              & "UNION " _
              & "SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " _
              & "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " _
              & "WHERE (Z.WarteZimmer = 0) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Betten >= {#}) AND B.CID = {$}  AND BInaktiv={!} AND (Z.Rooms_ID NOT IN(" & Zimmerliste & ")) " _
              & "GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum " _
              & "ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"
        SQL = pp.ConDB.ImplantSQL(SQL, MinTest, Anreise, BelegungGrGleich, pp.CID, Von, Abreis, BelegungGrGleich, pp.CID, False)
        Call Autozimmer(SQL)
        Return SucheZimmer()

    End Function

    ''' <summary>
    ''' Returns the category id with at least Personen beds that ExecuteSCString yields, or else any
    ''' category, minus its first two characters; results of two characters or fewer, including
    ''' empty, come back unchanged.
    ''' </summary>
    Friend Function GetDefaultCategory(ByVal Personen As Integer) As String
        Dim RC As String = ""
        Dim SQL As String = ""

        SQL = pp.ConDB.ImplantSQL("Select Categorys_ID From Categorys WHERE Betten>={#};", Personen)
        RC = pp.ConDB.ExecuteSCString(SQL)
        If RC = "" Then
            SQL = pp.ConDB.ImplantSQL("Select Categorys_ID From Categorys;")
            RC = pp.ConDB.ExecuteSCString(SQL)
        End If
        If RC.Length > 2 Then
            RC = RC.Substring(2)
        End If
        Return RC

    End Function

    ''' <summary>
    ''' Bookings of GastID are left out of the counts, so that guest's own bookings do not mark a
    ''' room occupied; rooms need at least BelegungGrGleich beds.
    ''' </summary>
    Friend Function GetAutozimmer(ByVal Anreise As Date, ByVal Abreise As Date, ByVal GastID As Integer, ByVal BelegungGrGleich As Integer) As String
        Dim SQL As String
        Dim Abreis As Date = Abreise

        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = DateDiff(DateInterval.Day, Von, Abreis)
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " _
              & "FROM Rooms z " _
              & "WHERE WarteZimmer = 0 AND (VerfuegbarAB <= {@} OR VerfuegbarAb IS NULL) AND Betten >= {#} AND CID = {$} " _
              & "UNION " _
              & "SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " _
              & "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " _
              & "WHERE (Z.WarteZimmer = 0) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Betten >= {#}) AND B.GastID <>{#} AND B.CID = {$}  AND BInaktiv={!} " _
              & "GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum " _
              & "ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"

        SQL = pp.ConDB.ImplantSQL(SQL, MinTest, Anreise, BelegungGrGleich, pp.CID, Von, Abreis, BelegungGrGleich, GastID, pp.CID, False)
        Call Autozimmer(SQL)
        Return SucheZimmer()

    End Function

    ''' <summary>
    ''' Same as the GastID overload above, except that the bed count must equal Belegung exactly.
    ''' </summary>
    Friend Function GetAutozimmer(ByVal Belegung As Integer, ByVal Anreise As Date, ByVal Abreise As Date, ByVal GastID As Integer) As String

        Dim SQL As String
        Dim Abreis As Date = Abreise


        Von = DateAdd(DateInterval.Day, -1, Anreise)

        AnzTag = DateDiff(DateInterval.Day, Von, Abreis)
        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " _
              & "FROM Rooms z " _
              & "WHERE WarteZimmer = 0 AND (VerfuegbarAB <= {@} OR VerfuegbarAb IS NULL) AND Betten = {#} AND CID = {$} " _
              & "UNION " _
              & "SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " _
              & "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " _
              & "WHERE (Z.WarteZimmer = 0) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Betten = {#}) AND B.GastID <>{#} AND B.CID = {$}  AND BInaktiv={!} " _
              & "GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum " _
              & "ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"

        SQL = pp.ConDB.ImplantSQL(SQL, MinTest, Anreise, Belegung, pp.CID, Von, Abreis, Belegung, GastID, pp.CID, False)
        Call Autozimmer(SQL)
        Return SucheZimmer()

    End Function

    ''' <summary>
    ''' Restricts the search to one category, keyed with the pp.CID prefix, and ignores bookings of
    ''' GastID.
    ''' </summary>
    Friend Function GetAutozimmer(ByVal Kategorie As String, ByVal Anreise As Date, ByVal Abreise As Date, ByVal GastID As Integer) As String
        Dim SQL As String
        Dim Abreis As Date = Abreise
        Dim Kategor As String = pp.CID & Kategorie

        Von = DateAdd(DateInterval.Day, -1, Anreise)
        AnzTag = DateDiff(DateInterval.Day, Von, Abreis)

        SQL = "SELECT TOP 100 PERCENT Prioritaet, Rooms_ID, Categorys_ID, {@} AS Datum, 0 AS AnzGast " _
              & "FROM Rooms z " _
              & "WHERE WarteZimmer = 0 AND (VerfuegbarAB <= {@} OR VerfuegbarAb IS NULL) AND Categorys_ID = {$} AND CID = {$} " _
              & "UNION " _
              & "SELECT TOP 100 PERCENT Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum, COUNT(B.BaseID) AS AnzGast " _
              & "FROM Base B INNER JOIN Rooms Z ON B.Rooms_ID = Z.Rooms_ID " _
              & "WHERE (Z.WarteZimmer = 0) AND (B.Datum BETWEEN {@} AND {@}) AND (Z.Categorys_ID = {$}) AND B.GastID <>{#} AND B.CID = {$}  AND BInaktiv={!} " _
              & " GROUP BY Z.Prioritaet, Z.Rooms_ID, Z.Categorys_ID, B.Datum " _
              & "ORDER BY Z.Categorys_ID, Z.Prioritaet, Z.Rooms_ID;"

        SQL = pp.ConDB.ImplantSQL(SQL, MinTest, Anreise, Kategor, pp.CID, Von, Abreis, Kategor, GastID, pp.CID, False)
        Call Autozimmer(SQL)
        Return SucheZimmer()

    End Function

    ''' <summary>
    ''' Runs the query and turns its rows into ZimmerTage entries in ar, mapping each row date to an
    ''' index by its day distance from Von.
    ''' </summary>
    Private Sub Autozimmer(ByVal SQL As String)

        Dim DR As OleDbDataReader = pp.ConDB.ReaderRead(SQL)

        ar = New ArrayList

        Dim d As Integer

        Dim Zimm As String
        Dim Din As Date

        Dim z, z1 As Integer
        Dim Zim As String = ""

        While DR.Read

            Zimm = pp.ConDB.GetString(1, DR)

            ' A new room id starts a fresh zeroed array of AnzTag+1 days; this works only because
            ' the query orders the rows of one room together.
            If Zim <> Zimm Then
                ZT = New ZimmerTage
                ReDim ZT.ZimTage(AnzTag)
                ZT.Zimmer = Zimm
                ZT.Kategorie = pp.ConDB.GetString(2, DR).Substring(2)
                Zim = Zimm
            End If
            Din = pp.ConDB.GetDate(3, DR)

            If Din > MinTest Then
                d = DateDiff(DateInterval.Day, Von, Din)
                ' d is the day offset from Von; for example, Von on the 1st and a booking on the
                ' 3rd give index 2, and that day's booking count is added there.
                If d > -1 Then ZT.ZimTage(d) += pp.ConDB.GetInt(4, DR)
            End If

            ' This check runs after every row, not once per room; because ZimmerTage is a
            ' structure, Add stores a copy of the counts read so far, so one room can enter ar
            ' several times with different counts.
            z1 = 0
            For z = 1 To AnzTag - 1
                If ZT.ZimTage(z) = 0 Then

                    If mNurDurchgehendFreie = False Then
                        ar.Add(ZT)
                        Exit For
                    End If
                    z1 += 1

                End If
            Next

            ' z1 counts the free days among indices 1 to AnzTag-1, and all of them must be free.
            ' With AnzTag 1, where arrival equals departure, the range is empty, z1 stays 0 and
            ' the room is added.
            If mNurDurchgehendFreie And z1 = AnzTag - 1 Then
                ar.Add(ZT)
            End If

        End While
        pp.ConDB.ReaderClos(DR)
    End Sub

    ''' <summary>
    ''' Picks the first room in ar order (category, priority, room id) in four passes of falling
    ''' preference, each requiring indices 1 to AnzTag-1 to be free. Pass one also needs bookings on
    ''' both index 0 and index AnzTag, so the stay fills a gap exactly; pass two needs only index 0,
    ''' pass three only AnzTag, and pass four neither.
    ''' </summary>
    Private Function SucheZimmer() As String
        Dim Gef As Boolean = False
        mGefundenesZimmer = ""
        mGefundeneKategorie = ""

        'optimal = ZimTage(A) , ZimTage(Z), alle dazwischen = 0, 
        For Each ZT As ZimmerTage In ar
            If ZT.ZimTage(0) > 0 And ZT.ZimTage(AnzTag) > 0 Then
                Gef = True
                For z As Integer = 1 To AnzTag - 1
                    If ZT.ZimTage(z) > 0 Then Gef = False : Exit For
                Next
                If Gef Then
                    mGefundenesZimmer = ZT.Zimmer
                    mGefundeneKategorie = ZT.Kategorie
                    Gef = True
                    Exit For
                End If
            End If
        Next

        If Not Gef Then  ' nur Anreise =1
            For Each ZT As ZimmerTage In ar
                If ZT.ZimTage(0) > 0 Then
                    Gef = True
                    For z As Integer = 1 To AnzTag - 1
                        If ZT.ZimTage(z) > 0 Then Gef = False : Exit For
                    Next
                    If Gef Then
                        mGefundenesZimmer = ZT.Zimmer
                        mGefundeneKategorie = ZT.Kategorie
                        Gef = True
                        Exit For
                    End If
                End If
            Next
        End If

        If Not Gef Then     'Abreise=4
            For Each ZT As ZimmerTage In ar
                If ZT.ZimTage(AnzTag) > 0 Then
                    Gef = True
                    For z As Integer = 1 To AnzTag - 1
                        If ZT.ZimTage(z) > 0 Then Gef = False : Exit For
                    Next
                    If Gef Then
                        mGefundenesZimmer = ZT.Zimmer
                        mGefundeneKategorie = ZT.Kategorie
                        Gef = True
                        Exit For
                    End If
                End If
            Next
        End If

        If Not Gef Then   'nix dazwischen
            For Each ZT As ZimmerTage In ar
                Gef = True
                For z As Integer = 1 To AnzTag - 1
                    If ZT.ZimTage(z) > 0 Then Gef = False : Exit For
                Next
                If Gef Then
                    mGefundenesZimmer = ZT.Zimmer
                    mGefundeneKategorie = ZT.Kategorie
                    Gef = True
                    Exit For
                End If
            Next
        End If
        ' Returns the room id without its first two characters; when no room was found or the id
        ' has two characters or fewer, both found values are cleared and an empty string is
        ' returned.
        If mGefundenesZimmer.Length > 2 Then
            Return mGefundenesZimmer.Substring(2)
        Else
            mGefundenesZimmer = ""
            mGefundeneKategorie = ""
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Creates a new Wartezimmer room for the category and returns its id without the first two
    ''' characters.
    ''' </summary>
    Private Function GetNewWaitRoom(ByVal Kategorie As String) As String
        Dim SQL As String = ""
        Dim RoomID As String = ""
        Dim z As Integer = 0
        Dim ZimNr As Integer = 0

        If Kategorie.Length > 20 Then
            Throw New Exception("Kategoriebezeichnung zu lang. Wartezimmer kann nicht erzeugt werden.")
        End If
        If Fl.IsLeerStr(Kategorie) Then
            Throw New Exception("Wartezimmer ohne Kategorie kann nicht erzeugt werden.")
        End If
        ' Tries pp.CID & "#1", "#2" and so on until the lookup no longer returns the same id,
        ' which gives the first unused number; going past 9999 throws.
        Do
            z += 1
            If z > 9999 Then
                RoomID = ""
                Throw New Exception("Überlauf bei laufender Nummer. Wartezimmer kann nicht erzeugt werden.")
            End If
            RoomID = pp.CID & "#" & z.ToString
            SQL = "SELECT TOP 1 Rooms_ID FROM Rooms WHERE Rooms_ID={$};"
        Loop While pp.ConDB.ExecuteSCString(pp.ConDB.ImplantSQL(SQL, RoomID)) = RoomID

        ' The insert runs only for ids of 1 to 7 characters; with a two-character pp.CID, "#" plus
        ' up to four digits stays within that. When the insert is skipped, the id is still
        ' returned below.
        If RoomID.Length > 0 And RoomID.Length < 8 Then
            Dim Betten As Integer = 1
            SQL = pp.ConDB.ImplantSQL("Select Betten From Categorys WHERE Categorys_ID={$};", pp.CID & Kategorie)
            ' The bed count comes from the category, and the initial 1 is replaced by whatever
            ' ExecuteSCInt returns.
            Betten = pp.ConDB.ExecuteSCInt(SQL)
            ' RoomNr is the negated sequence number; for example, z of 3 gives -3.
            ZimNr = z * -1
            SQL = "INSERT INTO Rooms (Rooms_ID, CID, Categorys_ID, Wartezimmer, Betten, RoomNr ) VALUES ({$},{$},{$},{!},{#},{#});"
            SQL = pp.ConDB.ImplantSQL(SQL, RoomID, pp.CID, pp.CID & Kategorie, True, Betten, ZimNr)
            pp.ConDB.ExecuteNQ(SQL)
        End If

        If RoomID.Length > 2 Then
            Return RoomID.Substring(2)
        Else
            Return ""
        End If

    End Function

End Class
