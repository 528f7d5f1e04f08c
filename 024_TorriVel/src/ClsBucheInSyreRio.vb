' Turns reservations loaded from the channel database into local bookings, and cancels local
' bookings the channel has withdrawn. BucheReservierungInResiGo walks the loaded rows. A new,
' changed or no-show row gets a fresh number from IncrementResNr, a reservation header and a
' booking guest. Each room copy then gets a guest, a room chosen through GetKategorie and
' GetZimmer, daily Base rows and priced fixed services. Cancelled and changed rows go through
' DeletedSyreRio, which calls StornoGast for each room guest. The fields iKategorie,
' iNeueKategorie, iPersonen and iWartezimmer carry helper results back into the loop, so the
' helpers must run in the order the loop calls them. StornoReservierung and RechnungStorno cancel
' a whole reservation and its bills.
Imports System.Data.OleDb

''' <summary>
''' Holds the state of one booking run. Every method reads and writes the same fields, so calls
''' interleaved on one instance would mix their values.
''' </summary>
Public Class ClsBucheInResiGo

    ''' <summary>
    ''' Date and category pairs touched by the last run: one entry per night for each room copy
    ''' booked, plus one per distinct category and date of every guest DeletedSyreRio removes. It is
    ''' replaced by a new list at the start of each BucheReservierungInResiGo call, so a caller must
    ''' read it before the next call.
    ''' </summary>
    Public iBuchList As New List(Of FrmSylaza.iBuchSave)
    ''' <summary>
    ''' Return value of the booking run. For new, changed and no-show rows it is set before any
    ''' record is written, so such a row that later fails in the Catch block still counts. Cancelled
    ''' rows set it after their link update.
    ''' </summary>
    Dim mAenderungSetzen As Boolean = False

    ''' <summary>
    ''' Persons per room copy. It is reset to 0 for each room entry, worked out on the entry's first
    ''' copy from the rate's NumberOfPersons, and kept for the remaining copies.
    ''' </summary>
    Dim iPersonen As Integer = 0
    ''' <summary>
    ''' iKategorie is the category found for the current room entry by GetKategorie. iNeueKategorie
    ''' is set by GetZimmer when it booked a different or default category, and the loop then copies
    ''' it over iKategorie.
    ''' </summary>
    Dim iKategorie As String = ""
    Dim iNeueKategorie As String = ""
    ''' <summary>
    ''' True when GetZimmer fell back to a waiting-room assignment. The value goes to the guest's
    ''' AufWarteliste and to each Base row's WarteZimmer.
    ''' </summary>
    Dim iWartezimmer As Boolean = False
    ''' <summary>
    ''' Room of the last Base row written. It is cleared at the top of every loop row, including
    ''' rows that the UID filter or the marker check passes over, and it is set once per night
    ''' saved.
    ''' </summary>
    Private mLetztesZimmer As String = ""
    Public ReadOnly Property LetztesZimmer As String
        Get
            Return mLetztesZimmer
        End Get
    End Property

    ''' <summary>
    ''' Books every loaded reservation of status new, change or no-show, and handles
    ''' cancellations. A uid above 0 limits the work to that one channel UID, and all other rows are
    ''' passed over. Returns True if at least one booking was written or cancelled.
    ''' </summary>
    Function BucheReservierungInResiGo(Optional ByVal uid As Integer = 0) As Boolean
        Dim NurSucheUID As Boolean = False

        ' A new list on each call keeps entries from an earlier run out of this one.
        ' DeletedSyreRio adds to the same list during the run.
        iBuchList = New List(Of FrmSylaza.iBuchSave)
        If uid > 0 Then NurSucheUID = True
        Dim hGelöschteErfolgreich As Boolean = False
        Dim NurUID As Boolean = True
        Dim ActAuto As New ClsAutoZimmer
        Dim ReservCol As New clsd21ReservationCol

        Dim AnzRes As Integer = ReservCol.LoadAllOhneResiGoNr
        Dim AnzGef As Integer = ReservCol.Count

        ' Resets the shared fields so that nothing from a previous call leaks into the first row.
        iPersonen = 0
        iKategorie = ""
        iNeueKategorie = ""
        iWartezimmer = False
        mAenderungSetzen = False

        Dim Zimy As clsD21Reservation
        Dim AktZimmer As clsD21Room
        Dim neueRes As Integer
        Dim nSyreRioResnr As Integer

        Dim SyreRioResnr As String


        For Each Zimy In ReservCol

            Dim Reservation As clsReservation
            Dim aktGuest As clsGuest
            Dim Autoname As String
            Dim FirmReserv As Boolean
            Dim aktd21Guest As clsD21Guest
            Dim aktWebArtikelcode As String

            mLetztesZimmer = ""

            If NurSucheUID Then
                If Zimy.UID = uid Then
                    NurUID = True
                Else
                    NurUID = False
                End If
            Else
                NurUID = True
            End If


            ' Rows that the Catch block below has marked with this exact text are skipped on every
            ' later run. A row whose data threw once is therefore not retried until its Comments
            ' change.
            If Zimy.Comments = "*****FEHLERHAFTE DATEN VON LANLAVIK*****" Then Continue For


            ' Any exception while one row is processed is caught below, logged, and the row is
            ' marked. The loop then goes on with the next row and keeps whatever records were
            ' already saved for the failed one.
            Try
                If NurUID Then
                    ' New, changed and no-show reservations all go through the same
                    ' booking path. A change first removes the earlier booking.
                    If Zimy.Status = D21ResStates.NewEvent Or Zimy.Status = D21ResStates.ChangeEvent Or Zimy.Status = D21ResStates.NoShowEvent Then

                        ' For a change, the earlier booking is found through RefUID, the channel
                        ' UID of the row being replaced, which DeletedSyreRio looks up in
                        ' Reservations.ResiGoResNr. When RefUID is -1, the row's own UID is used
                        ' instead, and the case is logged when cConfig.Log is 1.
                        nSyreRioResnr = Zimy.RefUID
                        If Zimy.Status = D21ResStates.ChangeEvent Then


                            If nSyreRioResnr = -1 Then
                                nSyreRioResnr = Zimy.UID
                                If cConfig.Log = 1 Then
                                    Dim Logfilename As String = pp.Path + "Dirs21Send.LOG"


                                    My.Computer.FileSystem.WriteAllText(Logfilename, DateAndTime.Now.ToString + " Modify ohne RefUID - UID: " & Zimy.UID & vbNewLine, True)
                                End If
                            End If

                            ' Cancels the guests of the earlier booking and adds their dates and
                            ' categories to iBuchList before the new booking is written. A return
                            ' of 0, meaning nothing was linked, does not stop the rebooking.
                            ' Fl.waitSeconds(30) is called only on change rows, between this
                            ' cancel and the new booking.
                            DeletedSyreRio(nSyreRioResnr)

                            Fl.waitSeconds(30)

                        End If

                        mAenderungSetzen = True
                        ' Every new, changed or no-show row gets a fresh number. A change
                        ' therefore carries a different number from the booking it replaces, and
                        ' the channel row is linked to the new one at the end.
                        neueRes = IncrementResNr()
                        SyreRioResnr = neueRes.ToString
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''Reservierung schreiben''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                        If Zimy.Guests.Count > 0 Then
                            aktd21Guest = Zimy.Guests.Item(0)
                        Else
                            pp.ErrorBehandelt = True
                            aktd21Guest = New clsD21Guest

                            aktd21Guest.FamilyName = "Unbekannt"
                            aktd21Guest.City = Zimy.City
                            aktd21Guest.ZipCode = Zimy.ZipCode
                            aktd21Guest.Street = Zimy.Street

                            aktd21Guest.Email = Zimy.Email
                            aktd21Guest.Phone = Zimy.Phone
                            aktd21Guest.Mobile = Zimy.Mobile
                            aktd21Guest.Fax = Zimy.Fax


                            aktd21Guest.Country = Zimy.Country
                            aktd21Guest.CountryAsIso6392 = Zimy.CountryAsIso6392
                        End If


                        ' Short name built from the guest's names. When an entry has more than one
                        ' room, each copy later gets a numbered name from the other Autokurzname
                        ' overload.
                        Autoname = Me.Autokurzname(aktd21Guest.FamilyName, aktd21Guest.MiddleName, aktd21Guest.ForeName)

                        FirmReserv = False

                        ' FirmReserv switches the price logic below. Agency rows are charged from
                        ' the averaged rate times persons and marked Pauschale, with no add-ons.
                        ' All other rows are charged the per-night rate split over the room count,
                        ' and their add-ons are booked.
                        If Zimy.Typ = clsD21Reservation.ReservationTyp.FirmAgency Then

                            FirmReserv = True
                            aktWebArtikelcode = Zimy.AddOns.Item(0).Name

                        Else
                            FirmReserv = False


                        End If

                        ' Header row of the new booking; the guests below share its ReservNr.
                        ' ReservDurch carries the channel name and the channel UID in brackets,
                        ' and the follow-up date is one day after pp.Arbeitsdatum.
                        Reservation = New clsReservation


                        ' Every stored reservation number is pp.CID followed by the counter value.
                        ' DeletedSyreRio and StornoGast search for exactly this form.
                        Reservation.ReservNr = pp.CID & SyreRioResnr
                        Reservation.CID = pp.CID
                        Reservation.Freitext = ""
                        Reservation.Kurzname = Autoname
                        Reservation.ReservArt = 0
                        Reservation.ReservDatum = Zimy.Created
                        Reservation.ReservDurch = "Lanlavik - " + Zimy.ChannelName + " (" + Zimy.UID.ToString + ")"
                        Reservation.ReservWie = "Internet"
                        Reservation.Vermittler = Zimy.AgentName
                        Reservation.WiederVorlage = pp.Arbeitsdatum.AddDays(1)
                        Reservation.SaveReservation()

                        Reservation = Nothing


                        ''''''''''''''''''''''''''''''' Gast schreiben'''''''''''''''''''''''''''''''''

                        aktGuest = New clsGuest

                        ' The booking guest is saved with GastArt Buchung and without room or
                        ' dates, and holds the reservation's address and card data. The room
                        ' guests below are separate rows with the same ReservNr. Unlike them, it
                        ' takes its nation fields from the reservation, not from the channel
                        ' guest.
                        With aktGuest
                            .CID = pp.CID
                            .ReservNr = pp.CID & SyreRioResnr
                            .Kurzname = Autoname
                            .GastArt = Gastarten.Buchung
                            .Anrede = aktd21Guest.Salutation
                            .Titel = ""
                            .Name1 = aktd21Guest.FamilyName
                            .Name2 = aktd21Guest.MiddleName
                            .Vorname = aktd21Guest.ForeName
                            .Strasse = Zimy.Street
                            .PLZ = Zimy.ZipCode
                            .Ort = Zimy.City
                            .Telefon = Zimy.Phone
                            .Telefax = Zimy.Fax
                            .Email = Zimy.Email
                            .URL = Zimy.Url

                            .NationKurz = Zimy.CountryAsIso6392
                            .Nation = Zimy.Country
                            .Land = Zimy.State

                            .AblaufJahr = Zimy.ValidUntilYear.ToString
                            .AblaufMonat = Zimy.ValidUntilMonth.ToString
                            .KartenNr = Zimy.NumberMasked
                            .Kartentyp = Zimy.CardTypeString
                            Dim Anrede As New ClsBriefAnrede(.Anrede, .Titel, .Vorname, .Name1, .Name2)
                            .Briefanrede = Anrede.GetBriefanrede
                            .InfoZeile = CreateInfozeile(aktGuest)
                            .SaveGast()

                        End With

                        '''''''''''''''''Schreibe Zimmer''''''''''''''''''''

                        For Each AktZimmer In Zimy.Rooms

                            ' Both fields are reset for each room entry: GetKategorie fills
                            ' iKategorie, and iPersonen is worked out on the first copy.
                            iPersonen = 0
                            iKategorie = ""


                            ' Looks up the local category whose WebresKennung equals the channel
                            ' room UID. With no match, iKategorie stays empty, and GetZimmer then
                            ' falls back to other lookups.
                            Me.GetKategorie(AktZimmer.UID)

                            ' Three data checks follow: missing Nights, a first night with no
                            ' rates, and no nights at all. Each one writes to ERRLOG.txt and skips
                            ' this room entry with Continue For. Control reaches dazwischen only
                            ' when writing the log itself throws.
                            If IsNothing(AktZimmer.Nights) Then
                                Try
                                    Dim ERRLOG As String = pp.Path + "ERRLOG.txt"
                                    My.Computer.FileSystem.WriteAllText(ERRLOG, "Fehlerhafte Daten. Nights = nothing", True)
                                    Continue For
                                Catch
                                    pp.ErrorBehandelt = True
                                    GoTo dazwischen
                                End Try
                            End If
                            If AktZimmer.Nights.Count > 0 AndAlso (IsNothing(AktZimmer.Nights(0).Rates) OrElse AktZimmer.Nights(0).Rates.Count = 0) Then

                                Try
                                    Dim ERRLOG As String = pp.Path + "ERRLOG.txt"
                                    My.Computer.FileSystem.WriteAllText(ERRLOG, "Fehlerhafte Daten. Rates = nothing", True)
                                    Continue For

                                Catch
                                    pp.ErrorBehandelt = True
                                    GoTo dazwischen
                                End Try


                            End If

                            If AktZimmer.Nights.Count = 0 Then

                                Try
                                    Dim ERRLOG As String = pp.Path + "ERRLOG.txt"
                                    My.Computer.FileSystem.WriteAllText(ERRLOG, "Zimmer.Nights.Count = 0", True)
                                    Continue For

                                Catch
                                    pp.ErrorBehandelt = True

                                End Try

                            End If

dazwischen:
                            ' The first night's first rate supplies the room count and price.
                            ' Quantity is the number of identical rooms booked under this entry.
                            Dim aktRate As clsD21Rate = AktZimmer.Nights(0).Rates(0)

                            Dim AnzahlZimmer As Integer = aktRate.Quantity
                            Dim Preis As Decimal = aktRate.PricePerPiece
                            Dim AAnreise As Date = AktZimmer.Nights(0).Datum
                            ' Departure is the day after the last night. Example: nights on the
                            ' 10th and 11th give arrival on the 10th and departure on the 12th, so
                            ' AnzTage below is 2.
                            Dim Abreise As Date = AktZimmer.Nights(AktZimmer.Nights.Count - 1).Datum.AddDays(1)
                            ' Remainder trackers for add-ons whose count does not split evenly
                            ' over the room copies. They are declared per room entry, so they
                            ' carry over from one copy to the next but not to other entries.
                            ' ExclusivAddOn serves the guest's Fix slots, and MixedAddonList
                            ' serves the nightly services, keyed also by date.
                            Dim ExclusivAddOn As New List(Of AddonPosten)
                            Dim MixedAddonList As New List(Of AddonPosten)


                            ' One guest, room and set of services per copy. With more than one
                            ' copy, each copy gets a numbered short name based on the
                            ' reservation's GastArt=1 guest instead of the guest's own name.
                            For AktAnzZimmer As Integer = 0 To AnzahlZimmer - 1
                                If AnzahlZimmer > 1 Then
                                    Autoname = Autokurzname(SyreRioResnr, False)

                                End If

                                ''''''''''''''''''''''''''''''''''Gastartikel erstellen''''''''''''''''''''''''''''''''''

                                aktGuest = New clsGuest
                                ' Persons per copy: NumberOfPersons is divided by the copy count
                                ' using integer division and raised to at least 1. Example: 5
                                ' persons over 2 rooms gives 2 each, and 1 person over 2 rooms
                                ' gives 0, which is raised to 1.
                                If iPersonen = 0 Then

                                    If aktRate.NumberOfPersons > 0 And AnzahlZimmer > 0 Then
                                        iPersonen = aktRate.NumberOfPersons \ AnzahlZimmer

                                    End If

                                    If iPersonen = 0 Then
                                        iPersonen = 1
                                    End If

                                End If

                                ' GetZimmer assigns a room for the whole stay and may change the
                                ' category or fall back to a waiting room, setting iNeueKategorie
                                ' and iWartezimmer. A changed category replaces iKategorie and
                                ' stays in force for the remaining copies of this entry.
                                Dim aktBearbZimmer As String = GetZimmer(iKategorie, AAnreise, Abreise, iPersonen)

                                If iNeueKategorie <> "" Then

                                    If iNeueKategorie <> iKategorie Then iKategorie = iNeueKategorie

                                End If

                                Dim AnzTage As Integer = CInt(DateDiff(DateInterval.Day, AAnreise, Abreise))

                                ' One iBuchList entry per night, with the category actually used.
                                ' These entries are added even when no room or category was found
                                ' and nothing is booked.
                                For iTag As Integer = 0 To AnzTage - 1
                                    Dim BuchSave As New FrmSylaza.iBuchSave
                                    BuchSave.Datum = AAnreise.AddDays(iTag)
                                    BuchSave.Kat = iKategorie
                                    iBuchList.Add(BuchSave)
                                Next

                                Dim Artikelcode As String = ""

                                ' hGelöschteErfolgreich here means the copy could not be booked.
                                ' On the success path it stays False because that path jumps to
                                ' lWeiter1; it is set True only when category or room is missing.
                                hGelöschteErfolgreich = False



                                ' Booking needs both a category and a room. Otherwise the copy is
                                ' logged as a failed booking below, and no guest, Base or service
                                ' row is written for it.
                                If iKategorie <> "" And aktBearbZimmer <> "" Then

                                    Dim GastID As Integer

                                    With aktGuest
                                        .CID = pp.CID
                                        .ReservNr = pp.CID & SyreRioResnr
                                        .Rahmenfarbe = cConfig.FrameColor
                                        .Anreise = AAnreise
                                        .Abreise = Abreise
                                        .Bemerkung = Zimy.Comments

                                        ' Room IDs are stored with pp.CID in front, while
                                        ' aktBearbZimmer comes without it.
                                        .Rooms_ID = pp.CID + aktBearbZimmer
                                        .AufWarteliste = iWartezimmer
                                        .PersonenZahl = iPersonen
                                        .Kurzname = Autoname
                                        .Rahmenfarbe = cConfig.FrameColor
                                        .GastArt = Gastarten.Gast

                                        .Anrede = aktd21Guest.Salutation
                                        .Titel = aktd21Guest.Title
                                        .Name1 = aktd21Guest.FamilyName
                                        .Name2 = aktd21Guest.MiddleName
                                        .Vorname = aktd21Guest.ForeName
                                        .Strasse = Zimy.Street
                                        .PLZ = Zimy.ZipCode
                                        .Ort = Zimy.City
                                        .Telefon = Zimy.Phone
                                        .Telefax = Zimy.Fax
                                        .Email = Zimy.Email
                                        .URL = Zimy.Url


                                        .NationKurz = aktd21Guest.CountryAsIso6392
                                        .Nation = aktd21Guest.Country
                                        .Land = aktd21Guest.State
                                        .VonFirma = aktd21Guest.Company
                                        .AnkunftZeitNeu = Zimy.OptionsArrivalTime

                                        ' The main article is looked up by the channel room UID
                                        ' first. If that fails, GetKatArtikel picks one from the
                                        ' category by persons, and Artikelcode keeps that code for
                                        ' the nightly services below. The fallback is logged when
                                        ' cConfig.Log is 1.
                                        Dim ActWebArtikel As New ClsWebArtikel(AktZimmer.UID)

                                        If Not ActWebArtikel.Geladen Then
                                            Artikelcode = GetKatArtikel(iKategorie, iPersonen)
                                            ActWebArtikel = New ClsWebArtikel(Artikelcode)
                                            If cConfig.Log = 1 Then
                                                Dim Logfilename As String = pp.Path + "Dirs21Send.LOG"


                                                My.Computer.FileSystem.WriteAllText(Logfilename, DateAndTime.Now.ToString + " Kategorie nicht gefunden - ALT: " + CStr(AktZimmer.UID) + " NEU: " + Artikelcode + vbNewLine, True)
                                            End If

                                        End If

                                        ' Slot 1 holds the room article. For agency rows the price
                                        ' comes from the guest's SchnittPreis and is marked as
                                        ' differing. For other rows it is the mean PricePerPiece
                                        ' over all rates of all nights, or the first rate's price
                                        ' when the mean is 0. Example: rates of 100 and 120 give
                                        ' 110, marked as differing when the article's base price
                                        ' is not 110.
                                        .FixAnzahl1 = 1


                                        If FirmReserv Then

                                            If ActWebArtikel.Geladen Then

                                                .FixAbwPr1 = True
                                                .FixEpreis1 = .SchnittPreis
                                                .FixArtikel1 = pp.CID & ActWebArtikel.Artikel

                                            End If

                                        Else
                                            If ActWebArtikel.Geladen Then


                                                Dim PreisAdd As Decimal = 0
                                                Dim PreisAddCount As Integer = 0
                                                For Each NACht As clsD21Night In AktZimmer.Nights
                                                    For Each nRate As clsD21Rate In NACht.Rates
                                                        PreisAddCount += 1
                                                        PreisAdd += nRate.PricePerPiece
                                                    Next
                                                Next

                                                PreisAdd = PreisAdd / PreisAddCount
                                                If PreisAdd <> 0 Then
                                                    .FixEpreis1 = PreisAdd
                                                Else
                                                    .FixEpreis1 = AktZimmer.Nights.Item(0).Rates.Item(0).PricePerPiece
                                                End If

                                                If ActWebArtikel.BasisPreis <> .FixEpreis1 Then
                                                    .FixAbwPr1 = True
                                                Else
                                                    .FixAbwPr1 = False
                                                End If

                                                .FixArtikel1 = pp.CID & ActWebArtikel.Artikel
                                            End If


                                        End If

                                        ' Slots 2 to 4 take add-ons in the order of Zimy.AddOns.
                                        ' The counter starts at 1 and rises before each add-on, so
                                        ' the first gets slot 2, the third gets slot 4, and later
                                        ' ones get no slot. An add-on whose article is not loaded
                                        ' still uses up a number.
                                        If Not FirmReserv Then


                                            If Not IsNothing(Zimy.AddOns) Then
                                                Dim AddOnCount As Integer = 1


                                                For Each Post As clsD21AddOn In Zimy.AddOns

                                                    Dim webAddOn As ClsWebArtikel
                                                    webAddOn = New ClsWebArtikel(Post.UID)


                                                    AddOnCount = AddOnCount + 1


                                                    If webAddOn.Geladen Then
                                                        Select Case AddOnCount

                                                            Case 2

                                                                If webAddOn.BasisPreis <> Post.PricePerPice Then
                                                                    .FixAbwPr2 = True
                                                                Else
                                                                    .FixAbwPr2 = False
                                                                End If

                                                                ' Splits an add-on's PrimarySelected over the
                                                                ' copies. roundup gives the share per copy, and when
                                                                ' that does not divide evenly the remainder is
                                                                ' tracked in ExclusivAddOn. Example: 5 over 3 copies
                                                                ' gives 2; the first copy takes 2 and leaves 3, the
                                                                ' second takes 2 and leaves 1, and the third takes
                                                                ' the last 1, making 5 in total. Mixed add-ons are
                                                                ' then capped at iPersonen.
                                                                If Post.Category = clsD21AddOn.cpromMixedAddOns Then
                                                                    Dim DecAnzZimmer As Single = CSng(Post.PrimarySelected / AnzahlZimmer)
                                                                    Dim IntAnzZimmer As Integer = CType(roundup(DecAnzZimmer, 0), Integer)
                                                                    If IntAnzZimmer * AnzahlZimmer <> Post.PrimarySelected Then
                                                                        Dim asingled As Boolean = False
                                                                        For Each mixedpost As AddonPosten In ExclusivAddOn
                                                                            If mixedpost.Addon = Post.UID.ToString Then

                                                                                If mixedpost.Anzahl > 0 Then
                                                                                    If IntAnzZimmer > mixedpost.Anzahl Then
                                                                                        .FixAnzahl2 = mixedpost.Anzahl
                                                                                        mixedpost.Anzahl = 0
                                                                                    Else
                                                                                        mixedpost.Anzahl -= IntAnzZimmer
                                                                                        .FixAnzahl2 = IntAnzZimmer

                                                                                    End If
                                                                                End If
                                                                                asingled = True

                                                                            End If

                                                                        Next

                                                                        If Not asingled Then
                                                                            Dim neuMixed As New AddonPosten
                                                                            neuMixed.Addon = Post.UID.ToString
                                                                            neuMixed.Anzahl = Post.PrimarySelected - IntAnzZimmer
                                                                            ExclusivAddOn.Add(neuMixed)
                                                                            .FixAnzahl2 = IntAnzZimmer

                                                                        End If

                                                                    Else
                                                                        ' Even split: exactly PrimarySelected divided by the
                                                                        ' copy count, so 6 over 3 gives 2.
                                                                        .FixAnzahl2 = CSng(Post.PrimarySelected / AnzahlZimmer)
                                                                    End If

                                                                    If .FixAnzahl2 > iPersonen Then
                                                                        .FixAnzahl2 = iPersonen
                                                                    End If
                                                                Else
                                                                    ' Non-mixed add-ons use the same split without the
                                                                    ' cap at iPersonen.
                                                                    Dim DecAnzZimmer As Single = CSng(Post.PrimarySelected / AnzahlZimmer)
                                                                    Dim IntAnzZimmer As Integer = CType(roundup(DecAnzZimmer, 0), Integer)
                                                                    If IntAnzZimmer * AnzahlZimmer <> Post.PrimarySelected Then
                                                                        Dim asingled As Boolean = False
                                                                        For Each mixedpost As AddonPosten In ExclusivAddOn
                                                                            If mixedpost.Addon = Post.UID.ToString Then

                                                                                If mixedpost.Anzahl > 0 Then
                                                                                    If IntAnzZimmer > mixedpost.Anzahl Then
                                                                                        .FixAnzahl2 = mixedpost.Anzahl
                                                                                        mixedpost.Anzahl = 0
                                                                                    Else
                                                                                        mixedpost.Anzahl -= IntAnzZimmer
                                                                                        .FixAnzahl2 = IntAnzZimmer

                                                                                    End If
                                                                                End If
                                                                                asingled = True

                                                                            End If

                                                                        Next

                                                                        If Not asingled Then
                                                                            Dim neuMixed As New AddonPosten
                                                                            neuMixed.Addon = Post.UID.ToString
                                                                            neuMixed.Anzahl = Post.PrimarySelected - IntAnzZimmer
                                                                            ExclusivAddOn.Add(neuMixed)
                                                                            .FixAnzahl2 = IntAnzZimmer

                                                                        End If

                                                                    Else
                                                                        .FixAnzahl2 = CSng(Post.PrimarySelected / AnzahlZimmer)
                                                                    End If

                                                                End If

                                                                ' A slot with a count of 0 gets no price or article.
                                                                ' Continue For moves on to the next add-on, which
                                                                ' then takes the next slot number.
                                                                If .FixAnzahl2 = 0 Then Continue For
                                                                .FixEpreis2 = Post.PricePerPice
                                                                .FixArtikel2 = pp.CID & webAddOn.Artikel

                                                            ' Slot 3 repeats the slot 2 logic for the second
                                                            ' add-on.
                                                            Case 3

                                                                If webAddOn.BasisPreis <> Post.PricePerPice Then
                                                                    .FixAbwPr3 = True
                                                                Else
                                                                    .FixAbwPr3 = False
                                                                End If

                                                                If Post.Category = clsD21AddOn.cpromMixedAddOns Then
                                                                    Dim DecAnzZimmer As Single = CSng(Post.PrimarySelected / AnzahlZimmer)
                                                                    Dim IntAnzZimmer As Integer = CType(roundup(DecAnzZimmer, 0), Integer)
                                                                    If IntAnzZimmer * AnzahlZimmer <> Post.PrimarySelected Then
                                                                        Dim asingled As Boolean = False
                                                                        For Each mixedpost As AddonPosten In ExclusivAddOn
                                                                            If mixedpost.Addon = Post.UID.ToString Then

                                                                                If mixedpost.Anzahl > 0 Then
                                                                                    If IntAnzZimmer > mixedpost.Anzahl Then
                                                                                        .FixAnzahl3 = mixedpost.Anzahl
                                                                                        mixedpost.Anzahl = 0
                                                                                    Else
                                                                                        mixedpost.Anzahl -= IntAnzZimmer
                                                                                        .FixAnzahl3 = IntAnzZimmer

                                                                                    End If
                                                                                End If
                                                                                asingled = True

                                                                            End If

                                                                        Next

                                                                        If Not asingled Then
                                                                            Dim neuMixed As New AddonPosten
                                                                            neuMixed.Addon = Post.UID.ToString
                                                                            neuMixed.Anzahl = Post.PrimarySelected - IntAnzZimmer
                                                                            ExclusivAddOn.Add(neuMixed)
                                                                            .FixAnzahl3 = IntAnzZimmer

                                                                        End If

                                                                    Else
                                                                        .FixAnzahl3 = CSng(Post.PrimarySelected / AnzahlZimmer)
                                                                    End If

                                                                    If .FixAnzahl3 > iPersonen Then
                                                                        .FixAnzahl3 = iPersonen
                                                                    End If

                                                                Else
                                                                    Dim DecAnzZimmer As Single = CSng(Post.PrimarySelected / AnzahlZimmer)
                                                                    Dim IntAnzZimmer As Integer = CType(roundup(DecAnzZimmer, 0), Integer)
                                                                    If IntAnzZimmer * AnzahlZimmer <> Post.PrimarySelected Then
                                                                        Dim asingled As Boolean = False
                                                                        For Each mixedpost As AddonPosten In ExclusivAddOn
                                                                            If mixedpost.Addon = Post.UID.ToString Then

                                                                                If mixedpost.Anzahl > 0 Then
                                                                                    If IntAnzZimmer > mixedpost.Anzahl Then
                                                                                        .FixAnzahl3 = mixedpost.Anzahl
                                                                                        mixedpost.Anzahl = 0
                                                                                    Else
                                                                                        mixedpost.Anzahl -= IntAnzZimmer
                                                                                        .FixAnzahl3 = IntAnzZimmer

                                                                                    End If
                                                                                End If
                                                                                asingled = True

                                                                            End If

                                                                        Next

                                                                        If Not asingled Then
                                                                            Dim neuMixed As New AddonPosten
                                                                            neuMixed.Addon = Post.UID.ToString
                                                                            neuMixed.Anzahl = Post.PrimarySelected - IntAnzZimmer
                                                                            ExclusivAddOn.Add(neuMixed)
                                                                            .FixAnzahl3 = IntAnzZimmer

                                                                        End If

                                                                    Else
                                                                        .FixAnzahl3 = CSng(Post.PrimarySelected / AnzahlZimmer)
                                                                    End If

                                                                End If

                                                                If .FixAnzahl3 = 0 Then Continue For
                                                                .FixEpreis3 = Post.PricePerPice
                                                                .FixArtikel3 = pp.CID & webAddOn.Artikel

                                                            ' Slot 4 repeats the same logic. Here a zero count
                                                            ' skips the price and article through the If below
                                                            ' rather than through Continue For.
                                                            Case 4
                                                                If webAddOn.BasisPreis <> Post.PricePerPice Then
                                                                    .FixAbwPr4 = True
                                                                Else
                                                                    .FixAbwPr4 = False
                                                                End If

                                                                If Post.Category = clsD21AddOn.cpromMixedAddOns Then
                                                                    Dim DecAnzZimmer As Single = CSng(Post.PrimarySelected / AnzahlZimmer)
                                                                    Dim IntAnzZimmer As Integer = CType(roundup(DecAnzZimmer, 0), Integer)
                                                                    If IntAnzZimmer * AnzahlZimmer <> Post.PrimarySelected Then
                                                                        Dim asingled As Boolean = False
                                                                        For Each mixedpost As AddonPosten In ExclusivAddOn
                                                                            If mixedpost.Addon = Post.UID.ToString Then

                                                                                If mixedpost.Anzahl > 0 Then
                                                                                    If IntAnzZimmer > mixedpost.Anzahl Then
                                                                                        .FixAnzahl4 = mixedpost.Anzahl
                                                                                        mixedpost.Anzahl = 0
                                                                                    Else
                                                                                        mixedpost.Anzahl -= IntAnzZimmer
                                                                                        .FixAnzahl4 = IntAnzZimmer

                                                                                    End If
                                                                                End If
                                                                                asingled = True

                                                                            End If

                                                                        Next

                                                                        If Not asingled Then
                                                                            Dim neuMixed As New AddonPosten
                                                                            neuMixed.Addon = Post.UID.ToString
                                                                            neuMixed.Anzahl = Post.PrimarySelected - IntAnzZimmer
                                                                            ExclusivAddOn.Add(neuMixed)
                                                                            .FixAnzahl4 = IntAnzZimmer

                                                                        End If

                                                                    Else
                                                                        .FixAnzahl4 = CSng(Post.PrimarySelected / AnzahlZimmer)
                                                                    End If

                                                                    If .FixAnzahl4 > iPersonen Then
                                                                        .FixAnzahl4 = iPersonen
                                                                    End If

                                                                Else
                                                                    Dim DecAnzZimmer As Single = CSng(Post.PrimarySelected / AnzahlZimmer)
                                                                    Dim IntAnzZimmer As Integer = CType(roundup(DecAnzZimmer, 0), Integer)
                                                                    If IntAnzZimmer * AnzahlZimmer <> Post.PrimarySelected Then
                                                                        Dim asingled As Boolean = False
                                                                        For Each mixedpost As AddonPosten In ExclusivAddOn
                                                                            If mixedpost.Addon = Post.UID.ToString Then

                                                                                If mixedpost.Anzahl > 0 Then
                                                                                    If IntAnzZimmer > mixedpost.Anzahl Then
                                                                                        .FixAnzahl4 = mixedpost.Anzahl
                                                                                        mixedpost.Anzahl = 0
                                                                                    Else
                                                                                        mixedpost.Anzahl -= IntAnzZimmer
                                                                                        .FixAnzahl4 = IntAnzZimmer

                                                                                    End If
                                                                                End If
                                                                                asingled = True

                                                                            End If

                                                                        Next

                                                                        If Not asingled Then
                                                                            Dim neuMixed As New AddonPosten
                                                                            neuMixed.Addon = Post.UID.ToString
                                                                            neuMixed.Anzahl = Post.PrimarySelected - IntAnzZimmer
                                                                            ExclusivAddOn.Add(neuMixed)
                                                                            .FixAnzahl4 = IntAnzZimmer

                                                                        End If

                                                                    Else
                                                                        .FixAnzahl4 = CSng(Post.PrimarySelected / AnzahlZimmer)
                                                                    End If

                                                                End If
                                                                If .FixAnzahl4 <> 0 Then
                                                                    .FixEpreis4 = Post.PricePerPice
                                                                    .FixArtikel4 = pp.CID & webAddOn.Artikel
                                                                End If


                                                        End Select
                                                    End If
                                                Next

                                            End If
                                        End If

                                        ' The letter salutation and info line are built from the
                                        ' fields just set, and then SaveGast stores the guest.
                                        ' GastID is read back after the save and links the Base
                                        ' and service rows below.
                                        Dim Briefanrede As New ClsBriefAnrede(.Anrede, .Titel, .Vorname, .Name1, .Name2)
                                        .Briefanrede = Briefanrede.GetBriefanrede

                                        .InfoZeile = CreateInfozeile(aktGuest)


                                        .SaveGast()

                                        GastID = .GastID

                                    End With

                                    ' This average is used only for agency bookings. There the
                                    ' nightly charge is average price times persons.
                                    ' Example: 90 × 2 = 180.
                                    Dim GesamtPreis As Decimal = 0
                                    Dim PreisCount As Integer = 0
                                    For Each NACht As clsD21Night In AktZimmer.Nights
                                        For Each nRate As clsD21Rate In NACht.Rates
                                            PreisCount += 1
                                            GesamtPreis += nRate.PricePerPiece
                                        Next
                                    Next

                                    GesamtPreis = GesamtPreis / PreisCount


                                    ' One Base row per night ties the guest to the room for that
                                    ' date. The first night is flagged check-in and the night
                                    ' before departure check-out, so a one-night stay carries both
                                    ' flags on the same row.
                                    For Each aktNight As clsD21Night In AktZimmer.Nights

                                        Dim NewBase As New clsBase

                                        NewBase.CID = pp.CID
                                        NewBase.Datum = aktNight.Datum
                                        NewBase.AnzPers = iPersonen
                                        If aktNight.Datum = AAnreise Then
                                            NewBase.CheckINStatus = True
                                        End If

                                        If aktNight.Datum = Abreise.AddDays(-1) Then
                                            NewBase.CheckOutStatus = True
                                        End If

                                        NewBase.GastID = GastID
                                        NewBase.Rooms_ID = pp.CID + aktBearbZimmer
                                        NewBase.WarteZimmer = iWartezimmer

                                        mLetztesZimmer = aktBearbZimmer

                                        NewBase.SaveBasis()

                                        NewBase = Nothing

                                        ' Each rate with a price above 0 becomes a fixed service
                                        ' for that night. The article is looked up again by room
                                        ' UID and then by Artikelcode; if neither loads, no
                                        ' service is written for the rate.
                                        For Each nachtRate As clsD21Rate In aktNight.Rates

                                            If nachtRate.Price > 0 Then

                                                Dim ActWebArtikel As New ClsWebArtikel(AktZimmer.UID)

                                                If Not ActWebArtikel.Geladen Then

                                                    ActWebArtikel = New ClsWebArtikel(Artikelcode)

                                                End If

                                                If ActWebArtikel.Geladen Then

                                                    Dim NeuFixleist As New clsFixLeistung

                                                    NeuFixleist.CID = pp.CID
                                                    NeuFixleist.Datum = aktNight.Datum

                                                    ' Agency rows ignore the rate's own price, so each
                                                    ' night of each copy gets the same averaged charge.
                                                    ' Other rows get Price divided by the copy count;
                                                    ' for example, 240 over 2 rooms gives 120 per guest.
                                                    If FirmReserv Then

                                                        NeuFixleist.EPreis = GesamtPreis * CDec(iPersonen)
                                                        NeuFixleist.GPreis = NeuFixleist.EPreis
                                                        NeuFixleist.BasisPreis = NeuFixleist.EPreis
                                                    Else
                                                        NeuFixleist.EPreis = nachtRate.Price / CDec(AnzahlZimmer)
                                                        NeuFixleist.GPreis = NeuFixleist.EPreis
                                                        NeuFixleist.BasisPreis = NeuFixleist.EPreis

                                                    End If


                                                    NeuFixleist.GastID = GastID
                                                    NeuFixleist.gebucht = False
                                                    NeuFixleist.Pauschale = False
                                                    NeuFixleist.Hauptgruppen_ID = pp.CID & ActWebArtikel.Hauptgruppe
                                                    NeuFixleist.HauptgruppenArt = ActWebArtikel.HauptgruppenBereich
                                                    NeuFixleist.MwstKey = ActWebArtikel.MwStSchluessel
                                                    NeuFixleist.Bezeichnung = ActWebArtikel.Bezeichnung
                                                    Dim hstring As String = ActWebArtikel.Bezeichnung

                                                    ' The service is marked as differing whenever the
                                                    ' computed price is not the article's base price.
                                                    ' BasisPreis itself was just set to the charged
                                                    ' price.
                                                    If ActWebArtikel.BasisPreis <> NeuFixleist.EPreis Then
                                                        NeuFixleist.AbweichenderPreis = True
                                                    Else
                                                        NeuFixleist.AbweichenderPreis = False
                                                    End If

                                                    NeuFixleist.Anzahl = 1
                                                    NeuFixleist.Artikel_ID = pp.CID & ActWebArtikel.Artikel
                                                    ' Pauschale was set False above and is overwritten
                                                    ' here, True only for agency rows.
                                                    If FirmReserv Then
                                                        NeuFixleist.Pauschale = True
                                                    Else
                                                        NeuFixleist.Pauschale = False
                                                    End If

                                                    ' The description falls back from the article's text
                                                    ' to the rate name, and to a single space when both
                                                    ' are empty.
                                                    If NeuFixleist.Bezeichnung = "" Then NeuFixleist.Bezeichnung = nachtRate.Name

                                                    If NeuFixleist.Bezeichnung = "" Then NeuFixleist.Bezeichnung = " "


                                                    NeuFixleist.SaveFixteistung()

                                                    NeuFixleist = Nothing

                                                End If
                                            End If

                                        Next  '''''''' Raten eines Zimmer pro tag

                                        ''''''''''''''''''''Befüllen der zusatartikel

                                        If Not FirmReserv Then

                                            ' For non-agency rows, add-ons with SecondarySelected
                                            ' above 0 become nightly services, one per add-on,
                                            ' night and copy. They use the same split as the Fix
                                            ' slots but with MixedAddonList, keyed by add-on and
                                            ' date, so each night is split on its own. A zero
                                            ' count is not saved.
                                            For Each AddonPos As clsD21AddOn In Zimy.AddOns

                                                If AddonPos.SecondarySelected > 0 Then

                                                    Dim AddOnWebArtikel As New ClsWebArtikel(AddonPos.UID)

                                                    If AddOnWebArtikel.Geladen Then

                                                        Dim NeuFixleist As New clsFixLeistung

                                                        NeuFixleist.Datum = aktNight.Datum
                                                        NeuFixleist.CID = pp.CID

                                                        NeuFixleist.EPreis = AddonPos.PricePerPice
                                                        NeuFixleist.GastID = GastID
                                                        NeuFixleist.gebucht = False
                                                        NeuFixleist.Pauschale = AddOnWebArtikel.Pauschale
                                                        NeuFixleist.Hauptgruppen_ID = pp.CID & AddOnWebArtikel.Hauptgruppe
                                                        NeuFixleist.HauptgruppenArt = AddOnWebArtikel.HauptgruppenBereich
                                                        NeuFixleist.MwstKey = AddOnWebArtikel.MwStSchluessel
                                                        NeuFixleist.MwstKeyZusatz = AddOnWebArtikel.MwStSchluesselZusatz

                                                        If AddOnWebArtikel.BasisPreis <> NeuFixleist.EPreis Then
                                                            NeuFixleist.AbweichenderPreis = True
                                                        Else
                                                            NeuFixleist.AbweichenderPreis = False
                                                        End If

                                                        If AddonPos.Category = clsD21AddOn.cpromMixedAddOns Then
                                                            Dim DecAnzZimmer As Single = CSng(AddonPos.PrimarySelected / AnzahlZimmer)
                                                            Dim IntAnzZimmer As Integer = CType(roundup(DecAnzZimmer, 0), Integer)
                                                            If IntAnzZimmer * AnzahlZimmer <> AddonPos.PrimarySelected Then
                                                                Dim asingled As Boolean = False
                                                                For Each mixedpost As AddonPosten In MixedAddonList
                                                                    If mixedpost.Addon = AddonPos.UID.ToString And mixedpost.Datum = aktNight.Datum Then

                                                                        If mixedpost.Anzahl > 0 Then
                                                                            If IntAnzZimmer > mixedpost.Anzahl Then
                                                                                NeuFixleist.Anzahl = mixedpost.Anzahl
                                                                                mixedpost.Anzahl = 0
                                                                            Else
                                                                                mixedpost.Anzahl -= IntAnzZimmer
                                                                                NeuFixleist.Anzahl = IntAnzZimmer

                                                                            End If
                                                                        End If
                                                                        asingled = True

                                                                    End If

                                                                Next

                                                                If Not asingled Then
                                                                    Dim neuMixed As New AddonPosten
                                                                    neuMixed.Addon = AddonPos.UID.ToString
                                                                    neuMixed.Anzahl = AddonPos.PrimarySelected - IntAnzZimmer
                                                                    neuMixed.Datum = aktNight.Datum

                                                                    MixedAddonList.Add(neuMixed)
                                                                    NeuFixleist.Anzahl = IntAnzZimmer

                                                                End If


                                                            Else
                                                                NeuFixleist.Anzahl = CSng(AddonPos.PrimarySelected / AnzahlZimmer)
                                                            End If
                                                            ' Only mixed add-ons are capped at the person count.
                                                            If NeuFixleist.Anzahl > iPersonen Then
                                                                NeuFixleist.Anzahl = iPersonen
                                                            End If

                                                        Else
                                                            Dim DecAnzZimmer As Single = CSng(AddonPos.PrimarySelected / AnzahlZimmer)
                                                            Dim IntAnzZimmer As Integer = CType(roundup(DecAnzZimmer, 0), Integer)
                                                            If IntAnzZimmer * AnzahlZimmer <> AddonPos.PrimarySelected Then
                                                                Dim asingled As Boolean = False
                                                                For Each mixedpost As AddonPosten In MixedAddonList
                                                                    If mixedpost.Addon = AddonPos.UID.ToString And mixedpost.Datum = aktNight.Datum Then

                                                                        If mixedpost.Anzahl > 0 Then
                                                                            If IntAnzZimmer > mixedpost.Anzahl Then
                                                                                NeuFixleist.Anzahl = mixedpost.Anzahl
                                                                                mixedpost.Anzahl = 0
                                                                            Else
                                                                                mixedpost.Anzahl -= IntAnzZimmer
                                                                                NeuFixleist.Anzahl = IntAnzZimmer

                                                                            End If
                                                                        End If
                                                                        asingled = True

                                                                    End If

                                                                Next

                                                                If Not asingled Then
                                                                    Dim neuMixed As New AddonPosten
                                                                    neuMixed.Addon = AddonPos.UID.ToString
                                                                    neuMixed.Anzahl = AddonPos.PrimarySelected - IntAnzZimmer
                                                                    neuMixed.Datum = aktNight.Datum

                                                                    MixedAddonList.Add(neuMixed)
                                                                    NeuFixleist.Anzahl = IntAnzZimmer

                                                                End If
                                                            Else
                                                                NeuFixleist.Anzahl = CSng(AddonPos.PrimarySelected / AnzahlZimmer)
                                                            End If

                                                        End If

                                                        NeuFixleist.Artikel_ID = pp.CID & AddOnWebArtikel.Artikel

                                                        NeuFixleist.Bezeichnung = AddOnWebArtikel.Bezeichnung
                                                        If NeuFixleist.Bezeichnung = "" Then NeuFixleist.Bezeichnung = " "

                                                        ' GPreis is the unit price times this copy's count,
                                                        ' while BasisPreis is the article's own price rather
                                                        ' than the charged one.
                                                        NeuFixleist.GPreis = Convert.ToSingle(AddonPos.PricePerPice) * NeuFixleist.Anzahl
                                                        NeuFixleist.BasisPreis = AddOnWebArtikel.BasisPreis

                                                        If NeuFixleist.Anzahl <> 0 Then
                                                            NeuFixleist.SaveFixteistung()
                                                        End If


                                                        NeuFixleist = Nothing


                                                    End If

                                                End If
                                            Next


                                        End If

                                    Next 'Nacht eines Zimmers

                                    ' A booked copy jumps over the failure note, so
                                    ' hGelöschteErfolgreich stays False.
                                    GoTo lWeiter1

                                End If  '   mit Fehlerabbruch


                                ' Reached only when category or room was missing. The protocol
                                ' entry names the new reservation number.
                                hGelöschteErfolgreich = True
                                Dim FehlerNote As String = "FEHLBUCHUNG Reservierung " + neueRes.ToString

                                Fl.SchreibArbeitsProtokoll(FehlerNote, 0, "")
lWeiter1:

                                ' SetzeGesamtpreis runs only for booked copies. For a failed copy,
                                ' aktGuest is a fresh object that was never saved.
                                If Not hGelöschteErfolgreich Then

                                    aktGuest.SetzeGesamtpreis()

                                End If
                            Next
                        Next '  Zimmer

                        ' Links the channel row to the new number. DeletedSyreRio reads this
                        ' column to find the booking on a later change or cancellation.
                        Dim Sql = pp.ConD21DB.ImplantSQL("UPDATE Reservations SET ResiGoResNr={#} WHERE UID={#}", neueRes, Zimy.UID)
                        pp.ConD21DB.ExecuteNQ(Sql)


                        ' Written once per booked row, even if some copies failed above.
                        Dim ArbProtok As String = "Reservierung gebucht " + neueRes.ToString

                        Fl.SchreibArbeitsProtokoll(ArbProtok, 0, "")


                    ElseIf Zimy.Status = D21ResStates.CancelledEvent Then
                        ' A cancellation removes the local guests linked to this row's own UID.
                        ' When DeletedSyreRio returns 0, the case is logged and ResiGoResNr is set
                        ' to -1 instead of a booking number.
                        Dim StornoUID As Integer = Zimy.UID
                        Dim DeletedSyreRio As Integer = 0

                        Dim Sql As String

                        DeletedSyreRio = Me.DeletedSyreRio(StornoUID)
                        If DeletedSyreRio = 0 Then
                            Dim ERRLOG As String = pp.Path + "ERRLOG.txt"
                            My.Computer.FileSystem.WriteAllText(ERRLOG, "ACHTUNG!!! Keine Reservierung zu Cancellation gefunden. UID: " & Zimy.UID & vbNewLine, True)
                            DeletedSyreRio = -1
                        End If

                        ' The link column is written in both cases, so the cancel row carries
                        ' either the number read or -1.
                        Sql = pp.ConD21DB.ImplantSQL("UPDATE Reservations SET ResiGoResNr={#} WHERE UID={#}", DeletedSyreRio, Zimy.UID)
                        pp.ConD21DB.ExecuteNQ(Sql)

                        mAenderungSetzen = True

                    End If

                End If
            Catch

                ' Any exception in the row lands here. The row's UID goes to the work protocol and
                ' ERRLOG.txt, pp.ErrorBehandelt is set, and Comments is overwritten with the
                ' marker that the check at the top of the loop skips.
                Dim ArbText As String = "ACHTUNG!!! Fehlerhafte Daten von LANLAVIK erhalten. Lanlavik Nr.: " & Zimy.UID
                Fl.SchreibArbeitsProtokoll(ArbText, 0, "")
                Dim ERRLOG As String = pp.Path + "ERRLOG.txt"
                My.Computer.FileSystem.WriteAllText(ERRLOG, "ACHTUNG!!! Fehlerhafte Daten von LANLAVIK erhalten. Lanlavik Nr.: " & Zimy.UID & vbNewLine, True)
                pp.ErrorBehandelt = True
                Dim Sql = pp.ConD21DB.ImplantSQL("UPDATE Reservations SET Comments={$} WHERE UID={#}", "*****FEHLERHAFTE DATEN VON LANLAVIK*****", Zimy.UID)
                pp.ConD21DB.ExecuteNQ(Sql)


            End Try
        Next

        ' True if any row was taken up for booking or cancellation, whether or not it finished.
        Return mAenderungSetzen

    End Function

    ''' <summary>
    ''' Rounds up to the given number of digits for positive values: Math.Round away from zero, then
    ''' one step is added if that result fell below d. Example: 1.67 with 0 digits rounds to 2; 2.3
    ''' rounds to 2, which is below 2.3, so 3 is returned; 3.0 stays 3.
    ''' </summary>
    Function roundup(ByVal d As Double, ByVal digits As UInt16) As Double
        Dim r As Double = Math.Round(d, digits, MidpointRounding.AwayFromZero)

        If (r < d) Then

            Dim fraction As Double

            If (digits > 0) Then

                fraction = System.Convert.ToDouble(1) / Math.Pow(10.0, digits)

            Else

                fraction = 1.0

            End If

            Return r + fraction

        Else

            Return r

        End If
    End Function

    ''' <summary>
    ''' Returns a category's article code for a person count from the Categorys columns Aleistung1
    ''' to Aleistung4. Counts above 4 use column 4, and a count of 0 or below or an empty column
    ''' falls back to column 1. Example: 6 persons read Aleistung4, or Aleistung1 if that is empty.
    ''' With no category row the result is empty.
    ''' </summary>
    Private Function GetKatArtikel(ByVal Kategorie As String, ByVal Personen As Integer) As String

        If Personen > 4 Then Personen = 4

        Dim AnzArt As Integer
        Dim Katartikel As String = ""

        Dim sql As String = pp.ConDB.ImplantSQL("SELECT Aleistung1,Aleistung2,Aleistung3,Aleistung4 FROM Categorys WHERE  Categorys_ID ={$};", pp.CID + Kategorie)
        Dim dr As OleDbDataReader
        dr = pp.ConDB.ReaderRead(sql)
        If dr.Read Then
            AnzArt = Personen

            Select Case AnzArt

                Case 1
                    Katartikel = pp.ConDB.GetString(0, dr)
                Case 2
                    Katartikel = pp.ConDB.GetString(1, dr)
                Case 3
                    Katartikel = pp.ConDB.GetString(2, dr)
                Case 4
                    Katartikel = pp.ConDB.GetString(3, dr)
            End Select

            If Katartikel = "" Then
                Katartikel = pp.ConDB.GetString(0, dr)
            End If

        End If

        pp.ConDB.ReaderClos(dr)


        Return Katartikel


    End Function

    ''' <summary>
    ''' Cancels the local booking linked to a channel UID. Work is done only when the stored number
    ''' is above 0, and the number read is returned either way. Guest IDs are read into a list and
    ''' the reader is closed before the further queries and StornoGast run. Each room guest's
    ''' distinct category and date pairs go into iBuchList with the first two characters of the
    ''' category ID cut off.
    ''' </summary>
    Private Function DeletedSyreRio(ByVal UID As Integer) As Integer
        Dim SyreRioResnr As Integer = 0
        Dim Sql As String

        ' ResiGoResNr is read from the channel database, and the guests are searched in the local
        ' one under pp.CID followed by that number.
        Sql = pp.ConD21DB.ImplantSQL("SELECT ResiGoResNr FROM Reservations WHERE UID={#};", UID)

        SyreRioResnr = pp.ConD21DB.ExecuteSCInt(Sql)

        If SyreRioResnr > 0 Then
            ' Only active room guests (Gastart=0) are cancelled; the booking guest is not among
            ' them.
            Sql = pp.ConD21DB.ImplantSQL("SELECT GastID FROM Guests WHERE ReservNr={$} AND Gastart=0  And GInaktiv={!} ;", pp.CID & SyreRioResnr.ToString, False)
            Dim dr As OleDbDataReader = pp.ConDB.ReaderRead(Sql)
            Dim GastIDList As New List(Of Integer)
            Dim iBuchSave As FrmSylaza.iBuchSave
            While dr.Read
                GastIDList.Add(pp.ConDB.GetInt(0, dr))
            End While

            pp.ConDB.ReaderClos(dr)

            For Each GastID As Integer In GastIDList

                Sql = "SELECT DISTINCT Categorys_ID,Datum FROM Rooms INNER JOIN Base ON Rooms.Rooms_ID = Base.Rooms_ID WHERE GastID = {#} AND BInaktiv={!} ;"

                Sql = pp.ConDB.ImplantSQL(Sql, GastID, False)

                dr = pp.ConDB.ReaderRead(Sql)
                While dr.Read

                    iBuchSave = New FrmSylaza.iBuchSave

                    Dim iKat As String = pp.ConDB.GetString(0, dr)
                    ' Category IDs of two characters or fewer are kept as they are.
                    If iKat.Length > 2 Then

                        iBuchSave.Kat = iKat.Substring(2)
                    Else
                        iBuchSave.Kat = iKat
                    End If

                    iBuchSave.Datum = pp.ConDB.GetDate(1, dr)
                    Me.iBuchList.Add(iBuchSave)
                End While

                pp.ConDB.ReaderClos(dr)

                Me.StornoGast(GastID, "Storno durch Lanlavik")

            Next

            Dim ArbText As String = "Reservierung gelöscht " + SyreRioResnr.ToString
            Fl.SchreibArbeitsProtokoll(ArbText, 0, "")

        End If
        Return SyreRioResnr

    End Function

    ''' <summary>
    ''' Checks whether a room guest may be cancelled and returns a mode. 0 means the checks passed
    ''' and DIRSCANCEL was set to 1, or GastID was 0, or the number was too short. 1 means the
    ''' guest's accounts have unbilled, unreversed postings. 2 means this is the last room guest and
    ''' the GastArt=1 guest has such postings. 3 means a collected bill is dated off the working day
    ''' without the exception below.
    ''' </summary>
    Friend Function StornoGast(ByVal GastID As Integer, Optional ByVal StornoGrund As String = "") As Integer
        Select Case GastID

            Case 0
                Return 0

        End Select

        Dim BillList As New ArrayList
        Dim ActGuest As New ClsGast(GastID, False)

        Dim Stornomodus As Integer = 0  '    Storno ohne Auswirkung auf Konto
        Dim akt As Date = Now

        Fl.TeststringLen(StornoGrund, 100)

        Dim sql As String
        Dim ResNr As String

        sql = pp.ConDB.ImplantSQL("SELECT ReservNr FROM Guests WHERE GastID = {#}  And GInaktiv={!};", GastID, False)

        ResNr = pp.ConDB.ExecuteSCString(sql)

        ' ReservNr is pp.CID plus the number. Fewer than three characters is treated as unusable:
        ' it is logged, and 0 is returned without changes.
        If ResNr.Length < 3 Then
            Dim ERRLOG As String = pp.Path + "ERRLOG.txt"
            My.Computer.FileSystem.WriteAllText(ERRLOG, "Storno nicht möglich. Fehler in der Reservierungsnummer ; GastID = " + CStr(GastID) + " ResNr = " + ResNr, True)
            Return 0
        End If

        'haben wir nur einen Gast zur Reservierung

        sql = pp.ConDB.ImplantSQL("SELECT COUNT(GastID) as X FROM Guests WHERE GastArt=0 AND ReservNr={$}  And GInaktiv={!} ", ResNr, False)

        ' Only for the last active room guest are the GastArt=1 guest's open postings and billed
        ' accounts looked at.
        If pp.ConDB.ExecuteSCInt(sql) = 1 Then
            '    lautet die BillNr schon vorhanden?

            sql = "SELECT Count(BuchID) AS X" &
            " FROM Guests INNER JOIN (Konten INNER JOIN Buchungen ON Konten.KontoID = Buchungen.KontenID) ON Guests.GastID = Konten.GastID" &
            " WHERE Konten.Berechnet={!} AND Buchungen.Storno={!}" &
            " AND Guests.ReservNr={$} AND Guests.GastArt=1  And GInaktiv={!};"

            sql = pp.ConDB.ImplantSQL(sql, False, False, ResNr, False)
            Dim ActResiCount As Integer = pp.ConDB.ExecuteSCInt(sql)

            ' Open postings on the GastArt=1 guest give mode 2, which skips every check below.
            If ActResiCount > 0 Then
                Stornomodus = 2
            Else
                Stornomodus = 0
            End If

            sql = "SELECT Konten.BillNr" &
                " FROM Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID" &
                " WHERE Guests.ReservNr={$} AND Guests.GastArt=1 AND Konten.Berechnet={!}  And GInaktiv={!} ;"


            sql = pp.ConDB.ImplantSQL(sql, ResNr, True, False)

            Dim dr As OleDbDataReader
            dr = pp.ConDB.ReaderRead(sql)

            While dr.Read
                '    lautet die BillNr schon vorhanden?

                BillList.Add(pp.ConDB.GetString(0, dr))

            End While

            pp.ConDB.ReaderClos(dr)

        End If

        '    wenn nicht Stornomodus

        If Stornomodus = 0 Then
            Dim AktUblandKonto As Integer = 0
            sql = "SELECT Count(BuchID) AS X" &
                " FROM Konten INNER JOIN Buchungen ON Konten.KontoID = Buchungen.KontenID" &
                " WHERE Konten.GastID={#} AND Konten.Berechnet={!} AND Buchungen.Storno={!};"


            sql = pp.ConDB.ImplantSQL(sql, GastID, False, False)

            ' Unbilled, unreversed postings on this guest's own accounts; used after the bill
            ' check to choose between mode 0 and mode 1.
            AktUblandKonto = pp.ConDB.ExecuteSCInt(sql)

            sql = "SELECT Konten.BillNr" &
                    " FROM Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID" &
                    " WHERE Guests.GastID={#} AND Konten.Berechnet={!}  And GInaktiv={!};"


            sql = pp.ConDB.ImplantSQL(sql, GastID, True, False)
            Dim dr As OleDbDataReader

            dr = pp.ConDB.ReaderRead(sql)

            While dr.Read
                '    lautet die BillNr schon vorhanden?
                BillList.Add(pp.ConDB.GetString(0, dr))
            End While

            pp.ConDB.ReaderClos(dr)

            ' Checks the bills of this guest and, when collected above, those of the GastArt=1
            ' guest. Empty or missing numbers are skipped.
            If BillList.Count > 0 Then
                For Each BillNr As String In BillList

                    If BillNr Is Nothing Then Continue For

                    If BillNr = "" Then Continue For

                    '    sonst: falls das eine Rechnung ist, Abbruchmodus
                    sql = pp.ConDB.ImplantSQL("SELECT Billdate FROM Bills WHERE BillNr={$};", BillNr)

                    ' And binds tighter than Or, so a bill passes when it is dated
                    ' pp.Arbeitsdatum, or when pp.StornoNachAbschluss is on and the nation code is
                    ' none of DE, CH and AT. The first bill that passes neither test sets mode 3
                    ' and ends the loop.
                    If pp.ConDB.ExecuteSCDate(sql) = pp.Arbeitsdatum Or pp.StornoNachAbschluss And pp.NationKurzzeichen <> "DE" And pp.NationKurzzeichen <> "CH" And pp.NationKurzzeichen <> "AT" Then
                    Else
                        Stornomodus = 3
                        Exit For
                    End If

                Next

            End If

            ' With no blocking bill, the reservation gets DIRSCANCEL=1 only when the guest has no
            ' unbilled postings. Otherwise mode 1 is returned and nothing is written.
            If Stornomodus = 0 Then
                If AktUblandKonto = 0 Then

                    sql = pp.ConDB.ImplantSQL("UPDATE RESERVATIONS SET DIRSCANCEL={#} WHERE RESERVNR={$};", 1, ResNr)
                    pp.ConDB.ExecuteNQ(sql)
                    Stornomodus = 0

                Else

                    Stornomodus = 1

                End If

            End If

        End If

        Return Stornomodus

    End Function

    ''' <summary>
    ''' Cancels a whole reservation by its number without the pp.CID prefix. It returns 1 and
    ''' changes nothing while any guest row of it has unbilled, unreversed postings. Otherwise
    ''' billed accounts of active guests are collected, and Mel.Message(164) decides: 2 keeps the
    ''' bills, 3 stops with 0, and any other result reverses each bill through RechnungStorno. The
    ''' reservation is then set inactive and logged, returning 0. An empty number returns 0 at once.
    ''' </summary>
    Friend Function StornoReservierung(ByVal ReservierungsNR As String, Optional ByVal StornoGrund As String = "", Optional ByVal GeändertEvent As Boolean = True) As Integer
        Dim BillList As New ArrayList
        Dim ResNr As String = ReservierungsNR
        Dim FirmenID As String = pp.CID

        If Fl.IsLeerStr(ResNr) Then Return 0

        Dim akt As Date = Now

        Fl.TeststringLen(StornoGrund, 100)

        Dim sql As String

        '    haben ein Konto, das noch offen ist ?

        sql = "SELECT Count(buchID) AS X FROM (Guests AS G INNER JOIN Konten AS K ON G.GastID = K.GastID) INNER JOIN Buchungen AS B ON K.KontoID = B.KontenID" &
" WHERE G.ReservNr={$} AND K.Berechnet={!} AND B.Storno={!};"

        sql = pp.ConDB.ImplantSQL(sql, FirmenID & ResNr, False, False)


        If pp.ConDB.ExecuteSCInt(sql) = 0 Then

            ' Bills are gathered only from active guests, under pp.CID followed by the number.
            sql = "SELECT Konten.BillNr FROM Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID WHERE Guests.ReservNr={$} AND Konten.Berechnet={!}  And GInaktiv={!};"
            sql = pp.ConDB.ImplantSQL(sql, FirmenID & ResNr, True, False)


            Dim dr As OleDbDataReader
            dr = pp.ConDB.ReaderRead(sql)
            While dr.Read
                '    lautet die BillNr schon vorhanden?

                BillList.Add(pp.ConDB.GetString(0, dr))

            End While

            pp.ConDB.ReaderClos(dr)

            If BillList.Count > 0 Then


                Select Case Mel.Message(164)

                    Case 2

                        BillList.Clear()

                    Case 3

                        Return 0

                End Select

            End If

            ' Runs over the bills still in the list; after result 2 the list is empty and no bill
            ' is reversed.
            For Each BillNr As String In BillList

                sql = pp.ConDB.ImplantSQL("SELECT KontoID FROM Konten WHERE BillNr={$};", BillNr)

                Dim Konto As Integer = pp.ConDB.ExecuteSCInt(sql)

                'Storno der Rechnung mit Konto
                If Konto <> 0 And BillNr.Length > 3 Then
                    ' BillNr is stored with a two-character lead that is cut off here;
                    ' RechnungStorno adds pp.CID back for the Bills rows.
                    RechnungStorno(Konto, BillNr.Substring(2), False)
                End If

            Next

            ' The reservation row is set inactive, not deleted.
            sql = "UPDATE Reservations SET RInaktiv={!} WHERE ReservNr={$};"
            sql = pp.ConDB.ImplantSQL(sql, True, FirmenID & ResNr)

            pp.ConDB.ExecuteNQ(sql)
            Fl.SchreibArbeitsProtokoll(Mu.TransText("Gesamte Reservierung gelöscht:"), 0, ResNr)

            Return 0

        Else

            Return 1

        End If

    End Function
    ''' <summary>
    ''' Reverses one bill. RechNr is the number without the pp.CID lead and must equal the account's
    ''' BillNr; otherwise message 144 is shown unless Auto is set. The account is reset to unbilled
    ''' and saved, the number goes to BillRettNum, the balance is recomputed, and with a cash book
    ''' its entry is removed.
    ''' </summary>
    Friend Sub RechnungStorno(ByVal Konto As Integer, ByVal RechNr As String, ByVal Optional Auto As Boolean = False)
        Dim sql As String
        Dim BillType As Integer

        ' An empty number or an account ID below 1 ends at once without a message.
        If RechNr.Length < 1 Or Konto < 1 Then Exit Sub

        BillType = 0

        Dim ActKonto As New ClsKonto(Konto)

        If ActKonto.BillNr <> RechNr Or RechNr.Length < 3 Then

            If Not Auto Then Mel.Message(144)
            Exit Sub
        End If

        With ActKonto

            ' Type and GastID are taken before the account is cleared and saved.
            BillType = .BillType
            Dim GastID As Integer = .GastID
            .BillNr = ""
            .BillDate = Dris21StartModul.MinDatum
            .Berechnet = False
            .SaveKonto(False)

            ' The freed number is stored in BillRettNum with its type and pp.CID, without the
            ' prefix.
            sql = pp.ConDB.ImplantSQL("INSERT INTO BillRettNum (RechnungsNr, BillType, CID) VALUES ({$},{#},{$});", RechNr, BillType, pp.CID)

            pp.ConDB.ExecuteNQ(sql)
            ActKonto = Nothing
            Fl.SchreibArbeitsProtokoll(Mu.TransText("Rechnung storniert:") & " " & RechNr, GastID, "")

            SaldoEintragenTotal(GastID, Konto)

            If pp.Kassenbuch Then

                ' The bill date must be read here, before the Bills row is deleted at the end. If
                ' no row is found, BillDate keeps its default value.
                sql = pp.ConDB.ImplantSQL("SELECT Billdate FROM Bills WHERE BillNr={$};", pp.CID & RechNr)

                Dim dr As OleDbDataReader
                Dim BillDate As Date

                dr = pp.ConDB.ReaderRead(sql)

                If dr.Read Then
                    BillDate = pp.ConDB.GetDate(0, dr)
                End If
                pp.ConDB.ReaderClos(dr)

                Dim KassBuchKor As New clsKassenbuchung

                KassBuchKor.DeleteKassenbuchEintrag(pp.CID & RechNr, BillDate)


            End If

        End With

        ' Bills and OPVerwaltung rows are keyed with pp.CID in front of the number.
        sql = pp.ConDB.ImplantSQL("DELETE FROM Bills WHERE BillNr={$};", pp.CID & RechNr)

        pp.ConDB.ExecuteNQ(sql)

        sql = pp.ConDB.ImplantSQL("DELETE FROM OPVerwaltung WHERE BillNr={$};", pp.CID & RechNr)
        pp.ConDB.ExecuteNQ(sql)

    End Sub


    ''' <summary>
    ''' Builds a search line from Name1, Name2, Vorname, Anrede, Titel, PLZ, Ort and Strasse in that
    ''' order, each trimmed and followed by a space, skipping empty fields. In the street, CR
    ''' becomes a space and LF is removed. Results over 100 characters are cut to 100 and trimmed,
    ''' while shorter ones keep their trailing space. Example: Name1 A, Vorname B and Ort C give "A
    ''' B C ".
    ''' </summary>
    Private Function CreateInfozeile(ByVal G As clsGuest) As String
        Dim s As String = ""

        Dim sb As New Text.StringBuilder(100)
        If Not Fl.IsLeerStr(G.Name1) Then
            sb.Append(G.Name1.Trim & " ")

        End If

        If Not Fl.IsLeerStr(G.Name2) Then
            sb.Append(G.Name2.Trim & " ")
        End If

        If Not Fl.IsLeerStr(G.Vorname) Then
            sb.Append(G.Vorname.Trim & " ")
        End If

        If Not Fl.IsLeerStr(G.Anrede) Then
            sb.Append(G.Anrede.Trim & " ")
        End If

        If Not Fl.IsLeerStr(G.Titel) Then
            sb.Append(G.Titel.Trim & " ")
        End If

        If Not Fl.IsLeerStr(G.PLZ) Then
            sb.Append(G.PLZ.Trim & " ")
        End If

        If Not Fl.IsLeerStr(G.Ort) Then
            sb.Append(G.Ort.Trim & " ")
        End If

        If Not Fl.IsLeerStr(G.Strasse) Then
            Dim ss As String = G.Strasse.Replace(Chr(13), " "c)
            ss = ss.Replace(Chr(10), "")
            sb.Append(ss.Trim & " ")
        End If

        s = sb.ToString

        If s.Length > 100 Then
            s = s.Substring(0, 100).Trim
        End If

        sb = Nothing

        Return s

    End Function
    ''' <summary>
    ''' Sets iKategorie from the category whose WebresKennung equals the given channel UID, cutting
    ''' the first two characters off Categorys_ID. With several matches the last one read wins. With
    ''' none, iKategorie keeps its value, which the caller has just cleared.
    ''' </summary>
    Private Sub GetKategorie(ByVal KatID As Integer)

        Dim sql As String

        sql = pp.ConDB.ImplantSQL("SELECT Categorys_ID FROM Categorys WHERE WebresKennung={$};", KatID.ToString)

        Dim dr As OleDbDataReader = pp.ConDB.ReaderRead(sql)

        While dr.Read

            Me.iKategorie = pp.ConDB.GetString(0, dr).Substring(2)

        End While

        pp.ConDB.ReaderClos(dr)

    End Sub

    ''' <summary>
    ''' Finds a room for the stay in steps, each tried only if the ones before found nothing: the
    ''' given category, then GetAutozimmer overloads by person count and by dates with persons, and
    ''' last a waiting room. iNeueKategorie is cleared first and set whenever a fallback or the
    ''' default rule chose the category.
    ''' </summary>
    Private Function GetZimmer(ByVal Kateegorie As String, ByVal Anreise As Date, ByVal Abreise As Date, ByVal Personen As Integer) As String

        Dim ZimRet As String = ""

        iNeueKategorie = ""
        iWartezimmer = False

        Dim ActAuto As New ClsAutoZimmer
        ActAuto.NurDurchgehendFrei = True

        ZimRet = ActAuto.GetAutozimmer(Kateegorie, Anreise, Abreise, 0)
        If ZimRet.Length = 0 Then
            ZimRet = ActAuto.GetAutozimmer(Personen, Anreise, Abreise, 0)
            iNeueKategorie = ActAuto.GefundeneKategorie
        End If

        If ZimRet.Length = 0 Then
            ZimRet = ActAuto.GetAutozimmer(Anreise, Abreise, 0, Personen)
            iNeueKategorie = ActAuto.GefundeneKategorie
        End If

        ' When neither the caller nor a fallback gave a category, the default category for the
        ' person count is used and logged, and the waiting-room step below then searches it.
        If iNeueKategorie = "" And Kateegorie = "" Then
            iNeueKategorie = ActAuto.GetDefaultCategory(Personen)
            If cConfig.Log = 1 Then
                Dim Logfilename As String = pp.Path + "Dirs21Send.LOG"


                My.Computer.FileSystem.WriteAllText(Logfilename, DateAndTime.Now.ToString + " Kategorie geändert - ALT: " + Kateegorie + " NEU: " + iNeueKategorie + vbNewLine, True)
            End If
            Kateegorie = iNeueKategorie

        End If
        ' Waiting-room fallback: it reports the category searched as the new one and sets
        ' iWartezimmer, whatever GetAutoWartezimmer returns.
        If ZimRet.Length = 0 Then
            ZimRet = ActAuto.GetAutoWartezimmer(Kateegorie, Anreise, Abreise)
            iWartezimmer = True
            iNeueKategorie = Kateegorie
            If cConfig.Log = 1 Then
                Dim Logfilename As String = pp.Path + "Dirs21Send.LOG"


                My.Computer.FileSystem.WriteAllText(Logfilename, DateAndTime.Now.ToString + " Wartezimmer erzwungen" + vbNewLine, True)
            End If
        End If

        ActAuto = Nothing

        Return ZimRet


    End Function

    ''' <summary>
    ''' Finds an unused short name in Kunden. It tries NAME1, then NAME1 NAME2, then adds the first
    ''' name, each cut to 16 characters. After that it tries NAME1 with a counter, cut to 14
    ''' characters. Example: with MEIER and MEIER HANS both taken, it tries MEIER1, MEIER2 and so
    ''' on. An empty family name returns an empty string, and with 1 to 99 all taken it returns Unbekannt.
    ''' </summary>
    Private Function Autokurzname(ByVal Name1 As String, ByVal Name2 As String, ByVal Vorname As String) As String

        Dim i As Integer
        Autokurzname = ""
        If Fl.IsLeerStr(Name1) Then Return ""

        Dim ValidName As Boolean = True
        Dim sql As String = "SELECT COUNT(Kurzname) FROM Kunden WHERE Kurzname={$};"
        Dim RootName As String = Name1.ToUpper.Trim

        If RootName.Length > 16 Then RootName = RootName.Substring(0, 16)
        ' Each step counts Kunden rows that have the candidate as Kurzname; a count of 0 ends the
        ' search with that candidate as RootName.
        Dim Count As Integer = pp.ConDB.ExecuteSCInt(pp.ConDB.ImplantSQL(sql, RootName))

        '----------------------------------Address: Name1---------------------------------------

        If Count > 0 Then

            '--------------------------------Address: Name1 + Name2-----------------------------------

            RootName = (RootName + " " + Name2.ToUpper).Trim
            ' Name2 and then Vorname are appended to the already cut candidate, so each step
            ' builds on the previous 16-character form.
            If RootName.Length > 16 Then RootName = RootName.Substring(0, 16)
            Count = pp.ConDB.ExecuteSCInt(pp.ConDB.ImplantSQL(sql, RootName))
            If Count > 0 Then

                '---------------------------------Address: Name1 + Name2 + Vorname--------------------------------
                RootName = (RootName + " " + Vorname.ToUpper).Trim
                If RootName.Length > 16 Then RootName = RootName.Substring(0, 16)
                Count = pp.ConDB.ExecuteSCInt(pp.ConDB.ImplantSQL(sql, RootName))
                If Count > 0 Then

                    ' Counter names are cut so the name stays within 14 characters: with i = 7 the
                    ' root is cut to 13 characters plus "7", and with i = 12 to 12 characters plus
                    ' "12". i stays 0 when an earlier step found a free name, and it is 100 after
                    ' the loop only when all numbers were taken.
                    For i = 1 To 99

                        RootName = Name1.ToUpper.Trim
                        If RootName.Length > 14 - i.ToString.Length Then RootName = RootName.Substring(0, 14 - i.ToString.Length)
                        RootName = RootName & i.ToString
                        Count = pp.ConDB.ExecuteSCInt(pp.ConDB.ImplantSQL(sql, RootName))
                        If Count = 0 Then Exit For

                    Next


                End If

            End If


        End If

        If i > 99 Then
            Return "Unbekannt"
        Else
            Return RootName

        End If

    End Function

    ''' <summary>
    ''' Numbered short name for further room copies. The Kurzname of the reservation's GastArt=1
    ''' guest, cut to 13 characters, is padded with dots to 16, and a counter overwrites the end.
    ''' Example: root ABC gives ABC............1, then ABC............2 when the first is already
    ''' used by an active guest of the same reservation.
    ''' </summary>
    Private Function Autokurzname(ByVal ResNr As String, Optional ByVal CounterReset As Boolean = False) As String

        Dim FNr As String = pp.CID
        Dim s As String = ""
        Dim Kurzname As String = ""
        Dim sql As String = ""
        Dim count As String = ""
        Dim aktResNr As String = ""
        Dim RootName As String = ""
        Static Zaehler As Integer

        ' aktResNr is a fresh empty local on each call, so with any non-empty ResNr this branch
        ' runs every time: the counter restarts at 0, the root name is read again, and the ReTry
        ' loop counts up from 1.
        If CounterReset Or aktResNr <> ResNr Then

            Zaehler = Nothing
            sql = pp.ConDB.ImplantSQL("SELECT Kurzname FROM Guests WHERE GastArt=1 AND ReservNr = {$}  And GInaktiv={!} ;", FNr & ResNr, False)
            count = pp.ConDB.ExecuteSCString(sql)
            RootName = count
            aktResNr = ResNr

        Else
            count = RootName
        End If

        If count.Length > 13 Then count = count.Substring(0, 13)

' The ReTry loop ends at the first name not used by an active guest of this reservation; names in
' other reservations are not checked.
ReTry:

        s = (count + "................").Substring(0, 16)

        Zaehler = Zaehler + 1

        Kurzname = Format(Zaehler)
        Mid$(s, 17 - Len(Kurzname)) = Kurzname
        sql = pp.ConDB.ImplantSQL("SELECT Top 1 Kurzname FROM Guests WHERE Kurzname = {$} AND ReservNr = {$}  And GInaktiv={!} ;", s, FNr & ResNr, False)

        Kurzname = pp.ConDB.ExecuteSCString(sql)
        If Kurzname = s Then GoTo ReTry

        Return s


    End Function
    ''' <summary>
    ''' Reads the company's last reservation number from Companys, with a non-numeric value counted
    ''' as 1. It then counts up until CID plus the number is not an active reservation, stores that
    ''' number as the new counter, and returns it. Example: a stored 41 tries 42; if 42 is active,
    ''' 43 is stored and returned.
    ''' </summary>
    Private Function IncrementResNr() As Integer

        Dim FirmenID As String = pp.CID
        Dim resStr As String
        Dim res As Integer
        Dim sql As String = pp.ConDB.ImplantSQL("SELECT ReservierungsNr FROM Companys Where CID={$};", FirmenID)

        resStr = pp.ConDB.ExecuteSCString(sql)
        If IsNumeric(resStr) Then
            res = CInt(resStr)
        Else
            res = 1
        End If

Nummer:

        res = res + 1

        resStr = res.ToString

        If resStr.Length > 8 Then resStr = "1"

        If pp.ConDB.ExecuteSCString(pp.ConDB.ImplantSQL("SELECT ReservNr FROM Reservations Where CID={$} and ReservNr={$} AND RInaktiv={!};", FirmenID, FirmenID & resStr, False)) = FirmenID & resStr Then

            GoTo Nummer

        Else

            pp.ConDB.ExecuteNQ(pp.ConDB.ImplantSQL("UPDATE Companys SET ReservierungsNr={$} WHERE CID={$};", resStr, FirmenID))
            Return res
        End If


    End Function

End Class
