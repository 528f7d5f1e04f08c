' Models one guest stay on top of the customer base class. It holds the reservation, room, arrival
' and departure dates, card, companion and vehicle data, and up to four fixed service articles,
' all loaded column by column from one Guests row chosen by GastID. Property setters compare each
' new value with the stored one and raise one of three change flags, for reservation data,
' per-night base records or fixed services. The private Trans routines read those flags. They
' rebuild the per-night Basis records and the per-day Fix records, pricing each article through
' clsPreisFindung and summing mGesamtpreis, which is written back to Guests. A separate routine
' fills and saves a billing account taken from Konten.
Imports System.Data.OleDb

Friend Class ClsGast
    Inherits ClsKunde

    ''' <summary>
    ''' These three collections are created empty by the parameterless constructor. LoadGast loads
    ''' them for the stored guest when mMitZusatz is True and the ID is positive. Built with
    ''' MitZusat False, they keep their default of Nothing.
    ''' </summary>
    Friend Basis As clsBasesResiGo
    Friend Fix As clsFixLeistungenResiGo
    Friend Konten As ClsKonten

    ''' <summary>
    ''' Zero stands for a guest with no stored row. Both ID constructors reject it, and the Basis
    ''' and Fix rebuilds run only while it is greater than zero.
    ''' </summary>
    Dim mGastID As Integer = 0
    ''' <summary>
    ''' Kept without its two-character prefix: LoadGast strips two characters from ReservNR, and
    ''' GetBestellerID prepends pp.CID again when querying. The two forms match only while pp.CID
    ''' has exactly two characters.
    ''' </summary>
    Dim mReservierungsNr As String = ""
    Dim mGastArt As Gastarten = Gastarten.Gast
    Dim mCID As String = pp.CID
    ''' <summary>
    ''' MinDatum marks a date as unset. GeburtstagImAufenthalt checks only dates greater than
    ''' MinDatum.
    ''' </summary>
    Dim mAnreise As Date = MinDatum
    Dim mAbreise As Date = MinDatum
    Dim mOptionGesetzt As Boolean = False
    Dim mOptionsdatum As Date = MinDatum
    Dim mOptionLoeschen As Boolean = False
    Dim mCheckIn As Boolean = False
    Dim mCheckOut As Boolean = False
    Dim mVerankert As Boolean = False
    Dim mAufWarteliste As Boolean = False
    Dim mAnkunftzeit As String = ""
    ''' <summary>
    ''' Room number without prefix. A leading "#" makes the Basis rebuild treat the stay as being on
    ''' the waiting list.
    ''' </summary>
    Dim mAktuellesZimmer As String = ""
    Dim mZahlerStatus As Zahlerstatus = Zahlerstatus.GastZahlt
    Dim mPersonenZahl As Integer = 1
    Dim mKinder As Integer = 0
    Dim mInfozeile As String = ""
    Dim mAdressZeile As String = ""
    Dim mAktuelleKategorie As String = ""
    Dim mPreisliste As String = ""
    Dim mSaldo As Decimal = 0D
    Dim mGeburtsTag As Boolean = False
    Dim mBestellerID As Integer = 0
    Dim mVermittler As String = ""
    ''' <summary>
    ''' Four parallel slots, each made of an article code, quantity, unit price and a flag for a
    ''' different price. TransFixInKlasse passes each slot with a non-empty article to
    ''' FixpreiseErmittelnUndEintragen and skips an empty one.
    ''' </summary>
    Dim mFixArtikel1 As String = ""
    Dim mFixArtikel2 As String = ""
    Dim mFixArtikel3 As String = ""
    Dim mFixArtikel4 As String = ""
    Dim mFixAnzahl1 As Single = 0
    Dim mFixAnzahl2 As Single = 0
    Dim mFixAnzahl3 As Single = 0
    Dim mFixAnzahl4 As Single = 0
    Dim mFixEpreis1 As Decimal = 0D
    Dim mFixEpreis2 As Decimal = 0D
    Dim mFixEpreis3 As Decimal = 0D
    Dim mFixEpreis4 As Decimal = 0D
    Dim mFixAbwPr1 As Boolean = False
    Dim mFixAbwPr2 As Boolean = False
    Dim mFixAbwPr3 As Boolean = False
    Dim mFixAbwPr4 As Boolean = False
    Friend GruppeFixleistungen As ClsGruppenFixleistungen
    ''' <summary>
    ''' Decides whether LoadGast also loads the Basis, Fix and Konten collections.
    ''' </summary>
    Dim mMitZusatz As Boolean = True
    ''' <summary>
    ''' Setters raise the Res flag for reservation data, the Bas flag for room, person and date
    ''' data, and the Fix flag for dates and article slots. LoadGast clears all three.
    ''' TransBasisInKlasse clears only Bas, and TransFixInKlasse clears only Fix; nothing in this
    ''' class clears Res apart from LoadGast.
    ''' </summary>
    Dim mChangeGastRes As Boolean = False
    Dim mChangeGastBas As Boolean = False
    Dim mChangeGastFix As Boolean = False
    ''' <summary>
    ''' Reset to zero and re-summed from the created fixed-service days each time TransFixInKlasse
    ''' runs.
    ''' </summary>
    Dim mGesamtpreis As Decimal = 0D
    Dim mSchnittpreis As Decimal = 0D
    Dim mRahmenfarbe As Integer = 0
    Dim mKartenTyp As String = ""
    Dim mKartenNr As String = ""
    Dim mAblaufMonat As String = ""
    Dim mAblaufJahr As String = ""
    Dim mNextLocation As String = ""

    Dim mBeglPersName As String = ""
    Dim mBeglPersVorName As String = ""
    Dim mBeglPersGebDat As Date = MinDatum
    Dim mBeglPersNation As String = ""
    Dim mMeldescheinNr As String = ""

    Dim mNullBelegNr As String = ""
    Dim mKfzKennzeichen As String = ""
    Dim mFahrzeugtyp As String = ""

    ''' <summary>
    ''' New, unsaved guest: mGastID stays 0, the three collections start empty, and no Guests row is
    ''' read here.
    ''' </summary>
    Friend Sub New()
        MyBase.New()

        Basis = New clsBasesResiGo()
        Fix = New clsFixLeistungenResiGo
        Konten = New ClsKonten
        mMitZusatz = True

    End Sub

    ''' <summary>
    ''' Loads a stored guest together with its Basis, Fix and Konten data. An ID of 0 throws. A
    ''' negative ID passes the check, but LoadGast then gives it empty collections.
    ''' </summary>
    Friend Sub New(ByVal GastID As Integer)

        MyBase.New()

        If GastID <> 0 Then
            mGastID = GastID
            mMitZusatz = True
            LoadGast()
        Else
            Throw New Exception("Gast ohne GastID.")
        End If

    End Sub

    ''' <summary>
    ''' Same as the single-argument constructor, but the caller decides whether the extra
    ''' collections are loaded. With False they stay Nothing, which TransKontoInKlasse tolerates but
    ''' the Basis and Fix rebuilds do not check.
    ''' </summary>
    Friend Sub New(ByVal GastID As Integer, ByVal MitZusat As Boolean)

        MyBase.New()

        If GastID <> 0 Then
            mMitZusatz = MitZusat
            mGastID = GastID
            LoadGast()
        Else
            Throw New Exception("Gast ohne GastID.")
        End If

    End Sub

    ''' <summary>
    ''' Fills every field from the Guests row and the room's category. It also resolves the booking
    ''' guest, optionally loads the collections and copies last-stay data from the customer master,
    ''' then clears the change flags.
    ''' </summary>
    Private Sub LoadGast()

        Dim PZeile, ZimmerID As String
        ' A Static local in an instance method belongs to this object. While a load is running, a
        ' nested call returns at once; the flag is set back to True at the end.
        Static EineDatei As Boolean = True
        Dim rs As OleDbDataReader
        Dim SQL, Spalte As String

        If Not EineDatei Then
            Exit Sub
        Else
            EineDatei = False
        End If

        ZimmerID = ""
        ' The position of each name here is the index used in the reads below, from 0 to 91.
        ' Inserting a column shifts every later index.
        Spalte = "GastID,ReservNR,GastArt,CID,AnkunftZeitNeu,Rooms_ID,Anreise,Abreise, " _
                     & "OptionGesetzt,Optionsdatum,OptionLoeschen,AufWarteliste,Verankert,CheckIn,CheckOut,Anrede,Titel,Vorname,Name1,Name2," _
                     & "Strasse,Nation,Land,Plz,Ort,Briefanrede,NationKurz,LandKurz, " _
                     & "Kurzname,Bemerkung,Telefon,Telefax,Mobile,eMail,URL,Status,VonFirma,GeburtsDatum,GeburtsDatumPartner," _
                     & "KundenArt,InfoZeile,ZahlerStatus,PersonenZahl,Kinder,Preisliste,Saldo,Geburtstag, " _
                     & "Fixartikel1,Fixartikel2,Fixartikel3,Fixartikel4," _
                     & "FixAnzahl1,FixAnzahl2,FixAnzahl3,FixAnzahl4,FixEpreis1,FixEpreis2,FixEpreis3,FixEpreis4," _
                     & "FixabwPr1,FixabwPr2,FixabwPr3,FixabwPr4,GesamtPreis,SchnittPreis,Rahmenfarbe,KartenTyp," _
                     & "KartenNr,AblaufMonat,AblaufJahr,NextLocation,MeldescheinNr,BeglPersName,BeglPersVorName," _
                     & "BeglPersGebDat,BeglPersNation, SteuerNr, VIPNr, VIPLogin, DebitorNr, PassNr," _
                     & "PassTyp,AusgestelltAm,AusgestelltVon,GeburtsOrt,GeburtsOrtPartner,Rabatt,UmsatzSteuerID,Vermittler,NullBeleg," _
                      & "kfzkennzeichen,Fahrzeugtyp "

        SQL = "SELECT " & Spalte & " FROM Guests " & "WHERE GastID = " & mGastID.ToString & ";"

        rs = pp.ConDB.ReaderRead(SQL)
        With pp.ConDB
            ' With no matching row, every field keeps its default and the method still goes on.
            ' ZimmerID then stays empty, so the category lookup is skipped.
            If rs.Read Then          ''''''wenn is, dann Datei geöffnet

                mGastID = .GetInt(0, rs)
                ' Drops the first two characters. Unlike the room and article columns below, there
                ' is no length test here, so the column must hold at least two characters.
                mReservierungsNr = .GetString(1, rs).Substring(2)
                ' The integer column is converted implicitly to the Gastarten enum; ZahlerStatus
                ' below is handled the same way.
                mGastArt = .GetInt(2, rs)
                mCID = .GetString(3, rs)
                mAnkunftzeit = .GetString(4, rs)
                ZimmerID = .GetString(5, rs)
                ' The prefix is stripped only when more than two characters remain after trimming.
                ' For example, "AB104" gives "104" and "AB" gives "". The substring comes from the
                ' untrimmed value, so trailing blanks are kept.
                If ZimmerID.Trim.Length > 2 Then
                    mAktuellesZimmer = ZimmerID.Substring(2)
                Else
                    mAktuellesZimmer = ""
                End If
                mAnreise = .GetDate(6, rs)
                mAbreise = .GetDate(7, rs)
                mOptionGesetzt = .GetBool(8, rs)
                mOptionsdatum = .GetDate(9, rs)
                mOptionLoeschen = .GetBool(10, rs)
                mAufWarteliste = .GetBool(11, rs)
                mVerankert = .GetBool(12, rs)
                mCheckIn = .GetBool(13, rs)
                mCheckOut = .GetBool(14, rs)
                ' Columns 15 to 39 fill properties inherited from ClsKunde, not fields of this
                ' class.
                Anrede = .GetString(15, rs)
                Titel = .GetString(16, rs)
                Vorname = .GetString(17, rs)
                Name1 = .GetString(18, rs)
                Name2 = .GetString(19, rs)
                Strasse = .GetString(20, rs)
                Nation = .GetString(21, rs)
                Land = .GetString(22, rs)
                PLZ = .GetString(23, rs)
                Ort = .GetString(24, rs)
                Briefanrede = .GetString(25, rs)
                NationKurz = .GetString(26, rs)
                LandKurz = .GetString(27, rs)

                Kurzname = .GetString(28, rs)
                Bemerkung = .GetString(29, rs)
                Telefon = .GetString(30, rs)
                TeleFax = .GetString(31, rs)
                Mobile = .GetString(32, rs)
                EMail = .GetString(33, rs)
                URL = .GetString(34, rs)
                Status = .GetString(35, rs)
                VonFirma = .GetString(36, rs)
                GeburtsDatum = .GetDate(37, rs)
                GeburtsDatumPartner = .GetDate(38, rs)
                KundenArt = .GetInt(39, rs)


                mInfozeile = .GetString(40, rs)
                mZahlerStatus = .GetInt(41, rs)
                mPersonenZahl = .GetInt(42, rs)
                mKinder = .GetInt(43, rs)
                mPreisliste = .GetString(44, rs)
                mSaldo = .GetDec(45, rs)
                mGeburtsTag = .GetBool(46, rs)

                ' Same two-character prefix rule as the room column, applied to each of the four
                ' article columns.
                PZeile = .GetString(47, rs)
                If PZeile.Trim.Length > 2 Then
                    mFixArtikel1 = PZeile.Substring(2)
                Else
                    mFixArtikel1 = ""
                End If

                PZeile = .GetString(48, rs)
                If PZeile.Trim.Length > 2 Then
                    mFixArtikel2 = PZeile.Substring(2)
                Else
                    mFixArtikel2 = ""
                End If

                PZeile = .GetString(49, rs)
                If PZeile.Trim.Length > 2 Then
                    mFixArtikel3 = PZeile.Substring(2)
                Else
                    mFixArtikel3 = ""
                End If

                PZeile = .GetString(50, rs)
                If PZeile.Trim.Length > 2 Then
                    mFixArtikel4 = PZeile.Substring(2)
                Else
                    mFixArtikel4 = ""
                End If

                mFixAnzahl1 = .GetSng(51, rs)
                mFixAnzahl2 = .GetSng(52, rs)
                mFixAnzahl3 = .GetSng(53, rs)
                mFixAnzahl4 = .GetSng(54, rs)

                mFixEpreis1 = .GetDec(55, rs)
                mFixEpreis2 = .GetDec(56, rs)
                mFixEpreis3 = .GetDec(57, rs)
                mFixEpreis4 = .GetDec(58, rs)

                mFixAbwPr1 = .GetBool(59, rs)
                mFixAbwPr2 = .GetBool(60, rs)
                mFixAbwPr3 = .GetBool(61, rs)
                mFixAbwPr4 = .GetBool(62, rs)

                mGesamtpreis = .GetDec(63, rs)
                mSchnittpreis = .GetDec(64, rs)

                mRahmenfarbe = .GetInt(65, rs)
                mKartenTyp = .GetString(66, rs)
                mKartenNr = .GetString(67, rs)
                mAblaufMonat = .GetString(68, rs)
                mAblaufJahr = .GetString(69, rs)
                mNextLocation = .GetString(70, rs)
                mMeldescheinNr = .GetString(71, rs)
                mBeglPersName = .GetString(72, rs)
                mBeglPersVorName = .GetString(73, rs)
                mBeglPersGebDat = .GetDate(74, rs)

                mBeglPersNation = .GetString(75, rs)


                SteuerNr = .GetString(76, rs)
                VIPNr = .GetInt(77, rs)
                VIPLogin = .GetString(78, rs)

                DebitorNr = .GetString(79, rs)
                PassNummer = .GetString(80, rs)
                PassTyp = .GetString(81, rs)
                AusgestelltAm = .GetDate(82, rs)
                AusgestelltVon = .GetString(83, rs)
                GeburtsOrt = .GetString(84, rs)
                GeburtsOrtPartner = .GetString(85, rs)
                Rabatt = .GetSng(86, rs)
                ' Columns 76 to 87 again go to inherited customer properties, including Rabatt,
                ' which later reduces fixed-service prices.
                UmsatzSteuerID = .GetString(87, rs)

                mVermittler = .GetString(88, rs)
                mNullBelegNr = .GetString(89, rs)
                mKfzKennzeichen = .GetString(90, rs)
                mFahrzeugtyp = .GetString(91, rs)
            End If
        End With

        ' Closed before the next query is run.
        pp.ConDB.ReaderClos(rs)

        ' Cleared first, so a guest without a room, or whose room is not found, ends with an empty
        ' category.
        mAktuelleKategorie = ""

        If ZimmerID <> "" Then
            ' Looks up the room with the full prefixed Rooms_ID read from Guests and strips two
            ' characters from the category again.
            SQL = pp.ConDB.ImplantSQL("SELECT Rooms.Categorys_ID FROM Rooms " _
                & "WHERE Rooms_ID = {$};", ZimmerID)
            PZeile = pp.ConDB.ExecuteSCString(SQL)
            ' A missing Rooms row comes back as Nothing and leaves the category empty.
            If PZeile IsNot Nothing Then
                If PZeile.Trim.Length > 2 Then mAktuelleKategorie = PZeile.Substring(2)
            End If
        End If

        ' Must come after mReservierungsNr is read, because the lookup filters on it.
        GetBestellerID()
        If mMitZusatz Then
            If mGastID > 0 Then
                Basis = New clsBasesResiGo(mGastID)
                Fix = New clsFixLeistungenResiGo(mGastID)
                Konten = New ClsKonten(mGastID)
            Else
                Basis = New clsBasesResiGo()
                Fix = New clsFixLeistungenResiGo()
                Konten = New ClsKonten()
            End If
        End If

        ' Copies last room, last departure and last average price from the master customer record
        ' found by Kurzname.
        If IstKundeInStamm Then
            Dim KDM As New ClsKunde(Kurzname)
            LetztesZimmer = KDM.LetztesZimmer
            LetzteAbreise = KDM.LetzteAbreise
            LetzterSchnittpreis = KDM.LetzterSchnittpreis
            KDM = Nothing
        End If

        ' Loading writes the backing fields directly, so no flag should stay set. Clearing them
        ' here makes a freshly loaded guest report no pending changes.
        mChangeGastRes = False
        mChangeGastBas = False
        mChangeGastFix = False

        EineDatei = True

    End Sub

    ''' <summary>
    ''' Builds a one-line search text in the order names, first name, salutation, title, postal
    ''' code, city, street. Each part for which Fl.IsLeerStr is false is trimmed and followed by a
    ''' blank. For example, Name1 "Alpha" and Ort "Beta" give "Alpha Beta " with the trailing blank.
    ''' </summary>
    Private Sub CreateInfozeile()

        Dim sb As New System.Text.StringBuilder(100)
        Dim Str, Str1 As String

        If Not Fl.IsLeerStr(Name1) Then sb.Append(Name1.Trim & " ")
        If Not Fl.IsLeerStr(Name2) Then sb.Append(Name2.Trim & " ")
        If Not Fl.IsLeerStr(Vorname) Then sb.Append(Vorname.Trim & " ")
        If Not Fl.IsLeerStr(Anrede) Then sb.Append(Anrede.Trim & " ")
        If Not Fl.IsLeerStr(Titel) Then sb.Append(Titel.Trim & " ")
        If Not Fl.IsLeerStr(PLZ) Then sb.Append(PLZ.Trim & " ")
        If Not Fl.IsLeerStr(Ort) Then sb.Append(Ort.Trim & " ")
        If Not Fl.IsLeerStr(Strasse) Then
            '''''''Leerzeichen statt CRLF - falls einzeilige Ausgabe benötigt wird
            Str = Strasse.Replace(Chr(13), " "c)
            ' A CR LF pair in a multi-line street thus becomes one blank, and a lone LF
            ' disappears.
            Str1 = Str.Replace(vbLf, "")
            sb.Append(Str1.Trim & " ")
        End If

        mInfozeile = sb.ToString
        ' The text is trimmed only when it is cut at 100 characters; a shorter line keeps its
        ' final blank.
        If mInfozeile.Length > 100 Then mInfozeile = mInfozeile.Substring(0, 100).Trim

        sb = Nothing

    End Sub

    ''' <summary>
    ''' Same construction as CreateInfozeile, but in postal order (salutation, title, first name,
    ''' names, street, postal code, city) and cut at 254 characters.
    ''' </summary>
    Private Sub MachAdressZeile()

        Dim sb As New System.Text.StringBuilder(100)
        Dim Str, Str1 As String

        If Not Fl.IsLeerStr(Anrede) Then sb.Append(Anrede.Trim & " ")
        If Not Fl.IsLeerStr(Titel) Then sb.Append(Titel.Trim & " ")
        If Not Fl.IsLeerStr(Vorname) Then sb.Append(Vorname.Trim & " ")
        If Not Fl.IsLeerStr(Name1) Then sb.Append(Name1.Trim & " ")
        If Not Fl.IsLeerStr(Name2) Then sb.Append(Name2.Trim & " ")
        If Not Fl.IsLeerStr(Strasse) Then
            '''''''Leerzeichen statt CRLF - falls einzeilige Ausgabe benötigt wird
            Str = Strasse.Replace(Chr(13), " "c)
            Str1 = Str.Replace(vbLf, "")
            sb.Append(Str1.Trim & " ")
        End If
        If Not Fl.IsLeerStr(PLZ) Then sb.Append(PLZ.Trim & " ")
        If Not Fl.IsLeerStr(Ort) Then sb.Append(Ort.Trim & " ")

        mAdressZeile = sb.ToString
        If mAdressZeile.Length > 254 Then mAdressZeile = mAdressZeile.Substring(0, 254).Trim

        sb = Nothing

    End Sub

    ''' <summary>
    ''' Prepends pp.CID to the room number and returns True only when Rooms gives back exactly that
    ''' ID. A missing row compares as an empty string and yields False.
    ''' </summary>
    Private Function ISZimmerVorhanden(ByVal z As String) As Boolean

        Dim SQL, Spalte As String

        Spalte = pp.CID & z
        SQL = pp.ConDB.ImplantSQL("SELECT Rooms_ID FROM Rooms WHERE Rooms_ID={$};", Spalte)
        Dim strg As String = pp.ConDB.ExecuteSCString(SQL)

        If strg = Spalte Then ISZimmerVorhanden = True Else ISZimmerVorhanden = False

    End Function

    ''' <summary>
    ''' Chooses the account to fill: the first one in Konten whose Berechnet is False, or a new
    ''' ClsKonto when Konten is Nothing, is empty or has only billed accounts. It then copies
    ''' address and tax data and saves the account.
    ''' </summary>
    Private Sub TransKontoInKlasse()

        Dim KtoBerechnet As Boolean
        Dim Ktoelem As ClsKonto = Nothing

        If Not IsNothing(Konten) Then
            If Konten.Count > 0 Then

                KtoBerechnet = False

                ' The loop variable is Ktoelem itself, so after Exit For it still holds the open
                ' account. If the loop ends without a hit, it holds the last billed account, which
                ' is why it is replaced below.
                For Each Ktoelem In Konten
                    If Ktoelem.Berechnet = False Then
                        KtoBerechnet = True
                        Exit For
                    End If
                Next

                If KtoBerechnet = False Then
                    Ktoelem = New ClsKonto
                End If
            Else
                Ktoelem = New ClsKonto
            End If
        Else
            Ktoelem = New ClsKonto
        End If

        ' The address comes from the company customer named by VonFirma only when the bill goes to
        ' the company and VonFirma is not empty; otherwise it comes from the guest's own data.
        If RechnungAnFirma And VonFirma <> "" Then
            Ktoelem.GastID = mGastID
            Ktoelem.KontenTyp = KontoTypen.Gast
            ' BillType 1 is used only when pp.DoppelterNummernKreis is set and the guest's
            ' KundenArt is Firma. Every other case uses 0.
            If pp.DoppelterNummernKreis Then
                If KundenArt = eKundenArt.Firma Then
                    Ktoelem.BillType = 1
                Else
                    Ktoelem.BillType = 0
                End If
            Else
                Ktoelem.BillType = 0
            End If
            Dim FirmaK As New ClsKunde(VonFirma)
            If Not FirmaK Is Nothing Then
                With FirmaK
                    Ktoelem.Anrede = .Anrede
                    Ktoelem.Titel = .Titel
                    Ktoelem.Vorname = .Vorname
                    Ktoelem.Name1 = .Name1
                    Ktoelem.Name2 = .Name2
                    Ktoelem.Strasse = .Strasse
                    Ktoelem.Nation = .Nation
                    Ktoelem.Land = .Land
                    Ktoelem.PLZ = .PLZ
                    Ktoelem.Ort = .Ort
                    Ktoelem.NationKurz = .NationKurz
                    Ktoelem.LandKurz = .LandKurz
                    Ktoelem.UmsatzsteuerID = .UmsatzSteuerID
                    Ktoelem.SteuerNr = .SteuerNr
                End With
            Else
                With Ktoelem
                    .Anrede = Anrede
                    .Titel = Titel
                    .Vorname = Vorname
                    .Name1 = Name1
                    .Name2 = Name2
                    .Strasse = Strasse
                    .Nation = Nation
                    .Land = Land
                    .PLZ = PLZ
                    .Ort = Ort
                    .NationKurz = NationKurz
                    .LandKurz = LandKurz
                    .SteuerNr = SteuerNr
                    .UmsatzsteuerID = UmsatzSteuerID
                End With

            End If
            Ktoelem.SaveKonto(False)
            FirmaK = Nothing

        Else

            ' This branch sets no BillType, so a reused account keeps the value it already had.
            Ktoelem.GastID = mGastID

            Ktoelem.Anrede = Anrede
            Ktoelem.Titel = Titel
            Ktoelem.Vorname = Vorname
            Ktoelem.Name1 = Name1
            Ktoelem.Name2 = Name2
            Ktoelem.Strasse = Strasse
            Ktoelem.Nation = Nation
            Ktoelem.Land = Land
            Ktoelem.PLZ = PLZ
            Ktoelem.Ort = Ort
            Ktoelem.KontenTyp = KontoTypen.Gast
            Ktoelem.NationKurz = NationKurz
            Ktoelem.LandKurz = LandKurz
            Ktoelem.SteuerNr = SteuerNr
            Ktoelem.UmsatzsteuerID = UmsatzSteuerID
            Ktoelem.SaveKonto(False)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds one Basis record per night when the Bas flag is set and the guest is stored. For a
    ''' checked-in guest only nights from pp.Arbeitsdatum on are replaced, so past nights stay as
    ''' recorded; otherwise every record is deleted and the whole stay is rebuilt.
    ''' </summary>
    Private Sub TransBasisInKlasse()

        Dim x As Double
        Dim BasisK As ClsBaseResiGo

        If mChangeGastBas AndAlso mGastID > 0 Then

            If mCheckIn Then

                Basis.DeleteAbDate(GastID, pp.Arbeitsdatum)
                Basis = New clsBasesResiGo

                ' Counts in OLE automation date days, one step per night, ending the night before
                ' departure. For example, arrival on the 10th and departure on the 13th gives the
                ' 10th, 11th and 12th. When departure is not after the start date, the loop never
                ' runs and only the deletion takes effect.
                For x = pp.Arbeitsdatum.ToOADate To mAbreise.ToOADate - 1
                    BasisK = New ClsBaseResiGo()

                    With BasisK

                        .CheckInStatus = False
                        .CheckOutStatus = False
                        ' Equality on OA dates assumes the stored dates carry no time of day. The
                        ' check-in mark lands only on the arrival night, so a checked-in guest
                        ' rebuilt from a later working date gets no record with CheckInStatus.
                        If Date.FromOADate(x) = Anreise Then .CheckInStatus = True

                        ' The last night, the day before departure, carries CheckOutStatus. For a
                        ' single-night stay, both marks fall on the same record.
                        If Date.FromOADate(x) = DateAdd(DateInterval.Day, -1, mAbreise) Then
                            .CheckOutStatus = True
                        End If

                        .GastID = mGastID
                        .Datum = Date.FromOADate(x)
                        .ZimmerNr = mAktuellesZimmer

                        ' The field is written directly, so no flag is raised. A room number of
                        ' one character leaves the waiting-list flag unchanged.
                        If mAktuellesZimmer.Length > 1 Then
                            If mAktuellesZimmer.Substring(0, 1) = "#" Then mAufWarteliste = True Else mAufWarteliste = False
                        End If

                        .AnzPers = mPersonenZahl
                        .Wartezimmer = mAufWarteliste

                    End With
                    Basis.Add(BasisK)

                Next
                Basis.SaveAll()

                ' Runs only in the checked-in branch, after the new nights are saved.
                Basis.UmzugsPfeileSetzen(GastID)

            Else

                Basis.DeleteAll(mGastID)
                Basis = New clsBasesResiGo

                For x = mAnreise.ToOADate To mAbreise.ToOADate - 1

                    BasisK = New ClsBaseResiGo()

                    With BasisK

                        .CheckInStatus = False
                        .CheckOutStatus = False
                        If Date.FromOADate(x) = Anreise Then .CheckInStatus = True

                        If Date.FromOADate(x) = DateAdd(DateInterval.Day, -1, mAbreise) Then
                            .CheckOutStatus = True
                        End If

                        .GastID = mGastID
                        .Datum = Date.FromOADate(x)
                        .ZimmerNr = mAktuellesZimmer

                        If mAktuellesZimmer.Length > 1 Then
                            If mAktuellesZimmer.Substring(0, 1) = "#" Then mAufWarteliste = True Else mAufWarteliste = False
                        End If

                        .AnzPers = mPersonenZahl
                        .Wartezimmer = mAufWarteliste

                    End With
                    Basis.Add(BasisK)

                Next

                Basis.SaveAll()


            End If

            ' Cleared only after SaveAll, so a failure before that point leaves the flag set.
            mChangeGastBas = False

        End If

    End Sub

    ''' <summary>
    ''' When the Fix flag is set, the routine rebuilds the per-day fixed-service records for each
    ''' filled article slot and recomputes mGesamtpreis from them, then writes the total back to
    ''' Guests. For a checked-in guest, only days from pp.Arbeitsdatum on are deleted and priced
    ''' again, so the stored total then covers only those remaining days.
    ''' </summary>
    Private Sub TransFixInKlasse()

        Dim SQLS As String
        If mChangeGastFix AndAlso mGastID > 0 Then

            mGesamtpreis = 0D

            If mCheckIn Then

                Fix.DeleteAbDatum(mGastID, pp.Arbeitsdatum)
                Fix = New clsFixLeistungenResiGo

                ' The trailing True makes the price lookup start at pp.Arbeitsdatum instead of the
                ' arrival date.
                If mFixArtikel1 <> "" Then FixpreiseErmittelnUndEintragen(mFixArtikel1, mFixAnzahl1, mFixAbwPr1, mFixEpreis1, True)

                If mFixArtikel2 <> "" Then FixpreiseErmittelnUndEintragen(mFixArtikel2, mFixAnzahl2, mFixAbwPr2, mFixEpreis2, True)

                If mFixArtikel3 <> "" Then FixpreiseErmittelnUndEintragen(mFixArtikel3, mFixAnzahl3, mFixAbwPr3, mFixEpreis3, True)

                If mFixArtikel4 <> "" Then FixpreiseErmittelnUndEintragen(mFixArtikel4, mFixAnzahl4, mFixAbwPr4, mFixEpreis4, True)

                Fix.SaveAll()

            Else
                Fix.DeleteAll(mGastID)
                Fix = New clsFixLeistungenResiGo

                If mFixArtikel1 <> "" Then FixpreiseErmittelnUndEintragen(mFixArtikel1, mFixAnzahl1, mFixAbwPr1, mFixEpreis1)

                If mFixArtikel2 <> "" Then FixpreiseErmittelnUndEintragen(mFixArtikel2, mFixAnzahl2, mFixAbwPr2, mFixEpreis2)

                If mFixArtikel3 <> "" Then FixpreiseErmittelnUndEintragen(mFixArtikel3, mFixAnzahl3, mFixAbwPr3, mFixEpreis3)

                If mFixArtikel4 <> "" Then FixpreiseErmittelnUndEintragen(mFixArtikel4, mFixAnzahl4, mFixAbwPr4, mFixEpreis4)

                Fix.SaveAll()

            End If

            ' Cleared before the UPDATE, so the flag is already off even if the write fails.
            mChangeGastFix = False

            SQLS = pp.ConDB.ImplantSQL("UPDATE Guests " _
                                       & "SET Gesamtpreis={€} " _
                                       & "Where GastID={#};", mGesamtpreis, mGastID)

            pp.ConDB.ExecuteNQ(SQLS)

        End If

    End Sub

    ''' <summary>
    ''' Prices one article for every day returned by clsPreisFindung between the start date and
    ''' departure and adds a Fix record per day, while adding each day's amount to mGesamtpreis.
    ''' Nothing is added when Status is not 0. Arrangements contained in the article are then priced
    ''' through FixpreiseErmittelnArrangement.
    ''' </summary>
    Private Sub FixpreiseErmittelnUndEintragen(ByVal Artikel As String, ByVal Anzahl As Single, ByVal AbwPreis As Boolean, ByVal fixpreis As Decimal, Optional ByVal AbHeute As Boolean = False)
        Dim Element As ClsEinzelTagespreis
        Dim ArbDat As Date
        If AbHeute Then ArbDat = pp.Arbeitsdatum Else ArbDat = mAnreise
        Dim Preisfindung As New clsPreisFindung(ArbDat, mAbreise, Artikel, mPreisliste, mAktuelleKategorie, mPersonenZahl)
        With Preisfindung

            If .Status = 0 Then

                With .Tagesarry

                    ' An empty day list gives an upper bound of -1, so the loop does not run.
                    Dim Tagezahl As Integer = Preisfindung.Tagesarry.Count - 1

                    For j As Integer = 0 To Tagezahl

                        Element = Preisfindung.Tagesarry.Item(j)
                        Dim FixLeistung As New clsFixLeistungResiGo
                        With FixLeistung
                            .GastID = mGastID
                            .Artikel = Artikel
                            .Anzahl = Anzahl
                            .AbweichenderPreis = AbwPreis
                            .Datum = Element.Datum
                            ' Price choice: without AbwPreis the day's own price is used. With
                            ' AbwPreis, each day gets fixpreis unless the article books once. In
                            ' that case a Verlaengerung day still gets fixpreis, the first day
                            ' gets the whole amount and the other days get 0.
                            If AbwPreis Then
                                If Element.EinmalBuchen Then
                                    If Element.Verlaengerung Then
                                        .EPreis = fixpreis
                                    ElseIf j = 0 Then
                                        Dim Gesamtbetrag As Decimal = 0D
                                        If Preisfindung.FixTage > 0 Then
                                            ' Example: fixpreis 20 with FixTage 3 puts 60 on the
                                            ' first day before Fl.CommercialRound, with 0 on the
                                            ' following days. When FixTage is 0, the count of days
                                            ' in the list is used instead.
                                            Gesamtbetrag = fixpreis * Preisfindung.FixTage
                                            .EPreis = Fl.CommercialRound(Gesamtbetrag, 1)
                                        Else
                                            Gesamtbetrag = fixpreis * Preisfindung.Tagesarry.Count
                                            .EPreis = Fl.CommercialRound(Gesamtbetrag, 1)
                                        End If
                                    Else
                                        .EPreis = 0D
                                    End If
                                Else
                                    .EPreis = fixpreis
                                End If
                            Else
                                .EPreis = Element.Epreis
                            End If
                            .Preisliste = Element.Preisliste
                            .EventText = Element.Ereignis
                            ' An empty day label falls back to the main group name of the lookup.
                            If Element.Bezeichnung = "" Then .Bezeichnung = Preisfindung.Hauptgruppe Else .Bezeichnung = Element.Bezeichnung
                            .Pauschale = Element.Pauschale
                            .Verlaengerung = Element.Verlaengerung
                            .Hauptgruppe = Preisfindung.Hauptgruppe
                            .HauptgruppenArt = Preisfindung.HauptgruppenArt
                            .MwstKey = Preisfindung.MwstKey
                            .MwstKeyZusatz = Preisfindung.MwstKeyZusatz

                            'Rabatt:
                            If Rabatt > 0 And Preisfindung.RabattErlaubt Then
                                .RabattProzent = Rabatt
                                .BasisPreis = .EPreis
                                Dim Rabattsumme As Decimal = Fl.CommercialRound(CDec(.EPreis * Rabatt) / 100, 2)
                                .EPreis = .EPreis - Rabattsumme
                                .RabattBetrag = Rabattsumme
                            Else
                                .RabattProzent = 0
                                .BasisPreis = .EPreis
                                .RabattBetrag = 0D
                            End If

                            ' Per-person articles multiply by the person count. Example: 72 ×
                            ' quantity 1 × 2 persons adds 144 to mGesamtpreis.
                            If Preisfindung.ProPerson Then
                                mGesamtpreis += Fl.CommercialRound(.EPreis * .Anzahl * mPersonenZahl, 2)
                            Else
                                mGesamtpreis += Fl.CommercialRound(.EPreis * .Anzahl, 2)
                            End If

                        End With
                        Fix.Add(FixLeistung)

                    Next

                End With

                ' Only arrangement entries of Typ 1 are priced, each with the same start rule
                ' (AbHeute) as the parent article.
                If .Status = 0 AndAlso .IsArrangementEnthalten Then
                    Dim CLSArr As New clsArrangements(Artikel)
                    For Each art As clsArrangement In CLSArr
                        If art.Typ = 1 Then FixpreiseErmittelnArrangement(art.ZusatzArtikel, art.Anzahl, art.EPreis, art.AbwBezeichnung, AbHeute)
                    Next
                End If

            End If

        End With

    End Sub

    ''' <summary>
    ''' Prices one article contained in an arrangement, day by day, in the same way as the main
    ''' routine but without the once-per-stay case. A fixpreis of 0 means the day's own price, and
    ''' any other value applies to every day and marks it as a different price. This routine does
    ''' not look into further arrangements.
    ''' </summary>
    Private Sub FixpreiseErmittelnArrangement(ByVal Artikel As String, ByVal Anzahl As Single, ByVal fixpreis As Decimal, ByVal Bezeichnung As String, Optional ByVal AbHeute As Boolean = False)
        Dim Element As ClsEinzelTagespreis
        Dim ArbDat As Date
        If AbHeute Then ArbDat = pp.Arbeitsdatum Else ArbDat = mAnreise
        Dim Preisfindung As New clsPreisFindung(ArbDat, mAbreise, Artikel, mPreisliste, mAktuelleKategorie, mPersonenZahl)
        With Preisfindung

            If .Status = 0 Then
                With .Tagesarry

                    Dim Tagezahl As Integer = Preisfindung.Tagesarry.Count - 1

                    For j As Integer = 0 To Tagezahl

                        Element = DirectCast(Preisfindung.Tagesarry.Item(j), ClsEinzelTagespreis)
                        Dim FixLeistung As New clsFixLeistungResiGo
                        With FixLeistung
                            .GastID = mGastID
                            .Artikel = Artikel
                            .Anzahl = Anzahl
                            .Datum = Element.Datum
                            If fixpreis = 0D Then
                                .EPreis = Element.Epreis
                                .AbweichenderPreis = False
                            Else
                                .EPreis = fixpreis
                                .AbweichenderPreis = True
                            End If
                            .Preisliste = Element.Preisliste
                            .EventText = Element.Ereignis
                            ' Label precedence: the arrangement's own label first, then the day's
                            ' label, then the main group name.
                            If Bezeichnung = "" Then
                                If Element.Bezeichnung = "" Then
                                    .Bezeichnung = Preisfindung.Hauptgruppe
                                Else
                                    .Bezeichnung = Element.Bezeichnung
                                End If
                            Else
                                .Bezeichnung = Bezeichnung
                            End If
                            .Pauschale = Element.Pauschale
                            .Verlaengerung = Element.Verlaengerung
                            .Hauptgruppe = Preisfindung.Hauptgruppe
                            .HauptgruppenArt = Preisfindung.HauptgruppenArt
                            .MwstKey = Preisfindung.MwstKey
                            .MwstKeyZusatz = Preisfindung.MwstKeyZusatz

                            'Rabatt:
                            If Rabatt > 0 And Preisfindung.RabattErlaubt Then
                                .RabattProzent = Rabatt
                                .BasisPreis = .EPreis
                                Dim Rabattsumme As Decimal = Fl.CommercialRound(CDec(.EPreis * Rabatt) / 100, 2)
                                .EPreis = .EPreis - Rabattsumme
                                .RabattBetrag = Rabattsumme
                            Else
                                .RabattProzent = 0
                                .BasisPreis = .EPreis
                                .RabattBetrag = 0D
                            End If

                            If Preisfindung.ProPerson Then
                                mGesamtpreis += Fl.CommercialRound(.EPreis * .Anzahl * mPersonenZahl, 2)
                            Else
                                mGesamtpreis += Fl.CommercialRound(.EPreis * .Anzahl, 2)
                            End If

                        End With
                        Fix.Add(FixLeistung)
                    Next

                End With
            End If

        End With

    End Sub

    ''' <summary>
    ''' Tries four lookups in order and keeps the first non-empty result: free by category, by
    ''' person count, by dates with person count, and finally a waiting room by category.
    ''' NurDurchgehendFrei is set before any lookup. Reaching the last step sets mAufWarteliste
    ''' directly, without raising the Bas flag, even if that lookup also returns an empty string.
    ''' </summary>
    Private Function GetZimmer() As String

        Dim Puffer As String
        With New ClsAutoZimmer
            .NurDurchgehendFrei = True
            Puffer = .GetAutozimmer(mAktuelleKategorie, mAnreise, mAbreise, 0)
            If Puffer.Length = 0 Then
                Puffer = .GetAutozimmer(mPersonenZahl, mAnreise, mAbreise, 0)
            End If
            If Puffer.Length = 0 Then
                Puffer = .GetAutozimmer(mAnreise, mAbreise, 0, mPersonenZahl)

            End If
            If Puffer.Length = 0 Then
                Puffer = .GetAutoWartezimmer(mAktuelleKategorie, mAnreise, mAbreise)
                mAufWarteliste = True
            End If
            Return Puffer
        End With

    End Function

    ''' <summary>
    ''' Sets mGeburtsTag when the birthday's month and day fall within the stay, inclusive at both
    ''' ends. When all three dates are set, the flag is only raised here and never lowered. It is
    ''' set False only when one of the dates is unset.
    ''' </summary>
    Private Sub GeburtstagImAufenthalt()

        Dim TempDatum, LDatum As Date

        If mAnreise > MinDatum And mAbreise > MinDatum And GeburtsDatum > MinDatum Then

            ' Moving every date into 1900 compares month and day only. Because 1900 is not a leap
            ' year, DateSerial turns 29 February into 1 March.
            TempDatum = DateSerial(1900, mAnreise.Month, mAnreise.Day)
            LDatum = DateSerial(1900, mAbreise.Month, mAbreise.Day)
            ' A stay crossing the year end, for example 28 Dec to 3 Jan, has an arrival day later
            ' than its departure day. After the swap, TempDatum is 3 Jan and LDatum is 28 Dec.
            Dim Jahreswechsel As Boolean = (TempDatum > LDatum)

            If TempDatum > LDatum Then
                Dim TempDatum1 As Date = TempDatum
                TempDatum = LDatum
                LDatum = TempDatum1
            End If

            Dim TempDatum2 As Date = DateSerial(1900, GeburtsDatum.Month, GeburtsDatum.Day)

            ' With a year change, a birthday matches when it falls on or before 3 Jan or on or
            ' after 28 Dec, so 1 Jan matches and 15 Jun does not. Without one, the birthday must
            ' lie between the two days.
            If (Not Jahreswechsel And TempDatum2 >= TempDatum And TempDatum2 <= LDatum) Or (Jahreswechsel And (TempDatum2 <= TempDatum Or TempDatum2 >= LDatum)) Then
                mGeburtsTag = True
            End If
        Else
            mGeburtsTag = False
        End If

    End Sub

    ''' <summary>
    ''' Returns the guest ID, so a list showing these objects displays IDs.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return mGastID.ToString
    End Function

    ''' <summary>
    ''' Finds the active booking record (GastArt Buchung) that shares this guest's reservation
    ''' number, with pp.CID prepended. The result comes from ExecuteSCInt, and mBestellerID is reset
    ''' to 0 first.
    ''' </summary>
    Private Sub GetBestellerID()
        mBestellerID = 0

        '---------------------------------------------------------------'

        Dim SQL As String = pp.ConDB.ImplantSQL("SELECT GastID FROM Guests " _
                                          & "WHERE ReservNr={$} AND GastArt={#} AND GInaktiv={!};", _
                                          pp.CID & mReservierungsNr, Gastarten.Buchung, False)

        mBestellerID = pp.ConDB.ExecuteSCInt(SQL)

        '---------------------------------------------------------------'

    End Sub

#Region "Properties"

    ''' <summary>
    ''' This and the following properties up to BeglPersNation raise no change flag, so changing
    ''' them alone leaves ChangeGastRes False.
    ''' </summary>
    Friend Property Fahrzeugtyp() As String
        Get
            Return mFahrzeugtyp
        End Get
        Set(ByVal value As String)
            mFahrzeugtyp = Fl.TeststringLen(value, 50)
        End Set
    End Property


    Friend Property KFZKennzeichen() As String
        Get
            Return mKfzKennzeichen
        End Get
        Set(ByVal value As String)
            mKfzKennzeichen = Fl.TeststringLen(value, 50)
        End Set
    End Property

    Friend Property NullBelegNr() As String
        Get
            Return mNullBelegNr
        End Get
        Set(ByVal value As String)
            mNullBelegNr = Fl.TeststringLen(value, 8)
        End Set
    End Property

    Friend Property Vermittler() As String
        Get
            Return mVermittler
        End Get
        Set(ByVal value As String)
            mVermittler = Fl.TeststringLen(value, 16)
        End Set
    End Property

    Friend Property MeldescheinNr() As String
        Get
            Return mMeldescheinNr
        End Get
        Set(ByVal value As String)
            mMeldescheinNr = Fl.TeststringLen(value, 8)
        End Set
    End Property

    Friend Property NextLocation() As String
        Get
            Return mNextLocation
        End Get
        Set(ByVal value As String)
            mNextLocation = Fl.TeststringLen(value, 255)
        End Set
    End Property


    Friend Property BeglPersName() As String
        Get
            Return mBeglPersName
        End Get
        Set(ByVal value As String)
            mBeglPersName = Fl.TeststringLen(value, 50)
        End Set
    End Property


    Friend Property BeglPersVorName() As String
        Get
            Return mBeglPersVorName
        End Get
        Set(ByVal value As String)
            mBeglPersVorName = Fl.TeststringLen(value, 50)
        End Set
    End Property


    Friend Property BeglPersGebDat() As Date
        Get
            Return mBeglPersGebDat
        End Get
        Set(ByVal Value As Date)
            mBeglPersGebDat = Value
        End Set
    End Property


    Friend Property BeglPersNation() As String
        Get
            Return mBeglPersNation
        End Get
        Set(ByVal value As String)
            mBeglPersNation = Fl.TeststringLen(value, 50)
        End Set
    End Property

    ''' <summary>
    ''' The comparison uses the raw value before Fl.TeststringLen, so a value that differs only in
    ''' what that call alters still raises the flag.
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

    Friend Property Rahmenfarbe() As Integer
        Get
            Return mRahmenfarbe
        End Get
        Set(ByVal Value As Integer)
            ' -1 is stored as 0.
            If Value = -1 Then mRahmenfarbe = 0 Else mRahmenfarbe = Value
        End Set
    End Property

    Friend Property Schnittpreis() As Decimal
        Get
            Return mSchnittpreis
        End Get
        Set(ByVal Value As Decimal)
            mSchnittpreis = Value
        End Set
    End Property

    Friend Property Gesamtpreis() As Decimal
        Get
            Return mGesamtpreis
        End Get
        Set(ByVal Value As Decimal)
            mGesamtpreis = Value
        End Set
    End Property

    Friend ReadOnly Property BestellerID() As Integer
        Get
            Return mBestellerID
        End Get
    End Property

    Friend ReadOnly Property AdressZeile() As String
        Get
            ' Rebuilt on every read, so the line always reflects the current name and address
            ' fields.
            Call MachAdressZeile()
            Return mAdressZeile
        End Get
    End Property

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
            ' Value is stored without Fl.TeststringLen. Every assignment, even of the same number,
            ' runs the booking-guest query again.
            If Value <> mReservierungsNr Then mChangeGastRes = True
            mReservierungsNr = Value
            Call GetBestellerID()
        End Set
    End Property

    Friend Property GastArt() As Gastarten
        Get
            Return mGastArt
        End Get
        Set(ByVal Value As Gastarten)
            If Value <> mGastArt Then mChangeGastRes = True
            mGastArt = Value
        End Set
    End Property

    Friend Property OptionsDatum() As Date
        Get
            Return mOptionsdatum
        End Get
        Set(ByVal Value As Date)
            If Value <> mOptionsdatum Then mChangeGastRes = True
            mOptionsdatum = Value
        End Set
    End Property

    Friend Property OptionGesetzt() As Boolean
        Get
            Return mOptionGesetzt
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mOptionGesetzt Then mChangeGastRes = True
            mOptionGesetzt = Value
        End Set
    End Property

    Friend Property OptionLoeschen() As Boolean
        Get
            Return mOptionLoeschen
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mOptionLoeschen Then mChangeGastRes = True
            mOptionLoeschen = Value
        End Set
    End Property

    Friend Property Checkin() As Boolean
        Get
            Return mCheckIn
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mCheckIn Then mChangeGastRes = True
            mCheckIn = Value
        End Set
    End Property

    Friend Property Checkout() As Boolean
        Get
            Return mCheckOut
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mCheckOut Then mChangeGastRes = True
            mCheckOut = Value
        End Set
    End Property

    Friend Property Verankert() As Boolean
        Get
            Return mVerankert
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mVerankert Then mChangeGastRes = True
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

    Friend Property Anreise() As Date
        Get
            Return mAnreise
        End Get
        Set(ByVal Value As Date)
            ' Ignored once the guest is checked in or out. A real change raises both the Bas and
            ' Fix flags and re-evaluates the birthday flag with the new arrival date.
            If Not mCheckIn And Not mCheckOut Then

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

    Friend Property Abreise() As Date
        Get
            Return mAbreise
        End Get
        Set(ByVal La As Date)
            ' Blocked only by check-out, so a checked-in guest's departure can still move. The
            ' next rebuild then replaces the nights from pp.Arbeitsdatum on.
            If Not mCheckOut Then

                If La <> mAbreise Then
                    mChangeGastBas = True
                    mChangeGastFix = True
                    mAbreise = La
                    GeburtstagImAufenthalt()
                End If
                mAbreise = La
            End If
        End Set
    End Property

    Friend Property AufWarteliste() As Boolean
        Get
            Return mAufWarteliste
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mAufWarteliste Then mChangeGastBas = True
            mAufWarteliste = Value
        End Set
    End Property

    Friend Property AktuellesZimmer() As String
        Get
            Return mAktuellesZimmer
        End Get
        Set(ByVal value As String)
            ' Compared before Fl.TeststringLen, like the other length-checked setters.
            If value <> mAktuellesZimmer Then mChangeGastBas = True
            mAktuellesZimmer = Fl.TeststringLen(value, 10)
        End Set
    End Property

    Friend Property AktuelleKategorie() As String
        Get
            Return mAktuelleKategorie
        End Get
        Set(ByVal value As String)
            If value <> mAktuelleKategorie Then mChangeGastBas = True
            mAktuelleKategorie = Fl.TeststringLen(value, 20)
        End Set
    End Property

    Friend Property PersonenZahl() As Integer
        Get
            Return mPersonenZahl
        End Get
        Set(ByVal Value As Integer)
            If Value <> mPersonenZahl Then mChangeGastBas = True
            mPersonenZahl = Value
        End Set
    End Property

    Friend Property Kinder() As Integer
        Get
            Return mKinder
        End Get
        Set(ByVal Value As Integer)
            If Value <> mPersonenZahl Then mChangeGastBas = True
            mKinder = Value
        End Set
    End Property

    Friend Property Saldo() As Decimal
        Get
            Return mSaldo
        End Get
        Set(ByVal Value As Decimal)
            ' A changed balance raises the Bas flag, not the Res flag.
            If Value <> mSaldo Then mChangeGastBas = True
            mSaldo = Value
        End Set
    End Property

    Friend Property Preisliste() As String
        Get
            Return mPreisliste
        End Get
        Set(ByVal Value As String)
            ' A different price list raises only the Res flag, so the fixed-service prices are not
            ' rebuilt by it alone.
            If Value <> mPreisliste Then mChangeGastRes = True
            mPreisliste = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Friend Property ZahlStatus() As Zahlerstatus
        Get
            Return mZahlerStatus
        End Get
        Set(ByVal Value As Zahlerstatus)
            If Value <> mZahlerStatus Then mChangeGastRes = True
            mZahlerStatus = Value
        End Set
    End Property


    Friend ReadOnly Property InfoZeile() As String
        Get
            Return mInfozeile
        End Get
    End Property

    Friend Property FixArtikel1() As String
        Get
            Return mFixArtikel1
        End Get
        Set(ByVal value As String)
            ' Any change to an article slot (code, quantity, price or flag) raises the Fix flag,
            ' which TransFixInKlasse acts on.
            If value <> mFixArtikel1 Then mChangeGastFix = True
            mFixArtikel1 = Fl.TeststringLen(value, 10)
        End Set
    End Property

    Friend Property FixArtikel2() As String
        Get
            Return mFixArtikel2
        End Get
        Set(ByVal value As String)
            If value <> mFixArtikel2 Then mChangeGastFix = True
            mFixArtikel2 = Fl.TeststringLen(value, 10)
        End Set
    End Property

    Friend Property FixArtikel3() As String
        Get
            Return mFixArtikel3
        End Get
        Set(ByVal value As String)
            If value <> mFixArtikel3 Then mChangeGastFix = True
            mFixArtikel3 = Fl.TeststringLen(value, 10)
        End Set
    End Property

    Friend Property FixArtikel4() As String
        Get
            Return mFixArtikel4
        End Get
        Set(ByVal value As String)
            If value <> mFixArtikel4 Then mChangeGastFix = True
            mFixArtikel4 = Fl.TeststringLen(value, 10)
        End Set
    End Property

    Friend Property FixAnzahl1() As Single
        Get
            Return mFixAnzahl1
        End Get
        Set(ByVal Value As Single)
            If Value <> mFixAnzahl1 Then mChangeGastFix = True
            mFixAnzahl1 = Value
        End Set
    End Property

    Friend Property FixAnzahl2() As Single
        Get
            Return mFixAnzahl2
        End Get
        Set(ByVal Value As Single)
            If Value <> mFixAnzahl2 Then mChangeGastFix = True
            mFixAnzahl2 = Value
        End Set
    End Property

    Friend Property FixAnzahl3() As Single
        Get
            Return mFixAnzahl3
        End Get
        Set(ByVal Value As Single)
            If Value <> mFixAnzahl3 Then mChangeGastFix = True
            mFixAnzahl3 = Value
        End Set
    End Property

    Friend Property FixAnzahl4() As Single
        Get
            Return mFixAnzahl4
        End Get
        Set(ByVal Value As Single)
            If Value <> mFixAnzahl4 Then mChangeGastFix = True
            mFixAnzahl4 = Value
        End Set
    End Property

    Friend Property FixEpreis1() As Decimal
        Get
            Return mFixEpreis1
        End Get
        Set(ByVal Value As Decimal)
            If Value <> mFixEpreis1 Then mChangeGastFix = True
            mFixEpreis1 = Value
        End Set
    End Property

    Friend Property FixEpreis2() As Decimal
        Get
            Return mFixEpreis2
        End Get
        Set(ByVal Value As Decimal)
            If Value <> mFixEpreis2 Then mChangeGastFix = True
            mFixEpreis2 = Value
        End Set
    End Property

    Friend Property FixEpreis3() As Decimal
        Get
            Return mFixEpreis3
        End Get
        Set(ByVal Value As Decimal)
            If Value <> mFixEpreis3 Then mChangeGastFix = True
            mFixEpreis3 = Value
        End Set
    End Property

    Friend Property FixEpreis4() As Decimal
        Get
            Return mFixEpreis4
        End Get
        Set(ByVal Value As Decimal)
            If Value <> mFixEpreis4 Then mChangeGastFix = True
            mFixEpreis4 = Value
        End Set
    End Property


    Friend Property FixAbwPr1() As Boolean
        Get
            Return mFixAbwPr1
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mFixAbwPr1 Then mChangeGastFix = True
            mFixAbwPr1 = Value
        End Set
    End Property

    Friend Property FixAbwPr2() As Boolean
        Get
            Return mFixAbwPr2
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mFixAbwPr2 Then mChangeGastFix = True
            mFixAbwPr2 = Value
        End Set
    End Property

    Friend Property FixAbwPr3() As Boolean
        Get
            Return mFixAbwPr3
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mFixAbwPr3 Then mChangeGastFix = True
            mFixAbwPr3 = Value
        End Set
    End Property

    Friend Property FixAbwPr4() As Boolean
        Get
            Return mFixAbwPr4
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mFixAbwPr4 Then mChangeGastFix = True
            mFixAbwPr4 = Value
        End Set
    End Property

    ''' <summary>
    ''' Expose the three pending-change flags so callers can tell which parts of the guest need
    ''' saving.
    ''' </summary>
    Friend ReadOnly Property ChangeGastFix() As Boolean
        Get
            Return mChangeGastFix
        End Get
    End Property

    Friend ReadOnly Property ChangeGastRes() As Boolean
        Get
            Return mChangeGastRes
        End Get
    End Property

    Friend ReadOnly Property ChangeGastBas() As Boolean
        Get
            Return mChangeGastBas
        End Get
    End Property

    ''' <summary>
    ''' Holds the last result of GeburtstagImAufenthalt or the loaded Geburtstag column; reading it
    ''' does not recompute.
    ''' </summary>
    Friend ReadOnly Property Geburtstag() As Boolean
        Get
            Return mGeburtsTag
        End Get
    End Property

#End Region

End Class
