Imports System.Data.OleDb

''' <summary>
''' The figures of the manager report (FrmManagerReport): occupied room nights, guests and turnover
''' of a period (the same period a year earlier is the same call with the dates a year back), and
''' the accounts not yet billed of guests already checked out.
''' </summary>
Friend Class ClsManagerListe

    Friend Structure OffenesKonto
        Dim KontoNr As Integer
        Dim GastID As Integer
        Dim Name As String
        Dim Saldo As Decimal
    End Structure

    ''' <summary>Occupied room nights from Von to Bis (both nights counted), waiting rooms left out.</summary>
    Friend Function Zimmernaechte(ByVal Von As Date, ByVal Bis As Date) As Integer
        Return Con.ExecuteSCInt(Fl.ImplantSQL("SELECT COUNT(BaseID) FROM Base WHERE CID={$} AND Datum BETWEEN {@} AND {@} AND BInaktiv={!} AND Wartezimmer={!};",
                                              Cnf.CID, Von, Bis, False, False))
    End Function

    ''' <summary>Guest nights (persons per occupied room night) from Von to Bis.</summary>
    Friend Function Personennaechte(ByVal Von As Date, ByVal Bis As Date) As Integer
        Return Con.ExecuteSCInt(Fl.ImplantSQL("SELECT SUM(AnzPers) FROM Base WHERE CID={$} AND Datum BETWEEN {@} AND {@} AND BInaktiv={!} AND Wartezimmer={!};",
                                              Cnf.CID, Von, Bis, False, False))
    End Function

    ''' <summary>Turnover: the bookings not cancelled, posted from Von to Bis.</summary>
    Friend Function Umsatz(ByVal Von As Date, ByVal Bis As Date) As Decimal
        Return Con.ExecuteSCDec(Fl.ImplantSQL("SELECT SUM(GPreis) FROM Buchungen WHERE CID={$} AND BuchDatum BETWEEN {@} AND {@} AND Storno={!};",
                                              Cnf.CID, Von, Bis, False))
    End Function

    ''' <summary>Unbilled accounts of guests who have checked out.</summary>
    Friend Function OffeneKonten() As List(Of OffenesKonto)
        Dim l As New List(Of OffenesKonto)
        Dim rd As OleDbDataReader = Con.ReaderRead(Fl.ImplantSQL("SELECT Konten.KontoID, Guests.GastID, Guests.Name1, Konten.Saldo FROM Konten INNER JOIN Guests ON Konten.GastID = Guests.GastID " &
                                                                 "WHERE Guests.CID={$} AND Guests.CheckOut={!} AND Konten.Berechnet={!} AND Konten.Saldo<>0 ORDER BY Guests.Name1;",
                                                                 Cnf.CID, True, False))
        While rd.Read
            l.Add(New OffenesKonto With {.KontoNr = Fl.GetInt(0, rd), .GastID = Fl.GetInt(1, rd), .Name = Fl.GetString(2, rd), .Saldo = Fl.GetDec(3, rd)})
        End While
        Con.ReaderClos(rd)
        Return l
    End Function
End Class
