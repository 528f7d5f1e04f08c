''' <summary>
''' Handles account bookings for guests. It merges a reservation's open bookings onto one account,
''' books a guest's pending fixed services in advance, and recalculates account and guest balances.
''' It also creates, deletes and queries accounts. Moving or posting bookings is followed by TSE
''' checks on the affected accounts. Balances are always recalculated through SaldoEintragenTotal,
''' which updates the account total first and the guest total after it.
''' </summary>
Friend Class ClsBusinesBuchung
    Friend Function GetKontenTyp(ByVal KontoNr As Integer) As Integer
        ' Looks only at accounts of the current Cnf.CID.
        Dim SQL As String = Fl.ImplantSQL("Select KontenTyp FROM Konten WHERE CID={$} AND KontoID={#};", {Cnf.CID, KontoNr})
        Return Con.ExecuteSCInt(SQL)
    End Function

    Friend Function Zusammenfassen(ByVal ResNr As String, ByVal BuchKonto As Integer, GastID As Integer) As Boolean
        ' A missing reservation number, target account or guest ends the call with False before
        ' any data is read.
        If ResNr = "" Or BuchKonto = 0 Or GastID = 0 Then Return False

        ' The function returns True unless a later guard or an exception sets False.
        Zusammenfassen = True
        ' If Fl.SignaturBistDuDa(True) gives False, the call stops before reading or writing
        ' anything.
        If Not Fl.SignaturBistDuDa(True) Then
            Mel.Message("Sigantur.exe ist nich am laufen. Starten Sie diese um Arbeiten zu können.")
            Return False
        End If
        Try
            Cursor.Current = Cursors.WaitCursor

            ' Collects the guest/account pairs of all active guests in the reservation whose
            ' accounts are not yet billed. The stored reservation number carries the Cnf.CID
            ' prefix. The list is read before any booking moves, so every account that loses
            ' bookings gets its balance recalculated below.
            Dim SQL As String = "SELECT Guests.GastID, Konten.KontoID FROM Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID WHERE Konten.Berechnet={!} AND Guests.ReservNr ={$} AND GInaktiv={!};"
            SQL = Fl.ImplantSQL(SQL, {False, Cnf.CID & ResNr, False})
            Dim GastKonten As New ArrayList
            Dim Zeiger As OleDb.OleDbDataReader = Con.ReaderRead(SQL)
            Do While Zeiger.Read
                Dim Gast As New MachSaldo
                Gast.GastID = Fl.GetInt(0, Zeiger)
                Gast.Konto = Fl.GetInt(1, Zeiger)
                GastKonten.Add(Gast)
            Loop
            Con.ReaderClos(Zeiger)

            ' Everything from here to TransactionEnde is one transaction, which the Catch rolls
            ' back.
            Con.TransactionStart()

            SQL = "SELECT Buchungen.BuchID FROM (Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID) INNER JOIN Buchungen ON Konten.KontoID = Buchungen.KontenID WHERE Konten.Berechnet={!} AND Guests.ReservNr ={$} AND GInaktiv={!}"
            SQL = Fl.ImplantSQL(SQL, {False, Cnf.CID & ResNr, False})
            Dim BuchungsNummern As New ArrayList
            Zeiger = Con.ReaderRead(SQL)
            Do While Zeiger.Read
                BuchungsNummern.Add(Fl.GetInt(0, Zeiger))
            Loop
            Con.ReaderClos(Zeiger)

            Dim BuchungsID As Integer
            For Each BuchungsID In BuchungsNummern
                ' Two copies of the same booking are loaded: BuchAlt is cancelled in place, and
                ' BuchNeu serves as the template for the copy on the target account.
                Dim BuchAlt As New ClsBuchung(BuchungsID)
                Dim BuchNeu As New ClsBuchung(BuchungsID)
                If BuchAlt.KontoNr <> BuchKonto Then
                    BuchAlt.Stornieren()
                    ' Clears the ID so the copy is not tied to the original row, and marks it
                    ' unsent for TSE.
                    BuchNeu.BuchID = 0
                    BuchNeu.KontoNr = BuchKonto
                    BuchNeu.TSESendState = eTSESend.NotSend
                    BuchNeu.SaveBuchung()
                    ' Both the target account and the source account are checked for TSE data
                    ' after each moved booking.
                    Dim tse As New clsTSE_SignaturDE(BuchNeu.KontoNr)
                    tse.CheckSendTSEData(Nothing)
                    tse = New clsTSE_SignaturDE(BuchAlt.KontoNr)
                    tse.CheckSendTSEData(Nothing)
                End If
            Next

            Fl.SchreibArbeitsProtokoll(Mu.TransText("Zusammenfassen auf Konto:") & " " & BuchKonto, GastID, ResNr, BuchKonto)
            For Each Gast As MachSaldo In GastKonten
                ' Every collected account is recalculated, including ones that were already on
                ' BuchKonto. Only accounts that differ get a log entry.
                SaldoEintragenTotal(Gast.GastID, Gast.Konto)
                If Gast.Konto <> BuchKonto Then
                    Fl.SchreibArbeitsProtokoll("Von Konto " & Gast.Konto & " auf " & BuchKonto, GastID, ResNr, BuchKonto)
                End If
            Next

            Con.TransactionEnde()

            Cursor.Current = Cursors.Default
        Catch
            Con.TransactionRollBack()
            gbl_ErrorBehandelt = True
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Books each fixed service of the guest not yet marked Gebucht. Returns True if at least one
    ''' was booked and False if none were pending.
    ''' </summary>
    Friend Function Vorausbuchung(ByVal GastID As Integer, Optional ByVal Konto As Integer = 0) As Boolean
        Cursor.Current = Cursors.WaitCursor
        Dim Raum As String
        Dim Kontonummer, Buchkonto As Integer
        Dim Anzahl As Integer
        Buchkonto = Konto
        Dim FixKontoNummer As Integer = 0
        Dim Gast As New ClsGast(GastID)
        Dim IstExtrasSelbst As Boolean = False

        Dim OriginalKonto As String = ""
        ' For BestellerZahlt and ExtrasSelbst, the account for lodging is the lowest unbilled
        ' account ID among active guests with GastArt 1 in the same reservation. If no such
        ' account exists, a new account is created for that guest through KontoNeu.
        If Gast.ZahlStatus = Zahlerstatus.BestellerZahlt Or Gast.ZahlStatus = Zahlerstatus.ExtrasSelbst Then
            OriginalKonto = "SELECT MIN(Konten.KontoID) as X FROM Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID WHERE Konten.Berechnet ={!} AND Guests.ReservNr={$} AND Guests.GastArt={#} AND GInaktiv={!};"
            OriginalKonto = Fl.ImplantSQL(OriginalKonto, {False, Cnf.CID & Gast.ReservierungsNr, 1, False, False})
            FixKontoNummer = Con.ExecuteSCInt(OriginalKonto)
            If FixKontoNummer = 0 Then
                OriginalKonto = "SELECT GastID From Guests WHERE Guests.ReservNr={$} AND Guests.GastArt={#} AND GInaktiv={!};"
                OriginalKonto = Fl.ImplantSQL(OriginalKonto, {Cnf.CID & Gast.ReservierungsNr, 1, False})
                Dim BesteGast As Integer = Con.ExecuteSCInt(OriginalKonto)
                FixKontoNummer = KontoNeu(BesteGast)
            End If
        End If

        ' BestellerZahlt books everything to the fixed account. ExtrasSelbst and GastZahlt use the
        ' passed Konto, or else the guest's first account.
        Select Case Gast.ZahlStatus
            Case Zahlerstatus.BestellerZahlt
                Buchkonto = FixKontoNummer
                If Buchkonto = 0 Then Buchkonto = Gast.Konten(0).KontoNr
            Case Zahlerstatus.ExtrasSelbst
                If Buchkonto = 0 Then Buchkonto = Gast.Konten(0).KontoNr
                IstExtrasSelbst = True
            Case Zahlerstatus.GastZahlt
                If Buchkonto = 0 Then Buchkonto = Gast.Konten(0).KontoNr
        End Select
        ' When no fixed account was found, lodging and extras share Buchkonto.
        If FixKontoNummer = 0 Then FixKontoNummer = Buchkonto

        For Each Fix As ClsFixLeistung In Gast.Fix
            If Not Fix.Gebucht Then
                Dim Buchung As New ClsBuchung
                ' Example for ExtrasSelbst: fixed account 500, first guest account 720, Konto 0.
                ' Logis items go to 500 and all other items to 720.
                If IstExtrasSelbst Then
                    If Fix.HauptgruppenArt = HauptgruppenArten.Logis Then
                        Kontonummer = FixKontoNummer
                    Else
                        Kontonummer = Buchkonto
                    End If
                Else
                    Kontonummer = Buchkonto
                End If
                With Buchung
                    .KontoNr = Kontonummer
                    .UserID = Cnf.Users_ID
                    .GastID = GastID
                    .EPreis = Fix.EPreis
                    .Buchdatum = Cnf.Arbeitsdatum
                    .Artikel = Fix.Artikel
                    .Bezeichnung = Fix.Bezeichnung
                    .Hauptgruppe = Fix.Hauptgruppe
                    .HauptgruppenArt = Fix.HauptgruppenArt
                    .Pauschale = Fix.Pauschale
                    .Preisliste = Fix.Preisliste
                    .Verlaengerung = Fix.Verlaengerung
                    .AbweichenderPreis = Fix.AbweichenderPreis
                    .RabattProzent = Fix.RabattProzent
                    .RabattBetrag = Fix.RabattBetrag
                    .BasisPreis = Fix.BasisPreis
                    ' Persons and room come from the guest's Basis entry for the service date.
                    ' Without an entry, the current person count and room are used.
                    Dim Entry As ClsBase = Gast.Basis(Fix.Datum)
                    If Entry IsNot Nothing Then
                        Anzahl = Entry.AnzPers
                        Raum = Entry.ZimmerNr
                    Else
                        Anzahl = Gast.PersonenZahl
                        Raum = Gast.AktuellesZimmer
                    End If
                    .Zimmer = Raum
                    Dim Artikel As New clsArticle(Fix.Artikel)
                    If Artikel.ArtikelGeladen Then
                        .MwStKey = Artikel.MwStSchluessel
                        .Zusatztext = Artikel.RechnungZusatztext
                        .MwStKeyZusatz = Fix.MwstKeyZusatz
                        ' Per-person articles multiply the quantity: Fix.Anzahl 2 with 3 persons
                        ' books 6.
                        If Artikel.ProPerson Then
                            .Anzahl = Fix.Anzahl * Anzahl
                        Else
                            .Anzahl = Fix.Anzahl
                        End If
                    Else
                        .Anzahl = Fix.Anzahl
                        .MwStKey = Fix.MwstKey
                        .MwStKeyZusatz = Fix.MwstKeyZusatz
                    End If
                    .SaveBuchung()
                    Fl.SchreibArbeitsProtokoll("Artikel /Leistung vorausgebucht: " & .Bezeichnung & " " & .Anzahl.ToString & " X " & Format(.EPreis, "f"), .GastID, "", .KontoNr)
                End With
                ' Marking the service as booked and saving it stops a second call from posting it
                ' again.
                Fix.Gebucht = True
                Fix.SaveFixLeistung()
                Vorausbuchung = True
            End If
        Next
        Gast = Nothing
        ' Kontonummer holds the account of the last booked service.
        Dim Tse As New clsTSE_SignaturDE(Kontonummer)
        Tse.CheckSendTSEData(Nothing)
        ' With ExtrasSelbst the services may have gone to both accounts, so the other one is
        ' checked too.
        If Vorausbuchung AndAlso FixKontoNummer <> Buchkonto Then
            Tse = New clsTSE_SignaturDE(If(Kontonummer = Buchkonto, FixKontoNummer, Buchkonto))
            Tse.CheckSendTSEData(Nothing)
        End If
        Cursor.Current = Cursors.Default
    End Function
    ''' <summary>
    ''' Looks up the account's guest; if the lookup gives 0, no balance is written.
    ''' </summary>
    Friend Sub SaldoEintragen(ByVal KontoNr As Integer)
        If KontoNr < 0 Then Exit Sub

        Dim SQL As String
        SQL = "Select GastID FROM Konten WHERE KontoID=" & KontoNr.ToString & ";"
        Dim GastID As Integer = Con.ExecuteSCInt(SQL)
        If GastID > 0 Then
            SaldoEintragenTotal(GastID, KontoNr)
        End If
    End Sub

    Friend Sub SaldoEintragen(ByVal GastID As Integer, ByVal KontoNr As Integer)
        If GastID < 1 Or KontoNr < 0 Then Exit Sub
        SaldoEintragenTotal(GastID, KontoNr)
    End Sub
    ''' <summary>
    ''' The account balance is written first so the guest sum below already uses it. Example:
    ''' bookings of 50 and 30 plus a cancelled 20 give 80. With another unbilled account at 15 and a
    ''' billed one at 40, the guest gets 95.
    ''' </summary>
    Friend Sub SaldoEintragenTotal(ByVal GastID As Integer, ByVal KontoNr As Integer)
        Dim SQL As String
        Dim Saldo As Decimal = 0

        SQL = "SELECT Sum(GPreis) AS Saldo FROM Buchungen WHERE KontenID ={#} AND Storno ={!};"
        SQL = Fl.ImplantSQL(SQL, {KontoNr, False})
        Dim Reader As OleDb.OleDbDataReader = Con.ReaderRead(SQL)
        ' If no row is read, Saldo stays 0 and is written as 0.
        If Reader.Read Then
            Saldo = Fl.GetDec(0, Reader)
        End If
        Con.ReaderClos(Reader)
        SQL = "UPDATE Konten SET Saldo={€} WHERE KontoID={#};"
        SQL = Fl.ImplantSQL(SQL, {Saldo, KontoNr})
        Con.ExecuteNQ(SQL)

        SQL = "SELECT SUM(Saldo) AS Saldo FROM Konten WHERE Berechnet={!} AND GastID={#};"
        SQL = Fl.ImplantSQL(SQL, {False, GastID})
        Reader = Con.ReaderRead(SQL)
        If Reader.Read Then
            Saldo = Fl.GetDec(0, Reader)
        End If
        Con.ReaderClos(Reader)
        SQL = "UPDATE Guests SET Saldo={€} WHERE GastID=" & GastID.ToString & ";"
        SQL = Fl.ImplantSQL(SQL, {Saldo})
        Con.ExecuteNQ(SQL)
        DatenGeaendert()
    End Sub
    ''' <summary>
    ''' Copies the guest's address and tax data to a new account and returns its number. GastArt is
    ''' used for both KontenTyp and BillType. If the guest is not found or GastID is below 1, the
    ''' result is the Integer default 0.
    ''' </summary>
    Friend Function KontoNeu(ByVal GastID As Integer) As Integer
        Dim Konto As ClsKonto
        If GastID >= 1 Then
            Dim Gast As New ClsGast(GastID, False)
            If Gast.GastID > 0 Then
                Konto = New ClsKonto
                With Konto
                    .GastID = Gast.GastID
                    .Briefanrede = Gast.Briefanrede
                    .Anrede = Gast.Anrede
                    .Titel = Gast.Titel
                    .Vorname = Gast.Vorname
                    .Name1 = Gast.Name1
                    .Name2 = Gast.Name2
                    .Nation = Gast.Nation
                    .PLZ = Gast.PLZ
                    .Ort = Gast.Ort
                    .Strasse = Gast.Strasse
                    .KontenTyp = Gast.GastArt
                    .BillType = Gast.GastArt
                    .SteuerNr = Gast.SteuerNr
                    .UmsatzsteuerID = Gast.UmsatzSteuerID
                    .SaveKonto(False)
                    KontoNeu = .KontoNr
                End With
            Else
                KontoNeu = 0
            End If
        End If
    End Function
    Friend Sub KillKonto(ByVal KontoNr As Integer)
        Dim SQL As String

        ' Removes only the account row; this statement leaves its bookings in place.
        SQL = "DELETE FROM Konten WHERE KontoID=" & KontoNr.ToString & ";"
        Con.ExecuteNQ(SQL)
    End Sub
    Private Function PaypalStorno(ByVal PayPalID As String, ByVal BillNr As String) As Boolean
        Dim PaypalVoid As New FrmPaypalStorno
        PaypalVoid.StartePaypalStorno(PayPalID, BillNr)
        ' An error response is split on '|' and its second part is shown through message 212.
        If PaypalVoid.Response.IndexOf("***ERROR***") > -1 Then
            Dim Antwort() As String = PaypalVoid.Response.Split("|"c)
            Mel.Variablele_1 = Antwort(1)
            Mel.Message(212)
            Return False
        Else
            Return True
        End If
    End Function
    Friend Function IsPeriodeFuerRechnungAbgeschlossen(ByVal BillDate As Date) As Boolean
        Dim kass As ClsKassenbuch
        Dim Result As Boolean = False
        ' Without Cnf.Kassenbuch every period counts as open.
        If Cnf.Kassenbuch Then
            kass = New ClsKassenbuch(BillDate)
            If kass.IsClosed Then Result = True
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Pairs a guest with one of its accounts so Zusammenfassen can recalculate balances after the
    ''' transaction work.
    ''' </summary>
    Private Structure MachSaldo
        Dim GastID As Integer
        Dim Konto As Integer
    End Structure
End Class
