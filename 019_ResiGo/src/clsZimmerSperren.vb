''' <summary>
''' Keeps the room blocks stored in RoomSperre, either those of one room (StammZimmer) or every row
''' via LadeAlleSperren. A new block is added with AddNew and written by SaveAll, which stores it as
''' a placeholder reservation with one guest plus a RoomSperre row pointing to that reservation.
''' Remove works the other way, deleting the RoomSperre rows and marking the linked reservation,
''' guests and Base rows inactive. gbl_TimerStop is raised while those deletions run.
''' </summary>
Friend Class clsZimmersperren
    Inherits CollectionBase

    Private Rdr As OleDb.OleDbDataReader
    Private mStammZimmer As String

    Friend Sub New()
        MyBase.New()
        List.Clear()
        mStammZimmer = ""
    End Sub

    Public Property StammZimmer As String
        Get
            Return mStammZimmer
        End Get
        Set(Value As String)
            mStammZimmer = Value
        End Set
    End Property

    Friend Sub New(ByVal StammZimmer As String)
        'von einem Zimmer mit seinen Sperren
        MyBase.New()
        mStammZimmer = StammZimmer
        List.Clear()
        ' Rows are read in order of their start date Von for the room key Cnf.CID plus room.
        Dim sql As String = Fl.ImplantSQL("SELECT SperrID, Room_ID, ReservNr, Von, Bis, Sperrgrund FROM RoomSperre WHERE Room_ID = {$} ORDER BY Von;", Cnf.CID & StammZimmer)
        Dim Rdr = Con.ReaderRead(sql)
        While Rdr.Read
            Dim Obj As New clsZimmersperre()
            Obj.SperrID = Fl.GetInt(0, Rdr)
            ' Room and reservation keys lose their first two characters, the stored prefix.
            Obj.Room_ID = Fl.GetString(1, Rdr).Substring(2)
            Obj.ReservNr = Fl.GetString(2, Rdr).Substring(2)
            Obj.Von = Fl.GetDate(3, Rdr)
            Obj.Bis = Fl.GetDate(4, Rdr)
            Obj.Sperrgrund = Fl.GetString(5, Rdr)
            List.Add(Obj)
        End While
        Con.ReaderClos(Rdr)
    End Sub

    ''' <summary>
    ''' No CID or room filter applies here, and mStammZimmer is left unchanged, so SaveAll
    ''' afterwards still only persists new blocks of that room.
    ''' </summary>
    Friend Sub LadeAlleSperren()
        List.Clear()
        Dim sql As String = "SELECT SperrID, Room_ID, ReservNr, Von, Bis, Sperrgrund FROM RoomSperre;"
        Dim Rdr = Con.ReaderRead(sql)
        While Rdr.Read
            Dim Obj As New clsZimmersperre()
            Obj.SperrID = Fl.GetInt(0, Rdr)
            Obj.Room_ID = Fl.GetString(1, Rdr).Substring(2)
            Obj.ReservNr = Fl.GetString(2, Rdr).Substring(2)
            Obj.Von = Fl.GetDate(3, Rdr)
            Obj.Bis = Fl.GetDate(4, Rdr)
            Obj.Sperrgrund = Fl.GetString(5, Rdr)
            List.Add(Obj)
        End While
        Con.ReaderClos(Rdr)
    End Sub

    ''' <summary>
    ''' The empty block is stored only by SaveAll, and only once Room_ID equals StammZimmer and Neu
    ''' is True.
    ''' </summary>
    Friend Function AddNew() As clsZimmersperre
        Dim NewObj As New clsZimmersperre
        List.Add(NewObj)
        Return (NewObj)
    End Function

    Default Friend ReadOnly Property Item(ByVal Index As Integer) As clsZimmersperre
        Get
            Return CType(List.Item(Index), clsZimmersperre)
        End Get
    End Property

    ''' <summary>
    ''' The database rows go first, then the object is removed from the list by reference.
    ''' </summary>
    Friend Sub Remove(cZimmerSperre As clsZimmersperre)
        LoescheSperreReservierung(cZimmerSperre)
        List.Remove(cZimmerSperre)
    End Sub

    Private Sub LoescheSperreReservierung(RoomSperre As clsZimmersperre)
        gbl_TimerStop = True
        ' Reservation, guests and Base rows are only flagged inactive; every RoomSperre row
        ' sharing the reservation number is deleted.
        Dim sql As String = Fl.ImplantSQL("UPDATE Reservations SET RInaktiv={!} WHERE ReservNR={$};", True, Cnf.CID & RoomSperre.ReservNr)
        Con.ExecuteNQ(sql)
        sql = Fl.ImplantSQL("DELETE FROM RoomSperre WHERE ReservNR={$};", Cnf.CID & RoomSperre.ReservNr)
        Con.ExecuteNQ(sql)

        sql = "UPDATE Guests SET GInaktiv={!} WHERE ReservNr={$};"
        sql = Fl.ImplantSQL(sql, True, Cnf.CID & RoomSperre.ReservNr)
        Con.ExecuteNQ(sql)

        ' Works because the guests of the reservation were only flagged, not deleted, so the
        ' subquery still finds them.
        sql = "UPDATE Base SET BInaktiv={!} WHERE GastID IN (SELECT GastID FROM Guests WHERE ReservNr={$});"
        sql = Fl.ImplantSQL(sql, True, Cnf.CID & RoomSperre.ReservNr)
        Con.ExecuteNQ(sql)
        gbl_TimerStop = False
    End Sub

    Private Sub SaveZimmersperre(RoomSperre As clsZimmersperre)
        'Wenn neu, also der Blockierungoder reservierungsNr ist leer, dann eine Dummyreservierung anlegen
        If ((RoomSperre.Room_ID.Length > 0) And (mStammZimmer = RoomSperre.Room_ID) And (RoomSperre.Neu)) Then
            Dim ReservNR As String = ""
            Dim resObj As New ClsReservierung()
            resObj.Kurzname = Mu.TransText("SPERRE")
            resObj.ReservArt = ResArten.ZimmerSperre
            Dim gas As ClsGast = resObj.Guests.AddNew()
            gas.Anreise = RoomSperre.Von
            gas.Abreise = RoomSperre.Bis
            gas.AktuellesZimmer = RoomSperre.Room_ID
            ' The guest count is the room's bed count from Rooms.
            gas.PersonenZahl = GetPersonenZumZimmer(RoomSperre.Room_ID)
            gas.GastArt = Gastarten.Sperre
            gas.Name1 = RoomSperre.Sperrgrund
            gas.Kurzname = Mu.TransText("SPERRE")
            ' The reservation must be saved first so its number exists before the guest and the
            ' RoomSperre row refer to it.
            resObj.SaveReservierung()
            ReservNR = resObj.ReservierungsNr
            gas.ReservierungsNr = ReservNR
            gas.SaveGast(False)
            Dim sql As String = "INSERT INTO RoomSperre(Room_ID, ReservNr, Von, Bis, Sperrgrund ) VALUES({$},{$},{@},{@},{$});"
            sql = Fl.ImplantSQL(sql, Cnf.CID & RoomSperre.Room_ID, Cnf.CID & ReservNR, RoomSperre.Von, RoomSperre.Bis, RoomSperre.Sperrgrund)
            ' ExecuteQKey returns the generated key, which becomes the block's SperrID.
            RoomSperre.SperrID = Con.ExecuteQKey(sql)
            RoomSperre.ReservNr = ReservNR
            ' Clearing Neu keeps a later SaveAll from inserting the same block again.
            RoomSperre.Neu = False
        End If

    End Sub

    Private Function GetPersonenZumZimmer(Zim As String) As Integer
        Dim sql As String = Fl.ImplantSQL("SELECT Betten FROM Rooms WHERE Rooms_ID={$};", Cnf.CID & Zim)
        Return Con.ExecuteSCInt(sql)
    End Function

    Friend Sub SaveAll()
        For Each Sperre As clsZimmersperre In Me.List
            SaveZimmersperre(Sperre)
        Next
    End Sub

End Class
