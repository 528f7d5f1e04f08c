''' <summary>
''' Builds a per-day table of available, occupied and free rooms for one category over a date range.
''' Either constructor stores the range and category, then LeseDatenAlle fills the inherited list
''' with one ClsFreeRoom per day from a count query, and each day's free count starts at its
''' available count. A second query over bookings counts distinct rooms per day, and ListEintrag
''' writes that count into the matching day, lowering its free count. Item and ItemToDate then read
''' the finished entries by position or by date.
''' </summary>
Public Class ClsFreeRoom
    Private mDatum As Date
    Private mVorhandeneZimmer As Integer = 0
    Private mBelegteZimmer As Integer = 0
    Private mFreieZimmer As Integer = 0

    Friend Property FreieZimmer() As Integer
        Get
            Return mFreieZimmer
        End Get
        Set(ByVal Value As Integer)
            mFreieZimmer = Value
        End Set
    End Property

    Friend Property BelegteZimmer() As Integer
        Get
            Return mBelegteZimmer
        End Get
        Set(ByVal Value As Integer)
            mBelegteZimmer = Value
        End Set
    End Property

    Friend Property VorhandeneZimmer() As Integer
        Get
            Return mVorhandeneZimmer
        End Get
        Set(ByVal Value As Integer)
            mVorhandeneZimmer = Value
        End Set
    End Property

    Friend Property Datum() As Date
        Get
            Return mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
    End Property
End Class

Public Class ClsFreeRooms
    Inherits CollectionBase

    ''' <summary>
    ''' Holds only the entry being built in LeseDatenAlle; each day gets a new instance before it is
    ''' added to the list.
    ''' </summary>
    Private Fz As ClsFreeRoom
    Private mVon As Date
    Private mBis As Date
    Private mKategorie As String = ""

    ''' <summary>
    ''' Same as the three-argument constructor with an empty category, so the category filter in
    ''' both queries receives only the pp.CID value.
    ''' </summary>
    Public Sub New(ByVal Von As Date, ByVal Bis As Date)

        Me.mVon = Von
        Me.mBis = Bis
        Me.mKategorie = ""


        list.clear()
        LeseDatenAlle()
    End Sub

    Public Sub New(ByVal Von As Date, ByVal Bis As Date, ByVal Kategorie As String)

        Me.mVon = Von
        Me.mBis = Bis
        Me.mKategorie = Kategorie


        list.clear()
        LeseDatenAlle()
    End Sub

    ''' <summary>
    ''' The two phases must stay in this order: the first creates the day entries, and the second
    ''' only updates existing ones, so booked days with no entry from the first phase are ignored.
    ''' </summary>
    Private Sub LeseDatenAlle()
        Dim I As Double
        Dim DR3 As OleDb.OleDbDataReader
        Dim AktuellesDatum As Date
        Dim SQL As String
        Dim AktuelleID As String = ""
        Dim vorigeID As String = ""
        Dim NN As Integer
        Dim Tag As Date

        '++ alle vorhandenen Zimmer
        For I = mVon.ToOADate To mBis.ToOADate
            SQL = "SELECT Count(Rooms_ID) as X FROM Rooms WHERE Categorys_ID={$} AND Wartezimmer={!} and CID={$} AND ({@}>= VerfuegbarAb OR VerfuegbarAb IS NULL);"
            ' Arguments follow the placeholder order of the template: the category filter (pp.CID
            ' followed by the category), False for Wartezimmer, pp.CID, and the current day, which
            ' admits only rooms whose VerfuegbarAb is empty or not later than that day.
            SQL = pp.ConDB.ImplantSQL(SQL, pp.CID & mKategorie, False, pp.CID, Date.FromOADate(I))

            DR3 = pp.ConDB.ReaderRead(SQL)
            ' A COUNT without GROUP BY returns exactly one row, so this loop adds one entry per
            ' day.
            Do While DR3.Read
                Fz = New ClsFreeRoom
                With Fz
                    .Datum = Date.FromOADate(I)
                    .VorhandeneZimmer = pp.ConDB.GetInt(0, DR3)
                    ' Days without bookings keep this value, because only ListEintrag lowers it.
                    .FreieZimmer = .VorhandeneZimmer
                End With
                list.Add(Fz)
            Loop
            pp.ConDB.ReaderClos(DR3)
        Next

        '++ alle belegten Zimmer

        SQL = "SELECT Base.Datum, Base.Rooms_ID FROM Rooms INNER JOIN Base ON Rooms.Rooms_ID = Base.Rooms_ID " & _
                "WHERE  Rooms.Categorys_ID={$} AND Base.CID={$} AND Base.Wartezimmer={!} AND (Base.Datum BETWEEN {@} AND {@}) AND (Base.Rooms_ID <> '') " & _
                "Order BY Datum, Rooms.Rooms_ID;"


        '-- SQL
        SQL = pp.ConDB.ImplantSQL(SQL, pp.CID & mKategorie, pp.CID, False, mVon, mBis)

        NN = 0

        ' The ORDER BY is essential: the loop compares each row only with the one before, so all
        ' rows for one room on one day must be adjacent for that room to be counted once.
        DR3 = pp.ConDB.ReaderRead(SQL)

        Do While DR3.Read
            Tag = pp.ConDB.GetDate(0, DR3)                                  '-- Tagesdatum
            ' Substring(2) drops the first two characters of the room ID before rooms are
            ' compared.
            AktuelleID = pp.ConDB.GetString(1, DR3).Substring(2)            '-- Raum

            ' Example rows (A, xx101), (A, xx101), (A, xx102), (B, xx101): the second row changes
            ' nothing, the third raises NN to 2, the fourth writes 2 for day A and restarts NN at
            ' 1, and the call after the loop writes 1 for day B.
            If Tag <> AktuellesDatum Then                                   '-- Wenn erste Zimmer vom Tag
                If AktuellesDatum > MinDatum Then                           '-- Wenn nicht der erste Tag, dan den letzten Tag eintragen.
                    ListEintrag(AktuellesDatum, NN)
                End If
                AktuellesDatum = Tag                                        '-- neuen Tag Festlegen
                NN = 1                                                      '-- Zaehler auf 1. stellen
                vorigeID = AktuelleID                                       '-- neuen Raum Festlegen
            ElseIf AktuelleID <> vorigeID Then                              '-- noch der selbe Tag aber ein anderes Zimmer
                NN += 1
                vorigeID = AktuelleID                                       '-- neuen Raum Festlegen
            End If

        Loop
        pp.ConDB.ReaderClos(DR3)

        ' Without this call the last day read would never be written, since a day is written only
        ' when a later day starts.
        If AktuellesDatum > MinDatum Then ListEintrag(AktuellesDatum, NN)   '- Letzter Tag eintragen.


    End Sub

    ''' <summary>
    ''' Updates only the first entry whose Datum equals the given day exactly, time included; if
    ''' none matches, nothing changes. The free count becomes negative when more rooms are occupied
    ''' than available.
    ''' </summary>
    Private Sub ListEintrag(ByVal Datum As Date, ByVal Anzbelegt As Integer)
        Dim N As ClsFreeRoom
        For Each N In list
            With N
                If .Datum = Datum Then
                    .BelegteZimmer = Anzbelegt
                    .FreieZimmer = .VorhandeneZimmer - Anzbelegt
                    Exit For
                End If
            End With
        Next
    End Sub

    Friend ReadOnly Property Kategorie() As String
        Get
            Kategorie = mKategorie
        End Get
    End Property

    Friend ReadOnly Property VonDatum() As Date
        Get
            VonDatum = mVon
        End Get
    End Property
    Friend ReadOnly Property BisDatum() As Date
        Get
            BisDatum = mBis
        End Get
    End Property
    Default Friend ReadOnly Property Item(ByVal Index As Integer) As ClsFreeRoom
        Get
            Item = list(Index)
        End Get
    End Property
    ''' <summary>
    ''' Linear search by exact Date equality; it returns Nothing when no day matches, so callers
    ''' must check the result before use.
    ''' </summary>
    Friend ReadOnly Property ItemToDate(ByVal Datum As Date) As ClsFreeRoom
        Get
            Dim N As ClsFreeRoom
            For Each N In list
                If N.Datum = Datum Then
                    ItemToDate = N
                    Exit Property
                End If
            Next
            Return Nothing
        End Get
    End Property

End Class
