' Answers availability questions for a date range: free rooms and beds per category, which rooms
' are free, how many rooms exist, and an average price per category. The range, category and CID
' live in fields. The public methods set those fields and then call FreieZimmerZurKategorie, which
' reads them and writes the free room and bed counts back into fields. GetKatRessourcen drives
' that helper once per category and adds GetSchnittpreis, which reads the same fields, so these
' calls depend on the fields being set first.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Friend Class clsKatRessourcen
	Private mKategorie As String = ""
	Private mSchnittpreis As String
	Private mFreieZimmer As Integer = 0
	Private mFreieBetten As Integer = 0
	''' <summary>
	''' The range defaults to Cnf.Arbeitsdatum as it was when the object was created.
	''' </summary>
	Private mVon As Date = Cnf.Arbeitsdatum
	Private mBis As Date = Cnf.Arbeitsdatum
    Private mCid As String = Cnf.CID
	
	
	''' <summary>
	''' Uses whatever range and category are already in the fields, set at construction, through the
	''' properties or by an earlier call.
	''' </summary>
	Friend Sub GetFreieRessourcen()
		FreieZimmerZurKategorie()
	End Sub
	
	Friend Sub GetFreieRessourcen(ByVal Von As Date, ByVal Bis As Date)
		mVon = Von
		mBis = Bis
		FreieZimmerZurKategorie()
	End Sub
	
	Friend Sub GetFreieRessourcen(ByVal Von As Date, ByVal Bis As Date, ByVal Kategorie As String)
		mVon = Von
		mBis = Bis
		mKategorie = Kategorie
		FreieZimmerZurKategorie()
	End Sub
	
	''' <summary>
	''' Counts every non-waiting room of the CID, including Sondernutzen rooms and rooms not yet
	''' available. CID "01" is used when Cnf.CID is Nothing.
	''' </summary>
	Friend Function GetAlleZimmer() As Integer
        Dim SQLString As String
        Dim CID As String


        If Cnf.CID Is Nothing Then
            CID = "01"
        Else
            CID = Cnf.CID
        End If
        SQLString = "SELECT COUNT(Rooms_ID) FROM Rooms WHERE Wartezimmer={!} AND CID={$};"
        SQLString = Fl.ImplantSQL(SQLString, False, CID)
        GetAlleZimmer = Con.ExecuteSCInt(SQLString)

    End Function

    ''' <summary>
    ''' Unlike the other overload, this one excludes Sondernutzen rooms and rooms whose VerfuegbarAb
    ''' lies after AbDatum.
    ''' </summary>
    Friend Function GetAlleZimmer(ByVal AbDatum As Date) As Integer
        Dim SQLString As String
        Dim CID As String


        If Cnf.CID Is Nothing Then
            CID = "01"
        Else
            CID = Cnf.CID
        End If
        SQLString = "SELECT Count(Rooms_ID) AS AnzahlvonRooms_ID FROM(Rooms) WHERE (((Wartezimmer)={!}) AND (Sondernutzen={!}) AND ((CID)={$}) AND ((VerfuegbarAb) Is Null Or (VerfuegbarAb)<={@}));"
        SQLString = Fl.ImplantSQL(SQLString, False, False, CID, AbDatum)
        GetAlleZimmer = Con.ExecuteSCInt(SQLString)

    End Function

    Friend Function GetKatRessourcen(ByVal Von As Date, ByVal Bis As Date) As DataTable
        Dim dt As DataTable
        ' Starts with room for 51 category numbers (indexes 0 to 50) and grows as needed.
        Dim KatNr(50) As String
        Dim SQLString As String
        Dim dr As OleDbDataReader
        Dim n As Integer = 0

        mVon = Von
        mBis = Bis


        SQLString = Fl.ImplantSQL("SELECT * FROM Categorys WHERE CID={$} ORDER BY Categorys_ID;", mCid)
        dr = Con.ReaderRead(SQLString)

        While dr.Read
            ' Doubling keeps resizing rare: at n = 51 the array grows to indexes 0 to 102.
            If n > UBound(KatNr) Then ReDim Preserve KatNr(n * 2)
            ' Column 0 of SELECT * is taken as the category ID, with its two-character prefix
            ' removed.
            KatNr(n) = Fl.GetString(0, dr).Substring(2)
            n += 1
        End While
        Con.ReaderClos(dr)

        'DataTable erstellen 
        dt = New DataTable("FreieZimmerBetten")
        Dim cols As DataColumnCollection
        Dim col As DataColumn = dt.Columns.Add("Kategorie", Type.GetType("System.String"))
        col.AllowDBNull = False
        ' Unique primary key, so a repeated category code makes Rows.Add throw.
        col.Unique = True

        cols = dt.Columns
        cols.Add("Zimmer", Type.GetType("System.Int32"))
        cols.Add("Betten", Type.GetType("System.Int32"))
        cols.Add("Schnittpreis", Type.GetType("System.String"))

        Dim pk(0) As DataColumn
        pk(0) = dt.Columns("Kategorie")
        dt.PrimaryKey = pk

        Dim NewRow As DataRow

        Dim u As Integer

        ' u is the last filled index; with no categories it is -1 and the loop adds no rows.
        u = n - 1
        n = 0

        Do Until n > u
            ' mKategorie is overwritten for every category, so after this method it holds the last
            ' one.
            mKategorie = KatNr(n)
            FreieZimmerZurKategorie()


            NewRow = dt.NewRow
            NewRow(0) = mKategorie
            NewRow(1) = mFreieZimmer
            NewRow(2) = mFreieBetten
            NewRow(3) = GetSchnittpreis()

            dt.Rows.Add(NewRow)

            n = n + 1
        Loop

        Return dt

    End Function

    ''' <summary>
    ''' Sums the average prices of up to three services of the current category and returns the sum
    ''' as currency text in the current culture. The category's Betten, clamped to 1..4, picks which
    ''' numbered columns are read. Betten 6 reads ALeistung4, BLeistung4 and CLeistung4; Betten 0
    ''' reads the columns ending in 1.
    ''' </summary>
    Private Function GetSchnittpreis() As String
        Dim DoubleBett As Integer = 1
        Dim ABedarfRate As String
        Dim BBedarfRate As String
        Dim CBedarfRate As String
        Dim BettenAnzahl As String = "1"
        Dim ALeistung As String = ""
        Dim BLeistung As String = ""
        Dim CLeistung As String = ""

        Dim Sum As Decimal = 0
        Dim von As Date = mVon
        ' The range handed to clsPreisFindung ends one day after mBis.
        Dim bis As Date = DateAdd(DateInterval.Day, 1, mBis)

        Dim SQLString As String
        Dim ds As OleDbDataReader
        Dim x As clsPreisFindung
        Dim Leistung As String

        SQLString = "SELECT Betten, ALeistung1, ALeistung2, ALeistung3,ALeistung4, " _
        & " BLeistung1, BLeistung2, BLeistung3, BLeistung4, " _
        & " CLeistung1, CLeistung2, CLeistung3, CLeistung4 FROM Categorys WHERE Categorys_ID = {$};"


        With Fl
        SQLString = .ImplantSQL(SQLString, mCid & mKategorie)
        ds = Con.ReaderRead(SQLString)

        While ds.Read
            DoubleBett = .GetInt("Betten", ds)

            If DoubleBett > 4 Then
                DoubleBett = 4
            End If
            If DoubleBett < 1 Then
                DoubleBett = 1
            End If
            BettenAnzahl = DoubleBett.ToString

            Leistung = .GetString("ALeistung" & BettenAnzahl, ds)
            ' A value of two characters or fewer is treated as empty and leaves the service unset.
            If Leistung.Length > 2 Then
                ALeistung = Leistung.Substring(2)
            End If
            Leistung = .GetString("BLeistung" & BettenAnzahl, ds)
            If Leistung.Length > 2 Then
                BLeistung = Leistung.Substring(2)
            End If
            Leistung = .GetString("CLeistung" & BettenAnzahl, ds)
            If Leistung.Length > 2 Then
                CLeistung = Leistung.Substring(2)
            End If
        End While
        Con.ReaderClos(ds)
        End With

        ' Each set service gets its own clsPreisFindung and adds its Schnittpreis. With no service
        ' set, the result is the formatted 0.
        If Not Fl.IsLeerStr(ALeistung) Then
            x = New clsPreisFindung(von, bis, ALeistung, "", mKategorie, DoubleBett)
            Sum = Sum + x.Schnittpreis
        End If
        If Not Fl.IsLeerStr(BLeistung) Then
            x = New clsPreisFindung(von, bis, BLeistung, "", mKategorie, DoubleBett)
            Sum = Sum + x.Schnittpreis
        End If
        If Not Fl.IsLeerStr(CLeistung) Then
            x = New clsPreisFindung(von, bis, CLeistung, "", mKategorie, DoubleBett)
            Sum = Sum + x.Schnittpreis
        End If
        Return FormatCurrency(Sum)

    End Function

    ''' <summary>
    ''' Lists rooms with no active Base entry of this CID on any day in the range. Only non-waiting,
    ''' non-Sondernutzen rooms available by Von are included, and an empty Kategorie lists all
    ''' categories. Room IDs lose their two-character prefix and form the primary key.
    ''' </summary>
    Friend Function GetZimRessourcen(ByVal Von As Date, ByVal Bis As Date, ByVal Kategorie As String) As DataTable
		Dim dt As DataTable
		Dim SQLString As String
		Dim dr As OleDbDataReader
		
		mVon = Von
		mBis = Bis
		mKategorie = Kategorie
		
		'DataTable erstellen
		dt = New DataTable("FreieZimmer")
		Dim cols As DataColumnCollection
		Dim col As DataColumn = dt.Columns.Add("Zimmer", Type.GetType("System.String"))
		col.AllowDBNull = False
		col.Unique = True
		
		cols = dt.Columns
		cols.Add("ZimmerName", Type.GetType("System.String"))
		cols.Add("Betten", Type.GetType("System.Int32"))
		cols.Add("Merkmal", Type.GetType("System.String"))

		
		Dim pk(0) As DataColumn
		pk(0) = dt.Columns("Zimmer")
		dt.PrimaryKey = pk
		
		SQLString = "SELECT Rooms_ID, RoomName, Betten, Merkmal FROM Rooms WHERE Rooms_ID <> All" _
		 & " (select Rooms_ID From Base WHERE Datum Between" _
		 & " {@} AND {@} AND CID ={$} AND BInaktiv={!}) AND CID={$} AND (VerfuegbarAb IS Null Or" _
		 & " VerfuegbarAb <={@}) AND Wartezimmer={!} AND Sondernutzen={!}"
		
		If mKategorie = "" Then
			' The arguments follow the placeholders in order; when the category filter is added,
			' the category ID is the last one.
			SQLString = Fl.ImplantSQL(SQLString & ";", mVon, mBis, mCid, False, mCid, mVon, False, False)
		Else
            SQLString = Fl.ImplantSQL(SQLString & " AND Categorys_ID={$};", mVon, mBis, mCid, False, mCid, mVon, False, False, mCid & mKategorie)
		End If
		
		dr = Con.ReaderRead(SQLString)
		
		While dr.Read
			Dim NewRow As DataRow = dt.NewRow
            NewRow(0) = Fl.GetString(0, dr).Substring(2)
			NewRow(1) = Fl.GetString(1, dr)
			NewRow(2) = Fl.GetInt(2, dr)
			NewRow(3) = Fl.GetString(3, dr)
			
			dt.Rows.Add(NewRow)
		End While
		
		Con.ReaderClos(dr)
		
		Return dt
		
	End Function
	
	''' <summary>
	''' A room counts as free only if it has no active Base entry on any day of the range. Unlike
	''' GetZimRessourcen, rooms with Sondernutzen are counted here.
	''' </summary>
	Private Sub FreieZimmerZurKategorie()
		Dim SQLString As String
		Dim dr As OleDbDataReader
		SQLString = "SELECT COUNT (Rooms_ID) as X, Sum(Betten) as Y FROM Rooms WHERE Rooms_ID <> All" _
		 & " (select Rooms_ID From Base WHERE Datum Between {@}" _
		 & " AND {@} AND BInaktiv={!}) AND Rooms.CID={$} AND (VerfuegbarAb IS Null Or" _
		 & " VerfuegbarAb <={@}) AND Wartezimmer={!}"
		
		If mKategorie = "" Then
			SQLString = Fl.ImplantSQL(SQLString & ";", mVon, mBis, False, mCid, mVon, False)
		Else
			SQLString = Fl.ImplantSQL(SQLString & " AND Categorys_ID={$};", mVon, mBis, False, mCid, mVon, False, mCid & mKategorie)
		End If
		
		dr = Con.ReaderRead(SQLString)
		
        ' The COUNT query returns one row; if nothing is read, the previous counts stay in place.
        If dr.Read Then
            mFreieZimmer = Fl.GetInt(0, dr)
            If Fl.SQLServer Then
                mFreieBetten = Fl.GetInt(1, dr)
            Else
                mFreieBetten = CInt(Fl.GetDbl(1, dr))
            End If

        End If
		
		Con.ReaderClos(dr)

    End Sub

    Friend ReadOnly Property FreieZimmer() As Integer
        Get
            FreieZimmer = mFreieZimmer
        End Get
    End Property

    Friend ReadOnly Property FreieBetten() As Integer
        Get
            FreieBetten = mFreieBetten
        End Get
    End Property

    Friend Property Kategorie() As String
        Get
            Kategorie = mKategorie
        End Get
        Set(ByVal value As String)
            mKategorie = value
        End Set
    End Property

    ''' <summary>
    ''' Setting Von or Bis changes the range used by the parameterless GetFreieRessourcen and by
    ''' GetSchnittpreis.
    ''' </summary>
    Friend Property Von() As Date
        Get
            Von = mVon
        End Get
        Set(ByVal value As Date)
            mVon = value
        End Set
    End Property

    Friend Property Bis() As Date
        Get
            Bis = mBis
        End Get
        Set(ByVal value As Date)
            mBis = value
        End Set
    End Property

End Class
