' Stores a guest's stay as one Base row per day. ClsBaseResiGo holds one day and writes it with
' SaveBase, while clsBasesResiGo loads a guest's active days in date order, saves or deletes them
' in bulk and rebuilds the KommtVon/GehtNach links between neighbouring days in different rooms.
' Room ids are written with the mCID prefix in front and read back with the first two characters
' cut off. UmzugsPfeileSetzen writes the links straight to the table, so lists loaded before it
' still hold the old values.
Imports System.Data.OleDb

Friend Class ClsBaseResiGo
    Private mBaseID As Integer = 0
    Private mGastID As Integer = 0
    Private mDatum As Date = MinDatum
    Private mZimmerNr As String = ""
    Private mCheckInStatus As Boolean = False
    Private mCheckOutStatus As Boolean = False
    Private mKommtVon As String = ""
    Private mGehtNach As String = ""
    Private mAnzPers As Integer = 0
    Private mKinder As Integer = 0
    Private mCID As String = pp.CID
    Private mWartezimmer As Boolean = False

    ''' <summary>
    ''' Upserts this day. A stored BaseID is checked against the table first; if that yields below
    ''' 1, the row is searched by GastID and Datum, so a second object for the same guest and day
    ''' updates that row instead of adding one. A new row gets BInaktiv = False and its key is kept
    ''' in BaseID.
    ''' </summary>
    Friend Function SaveBase() As Integer
        Dim SQL As String
        ' Both guards run before any database access, so GastID 0 or a Datum still at MinDatum
        ' throws with nothing written.
        If mGastID < 1 Then Throw New Exception("Basis Speichern ohne GastID!")
        If mDatum <= MinDatum Then Throw New Exception("Basis Speichern ohne Datum!")
        If mBaseID > 0 Then mBaseID = pp.ConDB.ExecuteSCInt("SELECT BaseID FROM Base WHERE BaseID=" & mBaseID.ToString & ";")
        If mBaseID < 1 Then
            SQL = pp.ConDB.ImplantSQL("SELECT BaseID FROM Base WHERE GastID={#} AND Datum ={@};", mGastID, mDatum)
            mBaseID = pp.ConDB.ExecuteSCInt(SQL)
        End If
        ' The full Rooms_ID value, the mCID prefix followed by the room number.
        Dim YY As String = mCID & mZimmerNr

        ' The room is checked after the key lookup but before any write; an unknown room throws
        ' and leaves the table unchanged.
        If Not ISZimmerVorhanden(mZimmerNr) Then Throw New Exception("Zimmer nicht vorhanden!")

        Dim KV As String
        Dim GN As String

        ' An empty link is stored as an empty string without prefix, which LoadBase's length check
        ' reads back as empty.
        If Not Fl.IsLeerStr(mKommtVon) Then
            KV = mCID & mKommtVon
        Else
            KV = ""
        End If
        If Not Fl.IsLeerStr(mGehtNach) Then
            GN = mCID & mGehtNach
        Else
            GN = ""
        End If

        If mBaseID > 0 Then
            'aktualisieren
            SQL = "UPDATE Base SET Datum={@}, Rooms_ID={$},CheckinStatus={!}," &
            "CheckOutStatus={!},KommtVon={$},GehtNach={$},AnzPers={#},Kinder={#},WarteZimmer={!} WHERE BaseID={#};"

            SQL = pp.ConDB.ImplantSQL(SQL, mDatum, YY, mCheckInStatus, mCheckOutStatus, KV, GN, mAnzPers, mKinder, mWartezimmer, mBaseID)
            pp.ConDB.ExecuteNQ(SQL)

        Else
            'Neu anlegen
            SQL = "INSERT INTO Base (GastID, Datum, CID, Rooms_ID, " & _
            "CheckinStatus, CheckOutStatus, KommtVon, GehtNach, AnzPers, Kinder,Wartezimmer,BInaktiv ) VALUES({#},{@},{$},{$},{!},{!},{$},{$},{#},{#},{!},{!});"
            ' The trailing False fills BInaktiv, so the new day is active and is seen by LoadBase
            ' and UmzugsPfeileSetzen.
            SQL = pp.ConDB.ImplantSQL(SQL, mGastID, mDatum, mCID, YY, mCheckInStatus, mCheckOutStatus, KV, GN, mAnzPers, mKinder, mWartezimmer, False)
            mBaseID = pp.ConDB.ExecuteQKey(SQL)
            Return mBaseID
        End If
    End Function
    ''' <summary>
    ''' True only when the value read back equals the prefixed number; any other result gives False.
    ''' </summary>
    Private Function ISZimmerVorhanden(ByVal z As String) As Boolean
        Dim SQL As String = pp.ConDB.ImplantSQL("SELECT Rooms_ID FROM Rooms WHERE Rooms_ID={$};", pp.CID & z)
        If pp.ConDB.ExecuteSCString(SQL) = pp.CID & z Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Property Wartezimmer() As Boolean
        Get
            Return mWartezimmer
        End Get
        Set(ByVal Value As Boolean)
            mWartezimmer = Value
        End Set
    End Property

    Public Property BaseID() As Integer
        Get
            Return mBaseID
        End Get
        Set(ByVal Value As Integer)
            mBaseID = Value
        End Set
    End Property
    Public Property GastID() As Integer
        Get
            Return mGastID
        End Get
        Set(ByVal Value As Integer)
            mGastID = Value
        End Set
    End Property
    Public Property Datum() As Date
        Get
            Return mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
    End Property

    Public Property ZimmerNr() As String
        Get
            Return mZimmerNr
        End Get
        Set(ByVal Value As String)
            mZimmerNr = Fl.TeststringLen(Value, 5)
        End Set
    End Property
    Public Property CheckInStatus() As Boolean
        Get
            Return mCheckInStatus
        End Get
        Set(ByVal Value As Boolean)
            mCheckInStatus = Value
        End Set
    End Property
    Public Property CheckOutStatus() As Boolean
        Get
            Return mCheckOutStatus
        End Get
        Set(ByVal Value As Boolean)
            mCheckOutStatus = Value
        End Set
    End Property
    Public Property AnzPers() As Integer
        Get
            Return mAnzPers
        End Get
        Set(ByVal Value As Integer)
            mAnzPers = Value
        End Set
    End Property
    Public Property Kinder() As Integer
        Get
            Return mKinder
        End Get
        Set(ByVal Value As Integer)
            mKinder = Value
        End Set
    End Property
    Public Property KommtVon() As String
        Get
            Return mKommtVon
        End Get
        Set(ByVal Value As String)
            mKommtVon = Fl.TeststringLen(Value, 5)
        End Set
    End Property
    Public Property GehtNach() As String
        Get
            Return mGehtNach
        End Get
        Set(ByVal Value As String)
            mGehtNach = Fl.TeststringLen(Value, 5)
        End Set
    End Property


End Class

Friend Class clsBasesResiGo
    Inherits System.Collections.CollectionBase

    Private Structure RettUmzugZimmer
        Friend Datum As Date
        Friend Zimmer As String
        Friend Kategorie As String
        Friend KV As String
        Friend GN As String
    End Structure

    Friend Sub New()
        MyBase.New()
        List.Clear()
    End Sub

    Friend Sub New(ByVal GastID As Integer)
        Call LoadBase(GastID)
    End Sub

    ''' <summary>
    ''' Clears the list, then reads only rows with BInaktiv = False ordered by Datum, so Item(index)
    ''' runs in date order and a second call replaces the content.
    ''' </summary>
    Private Sub LoadBase(ByVal GastID As Integer)
        List.Clear()
        Dim O As ClsBaseResiGo
        Dim ZList As String
        Dim READER As OleDbDataReader
        Dim BILS As String

        BILS = pp.ConDB.ImplantSQL(" AND BInaktiv={!} ", False)

        READER = pp.ConDB.ReaderRead("Select BaseID, GastID, Datum, Rooms_ID, CheckINStatus, " &
        "CheckOutStatus, KommtVon, GehtNach, AnzPers, Kinder, Wartezimmer " &
        "From Base WHERE GastID = " & GastID.ToString & BILS & " ORDER BY Datum;")

        While READER.Read
            O = New ClsBaseResiGo
            With pp.ConDB
                O.BaseID = .GetInt(0, READER)
                O.GastID = .GetInt(1, READER)
                O.Datum = .GetDate(2, READER)
                ' Substring(2) drops the first two characters, where SaveBase put the mCID prefix.
                O.ZimmerNr = .GetString(3, READER).Substring(2)
                O.CheckInStatus = .GetBool(4, READER)
                O.CheckOutStatus = .GetBool(5, READER)
                ZList = .GetString(7, READER)
                ' Values of 2 characters or fewer, including the empty string written for no link,
                ' load as empty; longer ones lose their prefix.
                If ZList.Length > 2 Then
                    O.GehtNach = ZList.Substring(2)
                Else
                    O.GehtNach = ""
                End If
                ZList = .GetString(6, READER)
                If ZList.Length > 2 Then
                    O.KommtVon = ZList.Substring(2)
                Else
                    O.KommtVon = ""
                End If

                ' Kinder and Wartezimmer are read as well, so a later SaveBase writes the
                ' stored values back.
                O.AnzPers = .GetInt(8, READER)
                O.Kinder = .GetInt(9, READER)
                O.Wartezimmer = .GetBool(10, READER)
            End With
            List.Add(O)
        End While

        pp.ConDB.ReaderClos(READER)

    End Sub

    Friend Sub Add(ByVal Basis As ClsBaseResiGo)
        List.Add(Basis)
    End Sub

    ''' <summary>
    ''' Saves each day in list order; the first exception, such as an unknown room, stops the loop
    ''' with earlier days already written.
    ''' </summary>
    Friend Sub SaveAll()
        For Each B As ClsBaseResiGo In List
            B.SaveBase()
        Next
    End Sub

    ''' <summary>
    ''' Deletes every Base row of the guest, inactive ones too, then empties the list; GastID 0 or
    ''' below only clears the list.
    ''' </summary>
    Friend Sub DeleteAll(ByVal GastID As Integer)
        If GastID > 0 Then
            pp.ConDB.ExecuteNQ("DELETE FROM Base WHERE GastID=" & GastID.ToString & ";")
        End If
        List.Clear()
    End Sub

    ''' <summary>
    ''' Removes the guest's days from Datum on, that day included, then reloads so the list matches
    ''' the table.
    ''' </summary>
    Friend Sub DeleteAbDate(ByVal GastID As Integer, ByVal Datum As System.DateTime)
        Dim Sql As String
        If GastID > 0 Then
            Sql = pp.ConDB.ImplantSQL("DELETE FROM Base WHERE GastID={#} AND Datum >={@};", GastID, Datum)
            pp.ConDB.ExecuteNQ(Sql)
        End If
        LoadBase(GastID)
    End Sub


    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsBaseResiGo
        Get
            Return CType(List.Item(index), ClsBaseResiGo)
        End Get
    End Property

    ''' <summary>
    ''' Returns the first day whose Datum equals the argument exactly, time part included, or
    ''' Nothing when none matches.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal Datum As Date) As ClsBaseResiGo
        Get
            Dim B As ClsBaseResiGo = Nothing
            For Each BAs As ClsBaseResiGo In List
                If BAs.Datum = Datum Then
                    B = BAs
                    Exit For
                End If
            Next
            Return B
        End Get
    End Property

    ''' <summary>
    ''' Blanks all links of the guest, then reads the active days by date and links each pair of
    ''' neighbours whose Rooms_ID differs. Example: rooms A, A, B on days 1 to 3 give day 2 GehtNach
    ''' = B and day 3 KommtVon = A, while day 1 stays blank. The raw Rooms_ID values already carry
    ''' the prefix, matching what SaveBase writes.
    ''' </summary>
    Friend Sub UmzugsPfeileSetzen(ByVal GastID As Long)
        Dim oneString As String
        Dim SQL As String
        Dim reader As OleDbDataReader
        Dim NbZimmer As Integer = -1
        Dim mAnzahlZimmerDs As Integer
        Dim arrZimmer() As RettUmzugZimmer = Nothing
        Dim BILS As String

        'Pfeile Löschen
        pp.ConDB.ExecuteNQ(pp.ConDB.ImplantSQL("UPDATE Base SET KommtVon={$}, GehtNach={$} WHERE GastID={#};", "", "", GastID))

        BILS = pp.ConDB.ImplantSQL(" AND BInaktiv={!} ", False)

        oneString = "SELECT Datum, Rooms_ID From Base WHERE GastID = " & GastID.ToString & _
            BILS & " ORDER BY Datum;"

        reader = pp.ConDB.ReaderRead(oneString)
        While reader.Read
            NbZimmer += 1
            ReDim Preserve arrZimmer(NbZimmer)
            arrZimmer(NbZimmer).Datum = pp.ConDB.GetDate(0, reader)
            arrZimmer(NbZimmer).Zimmer = pp.ConDB.GetString(1, reader)

        End While

        reader.Close()
        mAnzahlZimmerDs = NbZimmer + 1
        If arrZimmer IsNot Nothing Then

            ' Stops at the second-to-last index because each step looks at the next day; with a
            ' single day the loop does not run.
            For NbZimmer = 0 To mAnzahlZimmerDs - 2
                If arrZimmer(NbZimmer).Zimmer <> arrZimmer(NbZimmer + 1).Zimmer Then
                    arrZimmer(NbZimmer).GN = arrZimmer(NbZimmer + 1).Zimmer
                    arrZimmer(NbZimmer + 1).KV = arrZimmer(NbZimmer).Zimmer
                End If
            Next NbZimmer

            For NbZimmer = 0 To mAnzahlZimmerDs - 1
                ' Unset KV and GN fields are Nothing, which VB string comparison treats as equal
                ' to "", so only days beside a room change get an UPDATE.
                If arrZimmer(NbZimmer).GN <> "" Or arrZimmer(NbZimmer).KV <> "" Then
                    ' Rows are matched by Datum and GastID, so every row of the guest on that date
                    ' receives the values.
                    SQL = "UPDATE Base Set  KommtVon={$}, GehtNach={$} WHERE Datum={@} AND GastID={#}"
                    SQL = pp.ConDB.ImplantSQL(SQL, arrZimmer(NbZimmer).KV, arrZimmer(NbZimmer).GN, arrZimmer(NbZimmer).Datum, GastID)

                    pp.ConDB.ExecuteNQ(SQL)

                End If
            Next NbZimmer
        End If

    End Sub

End Class
