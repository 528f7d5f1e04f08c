Imports System.Data.OleDb

''' <summary>
''' The figures of the manager report (FrmManagerReport) for one period from Von to Bis (both days
''' counted): room nights to sell and occupied, guest nights, arrivals and departures, turnover
''' booked (Buchungen by BuchDatum) and billed (bill lines by bill date), each split into Logis
''' (HauptgruppenArt 0) and the rest. The same period a year earlier is the same call with the
''' dates a year back. Waiting rooms, room blocks and cancelled guests are left out.
''' </summary>
Friend Class ClsManagerListe

    Friend Class Zeitraum
        Friend Zimmer As Integer
        Friend Belegt As Integer
        Friend Personen As Integer
        Friend AnreiseZimmer As Integer
        Friend AnreisePers As Integer
        Friend AbreiseZimmer As Integer
        Friend AbreisePers As Integer
        Friend GebuchtLogis As Decimal
        Friend GebuchtSonst As Decimal
        Friend BerechnetLogis As Decimal
        Friend BerechnetSonst As Decimal

        Friend ReadOnly Property Frei() As Integer
            Get
                Return Zimmer - Belegt
            End Get
        End Property
        ''' <summary>Occupied room nights in percent of those to sell, e.g. 15 of 60 give 25.</summary>
        Friend ReadOnly Property Auslastung() As Decimal
            Get
                If Zimmer = 0 Then Return 0
                Return Fl.CommercialRound(CDec(Belegt * 100 / Zimmer), 1)
            End Get
        End Property
        Friend ReadOnly Property GebuchtTotal() As Decimal
            Get
                Return GebuchtLogis + GebuchtSonst
            End Get
        End Property
        Friend ReadOnly Property BerechnetTotal() As Decimal
            Get
                Return BerechnetLogis + BerechnetSonst
            End Get
        End Property
    End Class

    Friend Function Lade(ByVal Von As Date, ByVal Bis As Date) As Zeitraum
        Dim z As New Zeitraum
        Dim Tage As Integer = CInt(DateDiff(DateInterval.Day, Von, Bis)) + 1
        z.Zimmer = Tage * Con.ExecuteSCInt("SELECT COUNT(Rooms_ID) FROM Rooms WHERE CID=? AND WarteZimmer=?;", Cnf.CID, False)

        Const Naechte As String = "FROM Base INNER JOIN Guests ON Base.GastID = Guests.GastID WHERE Base.CID=? AND Base.Datum BETWEEN ? AND ? " &
                                  "AND Base.BInaktiv=? AND Base.Wartezimmer=? AND Guests.GastArt=0;"
        z.Belegt = Con.ExecuteSCInt("SELECT COUNT(Base.BaseID) " & Naechte, Cnf.CID, Von, Bis, False, False)
        z.Personen = Con.ExecuteSCInt("SELECT SUM(Base.AnzPers) " & Naechte, Cnf.CID, Von, Bis, False, False)

        Const Gaeste As String = "FROM Guests WHERE CID=? AND GastArt=0 AND GInaktiv=? AND AufWarteliste=? AND "
        z.AnreiseZimmer = Con.ExecuteSCInt("SELECT COUNT(GastID) " & Gaeste & "Anreise BETWEEN ? AND ?;", Cnf.CID, False, False, Von, Bis)
        z.AnreisePers = Con.ExecuteSCInt("SELECT SUM(PersonenZahl) " & Gaeste & "Anreise BETWEEN ? AND ?;", Cnf.CID, False, False, Von, Bis)
        z.AbreiseZimmer = Con.ExecuteSCInt("SELECT COUNT(GastID) " & Gaeste & "Abreise BETWEEN ? AND ?;", Cnf.CID, False, False, Von, Bis)
        z.AbreisePers = Con.ExecuteSCInt("SELECT SUM(PersonenZahl) " & Gaeste & "Abreise BETWEEN ? AND ?;", Cnf.CID, False, False, Von, Bis)

        Const Gebucht As String = "SELECT SUM(GPreis) FROM Buchungen WHERE CID=? AND BuchArt=0 AND Storno=? AND BuchDatum BETWEEN ? AND ? AND HauptgruppenArt"
        z.GebuchtLogis = Con.ExecuteSCDec(Gebucht & "=0;", Cnf.CID, False, Von, Bis)
        z.GebuchtSonst = Con.ExecuteSCDec(Gebucht & "<>0;", Cnf.CID, False, Von, Bis)

        Const Berechnet As String = "SELECT SUM(BillItems.GPreis) FROM BillItems INNER JOIN Bills ON BillItems.BillNr = Bills.BillNr WHERE Bills.CID=? " &
                                    "AND BillItems.BuchArt=0 AND Bills.Storno=? AND Bills.Billdate BETWEEN ? AND ? AND BillItems.HauptgruppenArt"
        z.BerechnetLogis = Con.ExecuteSCDec(Berechnet & "=0;", Cnf.CID, False, Von, Bis)
        z.BerechnetSonst = Con.ExecuteSCDec(Berechnet & "<>0;", Cnf.CID, False, Von, Bis)
        Return z
    End Function

    ''' <summary>Nights per stay of the guests arriving from Von to Bis, e.g. stays of 2 and 5 nights give 3.5.</summary>
    Friend Function Aufenthaltsdauer(ByVal Von As Date, ByVal Bis As Date) As Decimal
        Dim Naechte, Anzahl As Integer
        Dim rd As OleDbDataReader = Con.ReaderRead("SELECT Anreise, Abreise FROM Guests WHERE CID=? AND GastArt=0 AND GInaktiv=? AND AufWarteliste=? AND Anreise BETWEEN ? AND ?;",
                                                                 Cnf.CID, False, False, Von, Bis)
        While rd.Read
            Naechte += CInt(DateDiff(DateInterval.Day, Fl.GetDate(0, rd), Fl.GetDate(1, rd)))
            Anzahl += 1
        End While
        Con.ReaderClos(rd)
        If Anzahl = 0 Then Return 0
        Return Fl.CommercialRound(CDec(Naechte / Anzahl), 1)
    End Function

    ''' <summary>The accounts not billed yet of guests who have checked out, with a balance.</summary>
    Friend Function NichtBerechneteKonten() As cNichtBerechneteKonten
        Dim l As New cNichtBerechneteKonten
        Dim rd As OleDbDataReader = Con.ReaderRead("SELECT Konten.KontoID, Konten.Saldo, Guests.Kurzname, Guests.Anreise, Guests.Abreise, Guests.ReservNr, Guests.GastID " &
                                                                 "FROM Konten INNER JOIN Guests ON Konten.GastID = Guests.GastID " &
                                                                 "WHERE Guests.CID=? AND Guests.CheckOut=? AND Konten.Berechnet=? AND Konten.Saldo<>0 ORDER BY Guests.Abreise;",
                                                                 Cnf.CID, True, False)
        While rd.Read
            l.Add(New cNichtBerechnetesKonto With {.KontoNr = Fl.GetInt(0, rd), .Saldo = Fl.GetDec(1, rd), .Kurzname = Fl.GetString(2, rd), .Anreise = Fl.GetDate(3, rd),
                                                   .Abreise = Fl.GetDate(4, rd), .ResNr = Fl.GetString(5, rd), .GastID = Fl.GetInt(6, rd)})
        End While
        Con.ReaderClos(rd)
        Return l
    End Function

    ''' <summary>The balance of all accounts not billed yet.</summary>
    Friend Function OffeneKonten() As Decimal
        Return Con.ExecuteSCDec("SELECT SUM(Saldo) FROM Konten WHERE CID=? AND Berechnet=?;", Cnf.CID, False)
    End Function
End Class
