''' <summary>
''' Turns one web reservation into booking rows. BucheReservierungInResiGo draws a reservation
''' number and builds a short name, then saves a reservation and a GastArt 1 guest. It then picks a
''' room, prices up to three category services and saves a second guest carrying room, dates and
''' services, followed by one base row per night and day-by-day FixLeistung rows. RechnePreise and
''' FixPreiseErmitteln read and write the class fields (category, persons, fixed price, average and
''' total prices), so they must run in the order the main method calls them. After a call, the
''' read-only properties give the chosen room, category, waiting-room flag and total.
''' </summary>
Public Class ClsBucheInResiGo

    ''' <summary>
    ''' Success flag of the last booking run. It is reset to False at the start and set True only
    ''' after every row was written, so the return value tells whether the whole sequence got
    ''' through.
    ''' </summary>
    Dim mAenderungSetzen As Boolean = False
    Dim iPersonen As Integer = 0
    Dim mKategorie As String = ""
    Dim iAnreise, iAbreise As Date

    ''' <summary>
    ''' Fixed price from the web request. FixPreiseErmitteln reads this field directly rather than a
    ''' parameter, which is why the main method zeroes it after the first service has been booked.
    ''' </summary>
    Dim iFixPreis As Decimal

    Dim mZimmerNr As String = ""
    Dim mGesamtTotal As Decimal = 0
    Dim mWartezimmer As Boolean = False
    ''' <summary>
    ''' Output slots of RechnePreise: average price per night, total over the stay, and the guests'
    ''' average (multiplied by persons for per-person prices). The caller zeroes them before each
    ''' call because RechnePreise leaves some of them untouched when no price is found.
    ''' </summary>
    Private mSchnittpreis, mGesamtPreis, mSchnittGast As Decimal

    ''' <summary>
    ''' One instance kept for the object's lifetime. The main method sets NurDurchgehendFrei on it
    ''' before each GetAutozimmer call and reads GefundeneKategorie afterwards.
    ''' </summary>
    Dim az As New ClsAutoZimmer

    Public ReadOnly Property Wartezimmer As Boolean
        Get
            Return mWartezimmer
        End Get
    End Property

    Public ReadOnly Property Zimmer As String
        Get
            Return mZimmerNr
        End Get
    End Property

    Public ReadOnly Property GesamtPreis As Decimal
        Get
            Return mGesamtTotal
        End Get
    End Property

    Public ReadOnly Property Kategorie As String
        Get
            Return mKategorie
        End Get
    End Property

    ''' <summary>
    ''' Returns True when the reservation, both guests, the base rows and the FixLeistung rows were
    ''' all written. Any exception ends the run and returns False; rows saved before the failure are
    ''' not removed here.
    ''' </summary>
    Function BucheReservierungInResiGo(ByVal WEBRes As ClsWEBReservierung) As Boolean

        'Belegung holen
        iPersonen = WEBRes.Personen
        mKategorie = WEBRes.Kategorie
        mWartezimmer = False
        iAnreise = WEBRes.Anreise
        iAbreise = WEBRes.Abreise

        Dim iResNr, ItemKurzname As String

        iFixPreis = WEBRes.Fixpreis

        mAenderungSetzen = False
        Try
            ' The number is drawn first because the reservation, both guests and, through the
            ' guest's ID, all later rows are keyed by CID plus this number.
            iResNr = IncrementResNr().ToString
            ItemKurzname = Autokurzname(WEBRes.Name1, WEBRes.Name2, WEBRes.Vorname)

            'Neue Reservierung
            Dim Res As New clsReservation With {
                .ReservNr = StartWEB.pp.CID + iResNr,
                .CID = StartWEB.pp.CID,
                .Freitext = "",
                .Kurzname = ItemKurzname,
                .ReservArt = 0,
                .ReservDatum = Now.Date,
                .ReservDurch = "WEB-Modul",
                .ReservWie = "Internet",
                .Vermittler = "",
                .WiederVorlage = StartWEB.pp.Arbeitsdatum.AddDays(1)
            }
            Res.SaveReservation()

            ' This first guest is saved with GastArt 1 and MinDatum for both dates, before any
            ' room is known. It is the row the ResNr-based Autokurzname overload reads back.
            Dim G As New clsGuest
            Dim tage As Integer

            Dim mLeistung1, mLeistung2, mLeistung3 As String

            'Gast
            With G
                .Anreise = StartWEB.MinDatum
                .Abreise = StartWEB.MinDatum
                .CID = StartWEB.pp.CID
                .ReservNr = StartWEB.pp.CID & iResNr
                .Kurzname = ItemKurzname
                .GastArt = 1
                .Anrede = WEBRes.Anrede
                .Titel = ""
                .Name1 = WEBRes.Name1
                .Name2 = WEBRes.Name2
                .Vorname = WEBRes.Vorname
                .Strasse = WEBRes.Strasse
                .PLZ = WEBRes.PLZ
                .Ort = WEBRes.Ort
                .Nation = WEBRes.Nation
                .NationKurz = WEBRes.NationKurz
                .Email = WEBRes.Email
                .Mobile = WEBRes.Mobile
                Dim Briefanrede As New ClsBriefAnrede(.Anrede, .Titel, .Vorname, .Name1, .Name2)
                .Briefanrede = Briefanrede.GetBriefanrede
                .InfoZeile = ""
                .SaveGast()
            End With

            'Freien Zimmer finden

            'Zimmer aus Resagast Html holen
            mZimmerNr = WEBRes.Zimmer
            ' Room choice runs through fallbacks in turn: the room sent with the web data, then
            ' GetAutozimmer with persons first, then the overload with persons last. A found
            ' category replaces the requested one, so prices follow the room actually chosen.
            If mZimmerNr = "" Then
                az.NurDurchgehendFrei = True
                mZimmerNr = az.GetAutozimmer(iPersonen, iAnreise, iAbreise, 0)
                If az.GefundeneKategorie <> "" Then
                    mKategorie = az.GefundeneKategorie
                End If
            End If
            If mZimmerNr = "" Then
                'Ein Zimmer mit passender Grösse finden
                az.NurDurchgehendFrei = True
                mZimmerNr = az.GetAutozimmer(iAnreise, iAbreise, 0, iPersonen)
                If az.GefundeneKategorie <> "" Then
                    mKategorie = az.GefundeneKategorie
                End If
            End If
            ' With still no room, the booking goes to a waiting room for the category, and
            ' mWartezimmer carries that into the guest and base rows.
            If mZimmerNr = "" Then
                mZimmerNr = az.GetAutoWartezimmer(mKategorie, iAnreise, iAbreise)
                mWartezimmer = True
            End If

            ' Nights between arrival and departure, e.g. 10th to 13th gives 3; this count drives
            ' the base-row loop.
            tage = CInt(DateDiff(Microsoft.VisualBasic.DateInterval.Day, iAnreise, iAbreise))
            Dim Kategorie As New ClsReservKategorieTest()
            ' Up to three services come from the category for this number of persons. An empty
            ' name skips that service both in pricing and in the FixLeistung rows.
            Kategorie.GetKategorieLeistungen(mKategorie, iPersonen)
            mLeistung1 = Kategorie.Leistung1
            mLeistung2 = Kategorie.Leistung2
            mLeistung3 = Kategorie.Leistung3

            'Gast mit fixleistung eintragen, wie sie kommen von Web
            G = New clsGuest()
            ' The second guest row carries dates, room, persons and services. Its price fields are
            ' filled below, and it is saved once after pricing.
            With G
                .CID = StartWEB.pp.CID
                .ReservNr = StartWEB.pp.CID & iResNr
                .Anreise = iAnreise
                .Abreise = iAbreise
                .Bemerkung = WEBRes.Bemerkung
                .Rooms_ID = StartWEB.pp.CID & mZimmerNr
                .AufWarteliste = mWartezimmer
                .PersonenZahl = iPersonen
                .Kurzname = ItemKurzname
                .Rahmenfarbe = StartWEB.cConfig.FrameColor
                .GastArt = 0
                .Anrede = WEBRes.Anrede
                .Titel = ""
                .Name1 = WEBRes.Name1
                .Name2 = WEBRes.Name2
                .Vorname = WEBRes.Vorname
                .Strasse = WEBRes.Strasse
                .PLZ = WEBRes.PLZ
                .Ort = WEBRes.Ort
                .Nation = WEBRes.Nation
                .NationKurz = WEBRes.NationKurz
                .Email = WEBRes.Email
                .Mobile = WEBRes.Mobile
                .Optionsdatum = WEBRes.Optionsdatum
                .OptionGesetzt = WEBRes.OptionGesetzt
                .FixArtikel4 = ""
                .FixAnzahl4 = 0
                Dim Briefanrede As New ClsBriefAnrede(.Anrede, .Titel, .Vorname, .Name1, .Name2)
                .Briefanrede = Briefanrede.GetBriefanrede
                ' Must stay after the name and address assignments above, since CreateInfozeile
                ' reads those values from G.
                .InfoZeile = CreateInfozeile(G)
            End With

            Dim iGesamtSchnittpreis As Decimal = 0
            mGesamtTotal = 0
            ' Only the first service receives the web fixed price and the deviating-price flag.
            ' Services 2 and 3 are priced with 0, so they get the list price or a special price
            ' found by RechnePreise.
            If mLeistung1 <> "" Then
                G.FixArtikel1 = StartWEB.pp.CID + mLeistung1
                G.FixAnzahl1 = 1
                mSchnittpreis = 0
                mGesamtPreis = 0
                mSchnittGast = 0
                RechnePreise(mKategorie, "", iPersonen, iAnreise, iAbreise, mLeistung1, iFixPreis)
                G.FixEpreis1 = mSchnittpreis
                iGesamtSchnittpreis += mSchnittGast
                ' mGesamtTotal adds each service's stay total, e.g. 270 for the first plus 60 for
                ' the second gives 330. That sum becomes the guest's GesamtPreis and the class
                ' property's value.
                mGesamtTotal += mGesamtPreis
                If iFixPreis > 0 Then
                    G.FixAbwPr1 = True
                End If
            End If

            If mLeistung2 <> "" Then
                G.FixArtikel2 = StartWEB.pp.CID & mLeistung2
                G.FixAnzahl2 = 1
                mSchnittpreis = 0
                mGesamtPreis = 0
                mSchnittGast = 0
                RechnePreise(mKategorie, "", iPersonen, iAnreise, iAbreise, mLeistung2, 0)
                G.FixEpreis2 = mSchnittpreis
                iGesamtSchnittpreis += mSchnittGast
                mGesamtTotal += mGesamtPreis
            End If

            If mLeistung3 <> "" Then
                G.FixArtikel3 = StartWEB.pp.CID & mLeistung3
                G.FixAnzahl3 = 1
                mSchnittpreis = 0
                mGesamtPreis = 0
                mSchnittGast = 0
                RechnePreise(mKategorie, "", iPersonen, iAnreise, iAbreise, mLeistung3, 0)
                G.FixEpreis3 = mSchnittpreis
                iGesamtSchnittpreis += mSchnittGast
                mGesamtTotal += mGesamtPreis
            End If
            G.GesamtPreis = mGesamtTotal
            G.SchnittPreis = iGesamtSchnittpreis
            G.SaveGast()
            ' GastID is only known after SaveGast, and the base and FixLeistung rows below need
            ' it, so the save must come first.
            Dim GastID As Integer = G.GastID

            G = Nothing

            Dim Base As clsBase
            'Basis eintragen
            Dim i1 As Integer

            ' One base row per night. For arrival 10th and departure 13th the rows are the 10th,
            ' 11th and 12th; the first is flagged check-in and the last check-out. A one-night
            ' stay gets both flags on one row, and a same-day stay (0 nights) gets no rows.
            For i1 = 0 To tage - 1
                Base = New clsBase
                'Test auf Datum. Wenn Reservierungsdatum = Anreise, dann muss das Attribut CheckinStatus=true gesetzt werden.
                Dim iDatum As Date = iAnreise.AddDays(i1)

                Base.CID = StartWEB.pp.CID
                Base.Datum = iDatum
                Base.AnzPers = iPersonen

                If iDatum = iAnreise Then
                    Base.CheckINStatus = True
                End If
                If iDatum = iAbreise.AddDays(-1) Then
                    Base.CheckOutStatus = True
                End If

                'Wenn Reservierungsdatum = den letzten Übernachtungstag, dann Status auf Checkout setzen

                Base.GastID = GastID
                Base.Rooms_ID = StartWEB.pp.CID & mZimmerNr
                Base.WarteZimmer = mWartezimmer

                Base.SaveBasis()
                Base = Nothing
            Next

            'Fixleistungen eintragen
            If mLeistung1 <> "" Then FixPreiseErmitteln(iAnreise, iAbreise, mLeistung1, GastID)
            ' Cleared here so the fixed price overrides the day prices of the first service only.
            iFixPreis = 0
            If mLeistung2 <> "" Then FixPreiseErmitteln(iAnreise, iAbreise, mLeistung2, GastID)
            If mLeistung3 <> "" Then FixPreiseErmitteln(iAnreise, iAbreise, mLeistung3, GastID)

            mAenderungSetzen = True
        Catch ex As Exception
            mAenderungSetzen = False
        End Try
        Return (mAenderungSetzen)

    End Function

    ''' <summary>
    ''' Writes one FixLeistung row per day entry that clsPreisFindung returns for the stay; with a
    ''' nonzero Status nothing is written. Category and persons come from the class fields set by
    ''' the main method.
    ''' </summary>
    Private Sub FixPreiseErmitteln(ByVal anreise As Date, ByVal Abreise As Date, ByVal Artikel As String, ByVal GastID As Integer)
        Dim ePreis As ClsEinzelTagespreis
        Dim myPr As New clsPreisFindung(anreise, Abreise, Artikel, "", mKategorie, iPersonen)
        Dim i1 As Integer
        If myPr.Status = 0 Then
            Dim Preise As ArrayList = myPr.Tagesarry

            For i1 = 0 To myPr.Tagesarry.Count - 1

                ePreis = CType(myPr.Tagesarry.Item(i1), ClsEinzelTagespreis)

                Dim FixL As New clsFixLeistung
                With New clsFixLeistung
                    .CID = StartWEB.pp.CID
                    .Datum = ePreis.Datum
                    .EPreis = ePreis.Epreis
                    .GPreis = ePreis.Epreis
                    ' BasisPreis is taken before the override below, so it keeps the day's price
                    ' even when the fixed price replaces EPreis and GPreis.
                    .BasisPreis = .EPreis
                    .GastID = GastID
                    .gebucht = False
                    .Pauschale = False

                    .Hauptgruppen_ID = StartWEB.pp.CID & myPr.Hauptgruppe
                    .HauptgruppenArt = myPr.HauptgruppenArt

                    .MwstKey = myPr.MwstKey
                    .MwstKeyZusatz = myPr.MwstKeyZusatz
                    .AbweichenderPreis = False
                    ' A special price found by the lookup takes precedence over the web fixed
                    ' price.
                    If iFixPreis > 0 AndAlso Not myPr.IsSonderPreis Then
                        .EPreis = iFixPreis
                        .GPreis = iFixPreis
                        .AbweichenderPreis = True
                    End If
                    .Anzahl = 1
                    .Artikel_ID = StartWEB.pp.CID & Artikel
                    ' The label falls back to the main group and then to a single space, so no row
                    ' is saved with an empty label.
                    If ePreis.Bezeichnung = "" Then .Bezeichnung = myPr.Hauptgruppe Else .Bezeichnung = ePreis.Bezeichnung
                    If .Bezeichnung = "" Then .Bezeichnung = " "
                    .SaveFixteistung()
                End With
                FixL = Nothing

            Next

        End If


        myPr = Nothing


    End Sub

    ''' <summary>
    ''' Joins the non-empty fields, trimmed and each followed by a space, in the order Name1, Name2,
    ''' Vorname, Anrede, Titel, PLZ, Ort, Strasse. For example, Name1 "A", Vorname "B" and PLZ
    ''' "8000" give "A B 8000 ".
    ''' </summary>
    Private Function CreateInfozeile(ByVal G As clsGuest) As String
        Dim infozeile As String = ""
        Dim sb As New System.Text.StringBuilder(100)
        If Not StartWEB.Fl.IsLeerStr(G.Name1) Then sb.Append(G.Name1.Trim & " ")
        If Not StartWEB.Fl.IsLeerStr(G.Name2) Then sb.Append(G.Name2.Trim & " ")
        If Not StartWEB.Fl.IsLeerStr(G.Vorname) Then sb.Append(G.Vorname.Trim & " ")
        If Not StartWEB.Fl.IsLeerStr(G.Anrede) Then sb.Append(G.Anrede.Trim & " ")
        If Not StartWEB.Fl.IsLeerStr(G.Titel) Then sb.Append(G.Titel.Trim & " ")
        If Not StartWEB.Fl.IsLeerStr(G.PLZ) Then sb.Append(G.PLZ.Trim & " ")
        If Not StartWEB.Fl.IsLeerStr(G.Ort) Then sb.Append(G.Ort.Trim & " ")
        If Not StartWEB.Fl.IsLeerStr(G.Strasse) Then
            ' A line break in the street becomes one space: CR turns into a space and LF is
            ' dropped, so CR LF yields a single space.
            Dim str As String = G.Strasse.Replace(Chr(13), " "c)
            str = str.Replace(Chr(10), "")
            sb.Append(str.Trim & " ")
        End If

        infozeile = sb.ToString

        ' Cut to 100 characters and then trimmed; shorter results keep their trailing space.
        If infozeile.Length > 100 Then
            infozeile = infozeile.Substring(0, 100).Trim()
        End If

        sb = Nothing
        Return (infozeile)
    End Function

    ''' <summary>
    ''' Prices one service for the stay and hands the results back through mSchnittpreis,
    ''' mGesamtPreis and mSchnittGast. Example: Schnittpreis 80 plus arrangement 20 gives 100 per
    ''' night, and a per-person price with 2 guests makes mSchnittGast 200. A special price of 90
    ''' instead gives 90 per night and 180 for the guests, and 3 nights make mGesamtPreis 270.
    ''' </summary>
    Private Function RechnePreise(ByVal Kategorie As String, ByVal Preisliste As String, _
                                    ByVal AnzPersonen As Integer, ByVal Anreise As Date, _
                                    ByVal Abreise As Date, ByVal Leistung As String, ByVal SonderPreis As Decimal) As Decimal

        Dim Tage As Long = DateDiff(Microsoft.VisualBasic.DateInterval.Day, Anreise, Abreise)

        Dim Anzahl As Integer = 1 'anzpersonen/bei mehrbelegung

        Dim lGesamtpreis, fixGesamtpreis As Decimal
        lGesamtpreis = 0
        fixGesamtpreis = 0

        'Preisfindung der gewählten Belegung***************
        If Not StartWEB.Fl.IsLeerStr(Kategorie) Or Not StartWEB.Fl.IsLeerStr(Preisliste) Then

            ' Zero persons is priced as one.
            If AnzPersonen = 0 Then AnzPersonen = 1
            If Leistung.Length > 0 Then
                Anzahl = 1

                Dim myPr As New clsPreisFindung(Anreise, Abreise, Leistung, Preisliste, Kategorie, AnzPersonen)
                If myPr.Status = 0 Then
                    mSchnittpreis = myPr.Schnittpreis + myPr.SchnittpreisArrangement

                    ' A special price from the lookup overrides the SonderPreis passed in,
                    ' including the web fixed price.
                    If myPr.IsSonderPreis Then
                        'Sonderpreis vorhanden.
                        SonderPreis = myPr.SchnittpreisSonder
                    End If

                    lGesamtpreis = StartWEB.Fl.CommercialRound(CDec(Anzahl) * mSchnittpreis, 2)
                    If myPr.ProPerson Then
                        mSchnittGast = StartWEB.Fl.CommercialRound(CDec(Anzahl) * mSchnittpreis * AnzPersonen, 2)
                    Else
                        mSchnittGast = StartWEB.Fl.CommercialRound(CDec(Anzahl) * mSchnittpreis, 2)
                    End If
                    If SonderPreis > 0 Then ' Fix.Preis eingetragen
                        fixGesamtpreis = StartWEB.Fl.CommercialRound(CDec(Anzahl) * SonderPreis, 2)
                        mSchnittGast = StartWEB.Fl.CommercialRound(CDec(Anzahl) * SonderPreis, 2)
                        If myPr.ProPerson Then
                            mSchnittGast = StartWEB.Fl.CommercialRound(CDec(Anzahl) * SonderPreis * AnzPersonen, 2)
                        End If
                    Else
                        fixGesamtpreis = lGesamtpreis
                    End If

                End If

            End If

            ' If the service name is empty or the lookup failed, fixGesamtpreis is still 0 here.
            ' Both the per-night and the total output then become 0, while mSchnittGast keeps the
            ' caller's value.
            mSchnittpreis = fixGesamtpreis
            mGesamtPreis = fixGesamtpreis * Tage


        End If

        Return (fixGesamtpreis)

    End Function

    ''' <summary>
    ''' Builds a short name of at most 16 characters that Kunden does not yet hold. It tries
    ''' uppercased Name1, then Name2 appended, then Vorname appended, each cut to 16; if all three
    ''' exist, Name1 is shortened and numbered. An empty Name1 returns an empty string.
    ''' </summary>
    Private Function Autokurzname(ByVal Name1 As String, ByVal Name2 As String, ByVal Vorname As String) As String

        Dim verz, KurzName As String

        Dim lNr As Integer
        KurzName = ""

        If StartWEB.Fl.IsLeerStr(Name1) Then Return ("")

        Dim sql As String
        sql = "SELECT COUNT(Kurzname) FROM Kunden WHERE Kurzname={$};"

        'Gibt es bereits diesen Kurznamen?
        KurzName = Name1.ToUpper.Trim
        If KurzName.Length > 16 Then KurzName = KurzName.Substring(0, 16)
        If StartWEB.pp.ConDB.ExecuteSCInt(StartWEB.pp.ConDB.ImplantSQL(sql, _
                                     New Object() {KurzName})) > 0 Then

            'Kurzname besteht schon --> Zweiten Namen verwenden
            KurzName = (KurzName & " " & Name2.ToUpper).Trim
            If KurzName.Length > 16 Then KurzName = KurzName.Substring(0, 16)
            If StartWEB.pp.ConDB.ExecuteSCInt(StartWEB.pp.ConDB.ImplantSQL(sql, _
                                         New Object() {KurzName})) > 0 Then

                'Auch 1.+2. Name besteht. -> Vornamen beigeben
                KurzName = (KurzName & " " & Vorname.ToUpper).Trim
                If KurzName.Length > 16 Then KurzName = KurzName.Substring(0, 16)
                If StartWEB.pp.ConDB.ExecuteSCInt(StartWEB.pp.ConDB.ImplantSQL(sql, _
                                             New Object() {KurzName})) > 0 Then

                    'Auch 1.+2. Name + Vorname besteht. ->Nachname wird numeriert.
                    lNr = 1
                    ' Tries counters 1 to 99 and stops at the first name with no match in Kunden.
                    ' When all are taken, the loop leaves lNr at 100.
                    Do
                        KurzName = Name1.ToUpper.Trim
                        ' Leaves room for the number by keeping 14 minus its digit count. Counter
                        ' 7 keeps 13 letters plus "7", and counter 12 keeps 12 letters plus "12",
                        ' so a numbered name stays within 14 characters.
                        If KurzName.Length > 14 - lNr.ToString.Length Then KurzName = KurzName.Substring(0, 14 - lNr.ToString.Length)
                        KurzName = KurzName & lNr.ToString
                        If StartWEB.pp.ConDB.ExecuteSCInt(StartWEB.pp.ConDB.ImplantSQL(sql, _
                                                     New Object() {KurzName})) = 0 Then Exit Do
                        lNr = lNr + 1
                    Loop While lNr <= 99

                End If

            End If
        End If

        ' A counter past 99, when 1 to 99 are all taken, gives the fixed fallback name instead of
        ' the numbered one.
        If lNr > 99 Then
            verz = "Unbekannt"
        Else
            verz = KurzName
        End If

        Return (verz)

    End Function

    ''' <summary>
    ''' Builds a 16-character short name for a further guest of a reservation. It takes the GastArt
    ''' 1 guest's short name, pads it with dots to 16 and writes a counter into its tail; "MUSTER"
    ''' with counter 1 gives "MUSTER.........1".
    ''' </summary>
    Private Function Autokurzname(ByVal ResNr As String, Optional ByVal CounterReset As Boolean = False) As String

        Dim CID As String = StartWEB.pp.CID
        Dim lSearch As String
        Dim ItemKurzname, Lastkurzname As String
        ItemKurzname = ""
        Dim SqlStr As String = ""

        ' Static, so the counter survives between calls on the same instance; it goes back to 0
        ' whenever the branch below runs.
        Static lNr1 As Integer
        Dim ResNr2 As String = ""
        Dim firstkurzname As String = ""

        If CounterReset = True Or Not ResNr2 = ResNr Then

            'Zum Erstenmal Geprüft oder neue Reservierung
            'KurzName errechnen, der noch frei ist!
            lNr1 = 0
            lSearch = CID & ResNr
            SqlStr = StartWEB.pp.ConDB.ImplantSQL("SELECT Kurzname FROM Guests WHERE GastArt=1 AND ReservNr = {$} And GInaktiv={!};", _
                      New Object() {lSearch, False})
            Lastkurzname = StartWEB.pp.ConDB.ExecuteSCString(SqlStr)
            firstkurzname = Lastkurzname
            ResNr2 = ResNr

        Else

            'Wenn die Reservierungsnummer übereinstimmt, wird der KurzName vom letzten Gast aufgehört weitergezählt
            Lastkurzname = firstkurzname

        End If

        ' Cut to 13 characters so at least three positions remain for dots or the counter.
        If Lastkurzname.Length > 13 Then Lastkurzname = Lastkurzname.Substring(0, 13)

        Do

            ItemKurzname = (Lastkurzname & "................").Substring(0, 16)

            lNr1 = lNr1 + 1
            Dim num As String = Format(lNr1, "")

            ' The Mid assignment overwrites the last Len(num) characters, so counter 12 lands on
            ' positions 15 and 16.
            Mid(ItemKurzname, 17 - Len(num)) = num

            ' The loop ends once no active guest of this reservation holds the candidate, that is,
            ' when the lookup returns something other than it.
            SqlStr = StartWEB.pp.ConDB.ImplantSQL("SELECT Top 1 Kurzname FROM Guests WHERE Kurzname = {$} AND ReservNr = {$} And GInaktiv={!};", New Object() {ItemKurzname, CID & ResNr, False})
        Loop Until Not StartWEB.pp.ConDB.ExecuteSCString(SqlStr) = ItemKurzname

        Return ItemKurzname

    End Function

    ''' <summary>
    ''' Draws the next free reservation number. It reads the company's counter (a non-numeric value
    ''' counts as 1), increments until no Reservations row holds CID plus that number, stores the
    ''' result back and returns it. Example: a stored 41 with 42 already taken ends at 43, which is
    ''' both stored and returned.
    ''' </summary>
    Private Function IncrementResNr() As Integer

        Dim Qry, sResNr, myCID As String
        Dim lResNr As Integer
        myCID = StartWEB.pp.CID
        sResNr = StartWEB.pp.ConDB.ExecuteSCString(StartWEB.pp.ConDB.ImplantSQL("SELECT ReservierungsNr FROM Companys Where CID={$};", New Object() {myCID}))
        If IsNumeric(sResNr) Then
            lResNr = CInt(sResNr)
        Else
            lResNr = 1
        End If
        Do
            lResNr = lResNr + 1
            sResNr = lResNr.ToString
            ' A number longer than 8 digits is replaced by "1" for the lookup and for the stored
            ' counter.
            If sResNr.Length > 8 Then sResNr = "1"
            Qry = StartWEB.pp.ConDB.ImplantSQL("SELECT ReservNr FROM Reservations Where CID={$} and ReservNr={$};", New Object() {myCID, myCID & sResNr})

        Loop While StartWEB.pp.ConDB.ExecuteSCString(Qry) = myCID & sResNr

        ' The counter is written only after the probe, so the next call starts from the number
        ' just taken.
        Qry = StartWEB.pp.ConDB.ImplantSQL("UPDATE Companys SET ReservierungsNr={$} WHERE CID={$};", New Object() {sResNr, myCID})
        StartWEB.pp.ConDB.ExecuteNQ(Qry)

        Return (lResNr)

    End Function

End Class
