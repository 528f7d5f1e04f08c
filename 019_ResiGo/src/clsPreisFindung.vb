''' <summary>
''' Computes the price of booking one article over a stay, night by night. The constructor first
''' builds one ClsEinzelTagespreis per night in TestEvents, attaching the event, price list and
''' special price found for that day. ErmittelPreisBasis then loads the article, adds its
''' arrangement extras and prices each day, either directly through ErmittlePreis or, for package
''' articles, through PauschalPreiseSetzen, which also ends in ErmittlePreis. ErmittlePreis is the
''' only place that adds into the running totals, which the read-only properties expose as sums and
''' per-night averages. Status is negative when the article, the package or the package date window
''' fails, or holds the number of fixed days a stay falls short of.
''' </summary>
Friend Class clsPreisFindung
    Private mGesamtpreisSonder As Decimal
    Private mGesamtpreis As Decimal
    Private mFixPreis As Boolean
    Private mRabattErlaubt As Boolean
    Private mProPerson As Boolean
    Private mPauschale As Boolean
    Private mEinmalBuchen As Boolean
    Private mFixTage As Integer
    Private mZuschlag As Decimal
    Private mVerlaegerung As Decimal
    Private mRettBasisPreis As Decimal
    Private mRettBasispreisAb As Decimal
    Private mRettZuschlag As Decimal
    Private mArtikel As String
    Private mFixPreisliste As String
    Private mKategorie As String
    Private mPersonen As Integer
    Private mVon As Date
    Private mBis As Date
    Private mAnzNacht As Integer
    Private BasisPreis As Decimal
    Private Abdatum As Date
    Private BasisPreisAb As Decimal
    Private mHauptgruppe As String
    Private mHauptgruppenArt As HauptgruppenArten
    Private mArtikelBezeichnung As String
    Private mMwstKey As Integer
    Private mMwstKeyZusatz As Integer
    Private mRechnungZusatztext As String = ""
    Private cArtikel As clsArticle
    Private cPreisliste As clsPreislisten
    Private mArrangementTagesPreis As Decimal
    Private mArrangementGesamtPreis As Decimal
    Private mIsArrangementEnthalten As Boolean = False
    Private mPreisliste As String

    Private Bp0 As Decimal
    Private Bp1 As Decimal
    Private Bp2 As Decimal
    Private Bp3 As Decimal
    Private abN1 As Integer
    Private abN2 As Integer
    Private abN3 As Integer
    Private ABp0 As Decimal
    Private ABp1 As Decimal
    Private ABp2 As Decimal
    Private ABp3 As Decimal
    Private Rt0 As String
    Private Rt1 As String
    Private Rt2 As String
    Private Rt3 As String

    Private mStatus As Integer
    Private Rdr As OleDb.OleDbDataReader
    Private ZwangsPreisliste As Boolean
    Private TagList As New ArrayList
    Private obPauschale As ClsPauschale

    Friend Sub New(ByVal Anreise As Date, ByVal Abreise As Date, ByVal Artikel As String, _
                   ByVal Preisliste As String, ByVal Kategorie As String, ByVal Personen As Integer)

        ' With an empty article code nothing is computed: TagList stays empty and every total and
        ' Status stay at 0. A non-empty Preisliste forces that list for every night and suppresses
        ' the event and special-price lookups in TestEvents.
        If modResiStart.Fl.IsLeerStr(Artikel) = False Then

            If modResiStart.Fl.IsLeerStr(Preisliste) = False Then
                mFixPreisliste = Preisliste
                ZwangsPreisliste = True
            Else
                ZwangsPreisliste = False
                mFixPreisliste = ""
            End If

            mPersonen = Personen
            ' Person counts below 1 are raised to 1, so per-person arrangement prices never become
            ' zero or negative.
            If mPersonen < 1 Then mPersonen = 1
            mKategorie = Kategorie
                ' mBis is the last night, not the departure day: arriving on the 1st and leaving
                ' on the 4th gives the nights of the 1st to the 3rd and mAnzNacht 3. Equal dates
                ' put mBis before mVon, which gives no day entries and mAnzNacht 0.
                mBis = DateAdd(DateInterval.Day, -1, Abreise)
                mVon = Anreise
                mAnzNacht = DateDiff(DateInterval.Day, Anreise, Abreise)
                mArtikel = Artikel
                ' Order matters: TestEvents fills TagList, which ErmittelPreisBasis then walks to
                ' price each day.
                Call TestEvents()
                Call ErmittelPreisBasis()

        End If
    End Sub

    ''' <summary>
    ''' Builds TagList with one entry per night, stepping through OLE Automation day numbers from
    ''' mVon to mBis inclusive. Each entry starts with the fixed price list (empty if none). Unless
    ''' a list is forced, the entry may then take the list of the highest-priority matching event
    ''' and a special price for the room category.
    ''' </summary>
    Private Sub TestEvents()
        Dim Datum As Double
        Dim BisTag As Double
        BisTag = mBis.ToOADate
        For Datum = mVon.ToOADate To BisTag
            Dim cEinzeltagespreis As New ClsEinzelTagespreis
            Dim StrSQL As String
            Dim strWochentag As String
            Dim TagesDatum As Date
            TagesDatum = Date.FromOADate(Datum)
            cEinzeltagespreis.Datum = TagesDatum
            cEinzeltagespreis.Ereignis = ""

            cEinzeltagespreis.Preisliste = mFixPreisliste

            If ZwangsPreisliste = False Then

                ' Shifting the date back one day before DatePart (Sunday = 1 by default) makes
                ' Monday give T1 and Sunday T7, which names the weekday column of Events.
                strWochentag = "T" & DatePart(DateInterval.Weekday, cEinzeltagespreis.Datum.AddDays(-1)).ToString

                ' Only the first row counts, ordered by group priority and then by event priority;
                ' ImplantSQL fills {@} and {!} from the day and True.
                StrSQL = "SELECT TOP 1 Events.Events_ID, Events.Bezeichnung, Events.Preislisten_ID" & _
                        " FROM EventGroups INNER JOIN Events ON EventGroups.EventGroups_ID = Events.EventGroups_ID WHERE" & _
                        " ({@} Between Von And Bis)" & _
                        " AND (" & strWochentag & "={!}) ORDER BY EventGroups.Prioritaet, Events.Prioritaet;"
                StrSQL = modResiStart.Fl.ImplantSQL(StrSQL, TagesDatum, True)
                Rdr = modResiStart.Con.ReaderRead(StrSQL)

                If Rdr.Read Then
                    Dim TempStr As String
                    TempStr = modResiStart.Fl.GetString(0, Rdr)
                    ' Each ID is used only when it is longer than two characters, and its first
                    ' two characters are dropped. A matching event without a usable price list ID
                    ' keeps the fixed list, which is empty on this path.
                    If TempStr.Length > 2 Then
                        cEinzeltagespreis.Ereignis = TempStr.Substring(2)
                        TempStr = modResiStart.Fl.GetString(2, Rdr)
                        If TempStr.Length > 2 Then
                            cEinzeltagespreis.Preisliste = TempStr.Substring(2)
                        End If
                    End If
                End If
                ' The reader is closed on every night before the special-price query runs.
                modResiStart.Con.ReaderClos(Rdr)

                ' Special prices are looked up only when a category is given; ErmittlePreis later
                ' treats a Sonderpreis of 0 as no special price for that night.
                If mKategorie <> "" Then
                    Dim SonderPersonen As Integer = mPersonen
                    If SonderPersonen < 1 Then SonderPersonen = 1
                    ' The clamp applies to the special price lookup only, so per-person add-on
                    ' prices in ErmittelPreisBasis use the full person count.
                    If SonderPersonen > 4 Then SonderPersonen = 4

                    StrSQL = "SELECT Preis FROM Sonderpreise WHERE Categorys_ID={$} AND Datum={@} AND Personen={#};"
                    StrSQL = modResiStart.Fl.ImplantSQL(StrSQL, modResiStart.Cnf.CID & mKategorie, TagesDatum, SonderPersonen)
                    cEinzeltagespreis.Sonderpreis = modResiStart.Con.ExecuteSCDec(StrSQL)
                End If
            Else
                cEinzeltagespreis.Preisliste = mFixPreisliste
            End If

            TagList.Add(cEinzeltagespreis)

        Next
    End Sub

    ''' <summary>
    ''' Loads the article, caches its prices and flags, sums the per-night arrangement extras and
    ''' then prices every TagList entry. If the article cannot be loaded, Status becomes -1 and the
    ''' method exits, leaving every entry unpriced.
    ''' </summary>
    Private Sub ErmittelPreisBasis()
        Dim tp As New ClsEinzelTagespreis
        Dim AktPreisliste As String = ""

        cArtikel = New clsArticle(mArtikel)

        If cArtikel.ArtikelGeladen = False Then
            mStatus = -1
            Exit Sub
        Else
            mStatus = 0
        End If

        With cArtikel
            BasisPreis = .BasisPreis
            Abdatum = .NeuerPreisAbDatum
            BasisPreisAb = .BasisPreisAbDatum
            mFixPreis = .Fixpreis
            mProPerson = .ProPerson
            mPauschale = .Pauschale
            mHauptgruppe = .Hauptgruppe
            mHauptgruppenArt = .HauptgruppenBereich
            mArtikelBezeichnung = .Bezeichnung
            mMwstKey = .MwStSchluessel
            mMwstKeyZusatz = .MwStSchluesselZusatz
            mRechnungZusatztext = .RechnungZusatztext
            mRabattErlaubt = .RabattElaubt
        End With


        ' The original base prices are kept because PauschalPreiseSetzen overwrites BasisPreis and
        ' BasisPreisAb night by night and restores them from these copies.
        mRettBasisPreis = BasisPreis
        mRettBasispreisAb = BasisPreisAb

        ' Only arrangement items of type StandartArtikel count, and each is rounded to 2 places
        ' before it is added to the per-night extras. Example: EPreis 12.50, Anzahl 2, per person,
        ' 3 persons adds 75.00 per night; the same item without per person adds 25.00.
        If cArtikel.IsArrangemntsEnthalten = True Then
            mIsArrangementEnthalten = True
            For Each Arrangement As clsArrangement In cArtikel.Arrangements
                Dim strZusatzartikel As String

                strZusatzartikel = Arrangement.ZusatzArtikel

                ' One database query per arrangement item decides whether its price is multiplied
                ' by the full person count.
                Dim isProPerson As Boolean = TestProperson(strZusatzartikel)


                If Arrangement.Typ = EinzelArtikelTypen.StandartArtikel Then
                    If isProPerson = True Then
                        mArrangementTagesPreis += modResiStart.Fl.CommercialRound(CType(Arrangement.EPreis, Single) * Arrangement.Anzahl * mPersonen, 2)
                    Else
                        mArrangementTagesPreis += modResiStart.Fl.CommercialRound(CType(Arrangement.EPreis, Single) * Arrangement.Anzahl, 2)
                    End If
                End If

            Next
        Else
            mIsArrangementEnthalten = False
        End If


        cArtikel = Nothing

        ' A forced list is loaded once here for normal articles only; package articles never load
        ' a list, so their nights get their price from BasisPreis under the package rules.
        If mPauschale = True Then
            ZwangsPreisliste = False
        ElseIf ZwangsPreisliste = True Then


            Call GetPreislistenDaten(mFixPreisliste)

        End If

        For Each tp In TagList

            tp.EinmalBuchen = mEinmalBuchen

            If mPauschale = False Then
                ' The price list is reloaded only when it differs from the previous night's list,
                ' so consecutive nights on the same list share one load. Example: the lists A, A,
                ' B, A trigger three loads.
                If AktPreisliste <> tp.Preisliste Then

                    If tp.Preisliste.Length > 0 Then
                        Call GetPreislistenDaten(tp.Preisliste)
                    Else
                        ' A night without a price list clears the cached tiers; ErmittlePreis then
                        ' skips the list branch and uses the article base price.
                        Bp0 = Nothing
                        Bp1 = Nothing
                        Bp2 = Nothing
                        Bp3 = Nothing
                        abN1 = Nothing
                        abN2 = Nothing
                        abN3 = Nothing
                        ABp0 = Nothing
                        ABp1 = Nothing
                        ABp2 = Nothing
                        ABp3 = Nothing
                    End If

                    AktPreisliste = tp.Preisliste
                End If

                tp.SummeZusatzArtikel = mArrangementTagesPreis
                tp.Bezeichnung = mArtikelBezeichnung
                Call ErmittlePreis(tp)

            ElseIf mPauschale = True Then

                tp.SummeZusatzArtikel = mArrangementTagesPreis
                Dim Zustand As Integer

                ' A nonzero result stops all pricing; nights already priced stay in the totals and
                ' later nights keep Epreis 0.
                Zustand = PauschalPreiseSetzen(tp)
                If Zustand Then Exit Sub

            End If


        Next


    End Sub


    ''' <summary>
    ''' Returns the ProPerson flag of any article, looked up by the article code prefixed with
    ''' Cnf.CID.
    ''' </summary>
    Private Function TestProperson(ByVal Artikel As String) As Boolean
        Dim StrSQL As String

        StrSQL = modResiStart.Fl.ImplantSQL("SELECT ProPerson FROM Artikel WHERE Artikel_ID ={$};", modResiStart.Cnf.CID & Artikel)
        Return modResiStart.Con.ExecuteSCBool(StrSQL)

    End Function


    ''' <summary>
    ''' Prepares one night of a package article and prices it through ErmittlePreis. The first call
    ''' loads the package, checks the stay against the event window and the fixed-day count, and
    ''' picks the surcharge and extension price for the category; later calls reuse obPauschale.
    ''' AktTag is a Static local that counts nights across calls on this instance. The result is 0
    ''' when the night was priced, because the function ends without a Return; otherwise it is
    ''' mStatus.
    ''' </summary>
    Private Function PauschalPreiseSetzen(ByVal tp As ClsEinzelTagespreis) As Integer
        Static AktTag As Integer
        Dim StrSQL As String
        Dim pauschale As ClsPauschale


        If IsNothing(obPauschale) Then

            obPauschale = New ClsPauschale(mArtikel)

            If obPauschale.Artikel = "" Then
                mStatus = -2
                Return mStatus
            End If

            pauschale = obPauschale
            AktTag = 0

            ZwangsPreisliste = False
            mFixPreisliste = ""

            mEinmalBuchen = pauschale.Einmalbuchen

            If modResiStart.Fl.IsLeerStr(pauschale.Ereignis) = False Then

                StrSQL = "SELECT Von, Bis FROM Events WHERE Events_ID={$};"

                StrSQL = modResiStart.Fl.ImplantSQL(StrSQL, modResiStart.Cnf.CID & pauschale.Ereignis)
                Rdr = modResiStart.Con.ReaderRead(StrSQL)

                ' When several rows are read, the last one sets the package dates.
                While Rdr.Read
                    pauschale.VonDatum = modResiStart.Fl.GetDate(0, Rdr)
                    pauschale.BisDatum = modResiStart.Fl.GetDate(1, Rdr)
                End While
                modResiStart.Con.ReaderClos(Rdr)
            End If

            ' The whole stay must lie within the package window; otherwise Status becomes -3.
            If Not (mVon >= pauschale.VonDatum And mBis <= pauschale.BisDatum) Then
                mStatus = -3
                Return mStatus
            End If


            ' A stay shorter than the fixed days returns that count as Status. For example, 2
            ' nights against 3 fixed days gives 3, which the caller treats as a stop.
            If pauschale.AnzFixtage > 0 Then
                mFixTage = pauschale.AnzFixtage
                If mAnzNacht < pauschale.AnzFixtage Then
                    mStatus = pauschale.AnzFixtage
                    Return mStatus
                End If
            End If

            ' A category that matches neither package category leaves mZuschlag at its previous
            ' value, which is 0 on a fresh instance.
            If mKategorie = pauschale.Kategorie1 Then
                mZuschlag = pauschale.Zuschlag1
            ElseIf mKategorie = pauschale.Kategorie2 Then
                mZuschlag = pauschale.Zuschlag2
            End If

            mRettZuschlag = mZuschlag

            If mKategorie = pauschale.Kategorie1 Then
                mVerlaegerung = pauschale.VerlaengerungsPreis1
            ElseIf mKategorie = pauschale.Kategorie2 Then
                mVerlaegerung = pauschale.VerlaengerungsPreis2
            Else
                mVerlaegerung = pauschale.VerlaengerungsPreis0
            End If

            ' A zero category extension price falls back to VerlaengerungsPreis0 when that is set.
            If mVerlaegerung = 0 And pauschale.VerlaengerungsPreis0 <> 0 Then
                mVerlaegerung = pauschale.VerlaengerungsPreis0
            End If
            pauschale = Nothing
        End If

        ' Each night starts as a regular night; only extension nights of a booked-once package set
        ' the flag.
        tp.Verlaengerung = False


        With obPauschale

            ' Booked once: within the fixed days only the first night carries the base price and
            ' the surcharge, and the others are zeroed. After the fixed days each night gets the
            ' extension price, or the saved base price divided by the fixed days, plus the
            ' restored surcharge. Example: base 300, 3 fixed days and 5 nights with no extension
            ' price give 300, 0, 0, 100, 100 before the surcharge.
            If mEinmalBuchen = True Then

                mFixTage = .AnzFixtage

                If .AnzFixtage > 0 Then 'Fixtage vorgegeben

                    If AktTag < .AnzFixtage Then 'erste Tage vor der Verlaengerung



                        If AktTag > 0 Then 'Folgetag

                            BasisPreis = Nothing
                            BasisPreisAb = Nothing
                            mZuschlag = Nothing

                        End If

                    Else 'Verlaengerungstage
                        mZuschlag = mRettZuschlag
                        tp.Verlaengerung = True
                        If mVerlaegerung <> 0 Then
                            BasisPreis = mVerlaegerung
                            BasisPreisAb = mVerlaegerung
                        Else
                            BasisPreis = mRettBasisPreis / .AnzFixtage
                            BasisPreisAb = mRettBasispreisAb / .AnzFixtage
                        End If

                    End If

                    AktTag = AktTag + 1

                Else

                    ' Without fixed days only the first night carries the price, and every later
                    ' night is zero.
                    If AktTag > 0 Then 'Folgetag

                        BasisPreis = Nothing
                        BasisPreisAb = Nothing
                        mZuschlag = Nothing
                    End If

                    AktTag = AktTag + 1

                End If
            Else

                ' Booked per night: with fixed days and an extension price, each fixed night gets
                ' the full saved base price and each later night the extension price. Otherwise
                ' every night gets the saved base price. mZuschlag is not touched here, so every
                ' night carries the surcharge.
                mFixTage = .AnzFixtage

                If .AnzFixtage > 0 And mVerlaegerung <> 0 Then

                    If AktTag < .AnzFixtage Then 'erste Tage vor der Verlaengerung


                        BasisPreis = mRettBasisPreis
                        BasisPreisAb = mRettBasispreisAb

                    Else 'Verlaengerungstage

                        BasisPreis = mVerlaegerung
                        BasisPreisAb = mVerlaegerung

                    End If

                    AktTag = AktTag + 1

                Else

                    BasisPreis = mRettBasisPreis
                    BasisPreisAb = mRettBasispreisAb

                    AktTag = AktTag + 1

                End If
            End If

            tp.Pauschale = True
            tp.EinmalBuchen = mEinmalBuchen
        End With

        tp.Bezeichnung = mArtikelBezeichnung

        ' ErmittlePreis picks BasisPreisAb or BasisPreis depending on Abdatum and adds mZuschlag.
        Call ErmittlePreis(tp)

    End Function


    ''' <summary>
    ''' Copies the tier prices, night thresholds and invoice texts for the article in the given list
    ''' into the Bp, ABp, abN and Rt fields that ErmittlePreis reads. If the article is not in the
    ''' list, every tier becomes 0 and every text empty, so ErmittlePreis falls back to the article
    ''' price.
    ''' </summary>
    Private Sub GetPreislistenDaten(ByVal Preisliste As String)

        cPreisliste = New clsPreislisten(Preisliste)

        If cPreisliste.GetArtikelAusPreisklasse(mArtikel) = True Then
            With cPreisliste
                Bp0 = cPreisliste.Basispreis0
                ABp0 = cPreisliste.BasispreisAb0

                Bp1 = .Basispreis1
                Bp2 = .Basispreis2
                Bp3 = .Basispreis3

                abN1 = .Naechte1
                abN2 = .Naechte2
                abN3 = .Naechte3

                ABp1 = .BasispreisAb1
                ABp2 = .BasispreisAb2
                ABp3 = .BasispreisAb3

                Rt0 = .RechnungsText0
                Rt1 = .RechnungsText1
                Rt2 = .RechnungsText2
                Rt3 = .RechnungsText3

            End With

        Else
            Bp0 = Nothing
            Bp1 = Nothing
            Bp2 = Nothing
            Bp3 = Nothing

            abN1 = Nothing
            abN2 = Nothing
            abN3 = Nothing

            ABp0 = Nothing
            ABp1 = Nothing
            ABp2 = Nothing
            ABp3 = Nothing

            Rt0 = ""
            Rt1 = ""
            Rt2 = ""
            Rt3 = ""

        End If
        cPreisliste = Nothing

    End Sub


    ''' <summary>
    ''' Prices one night and adds it to the totals. With a price list, tiers 1 to 3 are tried in
    ''' order. Each tier overrides the previous one only when its threshold is set, is larger than
    ''' the lower thresholds and is reached by the stay's nights; thresholds 3 and 7 with 5 nights
    ''' give tier 1. From Abdatum on, the ABp prices replace the Bp prices, but only if Abdatum is
    ''' later than MinDatum. A price that is still 0 falls to the list's tier 0 and then to the
    ''' article base price.
    ''' </summary>
    Private Sub ErmittlePreis(ByVal tp As ClsEinzelTagespreis)

        Dim Preis As Decimal
        Dim RechnungText As String = ""
        If tp.Preisliste.Length > 0 Then
            If abN1 > 0 And mAnzNacht >= abN1 Then
                If (Abdatum > modResiStart.MinDatum) And (tp.Datum >= Abdatum) Then
                    Preis = ABp1
                Else
                    Preis = Bp1
                End If


                RechnungText = Rt1
            End If

            If abN2 > 0 Then
                If abN2 > abN1 Then
                    If mAnzNacht >= abN2 Then
                        If (Abdatum > modResiStart.MinDatum) And (tp.Datum >= Abdatum) Then
                            Preis = ABp2
                        Else
                            Preis = Bp2
                        End If

                        RechnungText = Rt2
                    End If
                End If
            End If

            If abN3 > 0 Then
                If abN3 > abN1 And abN3 > abN2 Then
                    If mAnzNacht >= abN3 Then
                        If (Abdatum > modResiStart.MinDatum) And (tp.Datum >= Abdatum) Then
                            Preis = ABp3
                        Else
                            Preis = Bp3
                        End If

                        RechnungText = Rt3
                    End If

                End If
            End If

            ' A reached tier whose price is 0 counts as missing and also falls through to tier 0.
            If Preis = 0 Then
                If (Abdatum > modResiStart.MinDatum) And (tp.Datum >= Abdatum) Then
                    Preis = ABp0
                Else
                    Preis = Bp0
                End If

                RechnungText = Rt0
            End If
        End If
        If Preis = 0 Then
            ' Unlike the list tiers, the article's later price is used only when it is nonzero.
            If BasisPreisAb <> 0 And (Abdatum > modResiStart.MinDatum) And (tp.Datum >= Abdatum) Then

                Preis = BasisPreisAb
            Else
                Preis = BasisPreis
            End If

            RechnungText = mArtikelBezeichnung
        End If

        ' The surcharge is added after every fallback, including to a night whose price resolved
        ' to 0.
        Preis += mZuschlag

        ' An empty tier text falls back to the article name.
        If modResiStart.Fl.IsLeerStr(RechnungText) Then RechnungText = mArtikelBezeichnung


        ' The special total takes the night's Sonderpreis when it is nonzero and the normal price
        ' otherwise. The two totals therefore differ only when some special price was used and
        ' differs from the computed price, which is what IsSonderPreis reports.
        If tp.Sonderpreis <> 0 Then
            mGesamtpreisSonder += tp.Sonderpreis
        Else

            mGesamtpreisSonder += Preis
        End If
        mGesamtpreis += Preis
        ' Each priced night also adds its arrangement extras, so ArrangementGesamtPreis equals the
        ' per-night extras times the number of nights priced.
        mArrangementGesamtPreis += tp.SummeZusatzArtikel

        tp.Epreis = Preis
        tp.Bezeichnung = RechnungText
        tp.EinmalBuchen = mEinmalBuchen


    End Sub

    Public ReadOnly Property IsSonderPreis As Boolean
        Get
            If mGesamtpreis <> mGesamtpreisSonder Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property IsArrangementEnthalten As Boolean
        Get
            Return mIsArrangementEnthalten
        End Get
    End Property


    Public ReadOnly Property ArrangementGesamtPreis() As Decimal
        Get
            Return mArrangementGesamtPreis
        End Get
    End Property

    Public ReadOnly Property RechnungZusatztext() As String
        Get
            Return mRechnungZusatztext
        End Get
    End Property

    Friend ReadOnly Property Status() As Integer
        Get

            Return mStatus

        End Get
    End Property

    ''' <summary>
    ''' Average per night, rounded to 2 places; for example, 250 over 3 nights gives 83.33. For a
    ''' zero-night stay the field itself is set to 1 night, so the total is returned.
    ''' </summary>
    Friend ReadOnly Property Schnittpreis() As Decimal
        Get
            If mAnzNacht = 0 Then
                mAnzNacht = 1
            End If
            Return Math.Round(mGesamtpreis / mAnzNacht, 2)
        End Get
    End Property

    Friend ReadOnly Property SchnittpreisSonder() As Decimal
        Get
            If mAnzNacht = 0 Then
                mAnzNacht = 1
            End If
            Return Math.Round(mGesamtpreisSonder / mAnzNacht, 2)
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 (Nothing) when there are no arrangement extras.
    ''' </summary>
    Friend ReadOnly Property SchnittpreisArrangement() As Decimal
        Get
            If mAnzNacht = 0 Then
                mAnzNacht = 1
            End If

            If mArrangementGesamtPreis <> 0 Then
                Return Math.Round(mArrangementGesamtPreis / mAnzNacht, 2)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Friend ReadOnly Property Gesamtpreis() As Decimal
        Get
            Return Math.Round(mGesamtpreis, 2)
        End Get
    End Property

    Friend ReadOnly Property GesamtpreisSonder() As Decimal
        Get
            Return Math.Round(mGesamtpreisSonder, 2)
        End Get
    End Property

    ''' <summary>
    ''' Returns the live TagList, so any change a caller makes alters this object's day list.
    ''' </summary>
    Friend ReadOnly Property Tagesarry() As ArrayList
        Get
            Return TagList
        End Get
    End Property

    Friend ReadOnly Property RabattErlaubt() As Boolean
        Get
            Return mRabattErlaubt
        End Get
    End Property

    Friend ReadOnly Property FixPreis() As Boolean
        Get
            Return mFixPreis
        End Get
    End Property

    Friend ReadOnly Property EinalBuchen() As Boolean
        Get
            Return mEinmalBuchen
        End Get
    End Property


    Friend ReadOnly Property ProPerson() As Boolean
        Get
            Return mProPerson
        End Get
    End Property


    Friend ReadOnly Property FixTage() As Integer
        Get
            Return mFixTage
        End Get
    End Property

    Friend ReadOnly Property Hauptgruppe() As String
        Get
            Return mHauptgruppe
        End Get
    End Property

    Friend ReadOnly Property HauptgruppenArt() As HauptgruppenArten
        Get
            Return mHauptgruppenArt
        End Get
    End Property
    Friend ReadOnly Property MwstKey() As Integer
        Get
            Return mMwstKey
        End Get
    End Property

    Friend ReadOnly Property MwstKeyZusatz() As Integer
        Get
            Return mMwstKeyZusatz
        End Get
    End Property

End Class

''' <summary>
''' Holds one night of a stay: its date, event, price list, special price, computed single price and
''' invoice text, its package flags and its arrangement extras. clsPreisFindung creates each entry
''' in TestEvents and completes it in ErmittlePreis.
''' </summary>
Friend Class ClsEinzelTagespreis
    Private mDatum As Date
    Private mEreignis As String
    Private mPreisliste As String
    Private mEPreis As Decimal
    Private mBezeichnung As String
    Private mPauschale As Boolean
    Private mVerlaengerung As Boolean
    Private mSummeZusatzArtikel As Decimal = 0
    Private mEinmalBuchen As Boolean
    ''' <summary>
    ''' A value of 0 means no special price, and ErmittlePreis then counts the normal price in the
    ''' special total.
    ''' </summary>
    Private mSonderpreis As Decimal = 0

    Friend Property Sonderpreis() As Decimal
        Get
            Return mSonderpreis
        End Get
        Set(ByVal value As Decimal)
            mSonderpreis = value
        End Set
    End Property

    Friend Property EinmalBuchen() As Boolean
        Get
            Return mEinmalBuchen
        End Get
        Set(ByVal Value As Boolean)
            mEinmalBuchen = Value
        End Set
    End Property

    Friend Property SummeZusatzArtikel() As Decimal
        Get
            Return mSummeZusatzArtikel
        End Get
        Set(ByVal Value As Decimal)
            mSummeZusatzArtikel = Value
        End Set
    End Property

    Friend Property Datum() As Date
        Get
            Return mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
    End Property
    Friend Property Ereignis() As String
        Get
            Return mEreignis
        End Get
        Set(ByVal Value As String)
            mEreignis = Value
        End Set
    End Property
    Friend Property Preisliste() As String
        Get
            Return mPreisliste
        End Get
        Set(ByVal Value As String)
            mPreisliste = Value
        End Set
    End Property
    Friend Property Epreis() As Decimal
        Get
            Return mEPreis
        End Get
        Set(ByVal Value As Decimal)
            mEPreis = Value
        End Set
    End Property
    Friend Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Value
        End Set
    End Property
    Friend Property Pauschale() As Boolean
        Get
            Return mPauschale
        End Get
        Set(ByVal Value As Boolean)
            mPauschale = Value
        End Set
    End Property
    Friend Property Verlaengerung() As Boolean
        Get
            Return mVerlaengerung
        End Get
        Set(ByVal Value As Boolean)
            mVerlaengerung = Value
        End Set
    End Property
End Class
