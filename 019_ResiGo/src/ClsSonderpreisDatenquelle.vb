Imports ResiGo
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Klasse zum aufbau eines Daten-Adapters bei der Eingabe von Tagespreisen
''' </summary>
Friend Class ClsSonderpreisDatenquelle
    ''' <summary>
    '''Datenquelle für Kalendermodul initialisieren
    ''' </summary>
    Dim dtEvents As DataTable
    ''' <summary>
    ''' Sets up the columns once. getBPLEreignisse fills them by position, so their order must match
    ''' the order of its SELECT list.
    ''' </summary>
    Friend Sub New()
        dtEvents = New DataTable("Events")
        With dtEvents.Columns
            .Add("Ereignis", Type.GetType("System.String"))
            .Add("Von", Type.GetType("System.DateTime"))
            .Add("Bis", Type.GetType("System.DateTime"))
            .Add("Rangfolge", Type.GetType("System.Int32"))
            .Add("Mo", Type.GetType("System.Boolean"))
            .Add("Di", Type.GetType("System.Boolean"))
            .Add("Mi", Type.GetType("System.Boolean"))
            .Add("Do", Type.GetType("System.Boolean"))
            .Add("Fr", Type.GetType("System.Boolean"))
            .Add("Sa", Type.GetType("System.Boolean"))
            .Add("So", Type.GetType("System.Boolean"))
            .Add("Farbe", Type.GetType("System.Int32"))
            .Add("Prioritaet", Type.GetType("System.Int32"))
            .Add("Font", Type.GetType("System.String"))
        End With
    End Sub
    ''' <summary>
    ''' Returns the events of the current CID whose span overlaps a grid of AnzTageImRaster days
    ''' starting at StartDatum, and passes their count back through mAnzEreinisse. The same
    ''' DataTable instance is cleared and refilled on every call, so a table handed out earlier
    ''' changes when this runs again.
    ''' </summary>
    Friend Function getBPLEreignisse(ByRef mAnzEreinisse As Integer, ByVal AnzTageImRaster As Integer, ByVal StartDatum As Date) As DataTable
        Dim SQLString As String
        Dim dtrEvents As OleDb.OleDbDataReader
        SQLString = "SELECT E.Events_ID, E.Von, E.Bis, EventGroups.Prioritaet, E.T1, E.T2, E.T3, E.T4, E.T5, E.T6, E.T7, EventGroups.Color, E.Prioritaet, EventGroups.Font " &
        "FROM EventGroups INNER JOIN Events AS E ON EventGroups.EventGroups_ID = E.EventGroups_ID " &
        "WHERE E.CID = {$} AND  von < {@} AND bis >= {@} " &
        "ORDER BY E.Prioritaet, EventGroups.Prioritaet DESC;"
        ' The arguments fill the placeholders in order: CID, then the grid end, then StartDatum.
        ' Example: StartDatum 1 March with 7 days gives Von before 8 March and Bis on or after 1
        ' March, so an event running 25 February to 2 March is included.
        SQLString = Fl.ImplantSQL(SQLString, Cnf.CID, DateAdd(DateInterval.Day, AnzTageImRaster, StartDatum), StartDatum)
        ' Datenquelle leeren 
        dtEvents.Clear()
        ' Reset before reading, so the count stays 0 when no row matches.
        mAnzEreinisse = 0
        '  Datenquelle aufbauen
        dtrEvents = Con.ReaderRead(SQLString)
        With Fl
            Do While dtrEvents.Read
                Dim dtNewRow As DataRow = dtEvents.NewRow
                ' The event ID loses its first two characters. Columns 1 to 13 map straight
                ' across: Von, Bis, group priority into Rangfolge, T1 to T7 into Mo to So, Color
                ' into Farbe, then the event's own Prioritaet and the group Font.
                dtNewRow(0) = .GetString(0, dtrEvents).Substring(2)
                dtNewRow(1) = .GetDate(1, dtrEvents)
                dtNewRow(2) = .GetDate(2, dtrEvents)
                dtNewRow(3) = .GetInt(3, dtrEvents)
                dtNewRow(4) = .GetBool(4, dtrEvents)
                dtNewRow(5) = .GetBool(5, dtrEvents)
                dtNewRow(6) = .GetBool(6, dtrEvents)
                dtNewRow(7) = .GetBool(7, dtrEvents)
                dtNewRow(8) = .GetBool(8, dtrEvents)
                dtNewRow(9) = .GetBool(9, dtrEvents)
                dtNewRow(10) = .GetBool(10, dtrEvents)
                dtNewRow(11) = .GetInt(11, dtrEvents)
                dtNewRow(12) = .GetInt(12, dtrEvents)
                dtNewRow(13) = .GetString(13, dtrEvents)
                dtEvents.Rows.Add(dtNewRow)
                mAnzEreinisse += 1
            Loop
        End With
        ' The reader is closed only after every row has been copied into the table.
        Con.ReaderClos(dtrEvents)
        Return dtEvents
    End Function
End Class
''' <summary>
''' Klasse zur Kalkulation eines Buchungsselektors 
''' </summary>
Friend Class cSonderpreisKategorie
    Private mKategorie As String
    Private mPersonen As Integer
    Private mDisplay As String
    ''' <summary>
    ''' Holds one price per day, counted from the Von date given to LadePreise. Index 0 is that
    ''' first day.
    ''' </summary>
    Private mPreise As ArrayList
    Friend ReadOnly Property Preise() As ArrayList
        Get
            Return mPreise
        End Get
    End Property
    Friend Property Kategorie() As String
        Get
            Return mKategorie
        End Get

        Set(ByVal value As String)
            mKategorie = value
        End Set
    End Property
    Friend Property Personen() As Integer
        Get
            Return mPersonen
        End Get
        Set(ByVal value As Integer)
            mPersonen = value
        End Set
    End Property
    Friend Property Display() As String
        Get
            Return mDisplay
        End Get
        Set(ByVal value As String)
            mDisplay = value
        End Set
    End Property
    Friend Sub New()
        mKategorie = ""
        mPersonen = 0
        mDisplay = ""
        mPreise = New ArrayList
    End Sub
    ''' <summary>
    ''' Preisliste für Von bis füllen
    ''' </summary>
    ''' <param name="Von">Datum Von</param>
    ''' <param name="Bis">Datum Bis</param>
    Friend Sub LadePreise(ByVal Von As Date, ByVal Bis As Date)
        Dim Tage As Long
        Dim mPreis As Decimal
        Dim mDatum As Date
        Dim mSql As String
        Dim mIndex As Integer
        ' The day count is inclusive of both ends, so the list gets Tage + 1 slots. If Bis is
        ' before Von, Tage is negative and no slot is added.
        Tage = DateDiff(DateInterval.Day, Von, Bis)
        ' Example: Von 1 March and Bis 3 March give Tage 2, so three zeros are added for indexes 0
        ' to 2. Days without a stored special price keep 0.
        For i = 0 To Tage
            mPreise.Add(0)
        Next
        ' Without a category, only the zero-filled list remains and the database is not read.
        If mKategorie <> "" Then
            ' The person count is clamped to the range 1 to 4, which matches the four entries that
            ' ladealle creates.
            If mPersonen < 1 Then mPersonen = 1
            If mPersonen > 4 Then mPersonen = 4
            mSql = "SELECT Preis, Datum FROM Sonderpreise WHERE Categorys_ID={$} AND Datum Between {@} and {@} AND Personen={#};"
            ' Cnf.CID goes in front of the category, whose first two characters ladealle stripped
            ' from Categorys_ID.
            mSql = Fl.ImplantSQL(mSql, Cnf.CID & mKategorie, Von, Bis, mPersonen)
            Dim dtrSonderpreise As OleDb.OleDbDataReader
            dtrSonderpreise = Con.ReaderRead(mSql)
            Do While dtrSonderpreise.Read
                mPreis = Fl.GetDec(0, dtrSonderpreise)
                mDatum = Fl.GetDate(1, dtrSonderpreise)
                ' The row date becomes a list index. Example: with Von 1 March, a price dated 2
                ' March lands at index 1. Because of the Between filter, the index stays within 0
                ' to Tage.
                mIndex = DateDiff(DateInterval.Day, Von, mDatum)
                mPreise(mIndex) = mPreis
            Loop
            Con.ReaderClos(dtrSonderpreise)
        End If
    End Sub
End Class
''' <summary>
''' Holds the selectable entries for special prices, one per category and person count, each already
''' loaded with its daily prices for the range given to the constructor.
''' </summary>
Friend Class cSonderpreisKategorien
    Inherits CollectionBase
    Private iVon As Date
    Private iBis As Date
    ''' <summary>
    ''' The dates are stored before ladealle runs, because LadePreise reads them for every entry.
    ''' </summary>
    Friend Sub New(ByVal von As Date, ByVal bis As Date)
        iVon = von
        iBis = bis
        ladealle()
    End Sub
    Default Friend ReadOnly Property Item(ByVal Index As Integer) As cSonderpreisKategorie
        Get
            Return CType(List.Item(Index), cSonderpreisKategorie)
        End Get
    End Property
    Private Sub ladealle()
        Dim mOwner As cSonderpreisKategorie
        Dim mkat As String = ""
        ' Only categories of the current CID with Sondernutzen false are offered.
        Dim mSQLString = "SELECT Categorys_ID, Betten FROM Categorys WHERE Sondernutzen={!} AND CID={$};"
        mSQLString = Fl.ImplantSQL(mSQLString, False, Cnf.CID)
        Dim dtrCategorys As OleDb.OleDbDataReader
        dtrCategorys = Con.ReaderRead(mSQLString)
        With Fl
            Do While dtrCategorys.Read
                ' The first two characters of Categorys_ID are dropped here.
                mkat = .GetString(0, dtrCategorys).Substring(2)
                Dim mMax As Integer = .GetInt(1, dtrCategorys)
                ' Creates one entry per person count up to the bed count. Example: Betten 3 gives
                ' the entries /-1, /-2 and /-3. Values of i above 4 create nothing, and Betten 0
                ' or less adds no entry.
                For i = 1 To mMax
                    If i = 1 Then
                        mOwner = New cSonderpreisKategorie
                        mOwner.Display = mkat & "/-1 " & Mu.TransText("eine Person")
                        mOwner.Kategorie = mkat
                        mOwner.Personen = 1
                        List.Add(mOwner)
                    End If
                    If i = 2 Then
                        mOwner = New cSonderpreisKategorie
                        mOwner.Display = mkat & "/-2 " & Mu.TransText("zwei Personen")
                        mOwner.Kategorie = mkat
                        mOwner.Personen = 2
                        List.Add(mOwner)
                    End If
                    If i = 3 Then
                        mOwner = New cSonderpreisKategorie
                        mOwner.Display = mkat & "/-3 " & Mu.TransText("drei Personen")
                        mOwner.Kategorie = mkat
                        mOwner.Personen = 3
                        List.Add(mOwner)
                    End If
                    If i = 4 Then
                        mOwner = New cSonderpreisKategorie
                        mOwner.Display = mkat & "/-4 " & Mu.TransText("vier und mehr Personen")
                        mOwner.Kategorie = mkat
                        mOwner.Personen = 4
                        List.Add(mOwner)
                    End If
                Next
            Loop
        End With
        ' The category reader is closed before the loop below, so only one reader is open while
        ' each LadePreise opens its own.
        Con.ReaderClos(dtrCategorys)
        For Each mOwner In List
            mOwner.LadePreise(iVon, iBis)
        Next
    End Sub
End Class
