''' <summary>
''' Holds one night of a guest's stay (date, room, check-in and check-out flags, occupancy, and the
''' rooms the guest comes from or moves to) and saves it to the Base table. ClsBases loads a guest's
''' active nights in date order, deletes them and recomputes the room-change markers. Room keys get
''' the Cnf.CID prefix on save and lose two leading characters on load. A night is found by BaseID
''' or else by guest and date, so saving an unsaved night for an existing date updates that row.
''' UmzugsPfeileSetzen changes only the table, so the list must be reloaded to see its result.
''' </summary>
Friend Class ClsBase

#Region "Private Variablen (A-Z)"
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
    ''' <summary>
    ''' Taken from Cnf.CID at creation; used as the prefix for the room and from/to keys and as the
    ''' CID column on insert.
    ''' </summary>
    Private mCID As String = Cnf.CID
    Private mWartezimmer As Boolean = False
#End Region

#Region "Private Methoden"


#Region "SetRecord"
    ''' <summary>
    ''' Finds the row in two steps: a known BaseID is re-read, and if the result is below 1 the row
    ''' for the same guest and date is used. Then the room is checked and the row is updated or
    ''' inserted. The new key is returned only after an insert.
    ''' </summary>
    Friend Function SaveBase() As Integer
        If mGastID < 1 Then Throw New Exception("Basis Speichern ohne GastID!")
        If mDatum <= MinDatum Then Throw New Exception("Basis Speichern ohne Datum!")
        Dim SQLString As String

        If mBaseID > 0 Then
            mBaseID = Con.ExecuteSCInt("SELECT BaseID FROM Base WHERE BaseID=" & mBaseID.ToString & ";")
        End If
        If mBaseID < 1 Then
            SQLString = FL.ImplantSQL("SELECT BaseID FROM Base WHERE GastID={#} AND Datum ={@};", mGastID, mDatum)
            mBaseID = Con.ExecuteSCInt(SQLString)
        End If
        Dim lZimmerKey As String = mCID & mZimmerNr
        ' The room check runs before any write, on updates too, so an unknown room leaves the
        ' table unchanged.
        If ISZimmerVorhanden(mZimmerNr) = False Then
            Throw New Exception("Zimmer nicht vorhanden!")
        End If
        Dim lKommtVon As String
        ' Blank from/to rooms stay empty rather than becoming the bare prefix; LoadBase treats
        ' values of two characters or fewer as empty.
        If FL.IsLeerStr(mKommtVon) = False Then
            lKommtVon = mCID & mKommtVon
        Else
            lKommtVon = ""
        End If
        Dim lGehtNach As String
        If FL.IsLeerStr(mGehtNach) = False Then
            lGehtNach = mCID & mGehtNach
        Else
            lGehtNach = ""
        End If
        If mBaseID > 0 Then
            ' GastID, CID and BInaktiv keep their stored values on update.
            SQLString = "UPDATE Base SET Datum={@}, Rooms_ID={$},CheckinStatus={!},CheckOutStatus={!},KommtVon={$},GehtNach={$},AnzPers={#},Kinder={#},WarteZimmer={!} WHERE BaseID={#};"
            SQLString = FL.ImplantSQL(SQLString, mDatum, lZimmerKey, mCheckInStatus, mCheckOutStatus, lKommtVon, lGehtNach, mAnzPers, mKinder, mWartezimmer, mBaseID)
            Con.ExecuteNQ(SQLString)
        Else
            SQLString = "INSERT INTO Base (GastID, Datum, CID, Rooms_ID, CheckinStatus, CheckOutStatus, KommtVon, GehtNach, AnzPers, Kinder,Wartezimmer,BInaktiv) VALUES({#},{@},{$},{$},{!},{!},{$},{$},{#},{#},{!},{!});"
            ' New rows get BInaktiv False, so LoadBase, which reads only those rows, picks them
            ' up.
            SQLString = FL.ImplantSQL(SQLString, mGastID, mDatum, mCID, lZimmerKey, mCheckInStatus, mCheckOutStatus, lKommtVon, lGehtNach, mAnzPers, mKinder, mWartezimmer, False)
            mBaseID = Con.ExecuteQKey(SQLString)
            Return mBaseID
        End If
    End Function

    ''' <summary>
    ''' True only when the Rooms lookup returns exactly the prefixed key; any other result counts as
    ''' missing.
    ''' </summary>
    Private Function ISZimmerVorhanden(ByVal z As String) As Boolean
        Dim SQLString As String = FL.ImplantSQL("SELECT Rooms_ID FROM Rooms WHERE Rooms_ID={$};", Cnf.CID & z)
        If Con.ExecuteSCString(SQLString) = Cnf.CID & z Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region
#End Region

#Region "Konstrukt"

#End Region

#Region "Eigenschaften Kopie"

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
            mZimmerNr = FL.TeststringLen(Value, 5)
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
            mKommtVon = FL.TeststringLen(Value, 5)
        End Set
    End Property

    Public Property GehtNach() As String
        Get
            Return mGehtNach
        End Get
        Set(ByVal Value As String)
            mGehtNach = FL.TeststringLen(Value, 5)
        End Set
    End Property
#End Region

End Class

#Region "Collection"
Friend Class ClsBases
    Inherits System.Collections.CollectionBase

#Region "Konstrukt"

    Friend Sub New()
        List.Clear()
    End Sub

    Friend Sub New(ByVal GastID As Integer)
        LoadBase(GastID)
    End Sub

#End Region

#Region "Private Methoden"

    ''' <summary>
    ''' Loads only active rows.
    ''' </summary>
    Private Sub LoadBase(ByVal GastID As Integer)
        List.Clear()
        Dim Rdr As OleDb.OleDbDataReader
        Dim x As String
        Dim Zak As ClsBase
        Dim mBinaktiv As String = FL.ImplantSQL(" AND BInaktiv={!} ", False)
        Rdr = Con.ReaderRead("Select BaseID, GastID, Datum, Rooms_ID, CheckINStatus, CheckOutStatus, KommtVon, GehtNach, AnzPers, Kinder, Wartezimmer From Base WHERE GastID = " & GastID.ToString & mBinaktiv & " ORDER BY Datum;")

        While Rdr.Read
            Zak = New ClsBase
            With FL
                Zak.BaseID = .GetInt(0, Rdr)
                Zak.GastID = .GetInt(1, Rdr)
                Zak.Datum = .GetDate(2, Rdr)
                ' The room key always loses its two leading prefix characters; the from/to keys
                ' below lose them only when longer than two characters.
                Zak.ZimmerNr = .GetString(3, Rdr).Substring(2)
                Zak.CheckInStatus = .GetBool(4, Rdr)
                Zak.CheckOutStatus = .GetBool(5, Rdr)
                ' GehtNach comes from field 7 and KommtVon from field 6; the two blocks are
                ' independent.
                x = .GetString(7, Rdr)
                If x.Length > 2 Then
                    Zak.GehtNach = x.Substring(2)
                Else
                    Zak.GehtNach = ""
                End If
                x = .GetString(6, Rdr)
                If x.Length > 2 Then
                    Zak.KommtVon = x.Substring(2)
                Else
                    Zak.KommtVon = ""
                End If
                Zak.AnzPers = .GetInt(8, Rdr)
                Zak.Kinder = .GetInt(9, Rdr)
                Zak.Wartezimmer = .GetBool(10, Rdr)
            End With
            List.Add(Zak)
        End While
        Con.ReaderClos(Rdr)
    End Sub

#End Region

#Region "Hinzufügen"
    Friend Sub Add(ByVal Basis As ClsBase)
        List.Add(Basis)
    End Sub

    Friend Sub SaveAll()
        For Each B As ClsBase In Me.List
            B.SaveBase()
        Next
    End Sub

    Friend Sub DeleteAll(ByVal GastID As Integer)
        If GastID > 0 Then
            Con.ExecuteNQ("DELETE FROM Base WHERE GastID=" & GastID.ToString & ";")
        End If
        List.Clear()
    End Sub

    ''' <summary>
    ''' Deletes every row of the guest on and after Datum, active or not, then reloads the active
    ''' rows that remain.
    ''' </summary>
    Friend Sub DeleteAbDate(ByVal GastID As Integer, ByVal Datum As Date)
        If GastID > 0 Then
            Con.ExecuteNQ(FL.ImplantSQL("DELETE FROM Base WHERE GastID={#} AND Datum >={@};", GastID, Datum))
        End If
        LoadBase(GastID)
    End Sub
#End Region

#Region "Zugriff"

    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsBase
        Get
            Return CType(Me.List(index), ClsBase)
        End Get
    End Property

    ''' <summary>
    ''' Returns the first night whose Datum equals the argument exactly, time of day included, or
    ''' Nothing when none matches.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal Datum As Date) As ClsBase
        Get
            For Each R As ClsBase In Me.List
                If R.Datum = Datum Then
                    Return R
                End If
            Next
            Return Nothing
        End Get
    End Property

#End Region

#Region "Umzug"
    ''' <summary>
    ''' Scratch record per night for UmzugsPfeileSetzen; KV and GN receive full prefixed room keys,
    ''' and Kategorie is not filled here.
    ''' </summary>
    Private Structure RettUmzugZimmer
        Dim Datum As Date
        Dim Zimmer As String
        Dim Kategorie As String
        Dim KV As String
        Dim GN As String
    End Structure

    ''' <summary>
    ''' Recomputes the arrival and departure room markers from the guest's active nights in date
    ''' order.
    ''' </summary>
    Friend Sub UmzugsPfeileSetzen(ByVal GastID As Long)

        Dim SQLString As String
        Dim i As Integer
        Dim Rett() As RettUmzugZimmer = Nothing
        Dim w As Integer = -1

        ' Clears the markers on every row of the guest first, inactive ones included, so nights
        ' that no longer border a room change lose old values.
        Con.ExecuteNQ(FL.ImplantSQL("UPDATE Base SET KommtVon={$}, GehtNach={$} WHERE GastID={#};", "", "", GastID))
        Dim Binaktiv As String = FL.ImplantSQL(" AND BInaktiv={!} ", False)
        SQLString = "SELECT Datum, Rooms_ID From Base WHERE GastID = " & GastID.ToString & Binaktiv & " ORDER BY Datum;"
        Dim Rdr As OleDb.OleDbDataReader = Con.ReaderRead(SQLString)
        While Rdr.Read
            w = w + 1
            ReDim Preserve Rett(w)
            Rett(w).Datum = FL.GetDate(0, Rdr)
            Rett(w).Zimmer = FL.GetString(1, Rdr)
        End While
        Rdr.Close()
        ' i is the number of nights read; with none, w stays -1 and Rett stays Nothing.
        i = w + 1
        If Not Rett Is Nothing Then

            ' Example: nights in rooms A, A, B give the second night GehtNach B and the third
            ' KommtVon A, and the first stays unmarked.
            For w = 0 To i - 2
                If Rett(w).Zimmer <> Rett(w + 1).Zimmer Then
                    Rett(w).GN = Rett(w + 1).Zimmer
                    Rett(w + 1).KV = Rett(w).Zimmer
                End If
            Next
            For w = 0 To i - 1
                ' Only marked nights are written; unset fields count as empty here because VB
                ' treats Nothing as equal to an empty string.
                If Rett(w).GN <> "" Or Rett(w).KV <> "" Then
                    ' Rows are matched by date and guest, since BaseID was not read.
                    SQLString = "UPDATE Base Set  KommtVon={$}, GehtNach={$} WHERE Datum={@} AND GastID={#}"
                    SQLString = FL.ImplantSQL(SQLString, Rett(w).KV, Rett(w).GN, Rett(w).Datum, GastID)

                    Con.ExecuteNQ(SQLString)
                End If
            Next

        End If

    End Sub
#End Region

End Class
#End Region
