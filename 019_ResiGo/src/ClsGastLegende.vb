''' <summary>
''' Gathers stay and revenue figures for all guest records sharing one Kurzname and exposes them as
''' read-only properties. The constructor stores the name and immediately runs WerteEinsammeln, so
''' every figure is fixed at construction and a new instance is needed to see later data. Stay and
''' arrival counts are limited to GastArt=0 guest rows, and revenue is split by the bill item's
''' HauptgruppenArt. Rows flagged inactive are excluded, and each figure is split into all time, the
''' year of Cnf.Arbeitsdatum and the year before. The three overall revenue values are sums of the
''' Logis and Sonst parts, while Legende loads the matching history records on demand.
''' </summary>
Class ClsGastLegende

    Dim mHistories As ClsHistories
    Dim mKurzname As String
    ''' <summary>
    ''' Counters and sums keep their default of zero if a query reads no row; the Tage counters
    ''' count one per matching Base row.
    ''' </summary>
    Dim mAnzahlTageTotal As Integer
    Dim mAnzahlTageLfdJahr As Integer
    Dim mAnzahlTageVorJahr As Integer
    Dim mLogisUmsTotal As Decimal
    Dim mLogisUmsLfdJahr As Decimal
    Dim mLogisUmsVorJahr As Decimal
    Dim mSonstUmsTotal As Decimal
    Dim mSonstUmsLfdJahr As Decimal
    Dim mSonstUmsVorJahr As Decimal
    Dim mUmsTotal As Decimal
    Dim mUmsLfdJahr As Decimal
    Dim mUmsVorJahr As Decimal
    Dim mAnzahlAnreisen As Integer
    Dim mAnzahlAnreisenLfdJahr As Integer
    Dim mAnzahlAnreisenVorJahr As Integer

    ''' <summary>
    ''' Kurzname is stored before WerteEinsammeln runs because every query there reads mKurzname; a
    ''' database error in any query propagates out of New, so no partly filled instance is returned.
    ''' </summary>
    Friend Sub New(ByVal Kurzname As String)
        mKurzname = Kurzname
        Call WerteEinsammeln()
    End Sub

    ''' <summary>
    ''' Runs twelve queries in a fixed sequence, then adds up the three revenue pairs; each addition
    ''' must stay after the queries that fill its parts, or it would add zeros.
    ''' </summary>
    Private Sub WerteEinsammeln()

        Dim SQL As String

        ' The arguments after the SQL text line up with the {$}, {@} and {!} marks from left to
        ' right, so here mKurzname goes to Kurzname and False to GInaktiv; adding or reordering a
        ' mark needs the same change in the argument list.
        SQL = "SELECT Count(Guests.GastID) FROM Guests WHERE GastArt=0 AND Kurzname ={$} AND GInaktiv={!};"
        SQL = Fl.ImplantSQL(SQL, mKurzname, False)
        mAnzahlAnreisen = Con.ExecuteSCInt(SQL)

        '************************************************************************************************
        'AnzahlAnreisen Lfd Jahr
        Dim VonDat As Date = DateSerial(Cnf.Arbeitsdatum.Year, 1, 1)
        ' The year range comes from Cnf.Arbeitsdatum, not the system clock: for a working date in
        ' year Y this covers January 1 to December 31 of Y, and the previous-year blocks use Y-1.
        Dim BisDat As Date = DateSerial(Cnf.Arbeitsdatum.Year, 12, 31)

        SQL = "SELECT Count(Guests.GastID) FROM Guests WHERE Kurzname ={$} AND GastArt=0 AND Anreise BETWEEN {@} AND {@} AND GInaktiv={!};"
        SQL = Fl.ImplantSQL(SQL, mKurzname, VonDat, BisDat, False)
        mAnzahlAnreisenLfdJahr = Con.ExecuteSCInt(SQL)

        '************************************************************************************************
        'AnzahlAnreisen Vor Jahr'

        VonDat = DateSerial(Cnf.Arbeitsdatum.Year - 1, 1, 1)
        ' VonDat and BisDat are reused by every block, so each block sets both again before its
        ' query; dropping one assignment would carry the range of the block above into this one.
        BisDat = DateSerial(Cnf.Arbeitsdatum.Year - 1, 12, 31)

        SQL = "SELECT Count(Guests.GastID) FROM Guests WHERE Kurzname ={$} AND GastArt=0 AND Anreise BETWEEN {@} AND {@} AND GInaktiv={!};"
        SQL = Fl.ImplantSQL(SQL, mKurzname, VonDat, BisDat, False)
        mAnzahlAnreisenVorJahr = Con.ExecuteSCInt(SQL)

        '************************************************************************************************
        'TageTotal
        SQL = "SELECT Count(Base.BaseID) FROM Guests INNER JOIN Base ON Guests.GastID = Base.GastID WHERE Guests.GastArt=0 AND Guests.Kurzname ={$} AND GInaktiv={!} AND BInaktiv={!};" 
        ' Two False values are passed because this join filters both GInaktiv and BInaktiv; the
        ' count is one per matching Base row across all of this name's guest records.
        SQL = Fl.ImplantSQL(SQL, mKurzname, False, False)
        mAnzahlTageTotal = Con.ExecuteSCInt(SQL)

        '************************************************************************************************
        'davon Anzahl Tage lfd. Jahr
        VonDat = DateSerial(Cnf.Arbeitsdatum.Year, 1, 1)
        BisDat = DateSerial(Cnf.Arbeitsdatum.Year, 12, 31)

        ' Day counts filter on Base.Datum while arrival counts filter on Guests.Anreise, so a
        ' guest record whose Base rows fall in two years adds days to both years but its arrival
        ' to only one.
        SQL = "SELECT Count(Base.BaseID) FROM Guests INNER JOIN Base ON Guests.GastID = Base.GastID WHERE Guests.Kurzname ={$} AND Guests.GastArt=0 AND Base.Datum BETWEEN {@} AND {@} AND GInaktiv={!} AND BInaktiv={!};" 
        SQL = Fl.ImplantSQL(SQL, mKurzname, VonDat, BisDat, False, False)
        mAnzahlTageLfdJahr = Con.ExecuteSCInt(SQL)

        '************************************************************************************************
        'davon Anzahl Tage Vor Jahr
        VonDat = DateSerial(Cnf.Arbeitsdatum.Year - 1, 1, 1)
        BisDat = DateSerial(Cnf.Arbeitsdatum.Year - 1, 12, 31)

        SQL = "SELECT Count(Base.BaseID) FROM Guests INNER JOIN Base ON Guests.GastID = Base.GastID WHERE Guests.Kurzname ={$} AND Guests.GastArt=0 AND Base.Datum BETWEEN {@} AND {@} AND GInaktiv={!} AND BInaktiv={!};" 
        SQL = Fl.ImplantSQL(SQL, mKurzname, VonDat, BisDat, False, False)
        mAnzahlTageVorJahr = Con.ExecuteSCInt(SQL)

        '************************************************************************************************
        'UmsatzTotal
        SQL = "SELECT Sum(BillItems.GPreis) FROM (Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr) INNER JOIN Guests ON Bills.GastID = Guests.GastID WHERE BillItems.HauptgruppenArt=0 AND Guests.Kurzname={$} AND GInaktiv={!};"
        SQL = Fl.ImplantSQL(SQL, mKurzname, False)
        Dim Rdr As OleDb.OleDbDataReader = Con.ReaderRead(SQL)
        If Rdr.Read Then mLogisUmsTotal = Fl.GetDec(0, Rdr)
        ' Each reader is closed before the variable is reused for the next query.
        Rdr.Close()

        '************************************************************************************************
        ' sonstiges Total
        SQL = "SELECT Sum(BillItems.GPreis) FROM (Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr) INNER JOIN Guests ON Bills.GastID = Guests.GastID WHERE BillItems.HauptgruppenArt>0 AND Guests.Kurzname={$} AND GInaktiv={!};"
        SQL = Fl.ImplantSQL(SQL, mKurzname, False)
        Rdr = Con.ReaderRead(SQL)
        If Rdr.Read Then mSonstUmsTotal = Fl.GetDec(0, Rdr)
        Rdr.Close()

        ' Total revenue is the sum of both parts, for example Logis 1200 plus Sonst 300 gives
        ' 1500; it must follow both reads above.
        mUmsTotal = mLogisUmsTotal + mSonstUmsTotal

        '************************************************************************************************
        'Umsatz Lfd Jahr'

        VonDat = DateSerial(Cnf.Arbeitsdatum.Year, 1, 1)
        BisDat = DateSerial(Cnf.Arbeitsdatum.Year, 12, 31)

        ' Yearly revenue is assigned by Bills.Billdate, so an item counts in the year its bill is
        ' dated, independent of the Base dates used for the day counts.
        SQL = "SELECT Sum(BillItems.GPreis) FROM (Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr) INNER JOIN Guests ON Bills.GastID = Guests.GastID WHERE BillItems.HauptgruppenArt=0 AND Guests.Kurzname={$} AND Bills.Billdate BETWEEN {@} AND {@} AND GInaktiv={!};"
        SQL = Fl.ImplantSQL(SQL, mKurzname, VonDat, BisDat, False)
        Rdr = Con.ReaderRead(SQL)
        If Rdr.Read Then mLogisUmsLfdJahr = Fl.GetDec(0, Rdr)
        Rdr.Close()

        '************************************************************************************************
        'Umsatz Vor Jahr'

        VonDat = DateSerial(Cnf.Arbeitsdatum.Year - 1, 1, 1)
        BisDat = DateSerial(Cnf.Arbeitsdatum.Year - 1, 12, 31)

        SQL = "SELECT Sum(BillItems.GPreis) FROM (Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr) INNER JOIN Guests ON Bills.GastID = Guests.GastID WHERE BillItems.HauptgruppenArt=0 AND Guests.Kurzname={$} AND Bills.Billdate BETWEEN {@} AND {@} AND GInaktiv={!};"
        SQL = Fl.ImplantSQL(SQL, mKurzname, VonDat, BisDat, False)
        Rdr = Con.ReaderRead(SQL)
        If Rdr.Read Then mLogisUmsVorJahr = Fl.GetDec(0, Rdr)
        Rdr.Close()

        '************************************************************************************************
        'Sonst ums lfd jahr

        VonDat = DateSerial(Cnf.Arbeitsdatum.Year, 1, 1)
        BisDat = DateSerial(Cnf.Arbeitsdatum.Year, 12, 31)

        SQL = "SELECT Sum(BillItems.GPreis) FROM (Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr) INNER JOIN Guests ON Bills.GastID = Guests.GastID WHERE BillItems.HauptgruppenArt>0 AND Guests.Kurzname={$} AND Bills.Billdate BETWEEN {@} AND {@} AND GInaktiv={!};" 
        SQL = Fl.ImplantSQL(SQL, mKurzname, VonDat, BisDat, False)
        Rdr = Con.ReaderRead(SQL)
        If Rdr.Read Then mSonstUmsLfdJahr = Fl.GetDec(0, Rdr)
        Rdr.Close()

        '************************************************************************************************
        'Sonst ums Vor jahr

        VonDat = DateSerial(Cnf.Arbeitsdatum.Year - 1, 1, 1)
        BisDat = DateSerial(Cnf.Arbeitsdatum.Year - 1, 12, 31)

        SQL = "SELECT Sum(BillItems.GPreis) FROM (Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr) INNER JOIN Guests ON Bills.GastID = Guests.GastID WHERE BillItems.HauptgruppenArt>0 AND Guests.Kurzname={$} AND Bills.Billdate BETWEEN {@} AND {@} AND GInaktiv={!};"
        SQL = Fl.ImplantSQL(SQL, mKurzname, VonDat, BisDat, False)
        Rdr = Con.ReaderRead(SQL)
        If Rdr.Read Then mSonstUmsVorJahr = Fl.GetDec(0, Rdr)
        Rdr.Close()

        '************************************************************************************************
        'Gesamtumsatz lfd jahr

        mUmsLfdJahr = mLogisUmsLfdJahr + mSonstUmsLfdJahr

        '************************************************************************************************
        'Gesamtumsatz vor jahr

        mUmsVorJahr = mLogisUmsVorJahr + mSonstUmsVorJahr


    End Sub

#Region "Properties"

    ''' <summary>
    ''' Each of these properties only returns a value fixed in the constructor; none of them queries
    ''' again.
    ''' </summary>
    Friend ReadOnly Property UmsatzSonstigesLfdJahr As Decimal
        Get
            Return mSonstUmsLfdJahr
        End Get
    End Property

    Friend ReadOnly Property UmsatzSonstigesVorJahr As Decimal
        Get
            Return mSonstUmsVorJahr
        End Get
    End Property

    Friend ReadOnly Property UmsatzLogisLfdJahr As Decimal
        Get
            Return mLogisUmsLfdJahr
        End Get
    End Property

    Friend ReadOnly Property UmsatzLogisVorJahr As Decimal
        Get
            Return mLogisUmsVorJahr
        End Get
    End Property

    Friend ReadOnly Property AnzahlAnreisenVorJahr As Integer
        Get
            Return mAnzahlAnreisenVorJahr
        End Get
    End Property

    Friend ReadOnly Property AnzahlAnreisenLfdJahr As Integer
        Get
            Return mAnzahlAnreisenLfdJahr
        End Get
    End Property

    Friend ReadOnly Property AnzahlAnreisen As Integer
        Get
            Return mAnzahlAnreisen
        End Get
    End Property

    Friend ReadOnly Property UmsatzVorJahr As Decimal
        Get
            Return mUmsVorJahr
        End Get
    End Property

    Friend ReadOnly Property UmsatzLfdJahr As Decimal
        Get
            Return mUmsLfdJahr
        End Get
    End Property

    Friend ReadOnly Property UmsatzTotal As Decimal
        Get
            Return mUmsTotal
        End Get
    End Property

    Friend ReadOnly Property AnzahlTageTotal As Integer
        Get
            Return mAnzahlTageTotal
        End Get
    End Property

    Friend ReadOnly Property AnzahlTageLfdJahr As Integer
        Get
            Return mAnzahlTageLfdJahr
        End Get
    End Property

    Friend ReadOnly Property AnzahlTageVorJahr As Integer
        Get
            Return mAnzahlTageVorJahr
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other properties, each read builds a new ClsHistories and runs its query again,
    ''' so callers using it repeatedly should keep the returned object.
    ''' </summary>
    Friend ReadOnly Property Legende As ClsHistories
        Get
            Dim aHistories As New ClsHistories(mKurzname)
            Return aHistories
        End Get
    End Property


#End Region


End Class
