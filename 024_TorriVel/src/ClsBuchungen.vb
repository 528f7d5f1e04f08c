''' <summary>
''' Loads and saves sets of ClsBuchung objects. One constructor joins Konten with Buchungen to
''' collect all bookings on a guest's accounts whose Berechnet flag matches. Another collects the
''' bookings of one account, ordered by Buchdatum and Artikel_ID. Both map the same 29 columns by
''' index into new ClsBuchung objects through their property setters. SaveAll saves every booking,
''' and SaveAllNew saves only those still at BuchID 0.
''' </summary>
Friend Class ClsBuchungen
    Inherits CollectionBase

    ''' <summary>
    ''' A reader shared by both loading constructors; each one closes it through ReaderClos once its
    ''' loop ends.
    ''' </summary>
    Private Rdr As OleDb.OleDbDataReader

    Friend Sub New()
        List.Clear()
    End Sub


    Friend Sub New(ByVal GastID As Integer, ByVal Berechnet As Boolean)
        List.Clear()
        Dim sSQL As String, sSQLF As String
        Dim s As String
        ' The trailing space is needed because the SELECT below appends "FROM" directly to this
        ' list.
        sSQLF = "BuchID,BuchGastID,Buchungen.KontenID,Rooms_ID,Artikel_ID,Hauptgruppen_ID," &
        "Bezeichnung,Anzahl,EPreis,Buchdatum,MwStKey,MwStKeyZusatz,Users_ID,Storno," &
        "StorniertAm,StorniertVon,BuchArt,HauptgruppenArt,Event,AbweichenderPreis," &
        "Pauschale,Preisliste,Verlaengerung,ZahlartAconto,BelegNr,BelegDatum,Zusatztext,FixPreis,GPreis "
        ' Only bookings whose account has the given GastID and Berechnet value are returned. No
        ' ORDER BY is given here, unlike in the account constructor.
        sSQL = "SELECT  " & sSQLF & "FROM Konten INNER JOIN Buchungen ON Konten.KontoID = Buchungen.KontenID " &
        "WHERE Konten.GastID={#} AND Konten.Berechnet={!};"
        sSQL = pp.ConDB.ImplantSQL(sSQL, GastID, Berechnet)
        Rdr = pp.ConDB.ReaderRead(sSQL)
        Dim Buchung As ClsBuchung
        Do While Rdr.Read
            ' The parameterless ClsBuchung constructor is used, so mCID comes from pp.CID and the
            ' owner field stays 0 until a save looks it up.
            Buchung = New ClsBuchung
            With pp.ConDB
                ' Values go through the property setters, so the TeststringLen calls and
                ' upper-casing in ClsBuchung and ClsBuchItem also apply to what is loaded.
                Buchung.BuchID = .GetInt(0, Rdr)
                Buchung.GastID = .GetInt(1, Rdr)
                Buchung.KontoNr = .GetInt(2, Rdr)
                s = .GetString(3, Rdr)
                ' Strips the two leading characters of the stored ID, as ClsBuchung's own loader
                ' does; for example, "XX101" gives Zimmer "101".
                If s.Length > 2 Then Buchung.Zimmer = s.Substring(2) Else Buchung.Zimmer = ""
                s = .GetString(4, Rdr)
                If s.Length > 2 Then Buchung.Artikel = s.Substring(2) Else Buchung.Artikel = ""
                s = .GetString(5, Rdr)
                If s.Length > 2 Then Buchung.Hauptgruppe = s.Substring(2) Else Buchung.Hauptgruppe = ""
                Buchung.Bezeichnung = .GetString(6, Rdr)
                ' Anzahl and EPreis each recompute GPreis, and reading GPreis last at index 28
                ' keeps the stored total.
                Buchung.Anzahl = .GetSng(7, Rdr)
                Buchung.EPreis = .GetDec(8, Rdr)
                Buchung.Buchdatum = .GetDate(9, Rdr)
                Buchung.MwStKey = .GetInt16(10, Rdr)
                Buchung.MwStKeyZusatz = .GetInt16(11, Rdr)
                Buchung.UserID = .GetString(12, Rdr)
                Buchung.Storniert = .GetBool(13, Rdr)
                Buchung.StorniertAm = .GetDate(14, Rdr)
                Buchung.StorniertVon = .GetString(15, Rdr)
                Buchung.BuchArt = .GetInt(16, Rdr)
                Buchung.HauptgruppenArt = .GetInt(17, Rdr)
                Buchung.EventText = .GetString(18, Rdr)
                Buchung.AbweichenderPreis = .GetBool(19, Rdr)
                Buchung.Pauschale = .GetBool(20, Rdr)
                Buchung.Preisliste = .GetString(21, Rdr)
                Buchung.Verlaengerung = .GetBool(22, Rdr)
                Buchung.ZahlartAconto = .GetString(23, Rdr)
                Buchung.BelegNr = .GetString(24, Rdr)
                Buchung.BelegDatum = .GetDate(25, Rdr)
                Buchung.Zusatztext = .GetString(26, Rdr)
                Buchung.FixPreis = .GetBool(27, Rdr)
                Buchung.GPreis = .GetDec(28, Rdr)
            End With
            List.Add(Buchung)
        Loop
        pp.ConDB.ReaderClos(Rdr)
    End Sub


    Friend Sub New(ByVal KontoNr As Integer)
        List.Clear()
        Dim sSQL As String, sSQLF As String
        Dim s As String
        sSQLF = "BuchID,BuchGastID,KontenID,Rooms_ID,Artikel_ID,Hauptgruppen_ID," &
        "Bezeichnung,Anzahl,EPreis,Buchdatum,MwStKey,MwStKeyZusatz,Users_ID,Storno," &
        "StorniertAm,StorniertVon,BuchArt,HauptgruppenArt,Event,AbweichenderPreis," &
        "Pauschale,Preisliste,Verlaengerung,ZahlartAconto,BelegNr,BelegDatum,Zusatztext,FixPreis,GPreis"

        ' Sorting by date and then article ID keeps each day's bookings together in the list.
        sSQL = "Select " & sSQLF & " From Buchungen WHERE KontenID = " & KontoNr.ToString & " ORDER BY Buchdatum, Artikel_ID;"
        Rdr = pp.ConDB.ReaderRead(sSQL)
        Dim Buchung As ClsBuchung
        ' Uses the same column-to-property mapping as the guest constructor. The two field lists
        ' must keep the same order, or the indexes shift.
        Do While Rdr.Read
            Buchung = New ClsBuchung
            With pp.ConDB
                Buchung.BuchID = .GetInt(0, Rdr)
                Buchung.GastID = .GetInt(1, Rdr)
                Buchung.KontoNr = .GetInt(2, Rdr)
                s = .GetString(3, Rdr)
                If s.Length > 2 Then Buchung.Zimmer = s.Substring(2) Else Buchung.Zimmer = ""
                s = .GetString(4, Rdr)
                If s.Length > 2 Then Buchung.Artikel = s.Substring(2) Else Buchung.Artikel = ""
                s = .GetString(5, Rdr)
                If s.Length > 2 Then Buchung.Hauptgruppe = s.Substring(2) Else Buchung.Hauptgruppe = ""
                Buchung.Bezeichnung = .GetString(6, Rdr)
                Buchung.Anzahl = .GetSng(7, Rdr)
                Buchung.EPreis = .GetDec(8, Rdr)
                Buchung.Buchdatum = .GetDate(9, Rdr)
                Buchung.MwStKey = .GetInt16(10, Rdr)
                Buchung.MwStKeyZusatz = .GetInt16(11, Rdr)
                Buchung.UserID = .GetString(12, Rdr)
                Buchung.Storniert = .GetBool(13, Rdr)
                Buchung.StorniertAm = .GetDate(14, Rdr)
                Buchung.StorniertVon = .GetString(15, Rdr)
                Buchung.BuchArt = .GetInt(16, Rdr)
                Buchung.HauptgruppenArt = .GetInt(17, Rdr)
                Buchung.EventText = .GetString(18, Rdr)
                Buchung.AbweichenderPreis = .GetBool(19, Rdr)
                Buchung.Pauschale = .GetBool(20, Rdr)
                Buchung.Preisliste = .GetString(21, Rdr)
                Buchung.Verlaengerung = .GetBool(22, Rdr)
                Buchung.ZahlartAconto = .GetString(23, Rdr)
                Buchung.BelegNr = .GetString(24, Rdr)
                Buchung.BelegDatum = .GetDate(25, Rdr)
                Buchung.Zusatztext = .GetString(26, Rdr)
                Buchung.FixPreis = .GetBool(27, Rdr)
                Buchung.GPreis = .GetDec(28, Rdr)
            End With
            List.Add(Buchung)
        Loop
        pp.ConDB.ReaderClos(Rdr)
    End Sub

    Friend Default ReadOnly Property Item(ByVal Index As Integer) As ClsBuchung
        Get
            Return CType(List.Item(Index), ClsBuchung)
        End Get
    End Property

    Friend Sub Add(ByVal Buchung As ClsBuchung)
        List.Add(Buchung)
    End Sub

    Friend Sub SaveAll()
        ' Each SaveBuchung also runs SaldoEintragen, so saving n bookings triggers n balance
        ' updates. An exception from any booking stops the loop and leaves the later ones unsaved.
        For Each Buchung As ClsBuchung In List
            Buchung.SaveBuchung()
        Next
    End Sub

    Friend Sub SaveAllNew()
        For Each Buchung As ClsBuchung In List
            ' Bookings with BuchID 0 have not been inserted yet. Saving sets their BuchID, so
            ' calling this twice inserts each one only once.
            If Buchung.BuchID = 0 Then Buchung.SaveBuchung()
        Next
    End Sub
End Class
