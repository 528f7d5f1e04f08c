''' <summary>
''' Holds one guest of a reservation, made of the customer fields it inherits plus stay dates, room,
''' status flags, card and companion data, and four slots of fixed extras, loaded from and written
''' back to the Guests table. Loading goes through the ID constructors into LoadGast, which also
''' fills the nightly records (Basis), fixed extras (Fix) and accounts (Konten) when mMitZusatz is
''' set. Many property setters raise one of three dirty flags: mChangeGastRes for the Guests row,
''' mChangeGastBas for nightly records and mChangeGastFix for fixed extras. SaveGast writes the row
''' first and only then rebuilds nightly records, priced fixed extras and the billing account,
''' because those need the final GastID.
''' </summary>
Friend Class ClsGast
    Inherits ClsKunde
    ''' <summary>
    ''' Nightly records of the stay; filled by LoadGast when mMitZusatz is set and rebuilt by
    ''' TransBasisInKlasse on save.
    ''' </summary>
    Friend Basis As ClsBases
    ''' <summary>
    ''' Fixed extras per day; rebuilt from the four FixArtikel slots by TransFixInKlasse, which also
    ''' recomputes mGesamtpreis from them.
    ''' </summary>
    Friend Fix As ClsFixLeistungen
    ''' <summary>
    ''' Billing accounts of the guest; TransKontoInKlasse reuses the first one not yet billed or
    ''' adds a new one.
    ''' </summary>
    Friend Konten As ClsKonten
    Private mGastID As Integer = 0                  'Wenn 0 dann ist GuestID noch nicht zugewiesen
    Private mReservierungsNr As String = ""
    Private mGastArt As Gastarten = Gastarten.Gast
    ''' <summary>
    ''' Prefix put in front of the reservation number, room key and fixed-extra article keys when
    ''' writing; LoadGast cuts two characters off those values, so the prefix is expected to be two
    ''' characters long.
    ''' </summary>
    Private mCID As String = Cnf.CID
    ''' <summary>
    ''' MinDatum marks an unset date; GeburtstagImAufenthalt only evaluates when both stay dates and
    ''' the birth date are later than it.
    ''' </summary>
    Private mAnreise As Date = MinDatum
    Private mAbreise As Date = MinDatum

    ''' <summary>
    ''' Status flags are written as they are; mCheckIn and mCheckOut also decide which stay dates
    ''' may still change, and whether nightly records and extras are rebuilt from the working date
    ''' or from arrival.
    ''' </summary>
    Private mOptionGesetzt As Boolean = False
    Private mOptionsdatum As Date = MinDatum
    Private mOptionLoeschen As Boolean = False
    Private mCheckIn As Boolean = False
    Private mCheckOut As Boolean = False
    Private mVerankert As Boolean = False
    Private mAufWarteliste As Boolean = False

    Private mAnkunftzeit As String = ""
    ''' <summary>
    ''' Room key without the two-character prefix; empty means no room yet, and a key starting with
    ''' "#" puts the stay on the waiting list when nightly records are built.
    ''' </summary>
    Private mAktuellesZimmer As String = ""
    Private mZahlerStatus As Zahlerstatus = Zahlerstatus.GastZahlt
    Private mPersonenZahl As Integer = 1
    Private mKinder As Integer = 0
    Private mInfozeile As String = ""
    Private mAdressZeile As String = ""
    ''' <summary>
    ''' Category key, also without prefix; looked up from the room during loading and used for price
    ''' finding and automatic room search.
    ''' </summary>
    Private mAktuelleKategorie As String = ""
    Private mPreisliste As String = ""

    Private mSaldo As Decimal = 0
    Private mGeburtsTag As Boolean = False
    Private mBestellerID As Integer = 0
    Private mVermittler As String = ""

    ''' <summary>
    ''' Four parallel slots of fixed extras: article key, quantity, unit price and own-price flag
    ''' with the same number belong together. On save an empty article clears quantity, price and
    ''' flag of its slot.
    ''' </summary>
    Private mFixArtikel1 As String = ""
    Private mFixArtikel2 As String = ""
    Private mFixArtikel3 As String = ""
    Private mFixArtikel4 As String = ""

    Private mFixAnzahl1 As Single = 0
    Private mFixAnzahl2 As Single = 0
    Private mFixAnzahl3 As Single = 0
    Private mFixAnzahl4 As Single = 0

    Private mFixEpreis1 As Decimal = 0
    Private mFixEpreis2 As Decimal = 0
    Private mFixEpreis3 As Decimal = 0
    Private mFixEpreis4 As Decimal = 0

    Private mFixAbwPr1 As Boolean = False
    Private mFixAbwPr2 As Boolean = False
    Private mFixAbwPr3 As Boolean = False
    Private mFixAbwPr4 As Boolean = False
    Friend GruppeFixleistungen As ClsGruppenFixleistungen

    ''' <summary>
    ''' When False, LoadGast does not create Basis, Fix and Konten, so they stay Nothing, and
    ''' SaveGast skips rebuilding them unless the insert path sets it back to True.
    ''' </summary>
    Private mMitZusatz As Boolean = True

    ''' <summary>
    ''' mChangeGastRes triggers the Guests row write, mChangeGastBas the rebuild of nightly records,
    ''' mChangeGastFix the rebuild of fixed extras. LoadGast clears all three after reading.
    ''' </summary>
    Private mChangeGastRes As Boolean = False
    Private mChangeGastBas As Boolean = False
    Private mChangeGastFix As Boolean = False
    ''' <summary>
    ''' Sum of the fixed-extra rows built in the last TransFixInKlasse run, written to the Guests
    ''' row separately after that run.
    ''' </summary>
    Private mGesamtpreis As Decimal = 0
    Private mSchnittpreis As Decimal = 0
    Private mRahmenfarbe As Integer = 0
    Private mKartenTyp As String = ""
    Private mKartenNr As String = ""
    Private mAblaufMonat As String = ""
    Private mAblaufJahr As String = ""
    Private mNextLocation As String = ""

    ''' <summary>
    ''' Companion-person data; its setters set no dirty flag.
    ''' </summary>
    Private mBeglPersName As String = ""
    Private mBeglPersVorName As String = ""
    Private mBeglPersGebDat As Date = MinDatum
    Private mBeglPersNation As String = ""

    Private mMeldescheinNr As String = ""
    Private mNullBelegNr As String = ""

    ''' <summary>
    ''' Vehicle data; its setters set no dirty flag either.
    ''' </summary>
    Private mKfzKennzeichen As String = ""
    Private mFahrzeugtyp As String = ""

    ''' <summary>
    ''' Creates an empty guest with GastID 0 and empty collections, so the first SaveGast takes the
    ''' insert path.
    ''' </summary>
    Friend Sub New()
        Basis = New ClsBases
        Fix = New ClsFixLeistungen
        Konten = New ClsKonten
        mMitZusatz = True
    End Sub
    ''' <summary>
    ''' Loads an existing guest with its nightly records, fixed extras and accounts; a GastID of 0
    ''' is refused with an exception because 0 marks an unsaved guest.
    ''' </summary>
    Friend Sub New(ByVal GastID As Integer)
        If GastID <> 0 Then
            mGastID = GastID
            mMitZusatz = True
            LoadGast()
        Else
            Throw New Exception("Gast ohne GastID.")
        End If
    End Sub

    ''' <summary>
    ''' Same as the one-argument load, but MitZusat False skips creating Basis, Fix and Konten,
    ''' which then stay Nothing.
    ''' </summary>
    Friend Sub New(ByVal GastID As Integer, ByVal MitZusat As Boolean)
        If GastID <> 0 Then
            mMitZusatz = MitZusat
            mGastID = GastID
            LoadGast()
        Else
            Throw New Exception("Gast ohne GastID.")
        End If
    End Sub

    ''' <summary>
    ''' Reads one Guests row into the fields and the inherited customer properties, then derives
    ''' category, orderer ID and, if requested, the child collections. If no row matches, the fields
    ''' keep their defaults, no category is looked up and the collections are still created for the
    ''' positive ID.
    ''' </summary>
    Private Sub LoadGast()
        ' Static locals in an instance method are kept per object, so a nested call on the same
        ' guest while it is loading returns at once instead of reloading.
        Static LadeAktiv As Boolean
        If LadeAktiv Then Exit Sub
        LadeAktiv = True
        Dim itm As String
        Dim sql As String
        Dim RoomsID As String = ""

        ' The column order here fixes the positions read below: position 0 is GastID, 91 is
        ' Fahrzeugtyp. Adding or moving a column means shifting every later index.
        Dim Service As String = "GastID,ReservNR,GastArt,CID,AnkunftZeitNeu,Rooms_ID,Anreise,Abreise, OptionGesetzt,Optionsdatum,OptionLoeschen,AufWarteliste,Verankert,CheckIn,CheckOut,Anrede,Titel,Vorname,Name1,Name2,Strasse,Nation,Land,Plz,Ort,Briefanrede,NationKurz,LandKurz," &
            " Kurzname,Bemerkung,Telefon,Telefax,Mobile,eMail,URL,Status,VonFirma,GeburtsDatum,GeburtsDatumPartner,KundenArt,InfoZeile,ZahlerStatus,PersonenZahl,Kinder,Preisliste,Saldo,Geburtstag," &
            " Fixartikel1,Fixartikel2,Fixartikel3,Fixartikel4,FixAnzahl1,FixAnzahl2,FixAnzahl3,FixAnzahl4,FixEpreis1,FixEpreis2,FixEpreis3,FixEpreis4,FixabwPr1,FixabwPr2,FixabwPr3,FixabwPr4,GesamtPreis,SchnittPreis,Rahmenfarbe,KartenTyp,KartenNr,AblaufMonat,AblaufJahr,NextLocation,MeldescheinNr,BeglPersName,BeglPersVorName,BeglPersGebDat,BeglPersNation, SteuerNr, VIPNr, VIPLogin, DebitorNr, PassNr,PassTyp,AusgestelltAm,AusgestelltVon,GeburtsOrt,GeburtsOrtPartner,Rabatt,UmsatzSteuerID,Vermittler,NullBeleg,kfzkennzeichen,Fahrzeugtyp "

        ' Only the integer ID is concatenated, so the appended text holds digits and at most a
        ' minus sign.
        sql = "SELECT " & Service & " FROM Guests WHERE GastID = " & mGastID.ToString & ";"

        Dim Rst As OleDb.OleDbDataReader = Con.ReaderRead(sql)
        With Fl
            If Rst.Read Then
                mGastID = .GetInt(0, Rst)
                ' Stored reservation numbers carry the CID prefix written by SaveGast; the first
                ' two characters are cut off.
                mReservierungsNr = .GetString(1, Rst).Substring(2)
                mGastArt = CType(.GetInt(2, Rst), Gastarten)
                mCID = .GetString(3, Rst)
                mAnkunftzeit = .GetString(4, Rst)
                RoomsID = .GetString(5, Rst)
                ' The untrimmed RoomsID with its prefix is kept for the category lookup after the
                ' reader closes; values of two characters or less count as no room.
                If RoomsID.Trim.Length > 2 Then mAktuellesZimmer = RoomsID.Substring(2) Else mAktuellesZimmer = ""
                mAnreise = .GetDate(6, Rst)
                mAbreise = .GetDate(7, Rst)
                mOptionGesetzt = .GetBool(8, Rst)
                mOptionsdatum = .GetDate(9, Rst)

                mOptionLoeschen = .GetBool(10, Rst)
                mAufWarteliste = .GetBool(11, Rst)
                mVerankert = .GetBool(12, Rst)
                mCheckIn = .GetBool(13, Rst)
                mCheckOut = .GetBool(14, Rst)

                Me.Anrede = .GetString(15, Rst)
                Me.Titel = .GetString(16, Rst)
                Me.Vorname = .GetString(17, Rst)
                Me.Name1 = .GetString(18, Rst)
                Me.Name2 = .GetString(19, Rst)
                Me.Strasse = .GetString(20, Rst)
                Me.Nation = .GetString(21, Rst)
                Me.Land = .GetString(22, Rst)
                Me.PLZ = .GetString(23, Rst)
                Me.Ort = .GetString(24, Rst)
                Me.Briefanrede = .GetString(25, Rst)
                Me.NationKurz = .GetString(26, Rst)
                Me.LandKurz = .GetString(27, Rst)
                Me.Kurzname = .GetString(28, Rst)
                Me.Bemerkung = .GetString(29, Rst)
                Me.Telefon = .GetString(30, Rst)
                Me.TeleFax = .GetString(31, Rst)
                Me.Mobile = .GetString(32, Rst)
                Me.EMail = .GetString(33, Rst)
                Me.URL = .GetString(34, Rst)
                Me.Status = .GetString(35, Rst)
                Me.VonFirma = .GetString(36, Rst)
                Me.GeburtsDatum = .GetDate(37, Rst)
                Me.GeburtsDatumPartner = .GetDate(38, Rst)
                ' Integer columns are cast straight to the enums; the stored number is taken as it
                ' is.
                Me.KundenArt = CType(.GetInt(39, Rst), eKundenArt)

                mInfozeile = .GetString(40, Rst)
                mZahlerStatus = CType(.GetInt(41, Rst), Zahlerstatus)
                ' Person and child counts feed the nightly records, and the person count also
                ' feeds per-person prices.
                mPersonenZahl = .GetInt(42, Rst)
                mKinder = .GetInt(43, Rst)
                mPreisliste = .GetString(44, Rst)
                mSaldo = .GetDec(45, Rst)
                mGeburtsTag = .GetBool(46, Rst)

                ' Each fixed-extra article drops its two-character prefix; a value of two
                ' characters or less after trimming leaves the slot empty, which SaveGast treats
                ' as no extra.
                itm = .GetString(47, Rst)
                If itm.Trim.Length > 2 Then mFixArtikel1 = itm.Substring(2) Else mFixArtikel1 = ""
                itm = .GetString(48, Rst)
                If itm.Trim.Length > 2 Then mFixArtikel2 = itm.Substring(2) Else mFixArtikel2 = ""
                itm = .GetString(49, Rst)
                If itm.Trim.Length > 2 Then mFixArtikel3 = itm.Substring(2) Else mFixArtikel3 = ""
                itm = .GetString(50, Rst)
                If itm.Trim.Length > 2 Then mFixArtikel4 = itm.Substring(2) Else mFixArtikel4 = ""

                mFixAnzahl1 = .GetSng(51, Rst)
                mFixAnzahl2 = .GetSng(52, Rst)
                mFixAnzahl3 = .GetSng(53, Rst)
                mFixAnzahl4 = .GetSng(54, Rst)

                mFixEpreis1 = .GetDec(55, Rst)
                mFixEpreis2 = .GetDec(56, Rst)
                mFixEpreis3 = .GetDec(57, Rst)
                mFixEpreis4 = .GetDec(58, Rst)

                mFixAbwPr1 = .GetBool(59, Rst)
                mFixAbwPr2 = .GetBool(60, Rst)
                mFixAbwPr3 = .GetBool(61, Rst)
                mFixAbwPr4 = .GetBool(62, Rst)

                mGesamtpreis = .GetDec(63, Rst)
                mSchnittpreis = .GetDec(64, Rst)
                ' Read as stored; -1 is only mapped to 0 when set through the Rahmenfarbe
                ' property.
                mRahmenfarbe = .GetInt(65, Rst)
                mKartenTyp = .GetString(66, Rst)
                mKartenNr = .GetString(67, Rst)
                mAblaufMonat = .GetString(68, Rst)
                mAblaufJahr = .GetString(69, Rst)

                mNextLocation = .GetString(70, Rst)
                mMeldescheinNr = .GetString(71, Rst)

                mBeglPersName = .GetString(72, Rst)
                mBeglPersVorName = .GetString(73, Rst)
                mBeglPersGebDat = .GetDate(74, Rst)
                mBeglPersNation = .GetString(75, Rst)

                Me.SteuerNr = .GetString(76, Rst)
                Me.VIPNr = .GetInt(77, Rst)
                Me.VIPLogin = .GetString(78, Rst)
                Me.DebitorNr = .GetString(79, Rst)
                Me.PassNummer = .GetString(80, Rst)
                Me.PassTyp = .GetString(81, Rst)
                Me.AusgestelltAm = .GetDate(82, Rst)
                Me.AusgestelltVon = .GetString(83, Rst)
                Me.GeburtsOrt = .GetString(84, Rst)
                Me.GeburtsOrtPartner = .GetString(85, Rst)
                ' Discount percentage that the price routines apply to fixed extras whose price
                ' finding allows a discount.
                Me.Rabatt = .GetSng(86, Rst)
                Me.UmsatzSteuerID = .GetString(87, Rst)

                mVermittler = .GetString(88, Rst)
                mNullBelegNr = .GetString(89, Rst)
                mKfzKennzeichen = .GetString(90, Rst)
                mFahrzeugtyp = .GetString(91, Rst)
            End If
        End With
        ' Closed before the category and orderer lookups below issue their own queries.
        Con.ReaderClos(Rst)

        ' Reset first, so a guest without a room, or with a room that yields no category, ends
        ' with an empty category.
        mAktuelleKategorie = ""

        If RoomsID <> "" Then
            ' Uses the full prefixed room key; the returned category key is stored without its
            ' two-character prefix.
            sql = Fl.ImplantSQL("SELECT Rooms.Categorys_ID FROM Rooms WHERE Rooms_ID={$};", RoomsID)
            itm = Con.ExecuteSCString(sql)
            If (itm IsNot Nothing) AndAlso (itm.Trim.Length > 2) Then mAktuelleKategorie = itm.Substring(2)
        End If
        ' Runs after the reservation number has been read, since the lookup filters on it.
        GetBestellerID()
        If mMitZusatz Then
            ' The constructors only pass nonzero IDs; a negative ID would get empty collections
            ' instead of a database load.
            If mGastID > 0 Then
                Basis = New ClsBases(mGastID)
                Fix = New ClsFixLeistungen(mGastID)
                Konten = New ClsKonten(mGastID)
            Else
                Basis = New ClsBases
                Fix = New ClsFixLeistungen
                Konten = New ClsKonten
            End If
        End If
        ' For a guest that exists in the customer master, last room, last departure and last
        ' average price are copied from the master record found by Kurzname.
        If Me.IstKundeInStamm = True Then
            With New ClsKunde(Kurzname)
                Me.LetztesZimmer = .LetztesZimmer
                Me.LetzteAbreise = .LetzteAbreise
                Me.LetzterSchnittpreis = .LetzterSchnittpreis
            End With
        End If
        ' Clearing the flags last means values assigned while loading do not count as edits for
        ' the next SaveGast.
        mChangeGastRes = False
        mChangeGastBas = False
        mChangeGastFix = False
        LadeAktiv = False
    End Sub

    ''' <summary>
    ''' Builds the search line from surname, second name, first name, salutation, title, postcode,
    ''' city and street, in that order. In the street CR becomes a space and LF is dropped, so "A"
    ''' CR LF "B" gives "A B". Text over 100 characters is cut and trimmed; shorter results keep
    ''' their trailing space.
    ''' </summary>
    Private Sub CreateInfozeile()
        Dim sb As New Text.StringBuilder(100)
        If Not Fl.IsLeerStr(Me.Name1) Then sb.Append(Me.Name1.Trim & " ")
        If Not Fl.IsLeerStr(Me.Name2) Then sb.Append(Me.Name2.Trim & " ")
        If Not Fl.IsLeerStr(Me.Vorname) Then sb.Append(Me.Vorname.Trim & " ")
        If Not Fl.IsLeerStr(Me.Anrede) Then sb.Append(Me.Anrede.Trim & " ")
        If Not Fl.IsLeerStr(Me.Titel) Then sb.Append(Me.Titel.Trim & " ")
        If Not Fl.IsLeerStr(Me.PLZ) Then sb.Append(Me.PLZ.Trim & " ")
        If Not Fl.IsLeerStr(Me.Ort) Then sb.Append(Me.Ort.Trim & " ")
        If Not Fl.IsLeerStr(Me.Strasse) Then
            Dim itm As String = Me.Strasse.Replace(Chr(13), " "c)
            itm = itm.Replace(Chr(10), "")
            sb.Append(itm.Trim & " ")
        End If
        mInfozeile = sb.ToString
        If mInfozeile.Length > 100 Then mInfozeile = mInfozeile.Substring(0, 100).Trim

        sb = Nothing
    End Sub
    ''' <summary>
    ''' Same parts as CreateInfozeile but in postal order: salutation, title, first name, surnames,
    ''' street, postcode, city; capped at 254 characters. It is rebuilt on every read of
    ''' AdressZeile, so it reflects the current fields.
    ''' </summary>
    Private Sub MachAdressZeile()
        Dim sb As New Text.StringBuilder(100)
        If Not Fl.IsLeerStr(Me.Anrede) Then sb.Append(Me.Anrede.Trim & " ")
        If Not Fl.IsLeerStr(Me.Titel) Then sb.Append(Me.Titel.Trim & " ")
        If Not Fl.IsLeerStr(Me.Vorname) Then sb.Append(Me.Vorname.Trim & " ")
        If Not Fl.IsLeerStr(Me.Name1) Then sb.Append(Me.Name1.Trim & " ")
        If Not Fl.IsLeerStr(Me.Name2) Then sb.Append(Me.Name2.Trim & " ")
        If Not Fl.IsLeerStr(Me.Strasse) Then
            Dim itm As String = Me.Strasse.Replace(Chr(13), " "c)
            itm = itm.Replace(Chr(10), "")
            sb.Append(itm.Trim & " ")
        End If
        If Not Fl.IsLeerStr(Me.PLZ) Then sb.Append(Me.PLZ.Trim & " ")
        If Not Fl.IsLeerStr(Me.Ort) Then sb.Append(Me.Ort.Trim & " ")
        mAdressZeile = sb.ToString
        If mAdressZeile.Length > 254 Then mAdressZeile = mAdressZeile.Substring(0, 254).Trim

        sb = Nothing
    End Sub

    ''' <summary>
    ''' The room counts as present only when the key read back equals the CID-prefixed key exactly.
    ''' </summary>
    Private Function ISZimmerVorhanden(ByVal z As String) As Boolean

        Dim sql As String = Fl.ImplantSQL("SELECT Rooms_ID FROM Rooms WHERE Rooms_ID={$};", Cnf.CID & z)
        Dim ra As String = Con.ExecuteSCString(sql)
        If ra = Cnf.CID & z Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the Guests row only when mChangeGastRes is set or the guest has no GastID yet. It
    ''' returns the GastID, or 0 when nothing was written. A change that sets mChangeGastBas or
    ''' mChangeGastFix also sets mChangeGastRes, so it is written too.
    ''' </summary>
    Friend Function SaveGast(Optional ByVal nurAdresse As Boolean = False) As Integer
        Dim neueID As Integer = 0
        Dim config As String = Cnf.CID
        ' Changes to the inherited customer fields, the nightly records or the fixed extras count as reservation changes.
        If ChangeKunde = True Or mChangeGastBas = True Or mChangeGastFix = True Then mChangeGastRes = True
        If (mChangeGastRes = True) Or (mGastID = 0) Then

            ' Info line and birthday flag are recomputed from the current fields, so the stored
            ' row matches the data being written.
            CreateInfozeile()
            GeburtstagImAufenthalt()

            ' A reservation number is mandatory; a missing short name is generated from it and, if
            ' still empty, the save stops with an exception before any write.
            If Fl.IsLeerStr(mReservierungsNr) Then Throw New Exception("Gastspeichern ohne Reservierungsnummer!")
            If Fl.IsLeerStr(Me.Kurzname) = True Then Me.Kurzname = Blog.Reservierung.Autokurzname(mReservierungsNr, False)
            If Fl.IsLeerStr(Me.Kurzname) Then Throw New Exception("Gastspeichern ohne Kurzname!")
            ' Only guests of type Gast get a room automatically: one without a room is given one
            ' by GetZimmer, and one whose room key no longer exists is given a new one. Other
            ' guest types keep what they have, even an empty room.
            If Fl.IsLeerStr(mAktuellesZimmer) And mGastArt = Gastarten.Gast Then
                mAktuellesZimmer = GetZimmer()
            ElseIf (Fl.IsLeerStr(mAktuellesZimmer) = False) And (mGastArt = Gastarten.Gast) Then
                If ISZimmerVorhanden(mAktuellesZimmer) = False Then
                    mAktuellesZimmer = GetZimmer()
                End If
            End If
            ' Empty slots are written as empty strings with zero quantity, zero price and no
            ' own-price flag; filled slots are written with the CID prefix, matching what LoadGast
            ' cuts off.
            Dim sFixArt1 As String
            If mFixArtikel1.Length = 0 Then
                sFixArt1 = ""
                mFixAnzahl1 = 0
                mFixEpreis1 = 0
                mFixAbwPr1 = False
            Else
                sFixArt1 = mCID & mFixArtikel1
            End If
            Dim sFixArt2 As String
            If mFixArtikel2.Length = 0 Then
                sFixArt2 = ""
                mFixAnzahl2 = 0
                mFixEpreis2 = 0
                mFixAbwPr2 = False
            Else
                sFixArt2 = mCID & mFixArtikel2
            End If
            Dim sFixArt3 As String
            If mFixArtikel3.Length = 0 Then
                sFixArt3 = ""
                mFixAnzahl3 = 0
                mFixEpreis3 = 0
                mFixAbwPr3 = False
            Else
                sFixArt3 = mCID & mFixArtikel3
            End If
            Dim sFixArt4 As String
            If mFixArtikel4.Length = 0 Then
                sFixArt4 = ""
                mFixAnzahl4 = 0
                mFixEpreis4 = 0
                mFixAbwPr4 = False
            Else
                sFixArt4 = mCID & mFixArtikel4
            End If
            ' Re-reads the ID to confirm the row still exists; if that lookup yields 0, the code
            ' below inserts a fresh row instead of updating.
            If mGastID > 0 Then
                mGastID = Con.ExecuteSCInt("SELECT GastID FROM Guests WHERE GastID=" & mGastID.ToString & ";")
            End If
            Dim sql As String
            If mGastID > 0 Then
                ' Placeholders are filled by position from the argument list that follows, with
                ' {$} for strings, {@} for dates, {!} for booleans, {€} for amounts, {%} for the
                ' discount and {#} for the other numbers. UPDATE and INSERT order NationKurz and
                ' LandKurz differently, so each statement must be edited together with its own
                ' argument list.
                sql = "UPDATE Guests SET ReservNr={$}, GastArt={#}, CID={$}, AnkunftZeitNeu={$}, Rooms_ID={$}, Anreise={@}, Abreise={@}, " &
                "Optionsdatum={@}, OptionLoeschen={!}, AufWarteliste={!},Verankert={!}, CheckIn={!}, CheckOut={!}, Kurzname={$}, Anrede={$}, Titel={$}, Vorname={$}, " &
                "Name1={$}, Name2={$}, Strasse={$}, Nation={$}, Land={$}, Plz={$}, Ort={$}, Briefanrede={$}, Bemerkung={$}, NationKurz={$}, LandKurz={$}, " &
                "Telefon={$}, Telefax={$}, Mobile={$}, Email={$}, Url={$}, Status={$}, VonFirma={$}, GeburtsDatum={@}, GeburtsDatumPartner={@}, " &
                "KundenArt={#}, InfoZeile={$}, ZahlerStatus={#}, PersonenZahl={#},Kinder={#}, PreisListe={$}, Saldo={€},GeburtsTag={!}, OptionGesetzt={!}, " &
                "FixArtikel1={$}, FixArtikel2={$}, FixArtikel3={$}, FixArtikel4={$}, FixAnzahl1={#}, FixAnzahl2={#},FixAnzahl3={#}, FixAnzahl4={#}, " &
                "FixEpreis1={€}, FixEpreis2={€}, FixEpreis3={€}, FixEpreis4={€}, FixAbwPr1={!}, FixAbwPr2={!}, FixAbwPr3={!}, FixAbwPr4={!}, " &
                "GesamtPreis={€}, SchnittPreis={€}, Rahmenfarbe={#}, KartenTyp={$}, KartenNr={$}, AblaufMonat={$}, AblaufJahr={$}, PassNr={$}, NextLocation={$}, " &
                "BeglPersName={$}, BeglPersVorName={$},BeglPersGebDat={@},BeglPersNation={$},MeldescheinNr={$}, SteuerNr={$}, VIPNr={#}, VIPLogin={$}, DebitorNr={$}, " &
                "PassTyp={$},AusgestelltAm={@},AusgestelltVon={$},GeburtsOrt={$},GeburtsOrtPartner={$},Rabatt={%},UmsatzSteuerID={$},Vermittler={$},NullBeleg={$}," &
                "KfzKennzeichen={$},Fahrzeugtyp={$}  WHERE GastID={#};"

                ' Reservation number and room key are written with the CID prefix; enums go in as
                ' their integer values.
                sql = Fl.ImplantSQL(sql, mCID & mReservierungsNr, CInt(mGastArt), mCID, mAnkunftzeit, mCID & mAktuellesZimmer, mAnreise, mAbreise,
                mOptionsdatum, mOptionLoeschen, mAufWarteliste, mVerankert, mCheckIn, mCheckOut, Me.Kurzname, Me.Anrede, Me.Titel, Me.Vorname, Me.Name1, Me.Name2, Me.Strasse,
                Me.Nation, Me.Land, Me.PLZ, Me.Ort, Me.Briefanrede, Me.Bemerkung, Me.NationKurz, Me.LandKurz, Me.Telefon, Me.TeleFax, Me.Mobile, Me.EMail,
                Me.URL, Me.Status, Me.VonFirma, Me.GeburtsDatum, Me.GeburtsDatumPartner, CInt(Me.KundenArt), mInfozeile, CInt(mZahlerStatus), mPersonenZahl, mKinder, mPreisliste,
                mSaldo, mGeburtsTag, mOptionGesetzt, sFixArt1, sFixArt2, sFixArt3, sFixArt4, mFixAnzahl1, mFixAnzahl2, mFixAnzahl3, mFixAnzahl4, mFixEpreis1, mFixEpreis2,
                mFixEpreis3, mFixEpreis4, mFixAbwPr1, mFixAbwPr2, mFixAbwPr3, mFixAbwPr4, mGesamtpreis, mSchnittpreis, mRahmenfarbe, mKartenTyp, mKartenNr, mAblaufMonat, mAblaufJahr,
                Me.PassNummer, mNextLocation, mBeglPersName, mBeglPersVorName, mBeglPersGebDat, mBeglPersNation, mMeldescheinNr,
                Me.SteuerNr, Me.VIPNr, Me.VIPLogin, Me.DebitorNr, Me.PassTyp, Me.AusgestelltAm, Me.AusgestelltVon, Me.GeburtsOrt, Me.GeburtsOrtPartner, Me.Rabatt, Me.UmsatzSteuerID,
                mVermittler, mNullBelegNr, mKfzKennzeichen, mFahrzeugtyp, mGastID)
                Con.ExecuteNQ(sql)
            Else
                ' A new row always gets its nightly records and fixed extras built, so both flags
                ' and mMitZusatz are forced on before inserting.
                mChangeGastBas = True
                mChangeGastFix = True
                mMitZusatz = True
                sql = "INSERT INTO Guests (ReservNr, GastArt, CID,  AnkunftZeitNeu, Rooms_ID, Anreise, Abreise, Optionsdatum, OptionLoeschen, AufWarteliste,Verankert, CheckIn, CheckOut, " &
                "Kurzname, Anrede, Titel, Vorname, Name1, Name2, Strasse, Nation, Land, Plz, Ort, Briefanrede, Bemerkung, Telefon, Telefax, Mobile, Email, Url, Status, " &
                "VonFirma, GeburtsDatum, GeburtsDatumPartner, KundenArt, Infozeile, ZahlerStatus, PersonenZahl, Kinder, Preisliste, Saldo, GeburtsTag, OptionGesetzt, " &
                "FixArtikel1, FixArtikel2, FixArtikel3, FixArtikel4, FixAnzahl1, FixAnzahl2, FixAnzahl3, FixAnzahl4, FixEpreis1, FixEpreis2, FixEpreis3, FixEpreis4, " &
                "FixAbwPr1, FixAbwPr2, FixAbwPr3,FixAbwPr4, Gesamtpreis, Schnittpreis, Rahmenfarbe, KartenTyp, KartenNr, AblaufMonat, AblaufJahr, NationKurz, LandKurz, PassNr, NextLocation, " &
                "BeglPersName, BeglPersVorName, BeglPersGebDat, BeglPersNation, MeldescheinNr, SteuerNr, VIPNr, VIPLogin, DebitorNr,PassTyp,AusgestelltAm,AusgestelltVon,GeburtsOrt,GeburtsOrtPartner,Rabatt,UmsatzSteuerID,Vermittler,NullBeleg, " &
                "KfzKennzeichen, Fahrzeugtyp,GInaktiv) VALUES({$},{#},{$},{$},{$},{@},{@},{@},{!},{!},{!},{!},{!},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{@},{@},{#}, " &
                "{$},{#},{#},{#},{$},{€},{!},{!}, " &
                "{$}, {$}, {$},{$}, {#}, {#}, {#},{#}, {€}, {€}, {€},{€}, {!}, {!}, {!},{!},{€},{€},{#}, " &
                "{$}, {$}, {$}, {$},{$},{$}, {$},{$},{$},{$},{@},{$},{$}, {$},{#},{$},{$},{$},{@},{$},{$},{$},{%},{$},{$},{$},{$},{$},{!});"

                ' New guests are written as active (GInaktiv False), which GetBestellerID filters
                ' on.
                sql = Fl.ImplantSQL(sql, mCID & mReservierungsNr, CInt(mGastArt), mCID, mAnkunftzeit, mCID & mAktuellesZimmer, mAnreise, mAbreise, mOptionsdatum, mOptionLoeschen, mAufWarteliste,
                mVerankert, mCheckIn, mCheckOut, Me.Kurzname, Me.Anrede, Me.Titel, Me.Vorname, Me.Name1, Me.Name2, Me.Strasse, Me.Nation, Me.Land, Me.PLZ, Me.Ort, Me.Briefanrede, Me.Bemerkung, Me.Telefon,
                Me.TeleFax, Me.Mobile, Me.EMail, Me.URL, Me.Status, Me.VonFirma, Me.GeburtsDatum, Me.GeburtsDatumPartner, CInt(Me.KundenArt), mInfozeile, CInt(mZahlerStatus), mPersonenZahl, mKinder, mPreisliste, mSaldo, mGeburtsTag, mOptionGesetzt, sFixArt1, sFixArt2, sFixArt3,
                sFixArt4, mFixAnzahl1, mFixAnzahl2, mFixAnzahl3, mFixAnzahl4, mFixEpreis1, mFixEpreis2, mFixEpreis3, mFixEpreis4, mFixAbwPr1, mFixAbwPr2, mFixAbwPr3, mFixAbwPr4, mGesamtpreis,
                mSchnittpreis, mRahmenfarbe, mKartenTyp, mKartenNr, mAblaufMonat, mAblaufJahr, Me.NationKurz, Me.LandKurz, Me.PassNummer, mNextLocation, mBeglPersName, mBeglPersVorName, mBeglPersGebDat,
                mBeglPersNation, mMeldescheinNr, Me.SteuerNr, Me.VIPNr, Me.VIPLogin, Me.DebitorNr, Me.PassTyp, Me.AusgestelltAm, Me.AusgestelltVon, Me.GeburtsOrt, Me.GeburtsOrtPartner, Me.Rabatt, Me.UmsatzSteuerID, mVermittler, mNullBelegNr, mKfzKennzeichen, mFahrzeugtyp, False)
                ' From here mGastID holds the value returned for the insert, and the child records
                ' built below are tied to it.
                mGastID = Con.ExecuteQKey(sql)

            End If

            ' Runs only after the row exists, because each rebuild writes mGastID into its
            ' records. With nurAdresse the nightly records, extras and account are left as they
            ' are.
            If (mMitZusatz) And (nurAdresse = False) Then
                TransBasisInKlasse()
                TransFixInKlasse()
                TransKontoInKlasse()
            End If

            ' A guest not yet in the customer master is added to it only when short name, surname,
            ' postcode and city are all filled.
            If Not Me.IstKundeInStamm Then
                Dim Save As Boolean = True
                If Me.Kurzname.Trim.Length = 0 Then Save = False
                If Me.Name1.Trim.Length = 0 Then Save = False
                If Me.PLZ.Trim.Length = 0 Then Save = False
                If Me.Ort.Trim.Length = 0 Then Save = False
                If Save = True Then SaveKunden(Me.Kurzname)
            End If
            ' Only the reservation flag is cleared here; the nightly and extra flags are cleared
            ' by their rebuilds and stay set when a rebuild was skipped, so the next save writes
            ' again.
            mChangeGastRes = False
            neueID = mGastID
        End If
        Return neueID
    End Function

    ''' <summary>
    ''' Cancellation is handed over with this guest's ID, and its return value is passed through
    ''' unchanged.
    ''' </summary>
    Friend Function Storno(Optional ByVal StornoGrund As String = "") As Integer
        Return Blog.Reservierung.StornoGast(mGastID, StornoGrund)
    End Function
    ''' <summary>
    ''' Takes the first account not yet billed (Berechnet False), otherwise a fresh account, fills
    ''' it with the billing address and saves it.
    ''' </summary>
    Private Sub TransKontoInKlasse()
        Dim NewKonto As ClsKonto = Nothing
        If Not IsNothing(Me.Konten) Then
            If Me.Konten.Count > 0 Then
                Dim LeerGefunden As Boolean = False
                For Each NewKonto In Me.Konten
                    ' Exits with NewKonto on the unbilled account; if the loop ends without a
                    ' match NewKonto holds the last account, so it is replaced by a new one below.
                    If NewKonto.Berechnet = False Then LeerGefunden = True : Exit For
                Next
                If Not LeerGefunden Then
                    NewKonto = New ClsKonto()
                End If
            Else
                NewKonto = New ClsKonto()
            End If
        Else
            NewKonto = New ClsKonto()
        End If
        ' Company billing applies only when RechnungAnFirma is set and a company key is present;
        ' otherwise the guest's own address goes on the account.
        If (Me.RechnungAnFirma = True) And (Me.VonFirma <> "") Then 'Rechnung an Firma
            NewKonto.GastID = mGastID
            NewKonto.KontenTyp = KontoTypen.Gast
            ' With two number ranges configured, a company-billed account of a guest whose
            ' customer type is Gast gets BillType 1; every other case gets 0.
            If Cnf.DoppelterNummernKreis = True Then
                If Me.KundenArt = eKundenArt.Gast Then
                    NewKonto.BillType = 1
                Else
                    NewKonto.BillType = 0
                End If
            Else
                NewKonto.BillType = 0
            End If
            ' The address fields come from the customer record created for the VonFirma key, so
            ' the account shows the company's address while still belonging to this guest.
            Dim Firma As New ClsKunde(Me.VonFirma)
            If Firma IsNot Nothing Then
                With Firma
                    NewKonto.Anrede = .Anrede
                    NewKonto.Titel = .Titel
                    NewKonto.Vorname = .Vorname
                    NewKonto.Name1 = .Name1
                    NewKonto.Name2 = .Name2
                    NewKonto.Strasse = .Strasse
                    NewKonto.Nation = .Nation
                    NewKonto.Land = .Land
                    NewKonto.PLZ = .PLZ
                    NewKonto.Ort = .Ort
                    NewKonto.NationKurz = .NationKurz
                    NewKonto.LandKurz = .LandKurz
                    NewKonto.UmsatzsteuerID = .UmsatzSteuerID
                    NewKonto.SteuerNr = .SteuerNr
                End With
            Else
                NewKonto.Anrede = Me.Anrede
                NewKonto.Titel = Me.Titel
                NewKonto.Vorname = Me.Vorname
                NewKonto.Name1 = Me.Name1
                NewKonto.Name2 = Me.Name2
                NewKonto.Strasse = Me.Strasse
                NewKonto.Nation = Me.Nation
                NewKonto.Land = Me.Land
                NewKonto.PLZ = Me.PLZ
                NewKonto.Ort = Me.Ort
                NewKonto.NationKurz = Me.NationKurz
                NewKonto.LandKurz = Me.LandKurz
                NewKonto.SteuerNr = Me.SteuerNr
                NewKonto.UmsatzsteuerID = Me.UmsatzSteuerID
            End If
            NewKonto.SaveKonto(False)
            Firma = Nothing
        Else
            ' Guest billing: the account carries the guest's own address and tax numbers, and
            ' BillType is left as the account already has it.
            NewKonto.GastID = mGastID
            NewKonto.Anrede = Me.Anrede
            NewKonto.Titel = Me.Titel
            NewKonto.Vorname = Me.Vorname
            NewKonto.Name1 = Me.Name1
            NewKonto.Name2 = Me.Name2
            NewKonto.Strasse = Me.Strasse
            NewKonto.Nation = Me.Nation
            NewKonto.Land = Me.Land
            NewKonto.PLZ = Me.PLZ
            NewKonto.Ort = Me.Ort
            NewKonto.KontenTyp = KontoTypen.Gast
            NewKonto.NationKurz = Me.NationKurz
            NewKonto.LandKurz = Me.LandKurz
            NewKonto.SteuerNr = Me.SteuerNr
            NewKonto.UmsatzsteuerID = Me.UmsatzSteuerID
            NewKonto.SaveKonto(False)
        End If

    End Sub



    ''' <summary>
    ''' Rebuilds the nightly records only when mChangeGastBas is set and the guest has an ID. Each
    ''' night from the start date up to the day before departure gets one record: for arrival day D
    ''' and departure D+3 the records are D, D+1 and D+2, with the check-in mark on D and the
    ''' check-out mark on D+2.
    ''' </summary>
    Private Sub TransBasisInKlasse()

        If (mChangeGastBas = True) AndAlso (mGastID > 0) Then
            Dim i As Double
            ' After check-in, records are replaced only from the working date on, so nights before
            ' it are not rewritten.
            If mCheckIn = True Then
                Basis.DeleteAbDate(GastID, Cnf.Arbeitsdatum)
                Basis = New ClsBases
                ' OADate values count whole days, so stepping the Double by 1 walks one day at a
                ' time; a working date on or after departure yields no records.
                For i = Cnf.Arbeitsdatum.ToOADate To mAbreise.ToOADate - 1
                    Dim nb As New ClsBase
                    With nb
                        .CheckInStatus = False
                        .CheckOutStatus = False
                        ' In this branch the check-in mark only lands when the working date still
                        ' equals the arrival day.
                        If System.DateTime.FromOADate(i) = Anreise Then .CheckInStatus = True
                        If System.DateTime.FromOADate(i) = DateAdd(DateInterval.Day, -1, mAbreise) Then .CheckOutStatus = True
                        .GastID = mGastID
                        .Datum = System.DateTime.FromOADate(i)
                        .ZimmerNr = mAktuellesZimmer
                        'Diese Sache beim Einfügen eines Zimmers in die  BASIS
                        If mAktuellesZimmer.Length > 1 Then
                            ' A room key starting with "#" puts the whole stay on the waiting list
                            ' and any other key of two or more characters takes it off; a
                            ' one-character key leaves mAufWarteliste unchanged. The changed flag
                            ' is also written by later saves.
                            If mAktuellesZimmer.Substring(0, 1) = "#" Then
                                mAufWarteliste = True
                            Else
                                mAufWarteliste = False
                            End If
                        End If
                        .AnzPers = mPersonenZahl
                        .Wartezimmer = mAufWarteliste

                    End With
                    Me.Basis.Add(nb)
                Next
                Basis.SaveAll()
                ' Only the checked-in branch calls UmzugsPfeileSetzen, after the records are
                ' saved.
                Basis.UmzugsPfeileSetzen(Me.GastID)
            Else
                ' Before check-in every existing record of the guest is dropped and the whole stay
                ' is rebuilt from arrival.
                Basis.DeleteAll(mGastID)
                Basis = New ClsBases
                For i = mAnreise.ToOADate To mAbreise.ToOADate - 1
                    Dim nb As New ClsBase
                    With nb
                        .CheckInStatus = False
                        .CheckOutStatus = False
                        If System.DateTime.FromOADate(i) = Anreise Then .CheckInStatus = True
                        If System.DateTime.FromOADate(i) = DateAdd(DateInterval.Day, -1, mAbreise) Then .CheckOutStatus = True
                        .GastID = mGastID
                        .Datum = System.DateTime.FromOADate(i)
                        .ZimmerNr = mAktuellesZimmer
                        'Diese Sache beim Einfügen eines Zimmers in die  BASIS
                        If mAktuellesZimmer.Length > 1 Then
                            If mAktuellesZimmer.Substring(0, 1) = "#" Then
                                mAufWarteliste = True
                            Else
                                mAufWarteliste = False
                            End If
                        End If
                        .AnzPers = mPersonenZahl
                        .Wartezimmer = mAufWarteliste
                    End With
                    Me.Basis.Add(nb)

                Next
                Basis.SaveAll()
            End If
            ' Cleared only after the records are saved; if the guard above fails the flag stays
            ' set for the next save.
            mChangeGastBas = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds fixed extras when mChangeGastFix is set and an ID exists: mGesamtpreis is reset,
    ''' each filled slot adds its prices, and the new total is written straight into the Guests row,
    ''' since SaveGast wrote that row before this runs.
    ''' </summary>
    Private Sub TransFixInKlasse()
        If (mChangeGastFix = True) AndAlso (mGastID > 0) Then
            mGesamtpreis = 0
            ' After check-in, pricing starts at the working date (AbHeute True), so the new total
            ' covers only the rows built from then on.
            If mCheckIn = True Then
                Fix.DeleteAbDatum(mGastID, Cnf.Arbeitsdatum)
                Fix = New ClsFixLeistungen
                If mFixArtikel1 <> "" Then
                    FixpreiseErmittelnUndEintragen(mFixArtikel1, mFixAnzahl1, mFixAbwPr1, Me.FixEpreis1, True)
                End If
                If mFixArtikel2 <> "" Then
                    FixpreiseErmittelnUndEintragen(mFixArtikel2, mFixAnzahl2, mFixAbwPr2, Me.FixEpreis2, True)
                End If
                If mFixArtikel3 <> "" Then
                    FixpreiseErmittelnUndEintragen(mFixArtikel3, mFixAnzahl3, mFixAbwPr3, Me.FixEpreis3, True)
                End If
                If mFixArtikel4 <> "" Then
                    FixpreiseErmittelnUndEintragen(mFixArtikel4, mFixAnzahl4, mFixAbwPr4, Me.FixEpreis4, True)
                End If
                Fix.SaveAll()
            Else
                ' Before check-in all extras of the guest are replaced and priced from arrival.
                Fix.DeleteAll(mGastID)
                Fix = New ClsFixLeistungen
                If mFixArtikel1 <> "" Then
                    FixpreiseErmittelnUndEintragen(mFixArtikel1, mFixAnzahl1, mFixAbwPr1, FixEpreis1)
                End If
                If mFixArtikel2 <> "" Then
                    FixpreiseErmittelnUndEintragen(mFixArtikel2, mFixAnzahl2, mFixAbwPr2, FixEpreis2)
                End If
                If mFixArtikel3 <> "" Then
                    FixpreiseErmittelnUndEintragen(mFixArtikel3, mFixAnzahl3, mFixAbwPr3, FixEpreis3)
                End If
                If mFixArtikel4 <> "" Then
                    FixpreiseErmittelnUndEintragen(mFixArtikel4, mFixAnzahl4, mFixAbwPr4, FixEpreis4)
                End If
                Fix.SaveAll()
            End If
            mChangeGastFix = False
            ' Written separately because the Guests row was written earlier in SaveGast with the
            ' old total.
            Dim sql As String = Fl.ImplantSQL("UPDATE Guests SET Gesamtpreis={€} Where GastID={#};", mGesamtpreis, mGastID)
            Con.ExecuteNQ(sql)
        End If
    End Sub
    ''' <summary>
    ''' Prices one fixed extra for each day price finding returns and adds a row per day to Fix. The
    ''' start is the working date when AbHeute is set, else arrival. If price finding does not
    ''' report status 0, nothing is added and the total stays unchanged.
    ''' </summary>
    Private Sub FixpreiseErmittelnUndEintragen(ByVal Artikel As String, ByVal Anzahl As Single, ByVal AbwPreis As Boolean, ByVal fixpreis As Decimal, Optional ByVal AbHeute As Boolean = False)

        Dim EinzeltagesPr As ClsEinzelTagespreis
        Dim i As Integer

        Dim WirklichesAnreiseDatum As Date
        If AbHeute Then
            WirklichesAnreiseDatum = Cnf.Arbeitsdatum
        Else
            WirklichesAnreiseDatum = mAnreise
        End If

        Dim Preisfindung As New clsPreisFindung(WirklichesAnreiseDatum, mAbreise, Artikel, mPreisliste, mAktuelleKategorie,
            mPersonenZahl)
        If Preisfindung.Status = 0 Then
            'gültiger Preis
            For i = 0 To Preisfindung.Tagesarry.Count - 1
                EinzeltagesPr = CType(Preisfindung.Tagesarry.Item(i), ClsEinzelTagespreis)
                Dim FixLeistung As New ClsFixLeistung
                With FixLeistung
                    .GastID = mGastID
                    .Artikel = Artikel
                    .Anzahl = Anzahl
                    .AbweichenderPreis = AbwPreis
                    .Datum = EinzeltagesPr.Datum
                    ' With an own price and a once-only booking, an extension day keeps the own
                    ' price, the first returned day carries the whole amount and the other days
                    ' get 0. Own price 12.50 over 4 returned days with FixTage 0 gives 50.00 on
                    ' the first row and 0.00 on the other three; with FixTage 2 the first row is
                    ' 25.00.
                    If AbwPreis = True Then  'Abweichender Preis ist gesetzt
                        If EinzeltagesPr.EinmalBuchen = True Then    'Preis nur einmal berechnen
                            If EinzeltagesPr.Verlaengerung = True Then
                                .EPreis = fixpreis
                            ElseIf i = 0 Then  'Wenn Datum = Arbeitsdatum (1.Tag)
                                Dim preis2 As Decimal = 0
                                If Preisfindung.FixTage > 0 Then
                                    preis2 = fixpreis * Preisfindung.FixTage
                                    .EPreis = Fl.CommercialRound(preis2, 2)
                                Else
                                    preis2 = fixpreis * Preisfindung.Tagesarry.Count
                                    .EPreis = Fl.CommercialRound(preis2, 2)
                                End If
                            Else
                                .EPreis = 0
                            End If
                        Else
                            ' Own price without once-only booking: every day gets the own price as
                            ' it is.
                            .EPreis = fixpreis
                        End If
                    Else ' Kein Abweichender Preis
                        ' No own price: the day price from price finding is used.
                        .EPreis = EinzeltagesPr.Epreis
                    End If
                    .Preisliste = EinzeltagesPr.Preisliste
                    .EventText = EinzeltagesPr.Ereignis
                    ' The name falls back to the main group when the day price has none.
                    If EinzeltagesPr.Bezeichnung = "" Then
                        .Bezeichnung = Preisfindung.Hauptgruppe
                    Else
                        .Bezeichnung = EinzeltagesPr.Bezeichnung
                    End If

                    .Pauschale = EinzeltagesPr.Pauschale
                    .Verlaengerung = EinzeltagesPr.Verlaengerung
                    .Hauptgruppe = Preisfindung.Hauptgruppe
                    .HauptgruppenArt = Preisfindung.HauptgruppenArt
                    .MwstKey = Preisfindung.MwstKey
                    .MwstKeyZusatz = Preisfindung.MwstKeyZusatz
                    ' The discount applies only when the guest has a positive Rabatt and the
                    ' article allows it; BasisPreis keeps the price before discount. 80.00 with
                    ' Rabatt 10 gives a discount of 8.00 and EPreis 72.00.
                    If (Rabatt > 0 And Preisfindung.RabattErlaubt = True) Then
                        .RabattProzent = Rabatt
                        .BasisPreis = .EPreis
                        Dim RaBetrag As Decimal = Fl.CommercialRound(CDec(CSng(.EPreis) * Rabatt) / 100, 2)
                        .EPreis -= RaBetrag
                        .RabattBetrag = RaBetrag
                    Else
                        .RabattProzent = 0
                        .BasisPreis = .EPreis
                        .RabattBetrag = 0
                    End If
                    ' Per-person articles count price × quantity × persons, so 72.00 × 1 × 2 adds
                    ' 144.00 to mGesamtpreis; others count price × quantity. Each row is rounded
                    ' to two places before it is added.
                    If Preisfindung.ProPerson = True Then
                        mGesamtpreis += Fl.CommercialRound(CDec(CSng(.EPreis) * .Anzahl * mPersonenZahl), 2)
                    Else
                        mGesamtpreis += Fl.CommercialRound(CDec(CSng(.EPreis) * .Anzahl), 2)
                    End If
                End With
                Fix.Add(FixLeistung)
            Next
            ' For an arrangement, its component articles of Typ 1 are priced as their own rows
            ' with the same start rule; other types add nothing here.
            If (Preisfindung.Status = 0) AndAlso (Preisfindung.IsArrangementEnthalten = True) Then
                Dim Arrangements As New clsArrangements(Artikel)
                For Each AEinzel As clsArrangement In Arrangements
                    If AEinzel.Typ = 1 Then FixpreiseErmittelnArrangement(AEinzel.ZusatzArtikel, AEinzel.Anzahl, AEinzel.EPreis, AEinzel.AbwBezeichnung, AbHeute)
                Next
            End If

        End If
    End Sub
    ''' <summary>
    ''' Prices a component article of an arrangement over the same period. Unlike the main routine
    ''' it has no once-only handling: a nonzero fixpreis is used for every day and marked as own
    ''' price, while 0 takes the day price. A given Bezeichnung overrides the name, and components
    ''' are not expanded further.
    ''' </summary>
    Private Sub FixpreiseErmittelnArrangement(ByVal Artikel As String, ByVal Anzahl As Single, ByVal fixpreis As Decimal, ByVal Bezeichnung As String,
    Optional ByVal AbHeute As Boolean = False)

        Dim EinzeltagesPr As ClsEinzelTagespreis
        Dim i As Integer

        Dim WirklichesAnreiseDatum As Date
        If AbHeute Then
            WirklichesAnreiseDatum = Cnf.Arbeitsdatum
        Else
            WirklichesAnreiseDatum = mAnreise
        End If

        Dim Preisfindung As New clsPreisFindung(WirklichesAnreiseDatum, mAbreise, Artikel, mPreisliste, mAktuelleKategorie,
            mPersonenZahl)
        If Preisfindung.Status = 0 Then
            For i = 0 To Preisfindung.Tagesarry.Count - 1
                EinzeltagesPr = CType(Preisfindung.Tagesarry.Item(i), ClsEinzelTagespreis)
                Dim FixLeistung As New ClsFixLeistung
                With FixLeistung
                    .GastID = mGastID
                    .Artikel = Artikel
                    .Anzahl = Anzahl
                    .Datum = EinzeltagesPr.Datum
                    If fixpreis = 0 Then
                        .EPreis = EinzeltagesPr.Epreis
                        .AbweichenderPreis = False
                    Else
                        .EPreis = fixpreis
                        .AbweichenderPreis = True
                    End If
                    .Preisliste = EinzeltagesPr.Preisliste
                    .EventText = EinzeltagesPr.Ereignis
                    If Bezeichnung = "" Then
                        If EinzeltagesPr.Bezeichnung = "" Then
                            .Bezeichnung = Preisfindung.Hauptgruppe
                        Else
                            .Bezeichnung = EinzeltagesPr.Bezeichnung
                        End If
                    Else
                        .Bezeichnung = Bezeichnung
                    End If
                    .Pauschale = EinzeltagesPr.Pauschale
                    .Verlaengerung = EinzeltagesPr.Verlaengerung
                    .Hauptgruppe = Preisfindung.Hauptgruppe
                    .HauptgruppenArt = Preisfindung.HauptgruppenArt
                    .MwstKey = Preisfindung.MwstKey
                    .MwstKeyZusatz = Preisfindung.MwstKeyZusatz

                    ' Same discount and total rules as the main article, so component prices count
                    ' into mGesamtpreis too.
                    If (Rabatt > 0 And Preisfindung.RabattErlaubt = True) Then
                        .RabattProzent = Rabatt
                        .BasisPreis = .EPreis
                        Dim RaBetrag As Decimal = Fl.CommercialRound(CDec(CSng(.EPreis) * Rabatt) / 100, 2)
                        .EPreis -= RaBetrag
                        .RabattBetrag = RaBetrag
                    Else
                        .RabattProzent = 0
                        .BasisPreis = .EPreis
                        .RabattBetrag = 0
                    End If
                    If Preisfindung.ProPerson = True Then
                        mGesamtpreis += Fl.CommercialRound(CDec(CSng(.EPreis) * .Anzahl * mPersonenZahl), 2)
                    Else
                        mGesamtpreis += Fl.CommercialRound(CDec(CSng(.EPreis) * .Anzahl), 2)
                    End If

                End With
                Fix.Add(FixLeistung)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Finds a room for the stay dates; an empty string means a lookup found nothing, and then the
    ''' next lookup is tried.
    ''' </summary>
    Private Function GetZimmer() As String
        Dim Zimmer As String
        'dieses Zimmer ist noch frei
        Dim FreiesZimmer As New ClsAutoZimmer
        ' Set before any lookup, so it applies to every call below.
        FreiesZimmer.NurDurchgehendFrei = True
        ' First by category, then with the person count in two different argument positions.
        Zimmer = FreiesZimmer.GetAutozimmer(mAktuelleKategorie, mAnreise, mAbreise, 0)
        If Zimmer.Length = 0 Then
            Zimmer = FreiesZimmer.GetAutozimmer(mPersonenZahl, mAnreise, mAbreise, 0)
        End If
        If Zimmer.Length = 0 Then
            Zimmer = FreiesZimmer.GetAutozimmer(mAnreise, mAbreise, 0, mPersonenZahl)
        End If
        ' If no regular room turns up, a waiting-list room for the category is taken and the stay
        ' is marked as on the waiting list, even when that lookup also returns nothing.
        If Zimmer.Length = 0 Then
            Zimmer = FreiesZimmer.GetAutoWartezimmer(mAktuelleKategorie, mAnreise, mAbreise)
            mAufWarteliste = True
        End If
        Return Zimmer
    End Function

    ''' <summary>
    ''' Sets mGeburtsTag when the birthday falls within the stay, comparing day and month only by
    ''' moving all three dates into the year 1900; both ends count. A leap-day birthday becomes
    ''' March 1 there. A stay from late December to early January counts a birthday in the last days
    ''' of December or the first days of January, but not one in mid-year.
    ''' </summary>
    Private Sub GeburtstagImAufenthalt()
        If mAnreise > MinDatum And mAbreise > MinDatum And Me.GeburtsDatum > MinDatum Then
            Dim A As Date = DateSerial(1900, mAnreise.Month, mAnreise.Day)
            Dim B As Date = DateSerial(1900, mAbreise.Month, mAbreise.Day)
            ' A > B only when departure's day of the year lies before arrival's, i.e. the stay
            ' crosses a year end; after the swap a birthday counts when it is on or before the
            ' departure day or on or after the arrival day.
            Dim Jahreswechsel As Boolean = (A > B)
            If A > B Then
                Dim X = A
                A = B
                B = X
            End If
            Dim C As Date = DateSerial(1900, Me.GeburtsDatum.Month, Me.GeburtsDatum.Day)
            If (Not Jahreswechsel And (C >= A) And (C <= B)) Or (Jahreswechsel And ((C <= A) Or (C >= B))) Then
                mGeburtsTag = True
            Else
                mGeburtsTag = False
            End If
        Else
            mGeburtsTag = False
        End If
    End Sub

    ''' <summary>
    ''' Returns the ID as text; an unsaved guest gives "0".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return mGastID.ToString
    End Function

    ''' <summary>
    ''' Finds the orderer: the active guest of the same reservation whose GastArt has the value 1.
    ''' This can be the guest itself.
    ''' </summary>
    Private Sub GetBestellerID()
        mBestellerID = 0
        Dim sql As String = Fl.ImplantSQL("SELECT GastID FROM Guests WHERE ReservNr={$} AND GastArt={#} AND GInaktiv={!};", (Cnf.CID & mReservierungsNr), 1, False)
        mBestellerID = Con.ExecuteSCInt(sql)
    End Sub

    ''' <summary>
    ''' The vehicle, voucher, agent, registration, next-location and companion setters below set no
    ''' dirty flag, so changing only them does not make SaveGast write; they are stored with the
    ''' next write caused by another change or by a new guest.
    ''' </summary>
    Friend Property Fahrzeugtyp As String
        Get
            Return mFahrzeugtyp
        End Get
        Set(ByVal value As String)
            mFahrzeugtyp = Fl.TeststringLen(value, 50)
        End Set
    End Property
    Friend Property KFZKennzeichen As String
        Get
            Return mKfzKennzeichen
        End Get
        Set(ByVal value As String)
            mKfzKennzeichen = Fl.TeststringLen(value, 50)
        End Set
    End Property

    Friend Property NullBelegNr As String
        Get
            Return mNullBelegNr
        End Get
        Set(ByVal value As String)
            mNullBelegNr = Fl.TeststringLen(value, 8)
        End Set
    End Property

    Friend Property Vermittler As String
        Get
            Return mVermittler
        End Get
        Set(ByVal value As String)
            mVermittler = Fl.TeststringLen(value, 16)
        End Set
    End Property

    Friend Property MeldescheinNr As String
        Get
            Return mMeldescheinNr
        End Get
        Set(ByVal Value As String)

            mMeldescheinNr = Fl.TeststringLen(Value, 8)
        End Set
    End Property
    Friend Property NextLocation As String
        Get
            Return mNextLocation
        End Get
        Set(ByVal value As String)
            mNextLocation = Fl.TeststringLen(value, 255)
        End Set
    End Property
    Friend Property BeglPersName As String
        Get
            Return mBeglPersName
        End Get
        Set(ByVal value As String)
            mBeglPersName = Fl.TeststringLen(value, 50)
        End Set
    End Property
    Friend Property BeglPersVorName As String
        Get
            Return mBeglPersVorName
        End Get
        Set(ByVal value As String)
            mBeglPersVorName = Fl.TeststringLen(value, 50)
        End Set
    End Property
    Friend Property BeglPersGebDat As Date
        Get
            Return mBeglPersGebDat
        End Get
        Set(ByVal value As Date)
            mBeglPersGebDat = value
        End Set
    End Property
    Friend Property BeglPersNation As String
        Get
            Return mBeglPersNation
        End Get
        Set(ByVal value As String)
            mBeglPersNation = Fl.TeststringLen(value, 50)
        End Set
    End Property
    ''' <summary>
    ''' Card fields mark the reservation row as changed when the incoming value differs from the
    ''' stored one.
    ''' </summary>
    Friend Property AblaufJahr() As String
        Get
            Return mAblaufJahr
        End Get
        Set(ByVal Value As String)
            If Value <> mAblaufJahr Then mChangeGastRes = True
            mAblaufJahr = Fl.TeststringLen(Value, 4)
        End Set
    End Property
    Friend Property AblaufMonat() As String
        Get
            Return mAblaufMonat
        End Get
        Set(ByVal Value As String)
            If Value <> mAblaufMonat Then mChangeGastRes = True
            mAblaufMonat = Fl.TeststringLen(Value, 2)
        End Set
    End Property
    Friend Property KartenNr() As String
        Get
            Return mKartenNr
        End Get
        Set(ByVal Value As String)
            If Value <> mKartenNr Then mChangeGastRes = True
            mKartenNr = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Friend Property KartenTyp() As String
        Get
            Return mKartenTyp
        End Get
        Set(ByVal Value As String)
            If Value <> mKartenTyp Then mChangeGastRes = True
            mKartenTyp = Fl.TeststringLen(Value, 4)
        End Set
    End Property

    ''' <summary>
    ''' -1 is stored as 0; this setter and the two price setters below set no dirty flag.
    ''' </summary>
    Friend Property Rahmenfarbe() As Integer
        Get
            Return mRahmenfarbe
        End Get
        Set(ByVal Value As Integer)
            If Value = -1 Then
                mRahmenfarbe = 0
            Else
                mRahmenfarbe = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain stored value without a dirty flag; SaveGast writes it as given.
    ''' </summary>
    Friend Property Schnittpreis() As Decimal
        Get
            Return mSchnittpreis
        End Get
        Set(ByVal Value As Decimal)
            mSchnittpreis = Value
        End Set
    End Property


    ''' <summary>
    ''' TransFixInKlasse overwrites whatever is set here when it rebuilds the extras.
    ''' </summary>
    Friend Property Gesamtpreis() As Decimal
        Get
            Return mGesamtpreis
        End Get
        Set(ByVal Value As Decimal)
            mGesamtpreis = Value
        End Set
    End Property

    ''' <summary>
    ''' Refreshed when loading and whenever ReservierungsNr is assigned.
    ''' </summary>
    Friend ReadOnly Property BestellerID As Integer
        Get
            Return mBestellerID
        End Get
    End Property
    ''' <summary>
    ''' Rebuilt from the current fields on every read.
    ''' </summary>
    Friend ReadOnly Property AdressZeile() As String
        Get
            MachAdressZeile()
            Return mAdressZeile
        End Get
    End Property

    ''' <summary>
    ''' 0 until the first SaveGast inserts the row.
    ''' </summary>
    Friend ReadOnly Property GastID() As Integer
        Get
            Return mGastID
        End Get
    End Property

    Friend Property ReservierungsNr() As String
        Get
            Return mReservierungsNr
        End Get
        Set(ByVal Value As String)
            ' Assigning even the same number reruns the orderer lookup.
            If Value <> mReservierungsNr Then mChangeGastRes = True
            mReservierungsNr = Value
            GetBestellerID()
        End Set
    End Property

    ''' <summary>
    ''' GastArt decides whether SaveGast assigns a room automatically.
    ''' </summary>
    Friend Property GastArt() As Gastarten
        Get
            Return mGastArt
        End Get
        Set(ByVal Value As Gastarten)
            If Value <> mGastArt Then mChangeGastRes = True
            mGastArt = Value
        End Set
    End Property

    ''' <summary>
    ''' Option fields, check-in, check-out and anchoring mark only the reservation row as changed;
    ''' they trigger no rebuild of nightly records by themselves.
    ''' </summary>
    Friend Property OptionsDatum() As Date
        Get
            Return mOptionsdatum
        End Get
        Set(ByVal Value As Date)
            If Value <> mOptionsdatum Then
                mChangeGastRes = True
            End If
            mOptionsdatum = Value
        End Set
    End Property

    Friend Property OptionGesetzt() As Boolean
        Get
            Return mOptionGesetzt
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mOptionGesetzt Then
                mChangeGastRes = True
            End If
            mOptionGesetzt = Value
        End Set
    End Property

    Friend Property OptionLoeschen() As Boolean
        Get
            Return mOptionLoeschen
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mOptionLoeschen Then
                mChangeGastRes = True
            End If
            mOptionLoeschen = Value
        End Set
    End Property

    ''' <summary>
    ''' A change here also changes how the next rebuild of nightly records and extras works: from
    ''' the working date instead of arrival.
    ''' </summary>
    Friend Property Checkin() As Boolean
        Get
            Return mCheckIn
        End Get
        Set(ByVal Value As Boolean)
            If (Value <> mCheckIn) Then
                mChangeGastRes = True
            End If
            mCheckIn = Value
        End Set
    End Property

    ''' <summary>
    ''' Once set, later Anreise and Abreise assignments are ignored.
    ''' </summary>
    Friend Property Checkout() As Boolean
        Get
            Return mCheckOut
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mCheckOut Then
                mChangeGastRes = True
            End If
            mCheckOut = Value
        End Set
    End Property

    Friend Property Verankert() As Boolean
        Get
            Return mVerankert
        End Get
        Set(ByVal Value As Boolean)
            If (Value <> mVerankert) Then
                mChangeGastRes = True
            End If
            mVerankert = Value
        End Set
    End Property


    Friend Property AnkunftZeit() As String
        Get
            Return mAnkunftzeit
        End Get
        Set(ByVal Value As String)
            If Value <> mAnkunftzeit Then mChangeGastRes = True
            mAnkunftzeit = Fl.TeststringLen(Value, 10)
        End Set
    End Property

    ''' <summary>
    ''' Ignored once checked in or out. A real change marks nightly records and extras for rebuild
    ''' and updates the birthday flag.
    ''' </summary>
    Friend Property Anreise() As Date
        Get
            Return mAnreise
        End Get
        Set(ByVal Value As Date)

            If (mCheckIn = False) And (mCheckOut = False) Then
                If Value <> mAnreise Then
                    mChangeGastBas = True
                    mChangeGastFix = True
                    mAnreise = Value
                    GeburtstagImAufenthalt()
                End If
                mAnreise = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Departure stays editable after check-in, so a checked-in stay can be extended or shortened;
    ''' only check-out locks it.
    ''' </summary>
    Friend Property Abreise() As Date
        Get
            Return mAbreise
        End Get
        Set(ByVal Value As Date)
            If mCheckOut = False Then
                If Value <> mAbreise Then
                    mChangeGastBas = True
                    mChangeGastFix = True
                    mAbreise = Value
                    GeburtstagImAufenthalt()
                End If
                mAbreise = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' These setters mark the nightly records; SaveGast then also writes the Guests row, because a
    ''' nightly change counts as a reservation change.
    ''' </summary>
    Friend Property AufWarteliste() As Boolean
        Get
            Return mAufWarteliste
        End Get
        Set(ByVal Value As Boolean)
            If (Value <> mAufWarteliste) Then
                mChangeGastBas = True
            End If
            mAufWarteliste = Value
        End Set
    End Property

    ''' <summary>
    ''' A room change does not reprice extras, since mChangeGastFix is not set.
    ''' </summary>
    Friend Property AktuellesZimmer() As String
        Get
            Return mAktuellesZimmer
        End Get
        Set(ByVal Value As String)
            If Value <> mAktuellesZimmer Then
                mChangeGastBas = True
            End If
            mAktuellesZimmer = Fl.TeststringLen(Value, 10)
        End Set
    End Property

    ''' <summary>
    ''' The category feeds price finding and room search, yet changing it rebuilds nightly records
    ''' only, not extras.
    ''' </summary>
    Friend Property AktuelleKategorie() As String
        Get
            Return mAktuelleKategorie
        End Get
        Set(ByVal Value As String)
            If Value <> mAktuelleKategorie Then
                mChangeGastBas = True
            End If
            mAktuelleKategorie = Fl.TeststringLen(Value, 20)
        End Set
    End Property
    ''' <summary>
    ''' The person count also enters per-person prices, but a change alone sets only the nightly
    ''' flag, so extras keep their totals until a fixed-extra field or a stay date changes.
    ''' </summary>
    Friend Property PersonenZahl() As Integer
        Get
            Return mPersonenZahl
        End Get
        Set(ByVal Value As Integer)
            If Value <> mPersonenZahl Then
                mChangeGastBas = True
            End If
            mPersonenZahl = Value
        End Set
    End Property

    Friend Property Kinder() As Integer
        Get
            Return mKinder
        End Get
        Set(ByVal Value As Integer)
            If Value <> mKinder Then
                mChangeGastBas = True
            End If
            mKinder = Value
        End Set
    End Property


    ''' <summary>
    ''' Saldo changes also mark the nightly records for rebuild.
    ''' </summary>
    Friend Property Saldo() As Decimal
        Get
            Return mSaldo
        End Get
        Set(ByVal Value As Decimal)
            If Value <> mSaldo Then
                mChangeGastBas = True
            End If
            mSaldo = Value
        End Set
    End Property

    ''' <summary>
    ''' The price list feeds price finding, yet a change marks only the reservation row; extras are
    ''' repriced only when a fixed-extra field or a stay date changes too.
    ''' </summary>
    Friend Property Preisliste() As String
        Get
            Return mPreisliste
        End Get
        Set(ByVal Value As String)
            If Value <> mPreisliste Then
                mChangeGastRes = True
            End If
            mPreisliste = Fl.TeststringLen(Value, 20)
        End Set
    End Property
    Friend Property ZahlStatus() As Zahlerstatus
        Get
            Return mZahlerStatus
        End Get
        Set(ByVal Value As Zahlerstatus)
            If Value <> mZahlerStatus Then
                mChangeGastRes = True
            End If
            mZahlerStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Not rebuilt on read; it holds what LoadGast read or what the last SaveGast built.
    ''' </summary>
    Friend ReadOnly Property InfoZeile() As String
        Get
            Return mInfozeile
        End Get
    End Property
    ''' <summary>
    ''' Any change to a fixed-extra slot marks all extras for a full rebuild and a new total on the
    ''' next save.
    ''' </summary>
    Friend Property FixArtikel1() As String
        Get
            Return mFixArtikel1
        End Get
        Set(ByVal Value As String)
            If Value <> mFixArtikel1 Then
                mChangeGastFix = True
            End If
            mFixArtikel1 = Fl.TeststringLen(Value, 10)
        End Set
    End Property
    Friend Property FixArtikel2() As String
        Get
            Return mFixArtikel2
        End Get
        Set(ByVal Value As String)
            If Value <> mFixArtikel2 Then
                mChangeGastFix = True
            End If
            mFixArtikel2 = Fl.TeststringLen(Value, 10)
        End Set
    End Property

    Friend Property FixArtikel3() As String
        Get
            Return mFixArtikel3
        End Get
        Set(ByVal Value As String)
            If Value <> mFixArtikel3 Then
                mChangeGastFix = True
            End If
            mFixArtikel3 = Fl.TeststringLen(Value, 10)
        End Set
    End Property
    Friend Property FixArtikel4() As String
        Get
            Return mFixArtikel4
        End Get
        Set(ByVal Value As String)
            If Value <> mFixArtikel4 Then
                mChangeGastFix = True
            End If
            mFixArtikel4 = Fl.TeststringLen(Value, 10)
        End Set
    End Property


    Friend Property FixAnzahl1() As Single
        Get
            Return mFixAnzahl1
        End Get
        Set(ByVal Value As Single)
            If Value <> mFixAnzahl1 Then
                mChangeGastFix = True
            End If
            mFixAnzahl1 = Value
        End Set
    End Property
    Friend Property FixAnzahl2() As Single
        Get
            Return mFixAnzahl2
        End Get
        Set(ByVal Value As Single)
            If Value <> mFixAnzahl2 Then
                mChangeGastFix = True
            End If
            mFixAnzahl2 = Value
        End Set
    End Property
    Friend Property FixAnzahl3() As Single
        Get
            Return mFixAnzahl3
        End Get
        Set(ByVal Value As Single)
            If Value <> mFixAnzahl3 Then
                mChangeGastFix = True
            End If
            mFixAnzahl3 = Value
        End Set
    End Property

    Friend Property FixAnzahl4() As Single
        Get
            Return mFixAnzahl4
        End Get
        Set(ByVal Value As Single)
            If Value <> mFixAnzahl4 Then
                mChangeGastFix = True
            End If
            mFixAnzahl4 = Value
        End Set
    End Property

    Friend Property FixEpreis1() As Decimal
        Get
            Return mFixEpreis1
        End Get
        Set(ByVal Value As Decimal)
            If Value <> mFixEpreis1 Then
                mChangeGastFix = True
            End If
            mFixEpreis1 = Value
        End Set
    End Property
    Friend Property FixEpreis2() As Decimal
        Get
            Return mFixEpreis2
        End Get
        Set(ByVal Value As Decimal)
            If Value <> mFixEpreis2 Then
                mChangeGastFix = True
            End If
            mFixEpreis2 = Value
        End Set
    End Property
    Friend Property FixEpreis3() As Decimal
        Get
            Return mFixEpreis3
        End Get
        Set(ByVal Value As Decimal)
            If Value <> mFixEpreis3 Then
                mChangeGastFix = True
            End If
            mFixEpreis3 = Value
        End Set
    End Property
    Friend Property FixEpreis4() As Decimal
        Get
            Return mFixEpreis4
        End Get
        Set(ByVal Value As Decimal)
            If Value <> mFixEpreis4 Then
                mChangeGastFix = True
            End If
            mFixEpreis4 = Value
        End Set
    End Property

    Friend Property FixAbwPr1() As Boolean
        Get
            Return mFixAbwPr1
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mFixAbwPr1 Then
                mChangeGastFix = True
            End If
            mFixAbwPr1 = Value
        End Set
    End Property
    Friend Property FixAbwPr2() As Boolean
        Get
            Return mFixAbwPr2
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mFixAbwPr2 Then
                mChangeGastFix = True
            End If
            mFixAbwPr2 = Value
        End Set
    End Property
    Friend Property FixAbwPr3() As Boolean
        Get
            Return mFixAbwPr3
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mFixAbwPr3 Then
                mChangeGastFix = True
            End If
            mFixAbwPr3 = Value
        End Set
    End Property
    Friend Property FixAbwPr4() As Boolean
        Get
            Return mFixAbwPr4
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mFixAbwPr4 Then
                mChangeGastFix = True
            End If
            mFixAbwPr4 = Value
        End Set
    End Property

    ''' <summary>
    ''' ChangeGastRes can be False while a nightly or extra change is pending, since SaveGast
    ''' combines the flags only when it runs.
    ''' </summary>
    Friend ReadOnly Property ChangeGastFix As Boolean
        Get
            Return mChangeGastFix
        End Get
    End Property
    Friend ReadOnly Property ChangeGastRes As Boolean
        Get
            Return mChangeGastRes
        End Get
    End Property

    Friend ReadOnly Property ChangeGastBas As Boolean
        Get
            Return mChangeGastBas
        End Get
    End Property

    ''' <summary>
    ''' Result of the last GeburtstagImAufenthalt run, triggered by a stay date change or a save.
    ''' </summary>
    Friend ReadOnly Property Geburtstag As Boolean
        Get
            Return mGeburtsTag
        End Get
    End Property

End Class
