''' <summary>
''' Groups a reservation's guests into room groups and looks up categories, rooms and reservations
''' in the database. ClsZimmerGruppen.AddNew takes one guest and either adds it to a group with the
''' same dates, category, average price, persons per room and fixed-service hash, or opens a new
''' group. A new group gets its display text from ClsReservKategorieTest and its fixed services from
''' up to four article slots of the guest. ClsReservKategorieTest, ClsReservZimmerTest and
''' ClsReservTest query the Categorys, Rooms, Base and Reservations tables with IDs prefixed by
''' Cnf.CID, and mostly drop the first two characters of IDs they read back. ClsReservZimmerTest and
''' ClsReservKategorieTest keep lookup results in fields, so their properties reflect only the most
''' recent call.
''' </summary>
Friend Class ClsZimmerGruppe
    ''' <summary>
    ''' Number of guests merged into this group. The field starts at 0, but AddNew sets it to 1 when
    ''' it creates the group and adds 1 for each later match.
    ''' </summary>
    Private mAnzahl As Integer = 0
    Private mKategorie As String = ""
    Private mKategorieText As String = ""
    Private mPersonenJeZimmer As Integer = 0
    Private mAnreise As Date = MinDatum
    Private mAbreise As Date = MinDatum
    Private mSchnittPreis As Decimal = 0
    Private mGesamtPreis As Decimal = 0
    ''' <summary>
    ''' Hash from ClsZimmerGruppen.MachTestZahl over the guest's fixed-service fields. Two guests
    ''' join the same group only when their hashes are equal.
    ''' </summary>
    Private mFixleistungTestZahl As Integer = 0
    ''' <summary>
    ''' Filled only from the guest that opened the group. Guests merged in later do not add entries
    ''' here, because their fixed-service fields already matched through FixleistungTestZahl.
    ''' </summary>
    Friend GruppenFixleistungen As New ClsGruppenFixleistungen
    Friend Property PersonenJeZimmer() As Integer
        Get
            Return mPersonenJeZimmer
        End Get
        Set(ByVal value As Integer)
            mPersonenJeZimmer = value
        End Set
    End Property

    Friend Property KategorieText() As String
        Get
            Return mKategorieText
        End Get
        Set(ByVal value As String)
            mKategorieText = value
        End Set
    End Property

    Friend Property FixleistungTestZahl() As Integer
        Get
            Return mFixleistungTestZahl
        End Get
        Set(ByVal value As Integer)
            mFixleistungTestZahl = value
        End Set
    End Property

    Friend Property Anzahl() As Integer
        Get
            Return mAnzahl
        End Get
        Set(ByVal value As Integer)
            mAnzahl = value
        End Set
    End Property
    Friend Property Kategorie() As String
        Get
            Return mKategorie
        End Get
        Set(ByVal value As String)
            mKategorie = value
        End Set
    End Property
    Friend Property Anreise() As Date
        Get
            Return mAnreise
        End Get
        Set(ByVal value As Date)
            mAnreise = value
        End Set
    End Property
    Friend Property Abreise() As Date
        Get
            Return mAbreise
        End Get
        Set(ByVal value As Date)
            mAbreise = value
        End Set
    End Property
    Friend Property SchnittPreis() As Decimal
        Get
            Return mSchnittPreis
        End Get
        Set(ByVal value As Decimal)
            mSchnittPreis = value
        End Set
    End Property
    ''' <summary>
    ''' Running total over all merged guests. For example, guests with Gesamtpreis 200 and 250 in
    ''' one group give 450. SchnittPreis is not averaged; it is only a match key.
    ''' </summary>
    Friend Property GesamtPreis() As Decimal
        Get
            Return mGesamtPreis
        End Get
        Set(ByVal value As Decimal)
            mGesamtPreis = value
        End Set
    End Property

End Class

''' <summary>
''' Collection of room groups built one guest at a time through AddNew. Groups stay in order of
''' first appearance.
''' </summary>
Friend Class ClsZimmerGruppen
    Inherits CollectionBase
    ''' <summary>
    ''' Shared loop variable for AddNew. After the loop it holds either the matched group or the
    ''' last group checked, and it is then replaced when a new group is created.
    ''' </summary>
    Private CZgr As ClsZimmerGruppe
    Private KatHelp As New ClsReservKategorieTest
    Friend Sub New()
        List.Clear()
    End Sub
    ''' <summary>
    ''' Compares the guest against each existing group on six keys. On the first full match it bumps
    ''' the count and adds the guest's total price. When nothing matches it appends a new group with
    ''' count 1.
    ''' </summary>
    Friend Sub AddNew(ByVal G As ClsGast)
        Dim Kat As String = G.AktuelleKategorie
        Dim An As Date = G.Anreise
        Dim Ab As Date = G.Abreise
        Dim Sp As Decimal = G.Schnittpreis
        Dim GsP As Decimal = G.Gesamtpreis
        Dim PsZhl As Integer = G.PersonenZahl
        ' Computed once before the loop, so each group is compared against the same hash.
        Dim TesZahl As Integer = MachTestZahl(G)
        Dim J As Boolean = False
        For Each CZgr In List
            With CZgr
                ' Uses And rather than AndAlso, so every condition is evaluated for each group. A
                ' group matches only when all six keys are equal. KategorieText is not compared,
                ' but it depends only on Kat and the person count, which are both compared.
                If .Abreise = Ab And .Anreise = An And .Kategorie = Kat And .SchnittPreis = Sp And
                    .PersonenJeZimmer = PsZhl And .FixleistungTestZahl = TesZahl Then
                    .Anzahl += 1
                    .GesamtPreis += GsP
                    J = True
                    ' Stops at the first match, so a guest is counted in at most one group.
                    Exit For
                End If
            End With
        Next
        If J = False Then
            CZgr = New ClsZimmerGruppe
            With CZgr
                .Anzahl = 1
                .Abreise = Ab
                .Anreise = An
                .Kategorie = Kat
                ' The text depends on the guest's person count, which GetKategorieBestText clamps
                ' to 1..4 to pick a column.
                .KategorieText = KatHelp.GetKategorieBestText(Kat, G.PersonenZahl)
                .PersonenJeZimmer = PsZhl
                .SchnittPreis = Sp
                .GesamtPreis = GsP
                .FixleistungTestZahl = TesZahl
                ' Fixed services are copied only when the group is created, before the group is
                ' added to the list.
                MachGuppenFixleistung(G, CZgr)
                List.Add(CZgr)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Handles the four fixed-article slots the same way. A slot produces one service entry only
    ''' when its article code is non-empty, so a guest with slots 1 and 3 filled gets two entries.
    ''' Each entry takes the guest's Rabatt, and its article data comes from a clsArticle built from
    ''' the code.
    ''' </summary>
    Private Sub MachGuppenFixleistung(ByVal G As ClsGast, ByVal Cgr As ClsZimmerGruppe)
        Dim AR As clsArticle

        If G.FixArtikel1.Length > 0 Then
            AR = New clsArticle(G.FixArtikel1)
            Dim GNF As ClsGruppenFixleistung = Cgr.GruppenFixleistungen.AddNew
            With GNF
                ' Anzahl is set before EPreis. Both setters recompute GPreis, so after both lines
                ' GPreis reflects the two final values, whatever the order.
                .Anzahl = G.FixAnzahl1
                .EPreis = G.FixEpreis1
                .Rabatt = G.Rabatt
                .Hauptgruppe = AR.Hauptgruppe
                .Artikel = AR.Artikel
                .Bezeichnung = AR.Bezeichnung
                .Zusatztext = AR.BestaetigungsZusatztext
            End With
        End If

        If G.FixArtikel2.Length > 0 Then
            AR = New clsArticle(G.FixArtikel2)
            Dim GNF As ClsGruppenFixleistung = Cgr.GruppenFixleistungen.AddNew
            With GNF
                .Anzahl = G.FixAnzahl2
                .EPreis = G.FixEpreis2
                .Rabatt = G.Rabatt
                .Hauptgruppe = AR.Hauptgruppe
                .Artikel = AR.Artikel
                .Bezeichnung = AR.Bezeichnung
                .Zusatztext = AR.BestaetigungsZusatztext
            End With
        End If

        If G.FixArtikel3.Length > 0 Then
            AR = New clsArticle(G.FixArtikel3)
            Dim GNF As ClsGruppenFixleistung = Cgr.GruppenFixleistungen.AddNew
            With GNF
                .Anzahl = G.FixAnzahl3
                .EPreis = G.FixEpreis3
                .Rabatt = G.Rabatt
                .Hauptgruppe = AR.Hauptgruppe
                .Artikel = AR.Artikel
                .Bezeichnung = AR.Bezeichnung
                .Zusatztext = AR.BestaetigungsZusatztext
            End With
        End If

        If G.FixArtikel4.Length > 0 Then
            AR = New clsArticle(G.FixArtikel4)
            Dim GNF As ClsGruppenFixleistung = Cgr.GruppenFixleistungen.AddNew
            With GNF
                .Anzahl = G.FixAnzahl4
                .EPreis = G.FixEpreis4
                .Rabatt = G.Rabatt
                .Hauptgruppe = AR.Hauptgruppe
                .Artikel = AR.Artikel
                .Bezeichnung = AR.Bezeichnung
                .Zusatztext = AR.BestaetigungsZusatztext
            End With
        End If

    End Sub


    ''' <summary>
    ''' Joins the four article codes, counts, unit prices, FixAbwPr values and the discount into one
    ''' string and returns its hash. Guests with identical values in all 17 fields always get the
    ''' same number. The result is only compared with other numbers produced inside this collection.
    ''' </summary>
    Private Function MachTestZahl(ByVal G As ClsGast) As Integer
        Dim St As String = G.FixArtikel1 & G.FixArtikel2 & G.FixArtikel3 & G.FixArtikel4
        St &= G.FixAnzahl1.ToString & G.FixAnzahl2.ToString & G.FixAnzahl3.ToString & G.FixAnzahl4.ToString
        St &= G.FixEpreis1.ToString & G.FixEpreis2.ToString & G.FixEpreis3.ToString & G.FixEpreis4.ToString
        St &= G.FixAbwPr1.ToString & G.FixAbwPr2.ToString & G.FixAbwPr3.ToString & G.FixAbwPr4.ToString
        St &= G.Rabatt.ToString
        Return St.GetHashCode
    End Function

    ''' <summary>
    ''' Typed access to the group at a zero-based position; the stored object is cast back to
    ''' ClsZimmerGruppe.
    ''' </summary>
    Default Friend Overloads ReadOnly Property Item(ByVal index As Integer) As ClsZimmerGruppe
        Get
            Return CType(List.Item(index), ClsZimmerGruppe)
        End Get
    End Property

End Class

''' <summary>
''' Typed list of a room group's fixed services.
''' </summary>
Friend Class ClsGruppenFixleistungen
    Inherits CollectionBase
    Private CLgr As ClsGruppenFixleistung
    Friend Sub New()
        List.Clear()
    End Sub
    ''' <summary>
    ''' Appends an empty entry and returns it, so the caller fills the entry in place after it is
    ''' already in the list.
    ''' </summary>
    Friend Function AddNew() As ClsGruppenFixleistung
        Dim CLF As New ClsGruppenFixleistung
        List.Add(CLF)
        Return CLF
    End Function

    Default Friend Overloads ReadOnly Property Item(ByVal Index As Integer) As ClsGruppenFixleistung
        Get
            Return CType(List.Item(Index), ClsGruppenFixleistung)
        End Get
    End Property
End Class

''' <summary>
''' One fixed service of a room group, with quantity, unit price, discount and a total kept in step
''' with quantity and unit price.
''' </summary>
Friend Class ClsGruppenFixleistung
    Private mArtikel As String = ""
    Private mBezeichnung As String = ""
    ''' <summary>
    ''' Quantity is a Single and is converted with CDec before it is multiplied by the Decimal unit
    ''' price.
    ''' </summary>
    Private mAnzahl As Single = 0
    Private mEpreis As Decimal = 0
    Private mGpreis As Decimal = 0
    Private mHauptgruppe As String = ""
    Private mZusatztext As String = ""
    Private mRabatt As Single = 0

    Public Sub New()


    End Sub
    Friend Property Rabatt() As Single
        Get
            Return mRabatt
        End Get
        Set(ByVal value As Single)
            mRabatt = value
        End Set
    End Property
    Friend Property Artikel() As String
        Get
            Return mArtikel
        End Get
        Set(ByVal value As String)
            mArtikel = value
        End Set
    End Property
    Friend Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal value As String)
            mBezeichnung = value
        End Set
    End Property
    Friend Property Hauptgruppe() As String
        Get
            Return mHauptgruppe
        End Get
        Set(ByVal value As String)
            mHauptgruppe = value
        End Set
    End Property
    Friend Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal value As Single)
            mAnzahl = value
            ' Recomputes the total from the current unit price. For example, EPreis 12.50 and
            ' Anzahl 3 give a product of 37.50, which is passed to CommercialRound with 2
            ' decimals.
            mGpreis = Fl.CommercialRound(mEpreis * CDec(mAnzahl), 2)
        End Set
    End Property
    Friend Property EPreis() As Decimal
        Get
            Return mEpreis
        End Get
        Set(ByVal value As Decimal)
            mEpreis = value
            mGpreis = Fl.CommercialRound(mEpreis * CDec(mAnzahl), 2)
        End Set
    End Property

    ''' <summary>
    ''' A value set here stays until Anzahl or EPreis is set again, which recomputes it.
    ''' </summary>
    Friend Property GPreis() As Decimal
        Get
            Return mGpreis
        End Get
        Set(ByVal value As Decimal)
            mGpreis = value
        End Set
    End Property
    Friend Property Zusatztext() As String
        Get
            Return mZusatztext
        End Get
        Set(ByVal value As String)
            mZusatztext = value
        End Set
    End Property
End Class

''' <summary>
''' Category lookups. Callers pass category codes without the CID prefix, and this class adds the
''' prefix before querying Categorys.
''' </summary>
Friend Class ClsReservKategorieTest
    Private mLeistung1 As String = ""
    Private mLeistung2 As String = ""
    Private mLeistung3 As String = ""
    ''' <summary>
    ''' Bed count of the most recently looked-up category. It is written by GetKategorieZumZimmer
    ''' and GetKategorieLeistungen, and kept when a lookup finds nothing.
    ''' </summary>
    Private mBelegung As Integer = 0

    ''' <summary>
    ''' Returns the Preisliste of the customer with the given Kurzname, as the scalar query returns
    ''' it.
    ''' </summary>
    Friend Function TestPreislisteVermittler(ByVal Kurzname As String) As String
        Dim B As String
        B = Fl.ImplantSQL("SELECT Preisliste FROM Kunden WHERE Kurzname={$};", Kurzname)
        TestPreislisteVermittler = Con.ExecuteSCString(B)
    End Function

    ''' <summary>
    ''' Maps a room to its category in two steps: from Rooms to the prefixed category ID, then from
    ''' that ID to the bed count. It returns the category without its first two characters, or ""
    ''' for an empty room or an unknown room.
    ''' </summary>
    Friend Function GetKategorieZumZimmer(ByVal Zimmer As String) As String
        If Fl.IsLeerStr(Zimmer) = False Then
            Dim A As String = "SELECT Categorys_ID FROM Rooms WHERE Rooms_ID ={$};"
            Dim x As String
            Dim y As String = Cnf.CID & Zimmer
            ' Hyphens in the combined ID are replaced by '#' before the lookup. For example, room
            ' "1-2" is searched as Cnf.CID & "1#2".
            y = y.Replace("-", "#")
            A = Fl.ImplantSQL(A, y)
            x = Con.ExecuteSCString(A)
            If x Is Nothing Then x = ""
            If Fl.IsLeerStr(x) = False Then
                A = "SELECT Betten FROM Categorys WHERE Categorys_ID ={$};"
                A = Fl.ImplantSQL(A, x)
                mBelegung = Con.ExecuteSCInt(A)
                ' The full prefixed ID was needed for the Betten query above, so the first two
                ' characters are dropped only afterwards.
                x = x.Substring(2)
            End If
            Return x
        End If
        Return ""
    End Function

    Friend Function GetKategorieBetten(ByVal Kategorie As String) As Integer
        Dim A As String
        Dim xt As String = Cnf.CID & Kategorie
        A = "SELECT Betten FROM Categorys WHERE  Categorys_ID ={$};"
        A = Fl.ImplantSQL(A, xt)
        Return Con.ExecuteSCInt(A)
    End Function

    ''' <summary>
    ''' Reads the column ResBestText1..ResBestText4 matching the person count from the category row.
    ''' An empty text falls back to the category code, and a missing row gives "".
    ''' </summary>
    Friend Function GetKategorieBestText(ByVal Kategorie As String, ByVal Personenzahl As Double) As String
        Dim DR As OleDb.OleDbDataReader
        Dim A As String = "SELECT * FROM Categorys WHERE  Categorys_ID ={$};"
        Dim Zahl As String
        Dim xt As String = Cnf.CID & Kategorie
        Dim St As String = ""
        Dim I As Integer = 0
        ' CInt rounds half to even, so 2.5 becomes 2. The clamp then maps, for example, 6 to 4 and
        ' 0 to 1.
        I = CInt(Personenzahl)
        If I > 4 Then I = 4
        If I < 1 Then I = 1
        Zahl = I.ToString
        A = Fl.ImplantSQL(A, xt)
        DR = Con.ReaderRead(A)
        If DR.Read Then
            xt = "ResBestText" & Zahl
            St = Fl.GetString(xt, DR)
            If Fl.IsLeerStr(St) Then
                St = Kategorie
            End If
        End If
        ' The reader is closed whether or not a row was found.
        Con.ReaderClos(DR)
        Return St
    End Function

    ''' <summary>
    ''' Loads three service codes (A, B and C columns) for a category and person count into
    ''' mLeistung1..3, and the bed count into mBelegung.
    ''' </summary>
    Friend Sub GetKategorieLeistungen(ByVal Kategorie As String, ByVal Personenzahl As Double)
        Dim DR As OleDb.OleDbDataReader
        Dim A As String = "SELECT * FROM Categorys WHERE  Categorys_ID ={$};"
        Dim Zahl As String
        Dim ZalB As String
        Dim Test As String
        Dim ZalO As Integer = CInt(Personenzahl)
        Dim zAl As Integer = 0
        Dim xt As String = Cnf.CID & Kategorie
        If ZalO > 4 Then ZalO = 4
        ' Unlike the clamp in GetKategorieBestText, a count below 1 becomes 0 here. That 0 marks
        ' "use the bed count" further down.
        If ZalO < 1 Then ZalO = 0
        Zahl = ZalO.ToString
        A = Fl.ImplantSQL(A, xt)
        DR = Con.ReaderRead(A)
        If DR.Read Then
            mBelegung = Fl.GetInt("Betten", DR)
            zAl = mBelegung
            ' The bed count is clamped to 1..4 and becomes the fallback column suffix ZalB.
            If zAl < 1 Then zAl = 1
            If zAl > 4 Then zAl = 4
            ZalB = CStr(zAl)
            ' With Personenzahl 0 and Betten 2, the columns ending in 2 are read.
            If ZalO = 0 Then ZalO = zAl
            Zahl = ZalO.ToString
            Test = "Aleistung" & Zahl
            mLeistung1 = Fl.GetString(Test, DR)
            ' If the column for the person count is empty, the column for the bed count is tried.
            ' For example, Personenzahl 3 and Betten 2 read Aleistung3 first and then Aleistung2.
            If Fl.IsLeerStr(mLeistung1) Then
                Test = "Aleistung" & ZalB
                mLeistung1 = Fl.GetString(Test, DR)
            End If

            Test = "Bleistung" & Zahl
            mLeistung2 = Fl.GetString(Test, DR)
            If Fl.IsLeerStr(mLeistung2) Then
                Test = "Bleistung" & ZalB
                mLeistung2 = Fl.GetString(Test, DR)
            End If

            Test = "Cleistung" & Zahl
            mLeistung3 = Fl.GetString(Test, DR)
            If Fl.IsLeerStr(mLeistung3) Then
                Test = "Cleistung" & ZalB
                mLeistung3 = Fl.GetString(Test, DR)
            End If
        Else
            ' No category row means empty services, but mBelegung keeps its previous value.
            mLeistung1 = ""
            mLeistung2 = ""
            mLeistung3 = ""
        End If
        Con.ReaderClos(DR)
        ' The first two characters are dropped only from codes longer than two characters; shorter
        ' codes stay as read.
        If mLeistung1.Length > 2 Then mLeistung1 = mLeistung1.Substring(2)
        If mLeistung2.Length > 2 Then mLeistung2 = mLeistung2.Substring(2)
        If mLeistung3.Length > 2 Then mLeistung3 = mLeistung3.Substring(2)
    End Sub


    Friend ReadOnly Property Leistung1() As String
        Get
            Return mLeistung1
        End Get
    End Property
    Friend ReadOnly Property Leistung2() As String
        Get
            Return mLeistung2
        End Get
    End Property
    Friend ReadOnly Property Leistung3() As String
        Get
            Return mLeistung3
        End Get
    End Property
    Friend ReadOnly Property Belegung() As Integer
        Get
            Return mBelegung
        End Get
    End Property

End Class

''' <summary>
''' Checks whether a room exists and how occupied it is for a stay. Results are kept in fields and
''' exposed through read-only properties.
''' </summary>
Friend Class ClsReservZimmerTest


    ''' <summary>
    ''' IstZimmerFrei returns Fehler for an unknown room and Frei when there are no other bookings.
    ''' It returns Teilbelegt when only some nights are booked, Belegt when all are, and VollBelegt
    ''' when a night has more than 3 other guests.
    ''' </summary>
    Friend Enum Zimmerstatus
        VollBelegt = -2
        Fehler = -1
        Frei = 0
        Teilbelegt = 1
        Belegt = 2
    End Enum

    Private mKategorie As String = ""
    Private mStatus As Zimmerstatus = Zimmerstatus.Frei
    Private mAnreise As Date = MinDatum
    Private mAbreise As Date = MinDatum
    Private mZimmer As String = ""
    Private mBetten As Integer = 0
    Private mGastID As Integer = 0
    Private mWartezimmer As Boolean = False

    ''' <summary>
    ''' Uses the stored Zimmer and Anreise. The returned category is discarded, but mKategorie,
    ''' mBetten and mWartezimmer are updated.
    ''' </summary>
    Friend Sub ZimmerVorhanden()
        ZimmerVorhanden(mZimmer, mAnreise)
    End Sub

    ''' <summary>
    ''' A room counts only if VerfuegbarAb is empty or not after the arrival date. If several rows
    ''' match, the last row read wins. If none match, the category is "" and the bed count 0, while
    ''' mWartezimmer keeps its old value.
    ''' </summary>
    Friend Function ZimmerVorhanden(ByVal Zimmer As String, ByVal Ab As Date) As String
        Dim A As String
        Dim DR As OleDb.OleDbDataReader
        ' The arrival passed in replaces the stored mAnreise, even when called from IstZimmerFrei.
        mAnreise = Ab
        Dim y As String = Cnf.CID & Zimmer
        mBetten = 0
        mKategorie = ""
        A = "SELECT Categorys_ID, Betten, Wartezimmer FROM Rooms WHERE (VerfuegbarAb <= {@} OR VerfuegbarAb IS NULL) AND Rooms_ID ={$};"
        A = Fl.ImplantSQL(A, Ab, y)
        DR = Con.ReaderRead(A)
        While DR.Read
            mKategorie = Fl.GetString(0, DR).Substring(2)
            mBetten = Fl.GetInt(1, DR)
            mWartezimmer = Fl.GetBool(2, DR)
        End While
        Con.ReaderClos(DR)
        Return mKategorie
    End Function
    Friend Sub IstZimmerFrei()
        IstZimmerFrei(mZimmer, mAnreise, mAbreise, mGastID)
    End Sub

    ''' <summary>
    ''' Counts other guests' active bookings (BInaktiv false, GastID excluded) for the room on each
    ''' night of the stay, then classifies the result into a Zimmerstatus, which it also stores in
    ''' mStatus.
    ''' </summary>
    Friend Function IstZimmerFrei(ByVal Zimmer As String, ByVal Anreise As Date, ByVal Abreise As Date, ByVal GastID As Integer) As Integer
        Dim A As String
        Dim DR As OleDb.OleDbDataReader
        ' The last occupied night is the day before departure. For example, Anreise on the 10th
        ' and Abreise on the 13th give k on the 12th, so three nights.
        Dim k As Date = DateAdd(DateInterval.Day, -1, Abreise)
        mKategorie = ZimmerVorhanden(Zimmer, Anreise)
        mStatus = Zimmerstatus.Frei
        Dim y As String = Cnf.CID & Zimmer

        If mKategorie <> "" Then
            A = "SELECT Count(GastID) AS Anzgast FROM Base WHERE CID={$} AND Datum Between {@} AND {@} AND Rooms_ID={$} AND GastID <> {#} AND BInaktiv={!} ;"
            A = Fl.ImplantSQL(A, Cnf.CID, Anreise, k, y, GastID, False)
            ' A cheap total count first; the per-date query runs only when some booking exists.
            If Con.ExecuteSCInt(A) > 0 Then
                Dim i As Integer = 0
                Dim Ip As Integer
                A = "SELECT Count(GastID) AS Anzgast, Datum FROM Base WHERE  CID={$} AND Datum Between {@} AND {@} AND Rooms_ID={$} AND GastID <> {#} AND BInaktiv={!} GROUP BY Datum ORDER BY Datum;"
                A = Fl.ImplantSQL(A, Cnf.CID, Anreise, k, y, GastID, False)
                DR = Con.ReaderRead(A)
                While DR.Read
                    Ip = Fl.GetInt(0, DR)
                    i += 1
                    ' More than 3 other guests on any one date ends the scan with VollBelegt.
                    If Ip > 3 Then
                        mStatus = Zimmerstatus.VollBelegt
                        Exit While
                    End If
                End While
                Con.ReaderClos(DR)
                If mStatus = Zimmerstatus.Frei Then
                    ' i counts dates with at least one booking. With 3 nights and bookings on 2
                    ' dates, 2 < 3 gives Teilbelegt; bookings on all 3 dates give Belegt.
                    If i < DateDiff(DateInterval.Day, Anreise, k) + 1 Then
                        mStatus = Zimmerstatus.Teilbelegt
                    Else
                        mStatus = Zimmerstatus.Belegt
                    End If
                End If
            End If
        Else
            mStatus = Zimmerstatus.Fehler
        End If
        Return mStatus
    End Function

    Public ReadOnly Property Status() As Zimmerstatus

        Get
            Return mStatus
        End Get
    End Property
    Public ReadOnly Property Kategorie() As String

        Get
            Return mKategorie
        End Get
    End Property
    Public ReadOnly Property Betten() As Integer

        Get
            Return mBetten
        End Get
    End Property

    Public Property Zimmer() As String

        Get
            Return mZimmer
        End Get
        Set(ByVal value As String)
            mZimmer = value
        End Set
    End Property


    Public Property Anreise() As Date
        Get
            Return mAnreise
        End Get
        Set(ByVal value As Date)
            mAnreise = value
        End Set
    End Property

    Public Property Abreise() As Date
        Get
            Return mAbreise
        End Get
        Set(ByVal value As Date)
            mAbreise = value
        End Set
    End Property

    Public Property GastID() As Integer

        Get
            Return mGastID
        End Get
        Set(ByVal value As Integer)
            mGastID = value
        End Set
    End Property

    Public ReadOnly Property Wartezimmer() As Boolean
        Get
            Return mWartezimmer
        End Get
    End Property

End Class

''' <summary>
''' Looks up reservations either by number or by guest. The last number found is kept in mResNr
''' without its two-character prefix.
''' </summary>
Friend Class ClsReservTest
    Private mResNr As String
    ''' <summary>
    ''' Empty input returns False without querying. Otherwise the number is looked up with the CID
    ''' prefix added.
    ''' </summary>
    Friend Function IsReservierungVorhanden(ByVal ReservierungsNR As String) As Boolean
        If Fl.IsLeerStr(ReservierungsNR) Then Return False
        mResNr = ReservierungsNR
        Return TestReservierung()
    End Function
    ''' <summary>
    ''' Returns the guest's reservation number without prefix, or "" for an ID below 1 or when no
    ''' reservation is found.
    ''' </summary>
    Friend Function IsReservierungVorhanden(ByVal GastID As Integer) As String
        If GastID < 1 Then Return ""
        TestGastID(GastID)
        Return mResNr
    End Function

    Private Sub TestGastID(ByVal GastID As Integer)
        Dim A As String
        ' The CID and the integer GastID are written into the statement text directly, so
        ' ImplantSQL gets no values to insert.
        A = "Select Distinct Reservations.ReservNr FROM Reservations INNER JOIN Guests ON Reservations.ReservNr = Guests.ReservNr " _
       & "WHERE Guests.CID = '" & Cnf.CID & "' AND Guests.GastID=" & GastID.ToString & ";"
        A = Fl.ImplantSQL(A)
        mResNr = Con.ExecuteSCString(A)
        If mResNr Is Nothing Then mResNr = ""
        ' A result of two characters or fewer is treated as not found. Longer results lose their
        ' first two characters.
        If mResNr.Length > 2 Then
            mResNr = mResNr.Substring(2)
        Else
            mResNr = ""
        End If
    End Sub


    Private Function TestReservierung() As Boolean
        ' mResNr is overwritten with the database value. After a miss, it is "" rather than the
        ' number that was searched for.
        mResNr = Con.ExecuteSCString(Fl.ImplantSQL("SELECT ReservNR FROM Reservations WHERE ReservNR={$};", Cnf.CID & mResNr))
        If mResNr Is Nothing Then mResNr = ""
        If mResNr.Length > 2 Then
            mResNr = mResNr.Substring(2)
            Return True
        Else
            mResNr = ""
            Return False
        End If
    End Function
End Class
