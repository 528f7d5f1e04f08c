Imports System.Text
Imports System.Data.OleDb

''' <summary>
''' Keeps no state of its own: each method reads session settings from cnf and runs its statements
''' through con, so both must be set up before any call. Many keys in these tables are the company
''' prefix cnf.CID followed by the short name the user sees. That is why many methods put cnf.CID in
''' front of a key before querying, and why the list loaders strip the prefix off again.
''' </summary>
Friend Class ClsMaskctrlHilfsklasse

#Region "Variblen Declaration"


#End Region

#Region "Propertys"
#End Region

#Region "Konstruktor"

#End Region

#Region "Events"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns True when the payment type may no longer be changed or deleted. It first counts
    ''' bookings that used it as the deposit payment type (ZahlartAconto), and only if there are
    ''' none does it count bill payment entries that use it. An empty Zahlart skips both queries and
    ''' returns False. The key is used without the cnf.CID prefix.
    ''' </summary>
    Friend Function TestZahlartenChange(ByVal Zahlart As String) As Boolean
        '--- Wenn bereits eine Reservation, mit mit einem Deposist - gezahlt wurde
        '    dan kann diese Zahlart nicht abgeändert oder gelöscht werden!
        Dim ChangeOff As Boolean = False
        If Zahlart <> "" Then
            Dim Str As String
            Dim i As Integer

            Str = fl.ImplantSQL("SELECT COUNT(BuchID) as x FROM Buchungen WHERE ZahlartAconto={$};", Zahlart)
            i = con.ExecuteSCInt(Str)
            If i > 0 Then ChangeOff = True

            ' The second query runs only when the first found nothing, because a single hit
            ' already decides the result.
            If ChangeOff = False Then
                Str = fl.ImplantSQL("SELECT COUNT(ID) as x FROM BillZahlarten WHERE Zahlart={$};", Zahlart)
                i = con.ExecuteSCInt(Str)
                If i > 0 Then ChangeOff = True
            End If
        End If
        Return ChangeOff
    End Function

    ''' <summary>
    ''' Es wird getestet ob, die Leistung oder Preisliste in einer Kategorie enthalten ist!
    ''' Leistungen und Preislisten dürfen nur desaktiviert werden, wenn Sie in keiner Kategorie enthalten sind!
    ''' </summary>
    ''' <param name="Artikel">KeyArtikel</param>
    ''' <returns>Boolean</returns>
    ''' <remarks> </remarks>
    Friend Function IsArtikelInKategorieOderPreislisteEnthalten(ByVal Artikel As String) As Boolean
        ' Returns True on the first hit. It looks first in all nine category service slots (A, B
        ' and C, each 1 to 3) of Categorys, then in the price list article table. A non-empty
        ' string from ExecuteSCString is taken to mean a row was found. Blank input returns False
        ' without touching the database.
        Dim IstEnthalten As Boolean = False
        If fl.IsLeerStr(Artikel) = False Then
            Dim SQLstr As String
            ' Example: cnf.CID "03" and article "FRUEH" give the key "03FRUEH", which is the form
            ' stored in all the columns searched below.
            Dim ArtikelKEY As String = cnf.CID & Artikel

            ' The same key is checked against all nine slots, so ImplantSQL receives nine
            ' identical arguments, one per {$} marker.
            SQLstr = "SELECT Categorys_ID FROM Categorys WHERE ALeistung1={$} OR ALeistung2={$} OR ALeistung3 ={$} OR BLeistung1={$} OR BLeistung2={$} OR BLeistung3 ={$} OR CLeistung1={$} OR CLeistung2={$} OR CLeistung3 ={$};"
            SQLstr = fl.ImplantSQL(SQLstr, ArtikelKEY, ArtikelKEY, ArtikelKEY, ArtikelKEY, ArtikelKEY, ArtikelKEY, ArtikelKEY, ArtikelKEY, ArtikelKEY)
            If con.ExecuteSCString(SQLstr) <> "" Then
                IstEnthalten = True
                Return IstEnthalten
            End If

            SQLstr = fl.ImplantSQL("SELECT Preislisten_ID FROM Preislisten_Artikel WHERE Artikel_ID={$};", ArtikelKEY)
            If con.ExecuteSCString(SQLstr) <> "" Then
                IstEnthalten = True
                Return IstEnthalten
            End If
        End If
        Return IstEnthalten
    End Function

    ''' <summary>
    ''' Looks up the CID of the company whose Companys_ID is FirmaNew. Only when that CID equals the
    ''' session's cnf.CID does the session switch its Companys_ID to FirmaNew, so the logged-in
    ''' company follows its changed key. In every other case the method changes nothing.
    ''' </summary>
    Friend Sub CompanyGeaendertTest(ByVal FirmaOld As String, ByVal FirmaNew As String)
        Dim Str As String
        Str = fl.ImplantSQL("SELECT CID FROM Companys WHERE Companys_ID ={$};", FirmaNew)
        Dim FirmaNewID As String = con.ExecuteSCString(Str)

        If cnf.CID = FirmaNewID Then
            'UserLogin war bei der Firma FirmaOld! und Key soll geändert werden!
            'Change von KeyInhalt scheit, um!
            cnf.Companys_ID = FirmaNew
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Returns True when some other user, meaning a different Users_ID, already has exactly this
    ''' password. The user's own row is excluded, so saving an unchanged password again is not
    ''' reported as a duplicate. Blank text returns False without running a query.
    ''' </summary>
    Friend Function IsPasswortVorhanden(ByVal User As String, ByVal Text As String) As Boolean
        Dim SQLStr As String
        Dim IsVorhanden As Boolean = False

        If fl.IsLeerStr(Text) = False Then
            SQLStr = fl.ImplantSQL("SELECT Count(Passwort) from Users WHERE Users_ID <> {$} AND Passwort={$};", User, Text)
            Dim IstVorhanden As Integer = con.ExecuteSCInt(SQLStr)
            If IstVorhanden <> 0 Then IsVorhanden = True
        End If
        Return IsVorhanden
    End Function

    ''' <summary>
    ''' Builds the next company number: it takes the highest CID, adds one and pads the result to
    ''' two digits, e.g. "07" gives "08" and "09" gives "10". PadLeft never shortens a value, so 99
    ''' gives "100". Nothing is written to the database; the caller has to store the result.
    ''' </summary>
    Friend Function GetNextCID() As String
        Dim SQLStr As String
        Dim DieCid As Integer

        SQLStr = "SELECT MAX(CID) AS X FROM Companys;"
        DieCid = CInt(con.ExecuteSCString(SQLStr))
        DieCid = DieCid + 1
        Return DieCid.ToString.PadLeft(2, "0"c)
    End Function

    ''' <summary>
    ''' Es wird geprüft ob die Preisliste bereits vorhanden ist!
    ''' </summary>
    ''' <param name="preisliste">Kurzname der Priesliste</param>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Friend Function IsPrislisteExist(ByVal preisliste As String) As Boolean
        ' Filters on both CID and the prefixed ID, then compares the returned value with the same
        ' prefixed key. Any other result, including the empty one returned when no row exists,
        ' gives False.
        Dim SQLStr As String
        SQLStr = fl.ImplantSQL("SELECT Preislisten_ID FROM Preislisten WHERE CID={$} AND Preislisten_ID ={$};", cnf.CID, cnf.CID & preisliste)
        Dim str As String = con.ExecuteSCString(SQLStr)
        If str <> cnf.CID & preisliste Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Alle Eventgruppen werden als Liste bereit gestellt!
    ''' Zur Umordnung der Priorität!
    ''' </summary>
    ''' <param name="Lv">ListView</param>
    ''' <remarks>Von Eventmaske aufgerufen!</remarks>
    Friend Sub GetEventgroups(ByVal Lv As ListView)
        ' Fills the list view with the company's event groups, ordered by Prioritaet. Each ID is
        ' shown without its first two characters, e.g. "03Konzert" appears as "Konzert". The order
        ' of this list is what SetEventGroups later writes back as priority, so the two methods
        ' form a load, reorder and save cycle. BeginUpdate and EndUpdate keep the list from
        ' redrawing while it is rebuilt.
        Dim SqlStr As String
        SqlStr = "SELECT EG.EventGroups_ID FROM EventGroups AS EG WHERE( EG.CID = {$}) ORDER BY EG.Prioritaet;"
        SqlStr = fl.ImplantSQL(SqlStr, cnf.CID)
        Dim Rs As OleDbDataReader = con.ReaderRead(SqlStr)
        Lv.BeginUpdate()
        Lv.Items.Clear()
        Do While Rs.Read
            Lv.Items.Add(Mid(fl.GetString(0, Rs), 3))
        Loop
        Lv.EndUpdate()
        con.ReaderClos(Rs)
    End Sub

    ''' <summary>
    ''' Prioritäten für EventGruppen werden gesetzt!
    ''' </summary>
    ''' <param name="Lv">ListView</param>
    ''' <remarks>Von Eventmaske aufgerufen!</remarks>
    Friend Sub SetEventGroups(ByVal Lv As ListView)
        ' Writes each item's zero-based position as the group's priority, after putting the
        ' company prefix back in front of the displayed text. Blank items are skipped but still
        ' use up their index, so items "A", "" and "B" get priorities 0 and 2. Each row is written
        ' with its own UPDATE.
        Dim i As Integer
        Dim Key As String
        If Lv.Items.Count > 0 Then
            For i = 0 To Lv.Items.Count - 1
                Key = Lv.Items(i).Text
                If Trim(Key) > "" Then
                    Key = cnf.CID & Key
                    Dim SqlStr As String
                    SqlStr = "UPDATE Eventgroups Set Prioritaet={#} WHERE EventGroups_ID={$};"
                    SqlStr = fl.ImplantSQL(SqlStr, i, Key)
                    con.ExecuteNQ(SqlStr)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Works like GetEventgroups, for the events of one group. The group name gets the cnf.CID
    ''' prefix to match EventGroups_ID. The results are ordered by Prioritaet and shown without the
    ''' two-character prefix, ready for SetEvents.
    ''' </summary>
    Friend Sub GetEvents(ByVal Lv As ListView, ByVal EventGrpoup As String)
        Dim SqlStr As String
        SqlStr = "SELECT Events_ID FROM Events WHERE( CID = {$}) and (EventGroups_ID={$}) ORDER BY Prioritaet;"
        SqlStr = fl.ImplantSQL(SqlStr, cnf.CID, cnf.CID & EventGrpoup)
        Dim Rs As OleDbDataReader = con.ReaderRead(SqlStr)
        Lv.BeginUpdate()
        Lv.Items.Clear()
        Do While Rs.Read
            Lv.Items.Add(Mid(fl.GetString(0, Rs), 3))
        Loop
        Lv.EndUpdate()
        con.ReaderClos(Rs)
    End Sub

    ''' <summary>
    ''' Es werden alle Layouts der Formulare gelisteten!
    ''' </summary>
    ''' <param name="cbx">Undergrond anzeigeLayout</param>
    ''' <remarks>Sowohl cboEventlayout\ cboConfLayout werden gefüllte!</remarks>
    Friend Sub GetLayouts(ByVal cbx As ComboBox)
        ' Lists every BLPConfig ID without any company filter. The leading empty entry lets the
        ' combo box show no layout. The box is cleared first, so repeated calls do not duplicate
        ' entries.
        Dim SQLStr As String
        SQLStr = "Select ID FROM BLPConfig;"
        cbx.Items.Clear()
        cbx.Items.Add("")
        Dim Rs As OleDbDataReader = con.ReaderRead(SQLStr)
        Do While Rs.Read
            cbx.Items.Add(fl.GetString(0, Rs))
        Loop
        con.ReaderClos(Rs)
    End Sub

    ''' <summary>
    ''' Counterpart of GetEvents: the position in the list becomes Prioritaet, with the same
    ''' prefixing and blank-skipping rules as SetEventGroups.
    ''' </summary>
    Friend Sub SetEvents(ByVal Lv As ListView)
        Dim i As Integer
        Dim Key As String
        If Lv.Items.Count > 0 Then
            For i = 0 To Lv.Items.Count - 1
                Key = Lv.Items(i).Text
                If Trim(Key) > "" Then
                    Key = cnf.CID & Key
                    Dim SqlStr As String
                    SqlStr = "UPDATE Events Set Prioritaet={#} WHERE Events_ID={$};"
                    SqlStr = fl.ImplantSQL(SqlStr, i, Key)
                    con.ExecuteNQ(SqlStr)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the prefixed article exists with its Pauschale flag equal to False. The
    ''' key is upper-cased for the query and the match is checked ignoring case, so "03fruehst" and
    ''' "03FRUEHST" count as equal. If the row is missing or flagged, the returned value differs and
    ''' the result is False. A blank argument returns True without a query, so an empty entry passes
    ''' the check.
    ''' </summary>
    Friend Function TestLeisung(ByVal Leistung As String) As Boolean
        '--- Prüft ob Leistung (Artikel) als Pauschale ist!

        If fl.IsLeerStr(Leistung) = False Then
            Dim DieLeistung As String = cnf.CID & Leistung
            Dim Leis As String = con.ExecuteSCString(fl.ImplantSQL("SELECT Artikel_ID FROM Artikel WHERE Artikel_ID ={$} AND Pauschale={!};", DieLeistung.ToUpper, False))

            If String.Equals(Leis, DieLeistung, StringComparison.OrdinalIgnoreCase) Then
                Return True
            Else
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Removes an article from the category service slots by writing an empty string into each of
    ''' the nine slot columns that hold its prefixed key. It then deletes the Arrangement rows that
    ''' use the article as their additional article. The statements run one after another, each on
    ''' its own.
    ''' </summary>
    Friend Sub TriggerNULLLeistungInKategorie(ByVal Leistung As String)
        Dim Lstg As String = cnf.CID & Leistung

        With con
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET ALeistung1={$} WHERE ALeistung1={$}", "", Lstg))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET ALeistung2={$} WHERE ALeistung2={$}", "", Lstg))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET ALeistung3={$} WHERE ALeistung3={$}", "", Lstg))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET BLeistung1={$} WHERE BLeistung1={$}", "", Lstg))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET BLeistung2={$} WHERE BLeistung2={$}", "", Lstg))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET BLeistung3={$} WHERE BLeistung3={$}", "", Lstg))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET CLeistung1={$} WHERE CLeistung1={$}", "", Lstg))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET CLeistung2={$} WHERE CLeistung2={$}", "", Lstg))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET CLeistung3={$} WHERE CLeistung3={$}", "", Lstg))
            .ExecuteNQ(fl.ImplantSQL("DELETE FROM Arrangement WHERE ZusatzArtikel_ID={$}", Lstg))
        End With
    End Sub

    ''' <summary>
    ''' Alle Vorkommnisse eines Artikels (Leistung) in den Tabellen
    ''' werden durch den neuen Key ersetzt!
    ''' </summary>
    ''' <param name="OldKey">String</param>
    ''' <param name="newKey">String</param>
    Friend Sub TriggerUPDATELeistung(ByVal OldKey As String, ByVal newKey As String)
        ' Replaces an article key everywhere it is referenced: the nine category slots,
        ' Fixleistungen, both article columns of Arrangement, and the bookings. Both keys get the
        ' cnf.CID prefix, e.g. renaming "BAR" to "MINIBAR" under CID "03" replaces "03BAR" with
        ' "03MINIBAR".
        Dim DeleteIt As String = cnf.CID & OldKey
        Dim newIt As String = cnf.CID & newKey

        With con
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET ALeistung1={$} WHERE ALeistung1={$}", newIt, DeleteIt))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET ALeistung2={$} WHERE ALeistung2={$}", newIt, DeleteIt))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET ALeistung3={$} WHERE ALeistung3={$}", newIt, DeleteIt))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET BLeistung1={$} WHERE BLeistung1={$}", newIt, DeleteIt))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET BLeistung2={$} WHERE BLeistung2={$}", newIt, DeleteIt))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET BLeistung3={$} WHERE BLeistung3={$}", newIt, DeleteIt))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET CLeistung1={$} WHERE CLeistung1={$}", newIt, DeleteIt))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET CLeistung2={$} WHERE CLeistung2={$}", newIt, DeleteIt))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Categorys SET CLeistung3={$} WHERE CLeistung3={$}", newIt, DeleteIt))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Fixleistungen SET Artikel_ID={$} WHERE Artikel_ID={$}", newIt, DeleteIt))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Arrangement SET Artikel_ID={$} WHERE Artikel_ID={$}", newIt, DeleteIt))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Arrangement SET ZusatzArtikel_ID={$} WHERE ZusatzArtikel_ID={$}", newIt, DeleteIt))
            ' Only bookings whose joined account has Berechnet False are changed, so bookings on
            ' already calculated accounts keep the old key.
            .ExecuteNQ(fl.ImplantSQL("UPDATE Konten INNER JOIN Buchungen ON Konten.KontoID = Buchungen.KontenID SET Buchungen.Artikel_ID={$} WHERE Konten.Berechnet={!} AND Buchungen.Artikel_ID={$}", newIt, False, DeleteIt))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Fixleistungen SET Artikel_ID={$} WHERE Artikel_ID={$}", newIt, DeleteIt))
        End With
    End Sub

    ''' <summary>
    ''' Writes NewKey into MwstKeyZusatz for the article's fixed services dated on or after
    ''' cnf.Arbeitsdatum. It then does the same for bookings from that date on whose account has
    ''' Berechnet False. Earlier entries and calculated accounts keep their old value.
    ''' </summary>
    Friend Sub TriggerMwstKeyZusatz(ByVal Leistung As String, ByVal NewKey As Integer)
        Dim SQLStr As String
        SQLStr = "UPDATE Fixleistungen SET MwstKeyZusatz = {#} WHERE Artikel_ID={$} AND Datum >={@};"
        SQLStr = fl.ImplantSQL(SQLStr, NewKey, cnf.CID & Leistung, cnf.Arbeitsdatum)
        con.ExecuteNQ(SQLStr)

        ' The bookings update needs a join to Konten, and the join syntax differs by database. The
        ' SQL Server branch uses UPDATE … SET … FROM … INNER JOIN, while the other branch puts the
        ' join straight after UPDATE, as Access expects. Both branches build the same filter and
        ' pass the same arguments in the same order.
        If con.SQLServer Then
            SQLStr = "UPDATE Buchungen SET Buchungen.MwstKeyZusatz = {#} " & _
                "FROM Konten INNER JOIN Buchungen ON Konten.KontoID = Buchungen.KontenID " & _
                "WHERE Konten.Berechnet={!} AND Buchungen.Artikel_ID={$} AND Buchungen.BuchDatum >={@};"
            SQLStr = fl.ImplantSQL(SQLStr, NewKey, False, cnf.CID & Leistung, cnf.Arbeitsdatum)
        Else
            SQLStr = "UPDATE Konten INNER JOIN Buchungen ON Konten.KontoID = Buchungen.KontenID " & _
                "SET Buchungen.MwstKeyZusatz = {#} WHERE Konten.Berechnet={!} AND Buchungen.Artikel_ID={$}AND Buchungen.BuchDatum >={@};"
            SQLStr = fl.ImplantSQL(SQLStr, NewKey, False, cnf.CID & Leistung, cnf.Arbeitsdatum)
        End If
        con.ExecuteNQ(SQLStr)
    End Sub

    ''' <summary>
    ''' Works like TriggerMwstKeyZusatz, but for MwstKey: first the fixed services from
    ''' cnf.Arbeitsdatum on, then the uncalculated bookings from that date. con.SQLServer chooses
    ''' the statement form.
    ''' </summary>
    Friend Sub TriggerMwstKey(ByVal Leistung As String, ByVal NewKey As Integer)
        Dim SQLStr As String
        SQLStr = "UPDATE Fixleistungen SET MwstKey = {#} WHERE Artikel_ID={$} AND Datum >={@};"
        SQLStr = fl.ImplantSQL(SQLStr, NewKey, cnf.CID & Leistung, cnf.Arbeitsdatum)
        con.ExecuteNQ(SQLStr)

        If con.SQLServer Then
            SQLStr = "UPDATE Buchungen SET Buchungen.MwstKey = {#} " & _
                     "FROM Konten INNER JOIN Buchungen ON Konten.KontoID = Buchungen.KontenID " & _
                     "WHERE Konten.Berechnet={!} AND Buchungen.Artikel_ID={$} AND Buchungen.BuchDatum >={@};"
            SQLStr = fl.ImplantSQL(SQLStr, NewKey, False, cnf.CID & Leistung, cnf.Arbeitsdatum)
        Else
            SQLStr = "UPDATE Konten INNER JOIN Buchungen ON Konten.KontoID = Buchungen.KontenID " & _
                     "SET Buchungen.MwstKey = {#} WHERE Konten.Berechnet={!} AND Buchungen.Artikel_ID={$}AND Buchungen.BuchDatum >={@};"
            SQLStr = fl.ImplantSQL(SQLStr, NewKey, False, cnf.CID & Leistung, cnf.Arbeitsdatum)
        End If
        con.ExecuteNQ(SQLStr)
    End Sub


    ''' <summary>
    ''' Moves an article to a new main group. Hauptgruppen_ID and HauptgruppenArt are updated on the
    ''' fixed services dated from cnf.Arbeitsdatum on. They are also updated on the bookings of
    ''' uncalculated accounts, and there without any date limit.
    ''' </summary>
    Friend Sub TriggerHauptgruppe(ByVal Leistung As String, ByVal NewHG As String)
        '--- Neue Hauptgruppe
        Dim Hauptgruppen As New ClsHauptgruppen
        Dim Hauptgruppe As ClsHauptgruppe
        Dim Key As String
        Dim Bereich As HauptgruppenArten

        Hauptgruppe = Hauptgruppen(NewHG)
        ' Bereich is taken only when the returned group's name matches NewHG ignoring case.
        ' Otherwise it keeps the default value of HauptgruppenArten, and CInt then writes 0.
        If Hauptgruppe.Hauptgruppe.ToUpper = NewHG.ToUpper Then Bereich = Hauptgruppe.Bereich

        Key = "UPDATE Fixleistungen SET Hauptgruppen_ID = {$},HauptgruppenArt={#} WHERE Artikel_ID={$} AND Datum >={@};"
        Key = fl.ImplantSQL(Key, cnf.CID & NewHG, CInt(Bereich), cnf.CID & Leistung, cnf.Arbeitsdatum)
        con.ExecuteNQ(Key)

        ' Same dialect split as in TriggerMwstKey. The arguments are ordered as new group, area,
        ' the False for Berechnet, then the article key.
        If con.SQLServer Then
            Key = "UPDATE Buchungen SET Hauptgruppen_ID = {$},HauptgruppenArt={#} " & _
                  "FROM Konten INNER JOIN Buchungen ON Konten.KontoID = Buchungen.KontenID  " & _
                  "WHERE Konten.Berechnet={!} AND Buchungen.Artikel_ID={$};"
            Key = fl.ImplantSQL(Key, cnf.CID & NewHG, CInt(Bereich), False, cnf.CID & Leistung)
        Else
            Key = "UPDATE Konten INNER JOIN Buchungen ON Konten.KontoID = Buchungen.KontenID " & _
                  "SET Hauptgruppen_ID = {$},HauptgruppenArt={#} WHERE Konten.Berechnet={!} AND Buchungen.Artikel_ID={$};"
            Key = fl.ImplantSQL(Key, cnf.CID & NewHG, CInt(Bereich), False, cnf.CID & Leistung)
        End If
        con.ExecuteNQ(Key)
    End Sub

    ''' <summary>
    ''' Alle Vorkomnmisse eines Kurznamens(Vermittler/Bucher)
    ''' werden durch den Neuen Kurznamen ersetzt!
    ''' Gilt für Kuznamen von Gästen!
    ''' </summary>
    ''' <param name="OldKey">String</param>
    ''' <remarks>von function LoadunderControl in Master aus ausgerufen!</remarks>
    Friend Sub TriggerUPDATEKurzname(ByVal OldKey As String, ByVal newKey As String)
        ' Replaces a guest short name in Guests, both as the guest's own short name and as
        ' Vermittler, and in Reservations. Short names here carry no cnf.CID prefix, so both keys
        ' are used exactly as given.
        With con
            .ExecuteNQ(fl.ImplantSQL("UPDATE Guests SET Kurzname={$} WHERE Kurzname={$}", newKey, OldKey))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Guests SET Vermittler={$} WHERE Vermittler={$}", newKey, OldKey))
            .ExecuteNQ(fl.ImplantSQL("UPDATE Reservations SET Kurzname={$} WHERE Kurzname={$}", newKey, OldKey))
        End With
    End Sub

    ''' <summary>
    ''' Alle Vorkomnmisse einer des Zimmers
    ''' werden durch den Neuen RaumKey ersetzt!
    ''' Rooms
    ''' </summary>
    ''' <param name="OldKey">String</param>
    ''' <remarks>von function LoadunderControl in Master aus ausgerufen!</remarks>
    Friend Sub TriggerUPDATERoom(ByVal OldKey As String, ByVal newKey As String)
        ' Only Guests.Rooms_ID is rewritten; both room keys get the company prefix.
        With con
            .ExecuteNQ(fl.ImplantSQL("UPDATE Guests SET Rooms_ID={$} WHERE Rooms_ID={$}", cnf.CID & newKey, cnf.CID & OldKey))
        End With
    End Sub

    ''' <summary>
    ''' Jede Leistung wird auf Benbutzung in den Kategorien geprüft!
    ''' Wird die Mittesl BtnleistungKategorie.gedrückt, 
    ''' dann wird geprüft, ob die Leistung in irgendeine Kategorie 
    ''' verwendet wird! Gleichtzeitig aber Leistung
    ''' </summary>
    ''' <param name="Leistung">Key-Leistung</param>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Friend Function IstLeistungInKategorie(ByVal Leistung As String) As Boolean
        ' Counts the categories that use the service in any of the nine slots; any count above
        ' zero gives True. Unlike IsArtikelInKategorieOderPreislisteEnthalten, it ignores price
        ' lists and does not skip blank input.
        Dim SQLstr As String
        Dim Leistungskey As String = cnf.CID & Leistung

        SQLstr = "SELECT COUNT(Categorys_ID) as X FROM Categorys WHERE ALeistung1 = {$} OR Aleistung2 = {$} OR ALeistung3 = {$} OR BLeistung1 = {$} OR BLeistung2 = {$} OR BLeistung3 = {$} OR CLeistung1 = {$} OR CLeistung2 = {$} OR CLeistung3 = {$} ;"
        SQLstr = fl.ImplantSQL(SQLstr, Leistungskey, Leistungskey, Leistungskey, Leistungskey, Leistungskey, Leistungskey, Leistungskey, Leistungskey, Leistungskey)
        If con.ExecuteSCInt(SQLstr) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' ES wird die DB SElectiert und die Adresse formiert!
    ''' </summary>
    ''' <param name="Kurzname">String</param>
    ''' <returns>String</returns>
    ''' <remarks>von Menüauch aufgerufen und erzeugt Meldung!</remarks>
    Friend Function GetAdresseAlsString(ByVal Kurzname As String) As String
        ' Builds a multi-line address for a customer short name. The first line holds salutation,
        ' title, first name and both names; the second holds the street; the third holds nation,
        ' postcode and place. The phone and fax lines follow.
        Dim Str As String = ""
        Dim SQLStr As String
        Dim Rs As OleDbDataReader

        SQLStr = "SELECT Anrede, Titel, Vorname, Name1, Name2, Strasse, Nation, PLZ, Ort, Telefon, Telefax FROM Kunden WHERE Kurzname={$};"
        SQLStr = fl.ImplantSQL(SQLStr, Kurzname)
        Rs = con.ReaderRead(SQLStr)
        ' If several rows match, each one overwrites the previous text, so the last row read wins.
        ' No row leaves "". Replace turns each pair of spaces left by empty fields into one, and
        ' the final Trim drops leading and trailing blanks.
        While Rs.Read
            With fl
                Dim sb As New StringBuilder(200)
                sb.Append(Trim(.GetString(0, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(1, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(2, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(3, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(4, Rs)) & vbCrLf)
                sb.Append(Trim(.GetString(5, Rs)) & vbCrLf)
                sb.Append(Trim(.GetString(6, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(7, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(8, Rs)) & vbCrLf)
                sb.Append("Tel.: " & Trim(.GetString(9, Rs)) & vbCrLf)
                sb.Append("Fax : " & Trim(.GetString(10, Rs)))
                Str = Replace(sb.ToString, "  ", " ")
            End With
        End While
        con.ReaderClos(Rs)

        Return Trim(Str)
    End Function

    ''' <summary>
    ''' Fills the list view with the customers linked to the company short name through VonFirma.
    ''' The customer short name becomes the item text, and the other ten columns, joined by spaces,
    ''' form its single sub-item. Returns True when at least one customer was added; when none
    ''' match, the list stays empty and the result is False.
    ''' </summary>
    Friend Function GetGaesteZurFirma(ByVal LV As ListView, ByVal Firma As String) As Boolean
        Dim Str As String = ""
        Dim SQLStr As String
        Dim Rs As OleDbDataReader
        Dim Kunde As String
        Dim DieFirma As Boolean = False

        LV.Items.Clear()
        SQLStr = "SELECT Kurzname, Anrede, Titel, Vorname, Name1, Name2, Strasse, Nation, PLZ, Ort, Telefon FROM Kunden WHERE VonFirma={$};"
        SQLStr = fl.ImplantSQL(SQLStr, Firma)
        Rs = con.ReaderRead(SQLStr)
        LV.BeginUpdate()
        With fl
            Do While Rs.Read
                Dim sb As New StringBuilder(200)
                Kunde = Trim(.GetString(0, Rs))
                sb.Append(Trim(.GetString(1, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(2, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(3, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(4, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(5, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(6, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(7, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(8, Rs)))
                sb.Append(" Tel.: " & Trim(.GetString(9, Rs)))
                sb.Append(" Fax : " & Trim(.GetString(10, Rs)))
                DieFirma = True
                Str = Replace(sb.ToString, "  ", " ")
                LV.Items.Add(Kunde).SubItems.Add(Str)
            Loop
        End With
        con.ReaderClos(Rs)
        LV.EndUpdate()
        Return DieFirma
    End Function

    ''' <summary>
    ''' Uses the same layout as GetGaesteZurFirma, but lists every customer with KundenArt 1 and
    ''' applies no company filter. The return value tells whether any row was found.
    ''' </summary>
    Friend Function GetAlleFirmen(ByVal LV As ListView) As Boolean
        Dim Str As String = ""
        Dim SQLStr As String
        Dim Rs As OleDbDataReader
        Dim Kunde As String
        Dim DieFirma As Boolean = False

        LV.Items.Clear()
        SQLStr = "SELECT Kurzname, Anrede, Titel, Vorname, Name1, Name2, Strasse, Nation, PLZ, Ort, Telefon FROM Kunden WHERE KundenArt=1;"
        Rs = con.ReaderRead(SQLStr)
        LV.BeginUpdate()
        With fl
            Do While Rs.Read
                Dim sb As New StringBuilder(200)
                Kunde = Trim(.GetString(0, Rs))
                sb.Append(Trim(.GetString(1, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(2, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(3, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(4, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(5, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(6, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(7, Rs)))
                sb.Append(" ")
                sb.Append(Trim(.GetString(8, Rs)))
                sb.Append(" Tel.: " & Trim(.GetString(9, Rs)))
                sb.Append(" Fax : " & Trim(.GetString(10, Rs)))
                DieFirma = True
                Str = Replace(sb.ToString, "  ", " ")
                LV.Items.Add(Kunde).SubItems.Add(Str)
            Loop
        End With
        con.ReaderClos(Rs)
        LV.EndUpdate()
        Return DieFirma
    End Function

    ''' <summary>
    ''' Detaches customers from a company by blanking VonFirma wherever it holds this short name.
    ''' The customers themselves remain. Blank input does nothing.
    ''' </summary>
    Friend Sub GaesteZurFirmaLoeschen(ByVal FirmenKurzname As String)
        If fl.IsLeerStr(FirmenKurzname) = False Then
            con.ExecuteNQ(fl.ImplantSQL("UPDATE Kunden SET VonFirma={$} WHERE VonFirma={$};", "", FirmenKurzname))
        End If
    End Sub

    ''' <summary>
    ''' Returns the user group assigned to the user for the session's cnf.Companys_ID. With several
    ''' rows the last one read wins; with none the result is "".
    ''' </summary>
    Friend Function getBenutzergruppe(ByVal UserID As String) As String
        Dim S As String = ""
        Dim Str As String
        Dim Rs As OleDbDataReader

        Str = fl.ImplantSQL("SELECT Usergroups_ID FROM UserBerechtigungen WHERE Users_ID ={$} AND Companys_ID={$};", UserID, cnf.Companys_ID)
        Rs = con.ReaderRead(Str)
        Do While Rs.Read
            S = fl.GetString(0, Rs)
        Loop
        con.ReaderClos(Rs)
        Return S
    End Function


    ''' <summary>
    ''' Deletes all special prices of a category, found by its prefixed key.
    ''' </summary>
    Friend Sub DelTriggerSonderpreise(ByVal KeyDel As String)
        con.ExecuteNQ(fl.ImplantSQL("DELETE FROM Sonderpreise WHERE Categorys_ID={$};", cnf.CID & KeyDel))
    End Sub

    ''' <summary>
    ''' Clears the category from both category slots of every Pauschalen row that refers to it,
    ''' using the prefixed key.
    ''' </summary>
    Friend Sub NullTriggerPauschalen(ByVal KeyAufNull As String)
        Dim Str As String
        Str = fl.ImplantSQL("UPDATE Pauschalen SET Kategorie1={$} WHERE Kategorie1={$};", "", cnf.CID & KeyAufNull)
        con.ExecuteNQ(Str)

        Str = fl.ImplantSQL("UPDATE Pauschalen SET Kategorie2={$} WHERE Kategorie2={$};", "", cnf.CID & KeyAufNull)
        con.ExecuteNQ(Str)
    End Sub

    ''' <summary>
    ''' Writes the category's bed count into every room of that category, overwriting any per-room
    ''' value.
    ''' </summary>
    Friend Sub UpdateTrigerBetten(ByVal Betten As Integer, ByVal Kategorie As String)
        Dim Str As String
        Str = fl.ImplantSQL("UPDATE Rooms SET Betten={#} WHERE Categorys_ID={$};", Betten, cnf.CID & Kategorie)
        con.ExecuteNQ(Str)
    End Sub

    ''' <summary>
    ''' Moves the special prices to a changed category key; both keys get the cnf.CID prefix.
    ''' </summary>
    Friend Sub UpdateTrigerSonderPreise(ByVal OldKey As String, ByVal NewKey As String)
        Dim Str As String
        Str = fl.ImplantSQL("UPDATE Sonderpreise SET Categorys_ID={$} WHERE Categorys_ID={$};", cnf.CID & NewKey, cnf.CID & OldKey)
        con.ExecuteNQ(Str)
    End Sub

    ''' <summary>
    ''' Applies the same key change to both category columns of Pauschalen.
    ''' </summary>
    Friend Sub UpdateTrigerPauschalen(ByVal OldKey As String, ByVal NewKey As String)
        Dim Str As String
        Str = fl.ImplantSQL("UPDATE Pauschalen SET Kategorie1={$} WHERE Kategorie1={$};", cnf.CID & NewKey, cnf.CID & OldKey)
        con.ExecuteNQ(Str)
        Str = fl.ImplantSQL("UPDATE Pauschalen SET Kategorie2={$} WHERE Kategorie2={$};", cnf.CID & NewKey, cnf.CID & OldKey)
        con.ExecuteNQ(Str)
    End Sub

    ''' <summary>
    ''' Removes a price list from events and customers. Events store the prefixed key, while
    ''' Kunden.Preisliste stores the bare short name, so the two updates use different forms of the
    ''' same key. An empty key does nothing.
    ''' </summary>
    Friend Sub NullTriggerPreisliste(ByVal KeyAufNull As String)
        Dim Str As String
        If KeyAufNull.Length > 0 Then
            Str = fl.ImplantSQL("UPDATE Events SET Preislisten_ID={$} WHERE Preislisten_ID={$};", "", cnf.CID & KeyAufNull)
            con.ExecuteNQ(Str)
            Str = fl.ImplantSQL("UPDATE Kunden SET Preisliste={$} WHERE Preisliste={$};", "", KeyAufNull)
            con.ExecuteNQ(Str)
        End If
    End Sub

    ''' <summary>
    ''' Renaming counterpart, and both keys must be non-empty. For example, changing "STD" to
    ''' "WINTER" under CID "03" turns "03STD" into "03WINTER" in Events and "STD" into "WINTER" in
    ''' Kunden.
    ''' </summary>
    Friend Sub UpdateTriggerPreislisten(ByVal OldKey As String, ByVal NewKey As String)
        Dim Str As String
        If OldKey.Length > 0 And NewKey.Length > 0 Then
            Str = fl.ImplantSQL("UPDATE Events SET Preislisten_ID={$} WHERE Preislisten_ID={$};", cnf.CID & NewKey, cnf.CID & OldKey)
            con.ExecuteNQ(Str)
            Str = fl.ImplantSQL("UPDATE Kunden SET Preisliste={$} WHERE Preisliste={$};", NewKey, OldKey)
            con.ExecuteNQ(Str)
        End If
    End Sub

    ''' <summary>
    ''' Returns the bed count stored on the category. An empty name gives 0 without a query.
    ''' </summary>
    Friend Function GetBettenZurKategorie(ByVal Kategorie As String) As Integer
        Dim SQLStr As String
        Dim Betten As Integer = 0

        If Kategorie.Length > 0 Then
            Kategorie = cnf.CID & Kategorie
            SQLStr = fl.ImplantSQL("SELECT Betten FROM Categorys WHERE Categorys_ID={$};", Kategorie)
            Betten = con.ExecuteSCInt(SQLStr)
        End If
        Return Betten
    End Function

    ''' <summary>
    ''' Reads the category's Sondernutzen flag. An empty name gives False without a query.
    ''' </summary>
    Friend Function GetSondernutzenZurKategorie(ByVal Kategorie As String) As Boolean
        Dim SQLStr As String
        Dim Sondernutzen As Boolean = False

        If Kategorie.Length > 0 Then
            Kategorie = cnf.CID & Kategorie
            SQLStr = fl.ImplantSQL("SELECT Sondernutzen FROM Categorys WHERE Categorys_ID={$};", Kategorie)
            Sondernutzen = con.ExecuteSCBool(SQLStr)
        End If
        Return Sondernutzen
    End Function

    ''' <summary>
    ''' Counts the category's rooms whose Wartezimmer flag is False. An empty name gives 0 without a
    ''' query.
    ''' </summary>
    Friend Function GetAnzahlZimmerZurKategorie(ByVal Kategorie As String) As Integer
        Dim SQLStr As String
        Dim AnzahlZimmer As Integer = 0

        If Kategorie.Length > 0 Then
            Kategorie = cnf.CID & Kategorie
            SQLStr = "SELECT Count(Rooms_ID) AS X FROM Rooms WHERE Categorys_ID={$} AND Wartezimmer ={!};"
            SQLStr = fl.ImplantSQL(SQLStr, Kategorie, False, False)
            AnzahlZimmer = con.ExecuteSCInt(SQLStr)
        End If
        Return AnzahlZimmer
    End Function

#End Region

End Class
