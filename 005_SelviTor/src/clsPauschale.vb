''' <summary>
''' Holds one row of the Pauschalen table, keyed by CID plus article. The Artikel constructor loads
''' it at once, the properties edit the values, SavePauschale updates an existing row or inserts a
''' new one, and DeletePauschale removes it. IDs are written with the CID prefixed, while loading
''' drops the first two characters of the article, event and category IDs. An event and a date range
''' exclude each other: setting an event, on load or through Ereignis, resets Von and Bis to
''' MinDatum.
''' </summary>
Friend Class ClsPauschale

    Dim mArtikel As String = ""
    Dim mEinmalBuchen As Boolean = False
    ''' <summary>
    ''' MinDatum in both dates means no range; after loading, this becomes an open range ending at
    ''' MaxDatum.
    ''' </summary>
    Dim mVon As Date = StartWEB.MinDatum
    Dim mBis As Date = StartWEB.MinDatum
    Dim mEreignis As String = ""
    Dim mFixtage As Boolean = False
    Dim mAnzFixtage As Integer = 0
    Dim mVerlaengerung0 As Decimal = 0
    Dim mVerlaengerung1 As Decimal = 0
    Dim mVerlaengerung2 As Decimal = 0

    Dim mKategorie1 As String = ""
    Dim mKategorie2 As String = ""

    Dim mZuschlag1 As Decimal = 0
    Dim mZuschlag2 As Decimal = 0

    ''' <summary>
    ''' Empty object for a new entry with nothing loaded; SavePauschale itself decides between
    ''' update and insert once Artikel is set.
    ''' </summary>
    Friend Sub New()
        mArtikel = ""
    End Sub

    Friend Sub New(ByVal Artikel As String)

        mArtikel = Artikel
        LadePauschalen()

    End Sub

    ''' <summary>
    ''' Reads columns by position from SELECT *, so the table's column order must match indexes 1 to
    ''' 14. With several rows the last one wins, and with none the fields keep their defaults.
    ''' </summary>
    Private Sub LadePauschalen()

        Dim D As OleDb.OleDbDataReader
        Dim Qry, temp As String

        Qry = "SELECT * FROM Pauschalen WHERE Artikel_ID={$};"
        Qry = StartWEB.pp.ConDB.ImplantSQL(Qry, New Object() {StartWEB.pp.CID & mArtikel})

        D = StartWEB.pp.ConDB.ReaderRead(Qry)
        While D.Read

            With StartWEB.pp.ConDB
                ' Column 1 holds the prefixed article ID. Substring(2) drops its first two
                ' characters, so the stored ID must be at least two characters long.
                mArtikel = .GetString(1, D).Substring(2)
                mEinmalBuchen = .GetBool(2, D)
                mVon = .GetDate(3, D)
                mBis = .GetDate(4, D)
                temp = .GetString(5, D)
                ' Event and category IDs of two characters or fewer are taken as empty.
                If temp.Length > 2 Then
                    mEreignis = temp.Substring(2)
                Else
                    mEreignis = ""
                End If
                mFixtage = .GetBool(6, D)
                mAnzFixtage = .GetInt(7, D)
                mVerlaengerung0 = .GetDec(8, D)
                mVerlaengerung1 = .GetDec(9, D)
                mVerlaengerung2 = .GetDec(10, D)
                temp = .GetString(11, D)
                If temp.Length > 2 Then
                    mKategorie1 = temp.Substring(2)
                Else
                    mKategorie1 = ""
                End If
                temp = .GetString(12, D)
                If temp.Length > 2 Then
                    mKategorie2 = temp.Substring(2)
                Else
                    mKategorie2 = ""
                End If
                mZuschlag1 = .GetDec(13, D)
                mZuschlag2 = .GetDec(14, D)

            End With

        End While
        StartWEB.pp.ConDB.ReaderClos(D)
        ' Neither date set, which also covers no row found, means valid without end, so Bis
        ' becomes MaxDatum.
        If mVon = StartWEB.MinDatum And mBis = StartWEB.MinDatum Then mBis = StartWEB.MaxDatum
        ' Runs after the MaxDatum step, so an event clears that open end again.
        If Not StartWEB.Fl.IsLeerStr(mEreignis) Then
            mVon = StartWEB.MinDatum
            mBis = StartWEB.MinDatum
        End If

    End Sub

    ''' <summary>
    ''' Does nothing for an empty article, so no delete runs with just the CID as its key.
    ''' </summary>
    Friend Sub DeletePauschale()

        If Not StartWEB.Fl.IsLeerStr(mArtikel) Then
            Dim Qry As String
            Qry = "DELETE FROM Pauschalen WHERE Artikel_ID={$};"
            Qry = StartWEB.pp.ConDB.ImplantSQL(Qry, New Object() {StartWEB.pp.CID & mArtikel})
            StartWEB.pp.ConDB.ExecuteNQ(Qry)
        End If

    End Sub

    Friend Sub SavePauschale()

        Dim Qry As String
        Dim Str As String = ""

        ' An article is required because it forms the row key.
        If StartWEB.Fl.IsLeerStr(mArtikel) Then Throw New Exception("Pauschale ohne Artikel!")

        Qry = "SELECT Artikel_ID FROM Pauschalen WHERE Artikel_ID={$};"
        Qry = StartWEB.pp.ConDB.ImplantSQL(Qry, New Object() {StartWEB.pp.CID & mArtikel})
        Str = StartWEB.pp.ConDB.ExecuteSCString(Qry)

        ' In VB, Str = Nothing is also true for an empty string. This turns a missing result into
        ' "" so Length below can be read.
        If Str = Nothing Then Str = ""

        Dim Kat1, Kat2, [Event] As String

        If mKategorie1.Length > 0 Then Kat1 = StartWEB.pp.CID & mKategorie1 Else Kat1 = ""
        If mKategorie2.Length > 0 Then Kat2 = StartWEB.pp.CID & mKategorie2 Else Kat2 = ""

        ' With no event this is just the CID; a value under three characters is written as empty
        ' rather than as a bare prefix.
        [Event] = StartWEB.pp.CID & mEreignis
        If [Event].Length < 3 Then [Event] = ""

        ' An existing row is updated in place, otherwise a new one is inserted with the same
        ' values. The value arrays follow the placeholder order, so adding a column means changing
        ' the query and the array together.
        If Str.Length > 0 Then
            Qry = "UPDATE Pauschalen SET EinmalBuchen={!}, Von={@}, Bis={@}, Events_ID={$}, FixTage={!}, AnzFixtage={#}, Verlaengerung0={€}, " & _
                  "Verlaengerung1={€}, Verlaengerung2={€}, Kategorie1={$},Kategorie2={$}, Zuschlag1={€}, Zuschlag2={€}  WHERE Artikel_ID={$};"
            Qry = StartWEB.pp.ConDB.ImplantSQL(Qry, New Object() {mEinmalBuchen, mVon, mBis, [Event], mFixtage, mAnzFixtage, mVerlaengerung0, mVerlaengerung1, mVerlaengerung2, Kat1, Kat2, mZuschlag1, mZuschlag2, StartWEB.pp.CID & mArtikel})
            StartWEB.pp.ConDB.ExecuteNQ(Qry)
        Else
            Qry = "INSERT INTO Pauschalen (Artikel_ID, EinmalBuchen, Von, Bis, Events_ID, FixTage, AnzFixtage, " & _
                  "Verlaengerung0, Verlaengerung1, Verlaengerung2, Kategorie1, Kategorie2, Zuschlag1, Zuschlag2) VALUES({$},{!},{@},{@},{$},{!},{#},{€},{€},{€},{$},{$},{€},{€});"
            Qry = StartWEB.pp.ConDB.ImplantSQL(Qry, New Object() {StartWEB.pp.CID & mArtikel, mEinmalBuchen, mVon, mBis, [Event], mFixtage, mAnzFixtage, mVerlaengerung0, mVerlaengerung1, mVerlaengerung2, Kat1, Kat2, mZuschlag1, mZuschlag2})
            StartWEB.pp.ConDB.ExecuteNQ(Qry)
        End If

    End Sub


    Friend Property Artikel() As String
        Get
            Return mArtikel
        End Get
        Set(ByVal Value As String)
            mArtikel = StartWEB.Fl.TeststringLen(Value, 10)
        End Set
    End Property

    Friend Property Einmalbuchen() As Boolean
        Get
            Return mEinmalBuchen
        End Get
        Set(ByVal Value As Boolean)
            mEinmalBuchen = Value
        End Set
    End Property

    Friend Property VonDatum() As Date
        Get
            Return mVon
        End Get
        Set(ByVal Value As Date)
            mVon = Value
        End Set
    End Property

    Friend Property BisDatum() As Date
        Get
            Return mBis
        End Get
        Set(ByVal Value As Date)
            mBis = Value
        End Set
    End Property

    Friend Property Ereignis() As String
        Get
            Return mEreignis
        End Get
        Set(ByVal Value As String)
            mEreignis = Value
            ' Same rule as after loading: a non-empty event clears both dates, so assigning
            ' Ereignis after VonDatum and BisDatum wipes them.
            If Not StartWEB.Fl.IsLeerStr(mEreignis) Then
                mVon = StartWEB.MinDatum
                mBis = StartWEB.MinDatum
            End If
        End Set
    End Property

    Friend Property Fixtage() As Boolean
        Get
            Return mFixtage
        End Get
        Set(ByVal Value As Boolean)
            mFixtage = Value
        End Set
    End Property

    Friend Property AnzFixtage() As Integer
        Get
            Return mAnzFixtage
        End Get
        Set(ByVal Value As Integer)
            mAnzFixtage = Value
        End Set
    End Property

    Friend Property VerlaengerungsPreis0() As Decimal
        Get
            Return mVerlaengerung0
        End Get
        Set(ByVal Value As Decimal)
            mVerlaengerung0 = Value
        End Set
    End Property

    Friend Property VerlaengerungsPreis1() As Decimal
        Get
            Return mVerlaengerung1
        End Get
        Set(ByVal Value As Decimal)
            mVerlaengerung1 = Value
        End Set
    End Property

    Friend Property VerlaengerungsPreis2() As Decimal
        Get
            Return mVerlaengerung2
        End Get
        Set(ByVal Value As Decimal)
            mVerlaengerung2 = Value
        End Set
    End Property

    Friend Property Kategorie1() As String
        Get
            Return mKategorie1
        End Get
        Set(ByVal Value As String)
            mKategorie1 = StartWEB.Fl.TeststringLen(Value, 10)
        End Set
    End Property

    Friend Property Kategorie2() As String
        Get
            Return mKategorie2
        End Get
        Set(ByVal Value As String)
            mKategorie2 = StartWEB.Fl.TeststringLen(Value, 10)
        End Set
    End Property

    Friend Property Zuschlag1() As Decimal
        Get
            Return mZuschlag1
        End Get
        Set(ByVal Value As Decimal)
            mZuschlag1 = Value
        End Set
    End Property

    Friend Property Zuschlag2() As Decimal
        Get
            Return mZuschlag2
        End Get
        Set(ByVal Value As Decimal)
            mZuschlag2 = Value
        End Set
    End Property

End Class
