''' <summary>
''' Holds one ClsFreeRoom per day from Von to Bis with the available, occupied and free room counts
''' for one category.
''' </summary>
Public Class ClsFreeRooms
    Inherits System.Collections.CollectionBase

    Private Fz As ClsFreeRoom
    Private mVon, mBis As Date
    Private mKategorie As String = ""

    Sub New(ByVal Von As Date, ByVal Bis As Date)
        mVon = Von
        mBis = Bis
        mKategorie = ""
        List.Clear()
        LeseDatenAlle()
    End Sub

    Sub New(ByVal Von As Date, ByVal Bis As Date, ByVal Kategorie As String)
        'kategorie beginnt mit "-"
        mVon = Von
        mBis = Bis
        mKategorie = Kategorie
        List.Clear()
        LeseDatenAlle()
    End Sub

    Private Sub LeseDatenAlle()

        Dim Datum As Date
        Dim ZimBelegt, ZimFrei, DtStr As String
        Dim ZimZahl As Integer
        Dim Tag As Date
        Dim Dtr As OleDb.OleDbDataReader
        Dim Sql As String
        ZimFrei = ""
        ZimBelegt = ""
        'hier gilt: Bis ist größer als Von
        For i As Double = mVon.ToOADate To mBis.ToOADate
            'frei und belegt  feststellen
            'Erst mal alle Zimmer,  ohen darauf zu achten obder belegt or fresi ist
            Sql = "SELECT Count(Rooms_ID) as X FROM Rooms WHERE Categorys_ID={$} AND Wartezimmer={!} and CID={$} AND ({@}>= VerfuegbarAb OR VerfuegbarAb IS NULL);"
            Sql = ConDB.ImplantSQL(Sql, Cnf.CID & mKategorie, False, Cnf.CID, Date.FromOADate(i))

            Dtr = ConDB.ReaderRead(Sql)

            ' A COUNT query returns a single row, so this adds exactly one entry per day.
            Do While Dtr.Read
                Fz = New ClsFreeRoom
                With Fz
                    .Datum = Date.FromOADate(i)
                    .VorhandeneZimmer = ClsFuncLib.GetInt(0, Dtr)
                    'Vorhandenene Zimmer
                    .FreieZimmer = .VorhandeneZimmer
                    'Erst mal alle als frei betrachten
                    'Jedes Zimmer hat nur einen Reservierungsdatensatz pro Tag, Ein Zimmer wird nur als einmal bezeuchnet
                    'deshalb funktioniert die Selection 

                End With
                List.Add(Fz)
            Loop
            ConDB.ReaderClos(Dtr)
        Next


        'Jetzt die Zimmer bezogen für die Kategorien, nur einmal belegt zalen, auch Kategorieübergreifend
        'in Lange Leiste : Kategorie Namengleich zur Kategoie ID ohne "-" davor
        Sql = _
 "SELECT Base.Datum, Base.Rooms_ID " & _
 "FROM Rooms INNER JOIN Base ON Rooms.Rooms_ID = Base.Rooms_ID " & _
 "WHERE  Rooms.Categorys_ID={$} AND Base.CID={$} AND " & _
 "Base.Wartezimmer={!} AND (Base.Datum BETWEEN {@} AND {@}) AND (Base.Rooms_ID <> '') " & _
 "Order BY Datum, Rooms.Rooms_ID;"
        Sql = ConDB.ImplantSQL(Sql, Cnf.CID & mKategorie, Cnf.CID, False, mVon, mBis)
        ZimZahl = 0
        Dtr = ConDB.ReaderRead(Sql)
        ' Rows arrive grouped by date. A day's count is written only when the next date begins, or
        ' after the loop for the last one.
        While Dtr.Read

            Tag = ClsFuncLib.GetDate(0, Dtr)
            ' Rooms_ID must have at least two characters, otherwise Substring throws.
            DtStr = ClsFuncLib.GetString(1, Dtr).Substring(2)
            'ab dem dritten Zeichen steht die Zimmernummer im String

            If Tag <> Datum Then
                'neues Datum
                If Datum > MinDatum Then
                    ' Writes the count of the day just finished before counting starts for the new
                    ' one.
                    ListEintrag(Datum, ZimZahl)

                End If

                Datum = Tag
                ZimZahl = 1
                ZimBelegt = DtStr
            Else
                'gleiches Datum
                If DtStr <> ZimBelegt Then
                    'nur zälen wenn Zimmer nicht gleichist
                    ZimZahl = ZimZahl + 1
                    ZimBelegt = DtStr
                End If
            End If

        End While
        ConDB.ReaderClos(Dtr)
        'Beim letzten Datensatz ist es notwendig den Datensatzvorhanden datenzu schreiben
        If Datum > MinDatum Then
            ' The last date never sees a change of date inside the loop, so its count is written
            ' here.
            ListEintrag(Datum, ZimZahl)
        End If
    End Sub

    ''' <summary>
    ''' Updates only the first entry with an equal date, so the time of day must match too. A date
    ''' with no entry is dropped silently. Free is not clamped: 10 available with 12 occupied gives
    ''' -2.
    ''' </summary>
    Private Sub ListEintrag(ByVal Datum As Date, ByVal Anzbelegt As Integer)
        Dim Zeile As ClsFreeRoom
        For Each Zeile In List
            With Zeile
                If .Datum = Datum Then
                    .BelegteZimmer = Anzbelegt
                    .FreieZimmer = .VorhandeneZimmer - Anzbelegt
                    Exit Sub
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
            Item = CType(List(Index), ClsFreeRoom)
        End Get
    End Property

    ''' <summary>
    ''' Linear search over the days. Returns Nothing when no entry has this exact date and time.
    ''' </summary>
    Friend ReadOnly Property ItemToDate(ByVal Datum As Date) As ClsFreeRoom
        Get
            'einen eintrag in der Collection Suchen
            Dim Zeile As ClsFreeRoom
            For Each Zeile In List
                If Zeile.Datum = Datum Then
                    ItemToDate = Zeile
                    Exit Property
                End If
            Next
            ItemToDate = Nothing
        End Get
    End Property
End Class
