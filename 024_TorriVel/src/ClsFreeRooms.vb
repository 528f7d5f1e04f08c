''' <summary>
''' Builds one ClsFreeRoom entry for each day of a date range in one room category, holding how many
''' rooms exist, how many are occupied and how many are held by channel guests. Both constructors
''' store the range and category and then fill the list at once through LeseDatenAlle, so an
''' instance is complete after New. LeseDatenAlle first creates each day's entry with all rooms
''' free. It then reads the occupancy rows in date order and passes each finished day's counts to
''' ListEintrag, which updates the matching entry. Item and ItemToDate read the result.
''' </summary>
Public Class ClsFreeRooms
    Inherits CollectionBase
    Private Fz As ClsFreeRoom, mVon As Date, mBis As Date

    Private mKategorie As String = ""

    Public Sub New(ByVal Von As Date, ByVal Bis As Date)
        mVon = Von
        mBis = Bis
        mKategorie = ""
        List.Clear()
        LeseDatenAlle()
    End Sub
    ''' <summary>
    ''' Kategorie is appended to pp.CID to form the Categorys_ID value both queries filter on; the
    ''' first constructor leaves it empty, so pp.CID alone is used.
    ''' </summary>
    Public Sub New(ByVal Von As Date, ByVal Bis As Date, ByVal Kategorie As String)
        mVon = Von
        mBis = Bis
        mKategorie = Kategorie
        List.Clear()
        LeseDatenAlle()
    End Sub

    Private Sub LeseDatenAlle()


        Dim Sql As String, I As Double, J As Double, R As OleDb.OleDbDataReader, Gastname As String = ""
        Dim d As Date, cDatum As Date, c As String = "", GastID As List(Of Integer)
        Dim RoomID As Integer, DirsID As Integer

        ' The range is walked as OLE Automation day numbers, so adding 1 moves to the next day;
        ' both ends are included, e.g. the 1st to the 3rd gives three passes.
        I = mVon.ToOADate
        J = mBis.ToOADate
        While I <= J
            ' A Count without grouping yields one row, so each day gets one entry counting rooms
            ' that are not waiting rooms and are available by that day or have no VerfuegbarAb.
            Sql = "SELECT Count(Rooms_ID) as X FROM Rooms WHERE Categorys_ID={$} AND Wartezimmer={!} and CID={$} AND ({@}>= VerfuegbarAb OR VerfuegbarAb IS NULL);"
            Sql = pp.ConDB.ImplantSQL(Sql, pp.CID & mKategorie, False, pp.CID, Date.FromOADate(I))
            R = pp.ConDB.ReaderRead(Sql)
            While R.Read
                Fz = New ClsFreeRoom
                With Fz
                    .Datum = (Date.FromOADate(I))
                    .VorhandeneZimmer = pp.ConDB.GetInt(0, R)
                    ' Until ListEintrag runs for this date, all rooms count as free; a day without
                    ' occupancy rows keeps this value.
                    .FreieZimmer = .VorhandeneZimmer
                End With
                List.Add(Fz)
            End While
            pp.ConDB.ReaderClos(R)
            I = I + 1
        End While
        ' Nun nur die relevanten Sätze lesen
        GastID = New List(Of Integer)
        ' Channel guests are those whose whole stay lies inside the range. Their rooms are counted
        ' as contingent rather than occupied. The booking writes ReservDurch as "Lanlavik - <channel>
        ' (<UID>)".
        If cConfig.Kontingentfreigabe = "1" Then
            Sql = "SELECT Guests.GastID FROM Reservations INNER JOIN Guests ON Reservations.ReservNr = Guests.ReservNr " &
                "WHERE Guests.GastArt=0 AND Reservations.CID={$} AND Guests.Anreise >={@} AND Guests.Abreise <={@} " &
                "AND Reservations.ReservDurch LIKE {$} AND Reservations.ReservWie={$} AND Reservations.RInaktiv={!} AND Guests.GInaktiv={!} "
            Sql = pp.ConDB.ImplantSQL(Sql, pp.CID, mVon, mBis, "Lanlavik%", "Internet", False, False)
            R = pp.ConDB.ReaderRead(Sql)
            While R.Read
                GastID.Add(pp.ConDB.GetInt(0, R))
            End While
            pp.ConDB.ReaderClos(R)
        End If
        ' Sorting by date and room keeps one day's rows together and repeated rows of one room
        ' adjacent; the counting loop below relies on this order.
        Sql = "SELECT Base.Datum, Base.Rooms_ID,Base.GastID FROM Rooms INNER JOIN Base ON Rooms.Rooms_ID = Base.Rooms_ID " &
            "WHERE  Rooms.Categorys_ID={$} AND Base.CID={$} AND Base.Wartezimmer={!} AND BInaktiv={!} AND " &
            "(Base.Datum BETWEEN {@} AND {@}) AND (Base.Rooms_ID <> '') Order BY Datum, Rooms.Rooms_ID;"
        Sql = pp.ConDB.ImplantSQL(Sql, pp.CID & mKategorie, pp.CID, False, False, mVon, mBis)

        RoomID = 0 : DirsID = 0
        R = pp.ConDB.ReaderRead(Sql)
        While R.Read
            cDatum = pp.ConDB.GetDate(0, R)
            ' Gastname holds the Rooms_ID text minus its first two characters and is what the loop
            ' compares to tell one room from the next.
            Gastname = pp.ConDB.GetString(1, R).Substring(2)
            Dim GID As Integer = pp.ConDB.GetInt(2, R)

            ' A new date closes the previous day. d starts at the Date default, which is before
            ' MinDatum, so the first row closes nothing. Example: rows for the 5th with rooms A,
            ' A, B and a channel guest in C give RoomID 2 and DirsID 1 when the 6th begins.
            If cDatum <> d Then
                If d > MinDatum Then ' Dann ist der letzte Tag abgeschlossen
                    ListEintrag(d, RoomID, DirsID)
                End If
                RoomID = 0 : DirsID = 0
                d = cDatum
                c = Gastname
                ' A room counts as contingent only when the guest on its first row is among the
                ' collected channel guests; otherwise, or with Kontingentfreigabe not "1", it
                ' counts as occupied.
                Dim GF As Boolean = False
                If cConfig.Kontingentfreigabe = "1" Then
                    For Each GID2 In GastID
                        If GID = GID2 Then
                            GF = True
                            Exit For
                        End If
                    Next
                End If
                If GF = True Then DirsID = 1 Else RoomID = 1
            ElseIf Gastname <> c Then
                Dim GF As Boolean = False
                If cConfig.Kontingentfreigabe = "1" Then
                    For Each GID2 In GastID
                        If GID = GID2 Then
                            GF = True
                            Exit For
                        End If
                    Next
                End If
                If GF = True Then DirsID = DirsID + 1 Else RoomID = RoomID + 1
                c = Gastname
            End If
        End While
        pp.ConDB.ReaderClos(R)
        ' The last day has no later date to close it, so it is written here.
        If d > MinDatum Then ' Nach Ende der loop muss nochmal der letzte Tag abgeschlossen werden
            ListEintrag(d, RoomID, DirsID)
        End If

    End Sub

    ''' <summary>
    ''' Only occupied rooms are subtracted, so contingent rooms stay in FreieZimmer; a date without
    ''' an entry is ignored.
    ''' </summary>
    Private Sub ListEintrag(ByVal Datum As Date, ByVal Anzbelegt As Integer, ByVal AnzDirs As Integer)
        Dim Obj As ClsFreeRoom
        For Each Obj In List
            If Obj.Datum = Datum Then
                Obj.BelegteZimmer = Anzbelegt
                Obj.DirsZimmer = AnzDirs
                Obj.FreieZimmer = Obj.VorhandeneZimmer - Anzbelegt
                Exit Sub
            End If
        Next
    End Sub

    Friend ReadOnly Property Kategorie() As String
        Get
            Return (mKategorie)
        End Get
    End Property
    Friend ReadOnly Property VonDatum() As Date
        Get
            Return (mVon)
        End Get
    End Property

    Friend ReadOnly Property BisDatum() As Date
        Get
            Return (mBis)
        End Get
    End Property

    Friend ReadOnly Property Item(ByVal Index As Integer) As ClsFreeRoom
        Get
            Return (List.Item(Index))
        End Get
    End Property
    ''' <summary>
    ''' Compares the full Date value and returns Nothing when no day in the list matches.
    ''' </summary>
    Friend ReadOnly Property ItemToDate(ByVal Datum As Date) As ClsFreeRoom
        Get
            For Each Obj As ClsFreeRoom In List
                If Obj.Datum = Datum Then Return (Obj)
            Next
            Return Nothing
        End Get
    End Property
End Class
