' Represents the package settings stored for one article in the Pauschalen table: booking once, a
' validity range or a linked event, fixed days, three extension prices and two category
' surcharges. The constructor that takes an article loads its row. SavePauschale updates or
' inserts the row depending on whether the article already has one, and DeletePauschale removes
' it. Key columns are written with Cnf.CID prepended and read back with their first two characters
' removed, so the properties hold values without that prefix. A set event overrides the date
' range, both on load and in the Ereignis setter.
Option Explicit On
Option Strict On
Friend Class ClsPauschale
    Private mArtikel As String = ""   'zu Pauschale gehörender Artikel
    Private mEinmalBuchen As Boolean = False
    Private mVon As Date = MinDatum
    Private mBis As Date = MinDatum
    Private mEreignis As String = ""
    Private mFixtage As Boolean = False
    Private mAnzFixtage As Integer = 0

    'Verlaengerungspreise
    Private mVerlaengerung0 As Decimal = 0D
    Private mVerlaengerung1 As Decimal = 0D
    Private mVerlaengerung2 As Decimal = 0D

    Private mKategorie1 As String = ""
    Private mKategorie2 As String = ""
    Private mZuschlag1 As Decimal = 0D
    Private mZuschlag2 As Decimal = 0D


    ''' <summary>
    ''' Creates an empty package without database access. Artikel must be set before SavePauschale,
    ''' which throws on an empty article.
    ''' </summary>
    Friend Sub New()
        mArtikel = ""
    End Sub
    ''' <summary>
    ''' Loads the stored settings for the given article at once. If no row exists, the fields keep
    ''' their defaults and the validity range becomes open-ended.
    ''' </summary>
    Friend Sub New(ByVal Artikel As String)
        mArtikel = Artikel
        LadePauschalen()
    End Sub

    ''' <summary>
    ''' Columns are read by position 1 to 14, so the SELECT * result must keep the table's column
    ''' order. If several rows matched, the last one read wins.
    ''' </summary>
    Private Sub LadePauschalen()
        Dim SQL As String = "SELECT * FROM Pauschalen WHERE Artikel_ID={$};"
        SQL = Fl.ImplantSQL(SQL, Cnf.CID & mArtikel)
        Dim s As String
        Dim cRd As OleDb.OleDbDataReader
        cRd = Con.ReaderRead(SQL)
        While cRd.Read
            With Fl
                mArtikel = .GetString(1, cRd).Substring(2)
                mEinmalBuchen = .GetBool(2, cRd)
                mVon = .GetDate(3, cRd)
                mBis = .GetDate(4, cRd)
                s = .GetString(5, cRd)
                ' Only a value longer than two characters carries an ID after the prefix. A
                ' two-character value such as "XY" is treated as no event, while "XYAB" gives
                ' "AB".
                If s.Length > 2 Then
                    mEreignis = s.Substring(2)
                Else
                    mEreignis = ""
                End If
                mFixtage = .GetBool(6, cRd)
                mAnzFixtage = .GetInt(7, cRd)
                mVerlaengerung0 = .GetDec(8, cRd)
                mVerlaengerung1 = .GetDec(9, cRd)
                mVerlaengerung2 = .GetDec(10, cRd)
                s = .GetString(11, cRd)
                If s.Length > 2 Then
                    mKategorie1 = s.Substring(2)
                Else
                    mKategorie1 = ""
                End If
                s = .GetString(12, cRd)
                If s.Length > 2 Then
                    mKategorie2 = s.Substring(2)
                Else
                    mKategorie2 = ""
                End If
                mZuschlag1 = .GetDec(13, cRd)
                mZuschlag2 = .GetDec(14, cRd)
            End With
        End While
        Con.ReaderClos(cRd)

        ' This runs before the event check, so an event-bound package still ends with both dates
        ' at MinDatum.
        If mVon = MinDatum And mBis = MinDatum Then
            mBis = MaxDatum 'Pauschale ist immer anwesend
        End If

        ' An event-bound package has no date range of its own; the Ereignis setter applies the
        ' same rule.
        If Not Fl.IsLeerStr(mEreignis) Then
            mVon = MinDatum
            mBis = MinDatum
        End If
    End Sub
    ''' <summary>
    ''' Deletes by the prefixed article key. With an empty article nothing is executed.
    ''' </summary>
    Friend Sub DeletePauschale()
        If Not Fl.IsLeerStr(mArtikel) Then
            Dim SQL As String = "DELETE FROM Pauschalen WHERE Artikel_ID={$};"
            SQL = Fl.ImplantSQL(SQL, Cnf.CID & mArtikel)
            Con.ExecuteNQ(SQL)
        End If
    End Sub
    Friend Sub SavePauschale()
        Dim s As String = ""

        If Fl.IsLeerStr(mArtikel) Then
            Throw New Exception("Pauschale ohne Artikel!")
        End If


        ' Existence check that decides between UPDATE and INSERT. A missing row yields Nothing,
        ' which is turned into an empty string so the Length test below works.
        Dim SQL As String = "SELECT Artikel_ID FROM Pauschalen WHERE Artikel_ID={$};"
        SQL = Fl.ImplantSQL(SQL, Cnf.CID & mArtikel)
        s = Con.ExecuteSCString(SQL)
        If s = Nothing Then
            s = ""
        End If
        Dim Kat1 As String
        ' Empty categories are stored as empty strings rather than as the bare prefix, so they
        ' read back as empty in LadePauschalen.
        If mKategorie1.Length > 0 Then
            Kat1 = Cnf.CID & mKategorie1
        Else
            Kat1 = ""
        End If

        Dim Kat2 As String
        If mKategorie2.Length > 0 Then
            Kat2 = Cnf.CID & mKategorie2
        Else
            Kat2 = ""
        End If

        Dim iEreignis As String = Cnf.CID & mEreignis
        ' When mEreignis is empty the concatenation is just Cnf.CID. A result under three
        ' characters is treated as no event and stored empty.
        If iEreignis.Length < 3 Then iEreignis = ""

        If s.Length > 0 Then 'Update
            ' Fl.ImplantSQL fills the placeholders in order from its arguments: {$} takes strings,
            ' {!} Booleans, {@} dates, {#} integers and {€} decimals. Any added column needs its
            ' argument at the same position.
            SQL = "UPDATE Pauschalen SET EinmalBuchen={!}, Von={@}, Bis={@}, Events_ID={$}, FixTage={!}, AnzFixtage={#}, Verlaengerung0={€}, Verlaengerung1={€}, Verlaengerung2={€}, Kategorie1={$},Kategorie2={$}, Zuschlag1={€}, Zuschlag2={€}  WHERE Artikel_ID={$};"
            SQL = Fl.ImplantSQL(SQL, mEinmalBuchen, mVon, mBis, iEreignis, mFixtage, mAnzFixtage, mVerlaengerung0, mVerlaengerung1, mVerlaengerung2, Kat1, Kat2, mZuschlag1, mZuschlag2, Cnf.CID & mArtikel)
            Con.ExecuteNQ(SQL)
        Else 'Insert
            SQL = "INSERT INTO Pauschalen (Artikel_ID, EinmalBuchen, Von, Bis, Events_ID, FixTage, AnzFixtage, Verlaengerung0, Verlaengerung1, Verlaengerung2, Kategorie1, Kategorie2, Zuschlag1, Zuschlag2) VALUES({$},{!},{@},{@},{$},{!},{#},{€},{€},{€},{$},{$},{€},{€});"
            SQL = Fl.ImplantSQL(SQL, Cnf.CID & mArtikel, mEinmalBuchen, mVon, mBis, iEreignis, mFixtage, mAnzFixtage, mVerlaengerung0, mVerlaengerung1, mVerlaengerung2, Kat1, Kat2, mZuschlag1, mZuschlag2)
            Con.ExecuteNQ(SQL)
        End If
    End Sub

    Friend Property Artikel() As String
        Get
            Return mArtikel
        End Get
        Set(ByVal Value As String)
            mArtikel = Fl.TeststringLen(Value, 10)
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
            ' Setting a non-empty event clears the date range to MinDatum. Clearing the event
            ' later does not restore the previous dates.
            If Not Fl.IsLeerStr(mEreignis) Then
                mVon = MinDatum
                mBis = MinDatum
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

    'Verlaengerungspreise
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

    'Plazhierung
    Friend Property Kategorie1() As String
        Get
            Return mKategorie1
        End Get
        Set(ByVal Value As String)
            mKategorie1 = Fl.TeststringLen(Value, 10)
        End Set
    End Property
    Friend Property Kategorie2() As String
        Get
            Return mKategorie2
        End Get
        Set(ByVal Value As String)
            mKategorie2 = Fl.TeststringLen(Value, 10)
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
