''' <summary>
''' Computes house-status counts for one day from the Guests table: arrival and departure room
''' counts and person sums, each both for all matching guests and for those already checked in or
''' out, plus a ClsFreeRooms occupancy for that day. Setting Datum or using the dated constructor
''' triggers GetAllRessourcen. It builds the occupancy and then runs the four count queries in turn,
''' each writing its own pair of fields. The read-only properties only return what the last run
''' stored.
''' </summary>
Friend Class ClsHausstatus
    Private mDatum As Date = Nothing
    Private mAnreisenZimmerAlle As Integer = 0
    Private mAnreisenPersonenAlle As Integer = 0
    Private mAnreisenZimmer As Integer = 0
    Private mAnreisenPersonen As Integer = 0
    Private mAbreisenZimmer As Integer = 0
    Private mAbreisenPersonen As Integer = 0
    Private mAbreisenZimmerAlle As Integer = 0
    Private mAbreisenPersonenAlle As Integer = 0
    ''' <summary>
    ''' Occupancy for the single day mDatum, created with that date as both start and end.
    ''' </summary>
    Private cBelegung As ClsFreeRooms
#Region "Properties"
    Public ReadOnly Property AbreisenPersonen() As Integer
        Get
            Return (mAbreisenPersonen)
        End Get
    End Property
    Public ReadOnly Property AbreisenPersonenAlle() As Integer
        Get
            Return (mAbreisenPersonenAlle)
        End Get
    End Property
    Public ReadOnly Property AnreisenPersonen() As Integer
        Get
            Return (mAnreisenPersonen)
        End Get
    End Property
    Public ReadOnly Property AnreisenPersonenAlle() As Integer
        Get
            Return (mAnreisenPersonenAlle)
        End Get
    End Property
    Public ReadOnly Property AbreisenZimmer() As Integer
        Get
            Return (mAbreisenZimmer)
        End Get
    End Property
    Public ReadOnly Property AbreisenZimmerAlle() As Integer
        Get
            Return (mAbreisenZimmerAlle)
        End Get
    End Property
    Public ReadOnly Property AnreisenZimmer() As Integer
        Get
            Return (mAnreisenZimmer)
        End Get
    End Property
    Public ReadOnly Property AnreisenZimmerAlle() As Integer
        Get
            Return (mAnreisenZimmerAlle)
        End Get
    End Property
    Public ReadOnly Property Belegung() As ClsFreeRooms
        Get
            Return (cBelegung)
        End Get
    End Property
    Public Property Datum() As Date
        Get
            Return (mDatum)
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
            ' Every assignment, even of the same date, reruns all five loads against the database.
            GetAllRessourcen()
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Loads nothing: the counts stay 0 and Belegung stays Nothing until Datum is set or
    ''' GetAllRessourcen is called.
    ''' </summary>
    Friend Sub New()
    End Sub
    Friend Sub New(ByVal Datum As Date)
        mDatum = Datum
        GetAllRessourcen()
    End Sub
    Friend Sub GetAllRessourcen()
        ' A Static local in an instance method exists once per object; it keeps a call that
        ' arrives while a run is still in progress from starting a second pass.
        Static IsActive As Boolean
        If IsActive = False Then
            IsActive = True
            ' An unset date (the Date default) falls back to Cnf.Arbeitsdatum, and that value is
            ' stored, so Datum reports it afterwards.
            If mDatum = Nothing Then mDatum = Cnf.Arbeitsdatum
            cBelegung = New ClsFreeRooms(mDatum, mDatum)
            GetAnreisenAlle()
            GetAnreisen()
            GetAbreisenAlle()
            GetAbreisen()
            IsActive = False
        End If
    End Sub

    Private Sub GetAnreisenAlle()
        ' Counts guest records as rooms and sums persons for arrivals on mDatum with GastArt 0,
        ' the current CID and GInaktiv false, regardless of CheckIn. GetAnreisen runs the same
        ' query narrowed to CheckIn true, so its room count can be at most this one.
        Dim ReadSQL As String = "SELECT Count(GastID) AS AnzahlZimmer, Sum(PersonenZahl) AS AnzahlBetten FROM Guests WHERE Anreise ={@} AND GastArt=0 AND CID={$} AND GInaktiv={!};"
        ReadSQL = Fl.ImplantSQL(ReadSQL, mDatum, Cnf.CID, False)
        Dim HausstatusReader As OleDb.OleDbDataReader = Con.ReaderRead(ReadSQL)
        ' The aggregate yields a single row, so the loop body runs once.
        While HausstatusReader.Read
            mAnreisenZimmerAlle = Fl.GetInt(0, HausstatusReader)
            ' The person sum is read with Fl.GetInt when Fl.SQLServer is set and with Fl.GetDbl
            ' otherwise; the Double is converted to Integer on assignment.
            If Fl.SQLServer Then
                mAnreisenPersonenAlle = Fl.GetInt(1, HausstatusReader)
            Else
                mAnreisenPersonenAlle = Fl.GetDbl(1, HausstatusReader)
            End If
        End While
        HausstatusReader.Close()
    End Sub
    Private Sub GetAnreisen()
        ' Adds the CheckIn condition to the arrival filter, so only checked-in arrivals are
        ' counted.
        Dim ReadSQL As String = "SELECT Count(GastID) AS AnzahlZimmer, Sum(PersonenZahl) AS AnzahlBetten FROM Guests WHERE Anreise ={@} AND CheckIn={!} AND GastArt=0 AND CID={$} AND GInaktiv={!};"
        ReadSQL = Fl.ImplantSQL(ReadSQL, mDatum, True, Cnf.CID, False)
        Dim HausstatusReader As OleDb.OleDbDataReader = Con.ReaderRead(ReadSQL)
        While HausstatusReader.Read
            mAnreisenZimmer = Fl.GetInt(0, HausstatusReader)
            If Fl.SQLServer Then
                mAnreisenPersonen = Fl.GetInt(1, HausstatusReader)
            Else
                mAnreisenPersonen = Fl.GetDbl(1, HausstatusReader)
            End If
        End While
        HausstatusReader.Close()
    End Sub
    Private Sub GetAbreisenAlle()
        ' Departure counterpart of GetAnreisenAlle, filtering on Abreise instead of Anreise.
        Dim ReadSQL As String = "SELECT Count(Guests.GastID) AS AnzahlZimmer, Sum(Guests.PersonenZahl) AS AnzahlBetten FROM Guests WHERE Guests.Abreise ={@} AND Guests.GastArt=0 AND Guests.CID={$} AND GInaktiv={!};"
        ReadSQL = Fl.ImplantSQL(ReadSQL, mDatum, Cnf.CID, False)
        Dim HausstatusReader As OleDb.OleDbDataReader = Con.ReaderRead(ReadSQL)
        While HausstatusReader.Read
            mAbreisenZimmerAlle = Fl.GetInt(0, HausstatusReader)
            If Fl.SQLServer Then
                mAbreisenPersonenAlle = Fl.GetInt(1, HausstatusReader)
            Else
                mAbreisenPersonenAlle = Fl.GetDbl(1, HausstatusReader)
            End If
        End While
        HausstatusReader.Close()
    End Sub
    Private Sub GetAbreisen()
        ' Narrows GetAbreisenAlle to rows with CheckOut true.
        Dim ReadSQL As String = "SELECT Count(Guests.GastID) AS AnzahlZimmer, Sum(Guests.PersonenZahl) AS AnzahlBetten FROM Guests WHERE Guests.Abreise ={@} AND CheckOut={!} AND Guests.GastArt=0 AND Guests.CID={$} AND GInaktiv={!};"
        ReadSQL = Fl.ImplantSQL(ReadSQL, mDatum, True, Cnf.CID, False)
        Dim HausstatusReader As OleDb.OleDbDataReader = Con.ReaderRead(ReadSQL)
        While HausstatusReader.Read
            mAbreisenZimmer = Fl.GetInt(0, HausstatusReader)
            If Fl.SQLServer Then
                mAbreisenPersonen = Fl.GetInt(1, HausstatusReader)
            Else
                mAbreisenPersonen = Fl.GetDbl(1, HausstatusReader)
            End If
        End While
        HausstatusReader.Close()
    End Sub
End Class
