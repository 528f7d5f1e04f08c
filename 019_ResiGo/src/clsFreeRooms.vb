' Builds per-day room and bed availability for a date range from the database and turns it into
' occupancy percentages. ClsFreeRoom holds one day's figures. ClsFreeRooms creates one entry per
' day in its constructor, then fills in booked rooms, persons, options and waiting-list counts for
' the matching dates, and keeps running totals across the whole range. ClsFreeCategorys builds one
' ClsFreeRooms per category and adds up their totals. All loading happens in the constructors, and
' nothing reloads afterwards.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb


''' <summary>
''' Holds one day's capacity and usage. The Freie values are plain fields set by the owning
''' collection; they are not recomputed here from the Vorhandene and Belegte values.
''' </summary>
Friend Class ClsFreeRoom
	
	''' <summary>
	''' Stays at MinDatum until the collection assigns the day; ClsFreeRooms finds entries by
	''' comparing this value.
	''' </summary>
	Private mDatum As Date
	Private mVorhandeneZimmer As Integer
	Private mVorhandeneBetten As Integer
	Private mBelegteZimmer As Integer
	''' <summary>
	''' Filled from the sum of AnzPers over a day's bookings, so it counts persons rather than beds.
	''' </summary>
	Private mBelegteBetten As Integer
	Private mFreieZimmer As Integer
	Private mFreieBetten As Integer
    Private mOptionen As Integer
    Private mWarteliste As Integer
	''' <summary>
	''' Only caches the last value computed by AuslastungZimmer and is read nowhere else.
	''' </summary>
	Private mAuslastungZimmer As Single
	Private mAuslastungBetten As Single
	
	Friend Sub New()
		mDatum = MinDatum
		mVorhandeneZimmer = 0
		mVorhandeneBetten = 0
		mBelegteZimmer = 0
		mBelegteBetten = 0
		mFreieZimmer = 0
		mFreieBetten = 0
        mOptionen = 0
        mWarteliste = 0
		mAuslastungZimmer = 0
		mAuslastungBetten = 0
	End Sub
	
	Friend Property Warteliste() As Integer
		Get
            Warteliste = mWarteliste
		End Get
		Set(ByVal Wert As Integer)
            mWarteliste = Wert
		End Set
	End Property
	
	Friend Property Optionen() As Integer
		Get
			Optionen = mOptionen
		End Get
		Set(ByVal Wert As Integer)
			mOptionen = Wert
		End Set
	End Property
	
	Friend ReadOnly Property AuslastungBetten() As Single
		Get
			If mVorhandeneBetten > 0 Then
				' Recomputed on every read. The Integer operands go through VB's floating-point /,
				' so 3 of 4 beds gives 75, not 0. A day with no beds reports 0 instead of dividing
				' by zero.
				mAuslastungBetten = mBelegteBetten / mVorhandeneBetten * 100
			Else
				mAuslastungBetten = 0
			End If
			AuslastungBetten = mAuslastungBetten
		End Get
	End Property
	
	Friend ReadOnly Property AuslastungZimmer() As Single
		Get
            If mVorhandeneZimmer > 0 Then
                ' Same calculation for rooms: 2 of 8 booked rooms gives 25.
                mAuslastungZimmer = mBelegteZimmer / mVorhandeneZimmer * 100
            Else
                mAuslastungZimmer = 0
            End If
            AuslastungZimmer = mAuslastungZimmer
		End Get
	End Property
	
	Friend Property FreieBetten() As Integer
		Get
			FreieBetten = mFreieBetten
		End Get
		Set(ByVal Wert As Integer)
			mFreieBetten = Wert
		End Set
	End Property
	
	Friend Property FreieZimmer() As Integer
		Get
			FreieZimmer = mFreieZimmer
		End Get
		Set(ByVal Wert As Integer)
			mFreieZimmer = Wert
		End Set
	End Property
	
	Friend Property BelegteBetten() As Integer
		Get
			BelegteBetten = mBelegteBetten
		End Get
		Set(ByVal Wert As Integer)
			mBelegteBetten = Wert
		End Set
	End Property
	
	Friend Property BelegteZimmer() As Integer
		Get
			BelegteZimmer = mBelegteZimmer
		End Get
		Set(ByVal Wert As Integer)
			mBelegteZimmer = Wert
		End Set
	End Property
	
	Friend Property VorhandeneBetten() As Integer
		Get
			VorhandeneBetten = mVorhandeneBetten
		End Get
		Set(ByVal Wert As Integer)
			mVorhandeneBetten = Wert
		End Set
	End Property
	
	Friend Property VorhandeneZimmer() As Integer
		Get
			VorhandeneZimmer = mVorhandeneZimmer
		End Get
		Set(ByVal Wert As Integer)
			mVorhandeneZimmer = Wert
		End Set
	End Property
	
	Friend Property Datum() As Date
		Get
			Datum = mDatum
		End Get
		Set(ByVal Wert As Date)
			mDatum = Wert
		End Set
	End Property
End Class
	
''' <summary>
''' Collection of ClsFreeRoom entries, one per day from mVon to mBis, plus totals over all days. The
''' totals add each day's figures, so they are room-nights and bed-nights: 10 rooms over 3 days give
''' VorhandeneZimmer 30.
''' </summary>
Friend Class ClsFreeRooms
	Inherits CollectionBase
	
	''' <summary>
	''' Reused as the loop variable by several methods, so it holds no value that lasts between
	''' calls.
	''' </summary>
	Private Fz As ClsFreeRoom
	Private mVon As Date
	Private mBis As Date
	''' <summary>
	''' Empty means all categories. Otherwise this is a category code without the two-character
	''' prefix, which the queries add back from Cnf.CID.
	''' </summary>
	Private mKategorie As String = ""
	Private mBelegteBetten As Integer = 0
	Private mBelegteZimmer As Integer = 0
	Private mVorhandeneBetten As Integer = 0
	Private mVorhandeneZimmer As Integer = 0
	Private mAuslastungBetten As Single = 0
	Private mAuslastungZimmer As Single = 0
	''' <summary>
	''' Comma-separated, quoted list of the Rooms_ID values flagged Sondernutzen. LeseDatenAlle
	''' builds it, and the other queries here paste it into their NOT IN clauses.
	''' </summary>
	Private SonderNutzen As String = ""
	
	''' <summary>
	''' Creates an empty collection with zero totals; no data is read.
	''' </summary>
	Friend Sub New()
		MyBase.New()
		List.Clear()
	End Sub
	
	Friend Sub New(ByVal Von As Date, ByVal Bis As Date)
		mVon = Von
		mBis = Bis
		mKategorie = ""
		
		List.Clear()
		LeseDatenAlle()
		
	End Sub
	
	''' <summary>
	''' Same as the two-date constructor, but limited to rooms of one category.
	''' </summary>
	Friend Sub New(ByVal Von As Date, ByVal Bis As Date, ByVal Kategorie As String)
		mVon = Von
		mBis = Bis
		mKategorie = Kategorie
		
		List.Clear()
		LeseDatenAlle()
		
	End Sub

    ''' <summary>
    ''' Counts Base rows flagged WarteZimmer per date and writes each count into the matching day
    ''' entry. It runs only from LeseDatenAlle, after SonderNutzen and the day entries exist. Dates
    ''' missing from the list are dropped, and days without rows keep 0. The query does not filter
    ''' by mKategorie, so a category collection still gets counts for all rooms outside
    ''' SonderNutzen.
    ''' </summary>
    Private Sub LeseWarteListe()
        Dim SQLString As String
        Dim dr As OleDbDataReader
        Dim dc As Date
        Dim ia As Integer

        SQLString = "SELECT Base.Datum, Count(Base.Rooms_ID) AS x FROM Base " _
                    & "WHERE  Base.Rooms_ID NOT IN (" & SonderNutzen & ") AND Base.CID={$} And " _
                    & "Base.WarteZimmer={!} AND Base.Datum Between {@} And {@} AND BInaktiv={!} " _
                    & "GROUP BY Base.Datum ORDER BY Base.Datum;"


        ' The arguments follow the placeholders in order: CID for {$}, True for the first {!}, the
        ' range for the two {@}, and False for BInaktiv.
        SQLString = Fl.ImplantSQL(SQLString, Cnf.CID, True, mVon, mBis, False)

        dr = Con.ReaderRead(SQLString)

        If Not dr Is Nothing Then
            While dr.Read
                dc = Fl.GetDate(0, dr)
                ia = Fl.GetInt(1, dr)

                ' Scans all days for every result row, so the work grows with days times result
                ' rows.
                For Each Fz In List
                    With Fz
                        If .Datum = dc Then
                            .Warteliste = ia
                        End If
                    End With

                Next Fz

            End While

            Con.ReaderClos(dr)
        Else
            Fl.SchreibProblemLog("LeseWarteListe " & SQLString)
        End If
    End Sub

    ''' <summary>
    ''' Counts Base rows per date whose guest has OptionGesetzt and stores the count as Optionen.
    ''' The rules are the same as in LeseWarteListe: it relies on SonderNutzen and the existing day
    ''' entries, and it is not limited to mKategorie.
    ''' </summary>
    Private Sub LeseOptionen()
		
		'Liest den Optionsbestand pro Tag
        Dim SQLString As String
		Dim dr As OleDbDataReader
		Dim dc As Date
		Dim ia As Integer

        SQLString = "SELECT Base.Datum, Count(Base.Rooms_ID) AS X" _
                    & " FROM Guests RIGHT JOIN Base ON Guests.GastID = Base.GastID " _
                    & "WHERE Base.Rooms_ID NOT IN (" & SonderNutzen & ") AND Guests.CID={$} AND Guests.OptionGesetzt={!} AND Base.Datum Between" _
                    & " {@} And {@} AND GInaktiv={!} AND BInaktiv={!} GROUP BY Base.Datum ORDER BY Base.Datum; "

		SQLString = Fl.ImplantSQL(SQLString, Cnf.CID, True, mVon, mBis, False, False)


		dr = Con.ReaderRead(SQLString)

        If Not dr Is Nothing Then
            While dr.Read
                dc = Fl.GetDate(0, dr)
                ia = Fl.GetInt(1, dr)


                For Each fr As ClsFreeRoom In List
                    With fr
                        If .Datum = dc Then
                            .Optionen = ia
                        End If
                    End With

                Next fr

            End While

            Con.ReaderClos(dr)
        Else
            Fl.SchreibProblemLog("LeseOptionen " & SQLString)
        End If

    End Sub

    ''' <summary>
    ''' Loads the collection in four steps. First it collects the Sondernutzen room IDs, then it
    ''' creates one entry per day with its available rooms and beds. Next it folds the booked rooms
    ''' and persons into those entries, and finally it adds option and waiting-list counts. The
    ''' later steps only update entries created in the second step.
    ''' </summary>
    Private Sub LeseDatenAlle()

        ' Static keeps this flag between calls on the same instance, so a nested call made while a
        ' load is in progress returns without doing anything.
        Static Runn As Boolean

        'Liest die Buchungen pro Tag
		
		Dim SQLString As String
		Dim dr As OleDbDataReader
		Dim dc As Date
		Dim sc As String
		Dim dc2 As Date
		Dim ic As Integer
		Dim id As Double
		Dim id2 As Integer
		
		
		If Not Runn Then
			
			Runn = True
			
			sc = ""
			Dim sc2 As String = ""
			SonderNutzen = ""

			SQLString = Fl.ImplantSQL("SELECT Rooms_ID FROM Rooms WHERE CID={$} AND Sondernutzen={!};", Cnf.CID, True)
			dr = Con.ReaderRead(SQLString)

			If Not dr Is Nothing Then
				While dr.Read
					' Each ID is quoted, with embedded apostrophes doubled. Rooms A1 and B2 give
					' ",'A1','B2'", and the leading comma is removed below.
					SonderNutzen &= ",'" & Replace(Fl.GetString(0, dr), "'", "''") & "'"
				End While

				Con.ReaderClos(dr)
			Else
				Fl.SchreibProblemLog("LeseAlleDaten " & SQLString)
			End If

			' With no Sondernutzen rooms the list becomes '', so NOT IN ('') remains valid SQL.
			If SonderNutzen.Length > 1 Then
				SonderNutzen = SonderNutzen.Substring(1)
			Else
				SonderNutzen = "''"
			End If
			
			' Makes one pass per calendar day, because the OLE date counter steps by 1. The 1st to
			' the 3rd of a month runs three times and creates three entries; a Bis before Von
			' creates none.
			For id = mVon.ToOADate To mBis.ToOADate
				
				' Counts rooms and beds that exist on that day: not in SonderNutzen, not a waiting
				' room, and with VerfuegbarAb on or before the day or not set.
				If Fl.IsLeerStr(mKategorie) Then
                    SQLString = "SELECT Count(Rooms_ID) as X, Sum(Betten) as Y FROM Rooms WHERE Rooms_ID NOT IN (" & SonderNutzen & ") AND Wartezimmer={!} and CID={$}" _
						  & " AND ({@}>= VerfuegbarAb OR VerfuegbarAb IS NULL);"
					SQLString = Fl.ImplantSQL(SQLString, False, Cnf.CID, Date.FromOADate(id))
				Else
                    SQLString = "SELECT Count(Rooms_ID) as X, Sum(Betten) as Y FROM Rooms WHERE Rooms_ID NOT IN (" & SonderNutzen & ") AND Categorys_ID={$} AND Wartezimmer={!} and CID={$}" _
					  & " AND ({@}>= VerfuegbarAb OR VerfuegbarAb IS NULL);"
					' Categorys_ID is compared against Cnf.CID followed by the category code.
					SQLString = Fl.ImplantSQL(SQLString, Cnf.CID & mKategorie, False, Cnf.CID, Date.FromOADate(id))
				End If
				
				dr = Con.ReaderRead(SQLString)

                If Not dr Is Nothing Then
                    ' The aggregate query has no GROUP BY and yields a single row, so each day
                    ' gets one entry.
                    While dr.Read
                        Fz = New ClsFreeRoom

                        With Fz
                            .Datum = Date.FromOADate(id)
                            .VorhandeneZimmer = Fl.GetInt(0, dr)

                            ' Sum(Betten) is read as an integer when Fl.SQLServer is set;
                            ' otherwise it is read as a double and converted with CInt.
                            If Fl.SQLServer Then
                                .VorhandeneBetten = Fl.GetInt(1, dr)
                            Else
                                .VorhandeneBetten = CInt(Fl.GetDbl(1, dr))
                            End If

                            ' Every day starts fully free. ListEintrag later subtracts bookings,
                            ' but only for dates that have any.
                            .FreieZimmer = .VorhandeneZimmer
                            .FreieBetten = .VorhandeneBetten

                            'summieren
                            mVorhandeneBetten += .VorhandeneBetten
                            mVorhandeneZimmer += .VorhandeneZimmer

                        End With
                        'Eintrag in dieList
                        List.Add(Fz)

                    End While

                    Con.ReaderClos(dr)
                Else
                    Fl.SchreibProblemLog("LeseAlleDaten " & SQLString)
                End If


			Next id
			
			' With a category, rooms are joined to filter on Categorys_ID and excluded by their
			' own Sondernutzen flag. Without one, the SonderNutzen list is used instead. Both
			' queries sort rows by date and room, which the grouping loop below depends on.
			If Not Fl.IsLeerStr(mKategorie) Then
				SQLString = "SELECT Base.Datum, Base.Rooms_ID, Base.AnzPers FROM Rooms INNER JOIN Base ON Rooms.Rooms_ID = Base.Rooms_ID" _
						& " WHERE Rooms.Sondernutzen={!} AND Rooms.Categorys_ID={$} AND Base.CID={$} AND Base.Wartezimmer={!} AND (Base.Datum BETWEEN" _
						& " {@} AND {@}) AND (Base.Rooms_ID <> '') AND BInaktiv={!} Order BY Datum, Rooms.Rooms_ID;"
				SQLString = Fl.ImplantSQL(SQLString, False, Cnf.CID & mKategorie, Cnf.CID, False, mVon, mBis, False)
			Else

                SQLString = "SELECT Datum, Rooms_ID, AnzPers FROM Base WHERE Rooms_ID NOT IN (" & SonderNutzen & ") AND CID={$} AND Wartezimmer={!} AND (Datum BETWEEN {@} AND {@})" _
                        & " AND (Base.Rooms_ID <> '') AND BInaktiv={!} Order BY Datum, Base.Rooms_ID;"

                SQLString = Fl.ImplantSQL(SQLString, Cnf.CID, False, mVon, mBis, False)

			End If

			ic = 0
			id2 = 0
			Dim id3 As Integer = 0
			dr = Con.ReaderRead(SQLString)

            If Not dr Is Nothing Then
                While dr.Read

                    dc = Fl.GetDate(0, dr)
                    ' The first two characters of the room ID are dropped before rooms are
                    ' compared.
                    sc = Fl.GetString(1, dr).Substring(2)
                    id2 = Fl.GetInt(2, dr)

                    ' Works as a control break on the date. When the date changes, the previous
                    ' date's totals are flushed and counting restarts with this row's room. Within
                    ' a date, only a change of room starts a new count, and persons are added only
                    ' for a room's first row. So rows R1 2, R1 2, R2 1 on one date give 2 rooms
                    ' and 3 persons.
                    If dc <> dc2 Then
                        ' The flush runs only once dc2 holds a date above MinDatum, so nothing is
                        ' written before the first row is read.
                        If dc2 > MinDatum Then
                            ListEintrag((dc2), ic, id3)
                        End If
                        dc2 = dc
                        ic = 1
                        sc2 = sc
                        id3 = id2
                    Else
                        If sc <> sc2 Then
                            ic = ic + 1
                            id3 = id3 + id2
                            sc2 = sc
                        End If
                    End If

                End While

                Con.ReaderClos(dr)
            Else
                Fl.SchreibProblemLog("LeseAlleDaten " & SQLString)
            End If
			
			'**********************************************
			'Letzten Eintrag noch einfügen
			If dc2 > MinDatum Then
				ListEintrag((dc2), ic, id3)
			End If
			'**********************************************
			
			LeseOptionen()

            ' Both lookups run after the day entries exist, since they only update entries whose
            ' date is already in the list.
            LeseWarteListe()
			
			Runn = False
		Else
			Exit Sub
		End If

        Exit Sub
	End Sub
	
	''' <summary>
	''' Writes one date's booked rooms and persons into its entry and adds them to the collection
	''' totals. Free values are capacity minus bookings and go negative when bookings exceed
	''' capacity. A date not in the list is ignored and adds nothing to the totals.
	''' </summary>
	Private Sub ListEintrag(ByVal Datum As Date, ByVal Anzbelegt As Integer, ByVal Personen As Integer)
		For Each Fz In List
			With Fz
				If .Datum = Datum Then
					.BelegteZimmer = Anzbelegt
                    .BelegteBetten = Personen
					.FreieZimmer = .VorhandeneZimmer - Anzbelegt
					.FreieBetten = .VorhandeneBetten - Personen
					mBelegteBetten += Personen
					mBelegteZimmer += Anzbelegt
					Exit Sub
				End If
			End With
		Next Fz
	End Sub
	
	''' <summary>
	''' Returns the first entry for the exact date, including time of day, or Nothing when no entry
	''' matches.
	''' </summary>
	Friend ReadOnly Property ItemToDate(ByVal Datum As Date) As ClsFreeRoom
		Get
			Dim f As ClsFreeRoom
			
			For Each f In List
				With f
					If .Datum = Datum Then
						ItemToDate = f
						Exit Property
					End If
				End With
			Next f
		End Get
    End Property

    ''' <summary>
    ''' Bed occupancy over the whole range in percent: total persons over total bed-nights, or 0
    ''' when there are no beds.
    ''' </summary>
    Friend ReadOnly Property AuslastungBetten() As Single
        Get
            If mVorhandeneBetten > 0 Then
                mAuslastungBetten = mBelegteBetten / mVorhandeneBetten * 100
            Else
                mAuslastungBetten = 0
            End If
            AuslastungBetten = mAuslastungBetten
        End Get
    End Property

    Friend ReadOnly Property AuslastungZimmer() As Single
        Get
            If mVorhandeneZimmer > 0 Then
                mAuslastungZimmer = mBelegteZimmer / mVorhandeneZimmer * 100
            Else
                mAuslastungZimmer = 0
            End If
            AuslastungZimmer = mAuslastungZimmer
        End Get
    End Property

    Friend ReadOnly Property VorhandeneZimmer() As Integer
        Get
            VorhandeneZimmer = mVorhandeneZimmer
        End Get
    End Property

    Friend ReadOnly Property VorhandeneBetten() As Integer
        Get
            VorhandeneBetten = mVorhandeneBetten
        End Get
    End Property

    Friend ReadOnly Property BelegteZimmer() As Integer
        Get
            BelegteZimmer = mBelegteZimmer
        End Get
    End Property

    Friend ReadOnly Property BelegteBetten() As Integer
        Get
            BelegteBetten = mBelegteBetten
        End Get
    End Property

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

    ''' <summary>
    ''' Position-based access; an index outside 0 to Count-1 throws.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal Index As Integer) As ClsFreeRoom
        Get
            Item = CType(List(Index), ClsFreeRoom)
        End Get
    End Property

End Class
	
''' <summary>
''' Builds one ClsFreeRooms per non-Sondernutzen category for the same date range and sums their
''' totals, so its percentages weight each category by its size.
''' </summary>
Friend Class ClsFreeCategorys
	Inherits CollectionBase
	
	Private cFreieZimmer As ClsFreeRooms
	Private mVon As Date
	Private mBis As Date
	Private mMonat As Integer = 0
	Private mBelegteBetten As Integer = 0
	Private mBelegteZimmer As Integer = 0
	Private mVorhandeneBetten As Integer = 0
	Private mVorhandeneZimmer As Integer = 0
	Private mAuslastungBetten As Single = 0
	Private mAuslastungZimmer As Single = 0
	
	Friend Sub New(ByVal Von As Date, ByVal Bis As Date)
		
		mVon = Von
		mBis = Bis
		' Only the start date sets the month, even when the range spans several months.
		mMonat = mVon.Month
		
		LeseDatenAlleKategorien()
		
	End Sub
	
	''' <summary>
	''' Uses the same nesting guard as LeseDatenAlle. Each category code loses its two-character
	''' prefix, which matches how ClsFreeRooms rebuilds Categorys_ID. Every ClsFreeRooms constructor
	''' runs its own set of queries, so the database work grows with the number of categories.
	''' </summary>
	Private Sub LeseDatenAlleKategorien()
		
		Static Runn As Boolean
		
		
		'Liest alle Kategorien
		Dim SQLString As String
		Dim dr As OleDbDataReader
		
		'Kategorienliste erzeugen
		Dim Katlist As ArrayList
		Dim sc As String
		
		If Not Runn Then
			Runn = True
			
			Katlist = New ArrayList
			Katlist.Clear()
			
			SQLString = Fl.ImplantSQL("SELECT Categorys_ID FROM Categorys WHERE CID={$} AND Sondernutzen={!};", Cnf.CID, False)
			dr = Con.ReaderRead(SQLString)
			
			If Not dr Is Nothing Then
				While dr.Read
					Katlist.Add(Fl.GetString(0, dr).Substring(2))
				End While
				
				Con.ReaderClos(dr)
			Else
				Fl.SchreibProblemLog("LeseDatenAlleKategorien " & SQLString)
			End If
			
			For	Each sc In Katlist
				cFreieZimmer = New ClsFreeRooms(mVon, mBis, sc)
				mBelegteBetten += cFreieZimmer.BelegteBetten
				mBelegteZimmer += cFreieZimmer.BelegteZimmer
				mVorhandeneBetten += cFreieZimmer.VorhandeneBetten
				mVorhandeneZimmer += cFreieZimmer.VorhandeneZimmer
				List.Add(cFreieZimmer)
			Next sc
			
			Runn = False
		Else
			Exit Sub
		End If
	End Sub
	
	''' <summary>
	''' Finds the collection by category code without its prefix and returns Nothing when none
	''' matches. The field cFreieZimmer serves as the loop variable, so afterwards it points to the
	''' match or to the last entry.
	''' </summary>
	Default Friend ReadOnly Property Item(ByVal Kategorie As String) As ClsFreeRooms
		Get
			Dim fz As ClsFreeRooms
			
			For Each cFreieZimmer In List
				With cFreieZimmer
					If .Kategorie = Kategorie Then
						fz = cFreieZimmer
						Exit For
					End If
				End With
			Next cFreieZimmer
			
			Item = fz
			
		End Get
		
	End Property
	
	Friend ReadOnly Property Monat() As Integer
		Get
			Monat = mMonat
			
		End Get

    End Property

    Friend ReadOnly Property MonatName() As String
        Get
            ' MonthName gives the name in the current culture.
            If mMonat > 0 And mMonat < 13 Then
                MonatName = MonthName(mMonat)
            Else
                MonatName = ""
            End If

        End Get
    End Property

    Friend ReadOnly Property AuslastungBetten() As Single
        Get
            If mVorhandeneBetten > 0 Then
                mAuslastungBetten = mBelegteBetten / mVorhandeneBetten * 100
            Else
                mAuslastungBetten = 0
            End If
            AuslastungBetten = mAuslastungBetten
        End Get
    End Property

    Friend ReadOnly Property AuslastungZimmer() As Single
        Get
            If mVorhandeneZimmer > 0 Then
                mAuslastungZimmer = mBelegteZimmer / mVorhandeneZimmer * 100
            Else
                mAuslastungZimmer = 0
            End If
            AuslastungZimmer = mAuslastungZimmer
        End Get
    End Property

    Friend ReadOnly Property VorhandeneZimmer() As Integer
        Get
            VorhandeneZimmer = mVorhandeneZimmer
        End Get
    End Property

    Friend ReadOnly Property VorhandeneBetten() As Integer
        Get
            VorhandeneBetten = mVorhandeneBetten
        End Get
    End Property

    Friend ReadOnly Property BelegteZimmer() As Integer
        Get
            BelegteZimmer = mBelegteZimmer
        End Get
    End Property

    Friend ReadOnly Property BelegteBetten() As Integer
        Get
            BelegteBetten = mBelegteBetten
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

    Default Friend ReadOnly Property Item(ByVal Index As Integer) As ClsFreeRooms
        Get
            Item = CType(List.Item(Index), ClsFreeRooms)
        End Get
    End Property

End Class
