''' <summary>
''' Books imported reservation records from ConNordanexDB into the ConDB tables, and deletes them
''' there when they are cancelled. BucheReservierungInResiGo drives each run. For a new booking it
''' draws a reservation number, saves the reservation header, a booker guest and a customer row.
''' Then, for each unit, it picks a category and room and saves a room guest with one base row and
''' one fixed-service row per night. Finally it writes the number back to the source row.
''' GetKategorie and GetZimmer return their results through the private fields, so for each unit
''' GetKategorie must run before GetZimmer. The booker guest must be saved before the second
''' Autokurzname runs, because that overload reads the booker's short name from Guests.
''' </summary>
Public Class ClsBucheInResiGo
    ''' <summary>
    ''' Becomes True once any record of Typ 14 has been booked in the run; BucheReservierungInResiGo
    ''' returns it.
    ''' </summary>
    Private mAenderungSetzen As Boolean = False
    ''' <summary>
    ''' Head count for the current unit. GetKategorie writes the bed count here and the booking loop
    ''' then overwrites it with R.Personen.
    ''' </summary>
    Private iPersonen As Integer = 0
    ''' <summary>
    ''' Category of the current unit without its first two characters, filled by GetKategorie. After
    ''' GetZimmer it becomes the category actually used.
    ''' </summary>
    Private iKategorie As String = ""
    ''' <summary>
    ''' Category in which GetZimmer found the room. It may differ from the requested category when a
    ''' fallback search succeeded.
    ''' </summary>
    Private iNeueKategorie As String = ""
    ''' <summary>
    ''' Set by GetZimmer when the room came from the waiting-list search; copied onto the room guest
    ''' and every base row.
    ''' </summary>
    Private iWartezimmer As Boolean = False
    Private mLetztesZimmer As String = ""
    Public ReadOnly Property LetztesZimmer() As String
        Get
            Return mLetztesZimmer
        End Get
    End Property
    ''' <summary>
    ''' A uid above 0 restricts the run to the loaded record with that ID; 0 books every loaded
    ''' record. The return value tells whether anything was booked.
    ''' </summary>
    Public Function BucheReservierungInResiGo(Optional ByVal uid As Integer = 0) As Boolean
        Dim AnzReserv As Integer
        Dim AutoZimmer As ClsAutoZimmer
        Dim RCol As clsClsNordanexReservierungCol
        Dim R As ClsNordanexReservierung
        Dim BuchePos As Boolean = False

        ' BuchePos1 decides per record whether it is processed. Without uid it is always True;
        ' with uid it is True only for the matching ID.
        If uid > 0 Then BuchePos = True
        Dim BuchePos1 As Boolean = True
        AutoZimmer = New ClsAutoZimmer
        RCol = New clsClsNordanexReservierungCol
        ' Loads only source rows that have no stored number yet. Rows handled below get a number
        ' written back, so they are not loaded again.
        RCol.LoadAllOhneResiGoNr()
        AnzReserv = RCol.Count
        ' The shared fields and the result are reset for each run, so values from an earlier call
        ' cannot leak into this one.
        iPersonen = 0
        iKategorie = ""
        iNeueKategorie = ""
        iWartezimmer = False
        mAenderungSetzen = False
        ' Reset once per run so LetztesZimmer shows the last room written in this run; it stays
        ' empty when no night was written.
        mLetztesZimmer = ""

        For Each R In RCol
            If BuchePos = True Then
                If R.ID = uid Then
                    BuchePos1 = True
                Else
                    BuchePos1 = False
                End If
            Else
                BuchePos1 = True
            End If

            If BuchePos1 Then
                ' Typ 14 is booked and Typ 15 is cancelled. Records of any other type are left
                ' untouched and keep no number.
                If R.Typ = 14 Then
                    mAenderungSetzen = True
                    ' The number is drawn and stored in Companys before anything else is saved.
                    ' Every row of this booking carries CID followed by this number as its
                    ' ReservNr.
                    Dim ResNrNum As Integer = IncrementResNr()
                    Dim ResNr As String = ResNrNum.ToString
                    ' The booker's short name is made unique against Kunden. An empty second name
                    ' makes the second step test the same name as the first.
                    Dim ShortName As String = Autokurzname(R.Surname, "", R.GivenName)
                    Dim Fehler As String = ""
                    Dim tmpRes As New clsReservation

                    With tmpRes
                        .ReservNr = StartModulNordanex.pp.CID & ResNr
                        .CID = StartModulNordanex.pp.CID
                        .Freitext = ""
                        .Kurzname = ShortName
                        .ReservArt = 0
                        .ReservDatum = R.CreateDateTime
                        .ReservDurch = "Nordanex"
                        .ReservWie = "Internet"
                        ' The reservation is put up for follow-up on the day after the current
                        ' working date.
                        .WiederVorlage = StartModulNordanex.pp.Arbeitsdatum.AddDays(1)
                        .SaveReservation()
                    End With

                    Dim G As New clsGuest

                    With G
                        .CID = StartModulNordanex.pp.CID
                        .ReservNr = StartModulNordanex.pp.CID & ResNr
                        .Kurzname = ShortName
                        ' GastArt 1 marks the booker address row. The second Autokurzname reads
                        ' its Kurzname back by this value and ReservNr.
                        .GastArt = 1
                        .Anrede = ""
                        .Titel = ""
                        .Name1 = R.Surname
                        .Name2 = ""
                        .Vorname = R.GivenName
                        .Strasse = R.StreetNmbr
                        .PLZ = R.PostalCode
                        .Ort = R.CityName
                        .Telefon = R.Telephone
                        .Email = R.Email
                        .NationKurz = R.CountryName
                        Dim BriefAnrede As New ClsBriefAnrede(.Anrede, .Titel, .Vorname, .Name1, .Name2)
                        .Briefanrede = BriefAnrede.GetBriefanrede()
                        .InfoZeile = CreateInfozeile(G)
                        .SaveGast()
                    End With

                    ' Runs after SaveGast, using the booker's fields to add a customer row when
                    ' none with this short name exists.
                    InKundenEintragen(G)

                    Dim DZImmerIx As Integer
                    Dim Dauer As Integer
                    Dim An As DateTime
                    Dim Ab As DateTime
                    Dim AnzT As Integer
                    Dim i As Integer

                    ' Each booked unit becomes its own room guest with its own room and nightly
                    ' rows.
                    For DZImmerIx = 0 To R.NumberOfUnits - 1
                        iKategorie = ""
                        ' Looks up the category from the room type code. If no category matches,
                        ' iKategorie stays empty and no room is booked for this unit.
                        GetKategorie(R.RoomTypeCode)
                        iPersonen = R.Personen

                        Dauer = 1

                        An = R.Anreise
                        Ab = R.Abreise
                        ' Counts nights, e.g. arrival on the 10th and departure on the 13th gives
                        ' 3. A same-day departure gives 0, and the amount below is then not
                        ' divided by nights.
                        AnzT = DateDiff(DateInterval.Day, An, Ab)

                        Dim tmpPreis As Decimal
                        ' Example: 300 after tax over 3 nights and 2 units gives 100 per night,
                        ' then 50 per night per room. Math.Max keeps a same-day stay from dividing
                        ' by zero.
                        tmpPreis = R.AmountAfterTax / New Decimal(Math.Max(AnzT, 1))
                        tmpPreis = tmpPreis / New Decimal(R.NumberOfUnits)

                        ' With more than one unit, each room guest gets a numbered short name
                        ' built from the booker's. With a single unit the booker's short name is
                        ' reused.
                        If R.NumberOfUnits > 1 Then ShortName = Autokurzname(ResNr, False)
                        G = New clsGuest
                        Dim ZimmerID As String
                        ' Also sets iNeueKategorie and iWartezimmer as side effects, which the
                        ' next line and the guest fields rely on.
                        ZimmerID = GetZimmer(iKategorie, An, Ab, iPersonen)
                        ' Switches to the category in which the room was actually found, so the
                        ' saved data matches the assigned room.
                        If iNeueKategorie <> iKategorie Then iKategorie = iNeueKategorie
                        ' Nothing is saved for this unit unless both a category and a room exist.
                        ' The unit is then skipped silently, but the number is still written back
                        ' below.
                        If iKategorie <> "" And ZimmerID <> "" Then

                            With G
                                .CID = StartModulNordanex.pp.CID
                                .ReservNr = StartModulNordanex.pp.CID & ResNr
                                .Rahmenfarbe = StartModulNordanex.cConfig.FrameColor
                                .Anreise = An
                                .Abreise = Ab
                                .Bemerkung = R.Bemerkung
                                .Rooms_ID = StartModulNordanex.pp.CID & ZimmerID
                                .AufWarteliste = iWartezimmer
                                .PersonenZahl = iPersonen
                                .Kurzname = ShortName
                                .Rahmenfarbe = StartModulNordanex.cConfig.FrameColor
                                .GastArt = 0 ' Gast
                                .Anrede = ""
                                .Titel = ""
                                .Name1 = R.Surname
                                .Name2 = ""
                                .Vorname = R.GivenName
                                .Strasse = R.StreetNmbr
                                .PLZ = R.PostalCode
                                .Ort = R.CityName
                                .Telefon = R.Telephone
                                .Email = R.Email
                                .NationKurz = R.CountryName
                            End With

                            ' When the room type has no loaded web article, the guest gets no
                            ' fixed article and no fixed-service rows are written per night.
                            Dim web As New ClsWebArtikel(R.RoomTypeCode)

                            With G
                                .FixAnzahl1 = 1
                                If web.Geladen Then
                                    .FixEpreis1 = tmpPreis
                                    ' Flags a deviating price when the article's base price
                                    ' differs from the per-night, per-room amount computed above.
                                    If web.BasisPreis <> .FixEpreis1 Then .FixAbwPr1 = True Else .FixAbwPr1 = False
                                    .FixArtikel1 = StartModulNordanex.pp.CID & web.Artikel
                                End If
                            End With

                            With G
                                .InfoZeile = CreateInfozeile(G)
                                .SaveGast()
                            End With


                            Dim GastID As Integer
                            ' Read after SaveGast so that the base and fixed-service rows point to
                            ' this room guest.
                            GastID = G.GastID

                            ' One base row per night. Example: arrival on the 10th and departure
                            ' on the 13th writes rows for the 10th, 11th and 12th. A same-day stay
                            ' writes none.
                            For i = 0 To AnzT - 1
                                Dim tmpBasDat As DateTime
                                tmpBasDat = R.Anreise.AddDays(i)
                                Dim Basis As New clsBase

                                With Basis
                                    .CID = StartModulNordanex.pp.CID
                                    .Datum = tmpBasDat
                                    .AnzPers = iPersonen
                                    ' Check-in is flagged on the arrival night and check-out on
                                    ' the last night, the day before departure. For a one-night
                                    ' stay both flags land on the same row.
                                    If tmpBasDat = An Then .CheckINStatus = True
                                    If tmpBasDat = Ab.AddDays(-1) Then .CheckOutStatus = True
                                    .GastID = GastID
                                    .Rooms_ID = StartModulNordanex.pp.CID & ZimmerID

                                    .WarteZimmer = iWartezimmer

                                    ' Stores the bare room ID without the CID prefix; it is
                                    ' updated on every night written.
                                    mLetztesZimmer = ZimmerID

                                    .SaveBasis()
                                End With

                                Dim Web1 As New ClsWebArtikel(R.RoomTypeCode)

                                If Web1.Geladen Then
                                    Dim Fix As New clsFixLeistung

                                    With Fix
                                        .CID = StartModulNordanex.pp.CID
                                        .Datum = tmpBasDat
                                        .EPreis = tmpPreis
                                        .GPreis = .EPreis
                                        .BasisPreis = .EPreis
                                        .GastID = GastID
                                        .gebucht = False
                                        .Pauschale = False
                                        .Hauptgruppen_ID = StartModulNordanex.pp.CID & Web1.Hauptgruppe
                                        .HauptgruppenArt = Web1.HauptgruppenBereich
                                        .MwstKey = Web1.MwStSchluessel
                                        ' Same rule as the guest's fixed article: the price
                                        ' deviates when the web base price differs from the
                                        ' nightly amount.
                                        If Web1.BasisPreis <> .EPreis Then .AbweichenderPreis = True Else .AbweichenderPreis = False
                                        .Anzahl = 1
                                        .Artikel_ID = StartModulNordanex.pp.CID & Web1.Artikel

                                        If Fehler = "" Then
                                            .Bezeichnung = R.RoomName
                                        Else
                                            .Bezeichnung = Web1.Bezeichnung
                                        End If

                                        ' An empty description is stored as a single space.
                                        If .Bezeichnung = "" Then .Bezeichnung = " "
                                        .SaveFixteistung()
                                    End With
                                End If
                            Next

                            G.SetzeGesamtpreis()
                        End If
                    Next

                    ' Stores the drawn number on the source row. This keeps the record out of
                    ' later loads and lets DeletedResiGo find the booking on cancellation.
                    Dim tmpstr As String = StartModulNordanex.pp.ConNordanexDB.ImplantSQL("UPDATE Reservations SET ResiGoResNr={#} WHERE ID={#}", ResNrNum, R.ID)
                    StartModulNordanex.pp.ConNordanexDB.ExecuteNQ(tmpstr)

                    Dim Pro As String = "Reservierung gebucht " & ResNrNum.ToString
                    StartModulNordanex.Fl.SchreibArbeitsProtokoll(Pro, 0, "")
                ElseIf R.Typ = 15 Then
                    ' Eintrag löschen
                    Dim tmpID As Integer = R.ID
                    DeletedResiGo(tmpID)
                End If
            End If
        Next

        Return mAenderungSetzen
    End Function
    ''' <summary>
    ''' Adds a Kunden row only when short name, surname, postal code and city are all filled and no
    ''' customer already has this short name.
    ''' </summary>
    Private Sub InKundenEintragen(ByVal G As clsGuest)
        Dim NeueAdresse As Boolean
        Dim sql As String
        sql = ""
        NeueAdresse = True

        If G.Kurzname = "" Then NeueAdresse = False
        If G.Name1 = "" Then NeueAdresse = False
        If G.PLZ = "" Then NeueAdresse = False
        If G.Ort = "" Then NeueAdresse = False
        If NeueAdresse Then
            sql = StartModulNordanex.pp.ConDB.ImplantSQL("SELECT Kurzname From Kunden WHERE Kurzname = {$};", G.Kurzname)
            ' A non-empty result means the short name is already in Kunden, so no duplicate row is
            ' inserted.
            If StartModulNordanex.pp.ConDB.ExecuteSCString(sql) <> "" Then NeueAdresse = False
        End If

        If NeueAdresse Then
            sql = "INSERT INTO Kunden (Kurzname,Vorname,Name1,Strasse,PLZ,Ort,NationKurz,Telefon,Email) VALUES ({$},{$},{$},{$},{$},{$},{$},{$},{$});"
            sql = StartModulNordanex.pp.ConDB.ImplantSQL(sql, G.Kurzname, G.Vorname, G.Name1, G.Strasse, G.PLZ, G.Ort, G.NationKurz, G.Telefon, G.Email)

            Call StartModulNordanex.pp.ConDB.ExecuteNQ(sql)
        End If

    End Sub
    ''' <summary>
    ''' A stored number of 0 means the booking was never entered, so nothing is deleted or logged.
    ''' Only the Reservations row is deleted here. The number is then stored on the cancellation
    ''' too, so it is not loaded again as a booking without a number.
    ''' </summary>
    Private Sub DeletedResiGo(ByVal UID As Integer)
        Dim sql As String
        Dim ResiGoResNr As Integer = 0

        sql = StartModulNordanex.pp.ConNordanexDB.ImplantSQL("SELECT ResiGoResNr FROM Reservations WHERE ID={#};", UID)
        ResiGoResNr = StartModulNordanex.pp.ConNordanexDB.ExecuteSCInt(sql)

        If ResiGoResNr > 0 Then
            ' Matches the key form used when booking: CID followed by the stored number.
            sql = StartModulNordanex.pp.ConDB.ImplantSQL("Delete FROM Reservations WHERE ReservNr={$};", StartModulNordanex.pp.CID & ResiGoResNr.ToString)
            Call StartModulNordanex.pp.ConDB.ExecuteNQ(sql)

            Dim Pro As String = "Reservierung gelöscht " & ResiGoResNr.ToString
            StartModulNordanex.Fl.SchreibArbeitsProtokoll(Pro, 0, "")

            sql = StartModulNordanex.pp.ConNordanexDB.ImplantSQL("UPDATE Reservations SET ResiGoResNr={#} WHERE ID={#}", ResiGoResNr, UID)
            StartModulNordanex.pp.ConNordanexDB.ExecuteNQ(sql)
        End If

    End Sub
    ''' <summary>
    ''' Joins surname, second name, first name, salutation, title, postal code, city and street,
    ''' each trimmed and followed by a space. Empty parts are skipped. The result is at most 100
    ''' characters.
    ''' </summary>
    Private Function CreateInfozeile(ByVal G As clsGuest) As String
        Dim tmpstring As String = ""
        Dim mystring As New System.Text.StringBuilder(100)

        With mystring

            If Not StartModulNordanex.Fl.IsLeerStr(G.Name1) Then
                .Append(G.Name1.Trim & " ")
            End If
            If Not StartModulNordanex.Fl.IsLeerStr(G.Name2) Then
                .Append(G.Name2.Trim & " ")
            End If
            If Not StartModulNordanex.Fl.IsLeerStr(G.Vorname) Then
                .Append(G.Vorname.Trim & " ")
            End If
            If Not StartModulNordanex.Fl.IsLeerStr(G.Anrede) Then
                .Append(G.Anrede.Trim & " ")
            End If
            If Not StartModulNordanex.Fl.IsLeerStr(G.Titel) Then
                .Append(G.Titel.Trim & " ")
            End If
            If Not StartModulNordanex.Fl.IsLeerStr(G.PLZ) Then
                .Append(G.PLZ.Trim & " ")
            End If
            If Not StartModulNordanex.Fl.IsLeerStr(G.Ort) Then
                .Append(G.Ort.Trim & " ")
            End If
            If Not StartModulNordanex.Fl.IsLeerStr(G.Strasse) Then
                Dim tmpStr As String
                ' A street containing line breaks stays on one line: CR becomes a space and LF is
                ' removed.
                tmpStr = G.Strasse.Replace(ControlChars.Cr, " "c)
                tmpStr = tmpStr.Replace(vbLf, "")
                .Append(tmpStr.Trim & " ")

            End If

            tmpstring = .ToString
            ' Only an overlong text is cut and trimmed. A shorter result keeps its trailing space.
            If tmpstring.Length > 100 Then tmpstring = tmpstring.Substring(0, 100).Trim
        End With

        Return tmpstring
    End Function
    ''' <summary>
    ''' Looks up the category whose WebresKennung equals the room type code. With several matches
    ''' the last row read wins; with none, both fields are left as they were.
    ''' </summary>
    Private Sub GetKategorie(ByVal KatID As Integer)
        Dim sql As String
        Dim rdr As OleDb.OleDbDataReader
        sql = StartModulNordanex.pp.ConDB.ImplantSQL("SELECT Categorys_ID,Betten FROM Categorys WHERE WebresKennung={$};", KatID.ToString)
        rdr = StartModulNordanex.pp.ConDB.ReaderRead(sql)

        While rdr.Read
            ' Drops the first two characters of the category ID. Room IDs built later get pp.CID
            ' prepended again when they are saved.
            iKategorie = StartModulNordanex.pp.ConDB.GetString(0, rdr).Substring(2)
            iPersonen = StartModulNordanex.pp.ConDB.GetInt(1, rdr)
        End While
        StartModulNordanex.pp.ConDB.ReaderClos(rdr)
    End Sub
    ''' <summary>
    ''' Returns a room ID or "". Only rooms that are free for the whole stay count, and the search
    ''' order is fixed.
    ''' </summary>
    Private Function GetZimmer(ByVal Kategorie As String, ByVal Anreise As Date, ByVal Abreise As Date, ByVal Personen As Integer) As String
        ' An empty category returns at once. iNeueKategorie and iWartezimmer then keep what the
        ' previous call set, so the caller's check on the room ID is what prevents a booking.
        If StartModulNordanex.Fl.IsLeerStr(Kategorie) Then Return ""
        Dim zimmer As String = ""
        Dim AutoZimmer As ClsAutoZimmer

        iNeueKategorie = ""
        iWartezimmer = False

        AutoZimmer = New ClsAutoZimmer
        AutoZimmer.NurDurchgehendFrei = True
        ' First try: a free room in the requested category.
        zimmer = AutoZimmer.GetAutozimmer(Kategorie, Anreise, Abreise, 0)
        iNeueKategorie = Kategorie

        If zimmer.Length = 0 Then
            ' Second try: any category fitting the head count; the category found is recorded.
            zimmer = AutoZimmer.GetAutozimmer(Personen, Anreise, Abreise, 0)
            iNeueKategorie = AutoZimmer.GefundeneKategorie
        End If
        If zimmer.Length = 0 Then
            ' Third try: another overload, with the head count passed last; again the category
            ' found is recorded.
            zimmer = AutoZimmer.GetAutozimmer(Anreise, Abreise, 0, Personen)
            iNeueKategorie = AutoZimmer.GefundeneKategorie
        End If
        If zimmer.Length = 0 Then
            ' Last resort: a waiting-list room in the requested category. iWartezimmer is set even
            ' if this search also returns "".
            zimmer = AutoZimmer.GetAutoWartezimmer(Kategorie, Anreise, Abreise)
            iWartezimmer = True
            iNeueKategorie = Kategorie

        End If

        AutoZimmer = Nothing
        Return zimmer
    End Function

    ''' <summary>
    ''' Tries the surname, then surname plus second name, then plus first name, each cut to 16
    ''' characters. If all are taken, it appends 1 to 99 to the surname, cut to 14. Returns "" for
    ''' an empty surname and "Unbekannt" unless a number from 1 to 99 was free.
    ''' </summary>
    Private Function Autokurzname(ByVal Name1 As String, ByVal Name2 As String, ByVal Vorname As String) As String
        ' Erzeugt eindeutige Kurzname
        Dim x As Integer
        Dim tmpstr, tmpstr2 As String

        tmpstr = ""
        If StartModulNordanex.Fl.IsLeerStr(Name1) Then Return ""
        ' Every candidate is tested by counting Kunden rows with that short name; 0 means free.
        tmpstr2 = "SELECT COUNT(Kurzname) FROM Kunden WHERE Kurzname={$};"

        tmpstr = Name1.ToUpper.Trim
        If tmpstr.Length > 16 Then tmpstr = tmpstr.Substring(0, 16)
        If StartModulNordanex.pp.ConDB.ExecuteSCInt(StartModulNordanex.pp.ConDB.ImplantSQL(tmpstr2, tmpstr)) > 0 Then
            tmpstr = (tmpstr & " " & Name2.ToUpper).Trim
            If tmpstr.Length > 16 Then tmpstr = tmpstr.Substring(0, 16)
            If StartModulNordanex.pp.ConDB.ExecuteSCInt(StartModulNordanex.pp.ConDB.ImplantSQL(tmpstr2, tmpstr)) > 0 Then
                tmpstr = (tmpstr & " " & Vorname.ToUpper).Trim
                If tmpstr.Length > 16 Then tmpstr = tmpstr.Substring(0, 16)
                If StartModulNordanex.pp.ConDB.ExecuteSCInt(StartModulNordanex.pp.ConDB.ImplantSQL(tmpstr2, tmpstr)) > 0 Then
                    For x = 1 To 99
                        tmpstr = Name1.ToUpper.Trim
                        ' Example for x = 12: the surname is cut to 12 characters and "12" is
                        ' appended. The result never exceeds 14 characters.
                        If tmpstr.Length > 14 - x.ToString.Length Then tmpstr = tmpstr.Substring(0, 14 - x.ToString.Length)
                        tmpstr = tmpstr & x.ToString
                        If StartModulNordanex.pp.ConDB.ExecuteSCInt(StartModulNordanex.pp.ConDB.ImplantSQL(tmpstr2, tmpstr)) = 0 Then Exit For
                    Next
                End If
            End If
        End If

        ' x is 0 when an earlier step found a free name and 100 when the numbered loop ran out
        ' without finding one.
        If x > 99 Then Return "Unbekannt"
        Return tmpstr
    End Function
    ''' <summary>
    ''' Builds a room guest short name from the booker's short name, padded with dots to 16
    ''' characters with a number at the right end. The number is chosen so that no guest of this
    ''' reservation already uses the name.
    ''' </summary>
    Private Function Autokurzname(ByVal ResNr As String, Optional ByVal CounterReset As Boolean = False) As String
        ' Erzeugt eindeutige Kurzname
        Dim Left, NumStr, CID As String
        ' Static, so Num survives between calls. It is reset to 0 in the branch below.
        Static Num As Integer

        CID = StartModulNordanex.pp.CID
        NumStr = ""
        Dim tmpstr, tmpSql As String
        tmpstr = ""
        tmpSql = ""
        Left = ""
        Dim SaveResnr As String = ""
        Dim SaveLeft As String = ""

        ' SaveResnr is a fresh local that is always "", so this branch runs for any non-empty
        ' ResNr. Num then restarts at 0 and the booker's short name is read again.
        If CounterReset = True Or ResNr <> SaveResnr Then
            Num = 0
            tmpSql = StartModulNordanex.pp.ConDB.ImplantSQL("SELECT Kurzname FROM Guests WHERE GastArt=1 AND ReservNr = {$};", CID & ResNr)
            Left = StartModulNordanex.pp.ConDB.ExecuteSCString(tmpSql)
            SaveLeft = Left
            SaveResnr = ResNr
        Else
            Left = SaveLeft
        End If

        ' Keeps at least three positions free for the number.
        If Left.Length > 13 Then Left = Left.Substring(0, 13)

up1:
        ' Example: "ABC" gives "ABC............." and, with Num = 1, the Mid below turns it into
        ' "ABC............1". Num = 12 gives "ABC...........12".
        tmpstr = (Left & "................").Substring(0, 16)
        Num += 1
        NumStr = Format(Num)
        Mid(tmpstr, 17 - Len(NumStr)) = NumStr
        tmpSql = StartModulNordanex.pp.ConDB.ImplantSQL("SELECT Top 1 Kurzname FROM Guests WHERE Kurzname = {$} AND ReservNr = {$};", tmpstr, CID & ResNr)
        ' Retries with the next number while a guest of this reservation already has the name. The
        ' room guest saved for the first unit therefore pushes the second unit to 2.
        If StartModulNordanex.pp.ConDB.ExecuteSCString(tmpSql) = tmpstr Then GoTo up1

        Return tmpstr
    End Function
    ''' <summary>
    ''' Reads the last reservation number from Companys and counts up past every number already used
    ''' as CID plus number in Reservations. The new value is stored back and returned.
    ''' </summary>
    Private Function IncrementResNr() As Integer
        Dim CID As String = StartModulNordanex.pp.CID
        Dim helpstr As String
        Dim tmpstr As String
        Dim Num As Integer

        helpstr = StartModulNordanex.pp.ConDB.ExecuteSCString(StartModulNordanex.pp.ConDB.ImplantSQL("SELECT ReservierungsNr FROM Companys Where CID={$};", CID))

        If IsNumeric(helpstr) Then
            Num = CInt(helpstr)
        Else
            ' A missing or non-numeric stored value is treated as 1, so the first number drawn is
            ' 2.
            Num = 1
        End If

up0:
        Num += 1
        helpstr = Num.ToString

        If helpstr.Length > 8 Then helpstr = "1"
        tmpstr = StartModulNordanex.pp.ConDB.ExecuteSCString(StartModulNordanex.pp.ConDB.ImplantSQL("SELECT ReservNr FROM Reservations Where CID={$} and ReservNr={$};", CID, CID & helpstr))
        If tmpstr = CID & helpstr Then
            GoTo up0
        End If

        ' Stores the chosen number so the next call continues counting from it.
        StartModulNordanex.pp.ConDB.ExecuteNQ(StartModulNordanex.pp.ConDB.ImplantSQL("UPDATE Companys SET ReservierungsNr={$} WHERE CID={$};", helpstr, CID))

        Return Num
    End Function


End Class
