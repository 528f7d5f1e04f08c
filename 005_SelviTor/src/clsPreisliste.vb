''' <summary>
''' Computes the price of a stay night by night and manages the price-list rows it reads from. The
''' clsPreisFindung constructor first runs TestEvents, which builds one ClsEinzelTagespreis per
''' night. Each night gets either the forced price list, or the list of the top-priority event for
''' that date plus any category special price. ErmittelPreisBasis then loads the article, sums the
''' type 1 arrangement add-ons and lets ErmittlePreis pick a tiered price per night and add it to
''' the running totals. Tier data comes from clsPreislisten, which caches all Preislisten_Artikel
''' rows of one list and exposes the current row through the properties inherited from
''' clsPreisliste. clsPreisliste saves or deletes a single list/article row, and clsPreislisten adds
''' whole-list deletion, copying and a forward Read cursor.
''' </summary>
Friend Class clsPreisFindung
    ' Preisergebnisse
    Private mGesamtpreisSonder As Decimal
    ''' <summary>
    ''' Sum of the price ErmittlePreis chose for every night; Gesamtpreis and Schnittpreis are read
    ''' from it.
    ''' </summary>
    Private mGesamtpreis As Decimal

    ' Werte aus Artikel WENN Artikel abgefragt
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

    ' Eingefüllte Werte durch Methode vorgegeben
    ' Eingefüllts bzw. abgeleitete Startwerte für die Berechnung.
    Private mArtikel As String
    Private mFixPreisliste As String
    Private mKategorie As String
    Private mPersonen As Integer
    Private mVon As Date
    Private mBis As Date
    ''' <summary>
    ''' Whole days between arrival and departure; compared with the tier thresholds abN1..abN3 and
    ''' used as divisor for the per-night averages.
    ''' </summary>
    Private mAnzNacht As Integer

    ' aus Artikel abgeleitete Information
    Private BasisPreis As Decimal
    ''' <summary>
    ''' Taken from the article's NeuerPreisAbDatum; when it is later than MinDatum, nights on or
    ''' after it use the "Ab" price variants, both for list tiers and for the article base price.
    ''' </summary>
    Private Abdatum As Date
    Private BasisPreisAb As Decimal

    Private mHauptgruppe As String
    Private mHauptgruppenArt As HauptgruppenArten
    Private mArtikelBezeichnung As String

    ' MWST Schlüssel
    Private mMwstKey As Integer
    Private mMwstKeyZusatz As Integer
    Private mRechnungZusatztext As String = ""

    Private cArtikel As clsArticle
    Private cPreisliste As clsPreislisten

    ''' <summary>
    ''' Per-night sum of the type 1 arrangement add-ons, computed once in ErmittelPreisBasis and
    ''' copied onto every night.
    ''' </summary>
    Private mArrangementTagesPreis As Decimal
    Private mArrangementGesamtPreis As Decimal

    Private mIsArrangementEnthalten As Boolean = False

    ' alles rund um Preisliste
    Private mPreisliste As String
    ''' <summary>
    ''' Tier data of the price list last loaded by GetPreislistenDaten: Bp0..Bp3 normal prices,
    ''' ABp0..ABp3 prices from Abdatum on, abN1..abN3 minimum night counts for tiers 1 to 3,
    ''' Rt0..Rt3 invoice texts; overwritten whenever a night's list differs from the previous
    ''' night's.
    ''' </summary>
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

    ''' <summary>
    ''' 0 once the article has loaded, -1 if clsArticle could not load it, in which case no night
    ''' gets a price.
    ''' </summary>
    Private mStatus As Integer

    Private Rdr As OleDb.OleDbDataReader

    ''' <summary>
    ''' True when the caller passed a price list; events and category special prices are then not
    ''' looked up and every night uses that list.
    ''' </summary>
    Private ZwangsPreisliste As Boolean

    ''' <summary>
    ''' One ClsEinzelTagespreis per night in date order, created by TestEvents and priced in place
    ''' by ErmittelPreisBasis.
    ''' </summary>
    Private TagList As New ArrayList

    ' Referenz for Arrangements
    Private obPauschale As ClsPauschale

    ''' <summary>
    ''' Does nothing when Artikel is empty, leaving Status 0 and all totals 0. Otherwise TestEvents
    ''' must run before ErmittelPreisBasis, because the second only prices the nights the first has
    ''' created.
    ''' </summary>
    Friend Sub New(Anreise As DateTime, Abreise As DateTime, Artikel As String, Preisliste As String, Kategorie As String, Personen As Integer)
        If Not Fl.IsLeerStr(Artikel) Then
            If Not Fl.IsLeerStr(Preisliste) Then
                mFixPreisliste = Preisliste
                ZwangsPreisliste = True
            Else
                ZwangsPreisliste = False
                mFixPreisliste = ""
            End If
            mPersonen = Personen
            ' A person count of 0 or below is treated as one person, which also feeds the
            ' per-person arrangement sum.
            If mPersonen < 1 Then mPersonen = 1
            mKategorie = Kategorie

            ' The last priced night is the day before departure. Example: arrival on day D and
            ' departure on D+3 gives mAnzNacht 3 and nights D, D+1, D+2; arrival equal to
            ' departure gives no nights and mAnzNacht 0.
            mBis = DateAdd(DateInterval.Day, -1, Abreise)
            mVon = Anreise
            mAnzNacht = DateDiff(DateInterval.Day, Anreise, Abreise)
            mArtikel = Artikel

            Call TestEvents() 'Von bis gilt nötiges Preislistenergenis 

            Call ErmittelPreisBasis()

        End If
    End Sub

    ''' <summary>
    ''' Steps through the stay via OLE Automation date numbers, one per day, and records each
    ''' night's event-driven price list and optional category special price unless a list is forced.
    ''' </summary>
    Private Sub TestEvents()
        Dim D, B As Double
        Dim Tag As ClsEinzelTagespreis
        Dim x As Double
        Dim sSQL As String
        Dim sT As String
        Dim r As Date
        D = mVon.ToOADate
        B = mBis.ToOADate
        For x = D To B
            Tag = New ClsEinzelTagespreis
            r = Date.FromOADate(x)

            Tag.Datum = r
            Tag.Ereignis = ""
            Tag.Preisliste = mFixPreisliste
            If Not ZwangsPreisliste Then

                ' Builds the weekday column name T1..T7 from the previous day with Sunday as 1, so
                ' a Monday night reads column T1 and a Sunday night reads T7.
                sT = "T" & DatePart(DateInterval.Weekday, Tag.Datum.AddDays(-1), FirstDayOfWeek.Sunday).ToString

                ' Only the first event by group priority, then event priority, is used, and its
                ' flag column for this weekday must match True.
                sSQL = "SELECT TOP 1 Events.Events_ID, Events.Bezeichnung, Events.Preislisten_ID FROM EventGroups INNER JOIN Events ON EventGroups.EventGroups_ID = Events.EventGroups_ID WHERE ({@} Between Von And Bis) AND (" & sT & "={!}) ORDER BY EventGroups.Prioritaet, Events.Prioritaet;"
                sSQL = pp.ConDB.ImplantSQL(sSQL, {r, True})

                Rdr = pp.ConDB.ReaderRead(sSQL)
                ' Event ID and price list ID only count when longer than two characters and lose
                ' their first two characters; an event without a usable list leaves the night's
                ' list empty, which later falls back to the article price.
                If Rdr.Read() Then
                    sT = pp.ConDB.GetString(0, Rdr)
                    If sT.Length > 2 Then
                        Tag.Ereignis = sT.Substring(2)
                        sT = pp.ConDB.GetString(2, Rdr)
                        If sT.Length > 2 Then
                            Tag.Preisliste = sT.Substring(2)
                        End If
                    End If
                End If
                ' Rdr is reused on the next night, so the reader is closed inside the loop each
                ' time.
                pp.ConDB.ReaderClos(Rdr)

                ' Special category prices are looked up only when no price list is forced. Persons
                ' are clamped to 1 to 4 for this lookup only, so package prices computed later in
                ' ErmittelPreisBasis use the full person count.
                If mKategorie <> "" Then
                    Dim SonderPersonen As Integer = mPersonen
                    If SonderPersonen < 1 Then SonderPersonen = 1
                    If SonderPersonen > 4 Then SonderPersonen = 4
                    sSQL = "SELECT Preis FROM Sonderpreise WHERE Categorys_ID={$} AND Datum={@} AND Personen={#};"
                    sSQL = pp.ConDB.ImplantSQL(sSQL, {pp.CID & mKategorie, r, SonderPersonen})
                    Tag.Sonderpreis = pp.ConDB.ExecuteSCDec(sSQL)
                End If
            Else
                Tag.Preisliste = mFixPreisliste
            End If

            TagList.Add(Tag)
        Next
    End Sub

    ''' <summary>
    ''' Copies the article's pricing attributes and sums the arrangement extras. It then prices each
    ''' night of TagList in place through ErmittlePreis, reloading the price-list tiers only when a
    ''' night's list changes.
    ''' </summary>
    Private Sub ErmittelPreisBasis()
        Dim Tag As New ClsEinzelTagespreis
        Dim WechselPreisliste As String = ""

        ' If the article cannot be loaded the method stops before pricing, so the nights in
        ' TagList keep Epreis 0.
        cArtikel = New clsArticle(mArtikel)
        If Not cArtikel.ArtikelGeladen Then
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

        '' Retten
        mRettBasisPreis = BasisPreis
        mRettBasispreisAb = BasisPreisAb

        ' Only arrangements of Typ 1 enter the per-night sum, each line passed through
        ' Fl.CommercialRound with 2. Example: EPreis 12.50, Anzahl 2 and 3 persons gives 75.00 per
        ' night when the add-on article is ProPerson, otherwise 25.00.
        If cArtikel.IsArrangemntsEnthalten Then

            mIsArrangementEnthalten = True

            Dim xA As clsArrangement
            Dim aArt As String
            Dim TestPP As Boolean
            For Each xA In cArtikel.Arrangements
                aArt = xA.ZusatzArtikel
                ' One database query per arrangement line to read the add-on article's ProPerson
                ' flag.
                TestPP = TestProperson(aArt)

                If xA.Typ = 1 Then
                    If TestPP Then
                        mArrangementTagesPreis += Fl.CommercialRound(CType(xA.EPreis * xA.Anzahl * mPersonen, Decimal), 2)
                    Else
                        mArrangementTagesPreis += Fl.CommercialRound(CType(xA.EPreis * xA.Anzahl, Decimal), 2)
                    End If
                End If
            Next
        Else
            mIsArrangementEnthalten = False
        End If
        cArtikel = Nothing

        ' A Pauschale article also skips the whole per-night pricing loop below, so its nights
        ' keep Epreis 0 and all totals stay 0.
        If mPauschale Then  '' immer eigene Preisliste
            ZwangsPreisliste = False
        Else
            If ZwangsPreisliste Then
                Call GetPreislistenDaten(mFixPreisliste)
            End If
        End If

        '' Aufasungsteil
        For Each Tag In TagList
            Tag.EinmalBuchen = mEinmalBuchen
            If Not mPauschale Then
                ' WechselPreisliste starts empty, so the first night with a non-empty list always
                ' loads it, and following nights with the same list reuse the loaded tiers; a
                ' night with an empty list zeroes the tier prices so ErmittlePreis falls through
                ' to the article price.
                If WechselPreisliste <> Tag.Preisliste Then
                    If Tag.Preisliste.Length > 0 Then
                        GetPreislistenDaten(Tag.Preisliste)
                    Else
                        Bp0 = 0
                        Bp1 = 0
                        Bp2 = 0
                        Bp3 = 0
                        abN1 = 0
                        abN2 = 0
                        abN3 = 0
                        ABp0 = 0
                        ABp1 = 0
                        ABp2 = 0
                        ABp3 = 0
                    End If
                    WechselPreisliste = Tag.Preisliste
                End If
                ' Every night carries the same arrangement sum; ErmittlePreis adds it to
                ' mArrangementGesamtPreis once per night.
                Tag.SummeZusatzArtikel = mArrangementTagesPreis
                Tag.Bezeichnung = mArtikelBezeichnung
                Call ErmittlePreis(Tag)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Returns the ProPerson flag of the given add-on article, looked up with the pp.CID prefix on
    ''' its ID.
    ''' </summary>
    Private Function TestProperson(Artikel As String) As Boolean
        Dim sSQL As String = pp.ConDB.ImplantSQL("SELECT ProPerson FROM Artikel WHERE Artikel_ID ={$};", {pp.CID & Artikel})
        Return pp.ConDB.ExecuteSCBool(sSQL)
    End Function

    ''' <summary>
    ''' Loads the row for mArtikel from the named list into the tier fields; when the list has no
    ''' row for the article, every tier and text is reset, so ErmittlePreis uses the article's own
    ''' base price.
    ''' </summary>
    Private Sub GetPreislistenDaten(Preisliste As String)
        cPreisliste = New clsPreislisten(Preisliste)
        If cPreisliste.GetArtikelAusPreisklasse(mArtikel) Then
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
            '' Default
            Bp0 = 0
            Bp1 = 0
            Bp2 = 0
            Bp3 = 0
            abN1 = 0
            abN2 = 0
            abN3 = 0
            ABp0 = 0
            ABp1 = 0
            ABp2 = 0
            ABp3 = 0
            Rt0 = ""
            Rt1 = ""
            Rt2 = ""
            Rt3 = ""
        End If
        cPreisliste = Nothing
    End Sub

    ''' <summary>
    ''' Tiers 1, 2 and 3 apply in turn when the stay reaches their night threshold, a later tier
    ''' overriding an earlier one; tiers 2 and 3 only count when their threshold lies above the
    ''' lower ones. Example: abN1 3, abN2 7, abN3 0 and a 5-night stay gives Bp1 with Rt1, while a
    ''' 7-night stay gives Bp2 with Rt2.
    ''' </summary>
    Private Sub ErmittlePreis(tp As ClsEinzelTagespreis)
        Dim Preis As Decimal
        Dim RechnungsText As String = ""

        If tp.Preisliste.Length > 0 Then  ' Preisliste aktiv
            If (abN1 > 0) And (mAnzNacht >= abN1) Then
                If (Abdatum > MinDatum) And (tp.Datum >= Abdatum) Then
                    Preis = ABp1
                Else
                    Preis = Bp1
                End If
                RechnungsText = Rt1
            End If

            If (abN2 > 0) And (abN2 > abN1) Then
                If (mAnzNacht >= abN2) Then
                    If (Abdatum > MinDatum) And (tp.Datum >= Abdatum) Then
                        Preis = ABp2
                    Else
                        Preis = Bp2
                    End If
                    RechnungsText = Rt2
                End If
            End If

            If (abN3 > 0) And (abN3 > abN1) And (abN3 > abN2) Then
                If (mAnzNacht >= abN3) Then
                    If (Abdatum > MinDatum) And (tp.Datum >= Abdatum) Then
                        Preis = ABp3
                    Else
                        Preis = Bp3
                    End If
                    RechnungsText = Rt3
                End If
            End If

            ' A selected tier price of exactly 0 counts as not set, so the list's base price Bp0
            ' or ABp0 and text Rt0 replace it.
            If Preis = 0 Then
                If (Abdatum > MinDatum) And (tp.Datum >= Abdatum) Then
                    Preis = ABp0
                Else
                    Preis = Bp0
                End If
                RechnungsText = Rt0
            End If
        End If

        ' Without a list, or when every list price is 0, the article price is used with the
        ' article description as text; the dated BasisPreisAb additionally has to be non-zero.
        If Preis = 0 Then
            If BasisPreisAb <> 0 And (Abdatum > MinDatum) And (tp.Datum >= Abdatum) Then
                Preis = BasisPreisAb
            Else
                Preis = BasisPreis
            End If
            RechnungsText = mArtikelBezeichnung
        End If

        Preis += mZuschlag  '' bisher 0 Standartnicht änderbar.

        ' An empty tier text also falls back to the article description.
        If Fl.IsLeerStr(RechnungsText) Then RechnungsText = mArtikelBezeichnung
        ''Kategoriesonderpreis
        If tp.Sonderpreis <> 0 Then
            ' A special price changes only the special total; Epreis and mGesamtpreis keep the
            ' computed price.
            mGesamtpreisSonder += tp.Sonderpreis
        Else
            mGesamtpreisSonder += Preis
        End If
        mGesamtpreis += Preis

        mArrangementGesamtPreis += tp.SummeZusatzArtikel

        ' Written back into the TagList entry, so Tagesarry exposes the per-night result.
        tp.Epreis = Preis  ''tp.Sonderpreis = meisst 0
        tp.Bezeichnung = RechnungsText
        tp.EinmalBuchen = mEinmalBuchen
    End Sub

#Region "       Properties"

    ''' <summary>
    ''' True whenever the special total differs from the normal total, so special prices that add up
    ''' to the same amount do not count.
    ''' </summary>
    Public ReadOnly Property IsSonderPreis() As Boolean
        Get
            If mGesamtpreis <> mGesamtpreisSonder Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property IsArrangementEnthalten() As Boolean
        Get
            Return mIsArrangementEnthalten
        End Get
    End Property
    Public ReadOnly Property ArrangementGesamtPreis As Decimal
        Get
            Return mArrangementGesamtPreis
        End Get
    End Property

    Public ReadOnly Property RechnungZusatztext As String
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
    ''' Average price per night rounded to two places. Example: 270.00 over 3 nights gives 90.00; a
    ''' zero-night stay divides by 1, so the average equals the total.
    ''' </summary>
    Friend ReadOnly Property Schnittpreis() As Decimal
        Get
            If mAnzNacht = 0 Then mAnzNacht = 1
            Return (Math.Round(mGesamtpreis / mAnzNacht, 2))
        End Get
    End Property

    Friend ReadOnly Property SchnittpreisSonder() As Decimal
        Get
            If mAnzNacht = 0 Then mAnzNacht = 1
            Return (Math.Round(mGesamtpreisSonder / mAnzNacht, 2))
        End Get
    End Property
    ''' <summary>
    ''' Returns 0 directly when no arrangement amount was summed.
    ''' </summary>
    Friend ReadOnly Property SchnittpreisArrangement() As Decimal
        Get
            If mAnzNacht = 0 Then mAnzNacht = 1
            If mArrangementGesamtPreis <> 0 Then
                Return (Math.Round(mArrangementGesamtPreis / mAnzNacht, 2))
            Else
                Return 0
            End If
        End Get
    End Property

    Friend ReadOnly Property Gesamtpreis() As Decimal
        Get
            Return (Math.Round(mGesamtpreis, 2))
        End Get
    End Property

    Friend ReadOnly Property GesamtpreisSonder() As Decimal
        Get
            Return (Math.Round(mGesamtpreisSonder, 2))
        End Get
    End Property

    ''' <summary>
    ''' Returns the list object itself, so changes made by the caller alter this object's nights.
    ''' </summary>
    Friend ReadOnly Property Tagesarry() As ArrayList
        Get
            Return TagList
        End Get
    End Property

    Friend ReadOnly Property RabattErlaubt As Boolean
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

    Friend ReadOnly Property Hauptgruppe As String
        Get
            Return mHauptgruppe
        End Get
    End Property

    Friend ReadOnly Property HauptgruppenArt As HauptgruppenArten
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

#End Region

End Class
''' <summary>
''' One night of a stay: its date, the event and price list chosen for it, the computed price and
''' invoice text, and the arrangement sum and special price copied in by clsPreisFindung.
''' </summary>
Friend Class ClsEinzelTagespreis
    Private mDatum As Date
    Private mEreignis As String
    Private mPreisliste As String
    Private mEPreis As Decimal
    Private mBezeichnung As String
    Private mPauschale As Boolean
    Private mVerlaengerung As Boolean
    '' zusatz Artikel
    Private mSummeZusatzArtikel As Decimal = 0

    Private mEinmalBuchen As Boolean

    ''' <summary>
    ''' 0 means no category special price for this night, and the computed price then goes into the
    ''' special total.
    ''' </summary>
    Private mSonderpreis As Decimal = 0

    Friend Property Sonderpreis As Decimal
        Set(ByVal Value As Decimal)
            mSonderpreis = Value
        End Set
        Get
            Return mSonderpreis
        End Get
    End Property

    Friend Property EinmalBuchen As Boolean
        Set(ByVal Value As Boolean)
            mEinmalBuchen = Value
        End Set
        Get
            Return mEinmalBuchen
        End Get
    End Property

    Friend Property SummeZusatzArtikel As Decimal
        Set(ByVal Value As Decimal)
            mSummeZusatzArtikel = Value
        End Set
        Get
            Return mSummeZusatzArtikel
        End Get
    End Property

    Friend Property Datum() As Date
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
        Get
            Return mDatum
        End Get
    End Property

    Friend Property Ereignis As String
        Set(ByVal Value As String)
            mEreignis = Value
        End Set
        Get
            Return mEreignis
        End Get
    End Property

    Friend Property Preisliste() As String
        Set(ByVal Value As String)
            mPreisliste = Value
        End Set
        Get
            Return mPreisliste
        End Get
    End Property

    Friend Property Epreis() As Decimal
        Set(ByVal Value As Decimal)
            mEPreis = Value
        End Set
        Get
            Return mEPreis
        End Get
    End Property

    Friend Property Bezeichnung() As String
        Set(ByVal Value As String)
            mBezeichnung = Value
        End Set
        Get
            Return mBezeichnung
        End Get
    End Property

    Friend Property Pauschale() As Boolean
        Set(ByVal Value As Boolean)
            mPauschale = Value
        End Set
        Get
            Return mPauschale
        End Get
    End Property

    Friend Property Verlaengerung As Boolean
        Set(ByVal Value As Boolean)
            mVerlaengerung = Value
        End Set
        Get
            Return mVerlaengerung
        End Get
    End Property

End Class

''' <summary>
''' One Preislisten_Artikel row: the tiered prices and invoice texts of one article in one price
''' list, with Save writing the row back and Delete removing it.
''' </summary>
Friend Class clsPreisliste
    Private mPreisliste As String = ""
    Private mArtikel As String = ""
    Private mBasispreis0 As Decimal = 0
    Private mBasispreis1 As Decimal = 0
    Private mBasispreis2 As Decimal = 0
    Private mBasispreis3 As Decimal = 0
    Private mRechnungstext0 As String = ""
    Private mRechnungstext1 As String = ""
    Private mRechnungstext2 As String = ""
    Private mRechnungstext3 As String = ""
    Private mBasispreisA0 As Decimal = 0
    Private mBasispreisA1 As Decimal = 0
    Private mBasispreisA2 As Decimal = 0
    Private mBasispreisA3 As Decimal = 0

    Private AbNacht1 As Integer = 0
    Private AbNacht2 As Integer = 0
    Private AbNacht3 As Integer = 0

    ''' <summary>
    ''' Removes one list/article row by the passed names and does nothing if either is empty; both
    ''' IDs get the pp.CID prefix as in the rest of this table.
    ''' </summary>
    Friend Sub Delete(PreisllistenName As String, ArtikelNr As String)
        Dim sSQL As String

        If Not Fl.IsLeerStr(PreisllistenName) And Not Fl.IsLeerStr(ArtikelNr) Then
            sSQL = "DELETE FROM Preislisten_Artikel WHERE Preislisten_ID={$} AND Artikel_ID={$};"
            sSQL = pp.ConDB.ImplantSQL(sSQL, {pp.CID & PreisllistenName, pp.CID & ArtikelNr})
            pp.ConDB.ExecuteNQ(sSQL)
        End If

    End Sub

    Friend Sub Delete()
        Dim sSQL As String
        If Not Fl.IsLeerStr(mPreisliste) And Not Fl.IsLeerStr(mArtikel) Then
            sSQL = "DELETE FROM Preislisten_Artikel WHERE Preislisten_ID={$} AND Artikel_ID={$};"
            sSQL = pp.ConDB.ImplantSQL(sSQL, {pp.CID & mPreisliste, pp.CID & mArtikel})
            pp.ConDB.ExecuteNQ(sSQL)
        End If
    End Sub

    ''' <summary>
    ''' Updates the row when one already exists for this article and list, otherwise inserts it; a
    ''' blank list or article name throws before any query runs.
    ''' </summary>
    Friend Sub Save()
        Dim sSql As String
        Dim Neu As Boolean
        If mPreisliste.Trim.Length < 1 Then
            Throw New System.Exception("PreislistenZuordnung Speichern ohne Preislistenname!")
        End If
        If mArtikel.Trim.Length < 1 Then
            Throw New System.Exception("PreislistenZuordnung Speichern ohne Artikel!")
        End If
        sSql = "SELECT Count(Artikel_ID) AS X FROM Preislisten_Artikel WHERE Artikel_ID={$} AND Preislisten_ID ={$};"
        sSql = pp.ConDB.ImplantSQL(sSql, {pp.CID & mArtikel, pp.CID & mPreisliste})
        If pp.ConDB.ExecuteSCInt(sSql) > 0 Then
            Neu = False
        Else
            Neu = True
        End If

        If Not Neu Then
            sSql = "UPDATE Preislisten_Artikel SET RechText0={$},RechText1={$},RechText2={$},RechText3={$}, Bp0={€},Bp1={€},Bp2={€},Bp3={€}, ABp0={€},ABp1={€},ABp2={€},ABp3={€}, abN1={#},abN2={#},abN3={#} WHERE Artikel_ID={$} AND Preislisten_ID ={$};"
            sSql = pp.ConDB.ImplantSQL(sSql, {mRechnungstext0, mRechnungstext1, mRechnungstext2, mRechnungstext3, mBasispreis0, mBasispreis1, mBasispreis2, mBasispreis3, mBasispreisA0, mBasispreisA1, mBasispreisA2, mBasispreisA3, AbNacht1, AbNacht2, AbNacht3, pp.CID & mArtikel, pp.CID & mPreisliste})
            pp.ConDB.ExecuteNQ(sSql)
        Else
            sSql = "INSERT INTO Preislisten_Artikel ( Preislisten_ID, Artikel_ID, RechText0,RechText1,RechText2,RechText3, Bp0,Bp1,Bp2,Bp3, ABp0,ABp1,ABp2,ABp3, abN1,abN2,abN3) VALUES({$},{$},{$},{$},{$},{$}, {€},{€},{€},{€}, {€},{€},{€},{€}, {#},{#},{#});"
            sSql = pp.ConDB.ImplantSQL(sSql, {pp.CID & mPreisliste, pp.CID & mArtikel, mRechnungstext0, mRechnungstext1, mRechnungstext2, mRechnungstext3, mBasispreis0, mBasispreis1, mBasispreis2, mBasispreis3, mBasispreisA0, mBasispreisA1, mBasispreisA2, mBasispreisA3, AbNacht1, AbNacht2, AbNacht3})
            pp.ConDB.ExecuteNQ(sSql)
        End If

    End Sub

#Region "           Zugriffsmethoden"

    Friend Property BasispreisAb0 As Decimal
        Get
            Return mBasispreisA0
        End Get
        Set(value As Decimal)
            mBasispreisA0 = value
        End Set
    End Property

    Friend Property BasispreisAb1 As Decimal
        Get
            Return mBasispreisA1
        End Get
        Set(value As Decimal)
            mBasispreisA1 = value
        End Set
    End Property
    Friend Property BasispreisAb2 As Decimal
        Get
            Return mBasispreisA2
        End Get
        Set(value As Decimal)
            mBasispreisA2 = value
        End Set
    End Property
    Friend Property BasispreisAb3 As Decimal
        Get
            Return mBasispreisA3
        End Get
        Set(value As Decimal)
            mBasispreisA3 = value
        End Set
    End Property

    ''' <summary>
    ''' Each invoice-text setter passes the value through Fl.TeststringLen with 50; Preisliste and
    ''' Artikel use 20 and 10.
    ''' </summary>
    Friend Property RechnungsText0 As String
        Get
            Return mRechnungstext0
        End Get
        Set(value As String)
            mRechnungstext0 = Fl.TeststringLen(value, 50)
        End Set
    End Property
    Friend Property RechnungsText1 As String
        Get
            Return mRechnungstext1
        End Get
        Set(value As String)
            mRechnungstext1 = Fl.TeststringLen(value, 50)
        End Set
    End Property
    Friend Property RechnungsText2 As String
        Get
            Return mRechnungstext2
        End Get
        Set(value As String)
            mRechnungstext2 = Fl.TeststringLen(value, 50)
        End Set
    End Property
    Friend Property RechnungsText3 As String
        Get
            Return mRechnungstext3
        End Get
        Set(value As String)
            mRechnungstext3 = Fl.TeststringLen(value, 50)
        End Set
    End Property

    Friend Property Basispreis0 As Decimal
        Get
            Return mBasispreis0
        End Get
        Set(value As Decimal)
            mBasispreis0 = value
        End Set
    End Property
    Friend Property Basispreis1 As Decimal
        Get
            Return mBasispreis1
        End Get
        Set(value As Decimal)
            mBasispreis1 = value
        End Set
    End Property
    Friend Property Basispreis2 As Decimal
        Get
            Return mBasispreis2
        End Get
        Set(value As Decimal)
            mBasispreis2 = value
        End Set
    End Property
    Friend Property Basispreis3 As Decimal
        Get
            Return mBasispreis3
        End Get
        Set(value As Decimal)
            mBasispreis3 = value
        End Set
    End Property

    ''' <summary>
    ''' Minimum number of nights from which tier 1, 2 or 3 applies; 0 switches the tier off in
    ''' clsPreisFindung.ErmittlePreis.
    ''' </summary>
    Friend Property Naechte1 As Integer
        Get
            Return AbNacht1
        End Get
        Set(value As Integer)
            AbNacht1 = value
        End Set
    End Property
    Friend Property Naechte2 As Integer
        Get
            Return AbNacht2
        End Get
        Set(value As Integer)
            AbNacht2 = value
        End Set
    End Property
    Friend Property Naechte3 As Integer
        Get
            Return AbNacht3
        End Get
        Set(value As Integer)
            AbNacht3 = value
        End Set
    End Property

    Friend Property Preisliste() As String
        Get
            Return mPreisliste
        End Get
        Set(value As String)
            mPreisliste = Fl.TeststringLen(value, 20)
        End Set
    End Property
    Friend Property Artikel As String
        Get
            Return mArtikel
        End Get
        Set(value As String)
            mArtikel = Fl.TeststringLen(value, 10)
        End Set
    End Property
#End Region

End Class

''' <summary>
''' Caches all rows of one price list and walks through them; the inherited properties always
''' reflect the current row AktivRow.
''' </summary>
Friend Class clsPreislisten
    Inherits clsPreisliste

    Private mCount As Integer
    Private dtL As DataTable
    Private AktivRow As DataRow
    Private AlleRows() As DataRow
    Private AktiverZeiger As Integer = -1
    Private AlleGeladen As Boolean

    Private Einschub As String
    ''' <summary>
    ''' Prefixed list ID used in queries, separate from the inherited Preisliste property, which
    ''' SetPropertys fills from the row without its first two characters.
    ''' </summary>
    Private mPreisliste As String

    ''' <summary>
    ''' Loads the whole list at once, so the first row is already in the properties after
    ''' construction.
    ''' </summary>
    Friend Sub New(PreislistenName As String)
        mPreisliste = pp.CID & PreislistenName
        Call LeseAlle()
    End Sub

#Region "       Löschen"

    ''' <summary>
    ''' Also switches this object to the named list and reloads it, which leaves it empty.
    ''' </summary>
    Friend Sub DeleteAll(PreislistenName As String)
        Dim sSQL As String
        mPreisliste = pp.CID & PreislistenName
        sSQL = "DELETE FROM Preislisten_Artikel WHERE Preislisten_ID ={$};"
        sSQL = pp.ConDB.ImplantSQL(sSQL, {mPreisliste})
        pp.ConDB.ExecuteNQ(sSQL)
        Call LeseAlle()
    End Sub
#End Region


#Region "       Kopieren"

    ''' <summary>
    ''' Does nothing when either name is empty or both are equal ignoring case. The target list is
    ''' cleared first, and because DeleteAll overwrites mPreisliste, the source ID is set and
    ''' reloaded afterwards. Each source row is then renamed to the target through the Preisliste
    ''' property, and Save inserts it because no target row is left.
    ''' </summary>
    Friend Sub CopyFromTo(AusPreisliste As String, InPreisliste As String)
        If Not Fl.IsLeerStr(AusPreisliste) And Not Fl.IsLeerStr(InPreisliste) And AusPreisliste.ToUpper <> InPreisliste.ToUpper Then
            DeleteAll(InPreisliste)
            mPreisliste = pp.CID & AusPreisliste
            Call LeseAlle()
            While Me.Read
                Preisliste = InPreisliste
                Call Save()
            End While
        End If
    End Sub

#End Region

#Region "       Suchen"

    '' Aus einer Preisliste
    Friend Function GetArtikelAusPreisklasse(Artikel As String) As Boolean

        ' Filters the cached rows by article ID, formatted through ImplantSQL for the
        ' DataTable.Select filter, and loads the first match into the properties. It returns
        ' False, leaving the previous values, when the list is empty, not yet loaded or has no row
        ' for the article.
        Dim Einschub As String
        Dim mSuch As String
        Dim RetB As Boolean = False

        If dtL.Rows.Count > 0 And AlleGeladen Then
            mSuch = pp.CID & Artikel
            Einschub = pp.ConDB.ImplantSQL("{$}", {mSuch})
            AlleRows = dtL.Select("Artikel_ID=" & Einschub)
            mCount = AlleRows.GetUpperBound(0)
            If mCount >= 0 Then
                AktiverZeiger = 0
                AktivRow = AlleRows(AktiverZeiger)
                SetPropertys()
                RetB = True
            End If
        End If
        Return RetB
    End Function

#End Region

#Region "       Select Over Reader"

    ''' <summary>
    ''' Reads every row of the current list ordered by article and marks the list as loaded, which
    ''' GetArtikelAusPreisklasse requires before searching.
    ''' </summary>
    Private Sub LeseAlle()
        Dim sSQL As String
        sSQL = "SELECT * FROM Preislisten_Artikel WHERE Preislisten_ID ={$} ORDER BY Artikel_ID;"
        sSQL = pp.ConDB.ImplantSQL(sSQL, {mPreisliste})
        LeseDaten(sSQL)
        AlleGeladen = True

    End Sub

    ''' <summary>
    ''' Afterwards the pointer is 0 and the first row is already in the properties; with no rows
    ''' mCount is 0 and the pointer -1.
    ''' </summary>
    Private Sub LeseDaten(SQL As String)
        dtL = pp.ConDB.TableRead("Preisliste", SQL, False)

        AktiverZeiger = -1
        mCount = 0

        If dtL.Rows.Count > 0 Then
            AlleRows = dtL.Select()
            mCount = AlleRows.GetUpperBound(0) + 1

            If mCount > 0 Then
                AktiverZeiger = 0
                AktivRow = AlleRows(AktiverZeiger)
                SetPropertys()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies AktivRow into the inherited properties; the list and article IDs lose their first two
    ''' characters.
    ''' </summary>
    Private Sub SetPropertys()
        Dim CDB As clsConnectionOleDB = pp.ConDB
        Preisliste = pp.ConDB.GetString("Preislisten_ID", AktivRow).Substring(2)
        Artikel = pp.ConDB.GetString("Artikel_ID", AktivRow).Substring(2)
        RechnungsText0 = CDB.GetString("RechText0", AktivRow)
        RechnungsText1 = CDB.GetString("RechText1", AktivRow)
        RechnungsText2 = CDB.GetString("RechText2", AktivRow)
        RechnungsText3 = CDB.GetString("RechText3", AktivRow)
        Basispreis0 = CDB.GetDec("Bp0", AktivRow)
        Basispreis1 = CDB.GetDec("Bp1", AktivRow)
        Basispreis2 = CDB.GetDec("Bp2", AktivRow)
        Basispreis3 = CDB.GetDec("Bp3", AktivRow)
        BasispreisAb0 = CDB.GetDec("ABp0", AktivRow)
        BasispreisAb1 = CDB.GetDec("ABp1", AktivRow)
        BasispreisAb2 = CDB.GetDec("ABp2", AktivRow)
        BasispreisAb3 = CDB.GetDec("ABp3", AktivRow)
        Naechte1 = CDB.GetInt("abN1", AktivRow)
        Naechte2 = CDB.GetInt("abN2", AktivRow)
        Naechte3 = CDB.GetInt("abN3", AktivRow)
        CDB = Nothing

    End Sub

    ''' <summary>
    ''' Sets the pointer for the next Read; any Index up to mCount is accepted, and an Index equal
    ''' to mCount makes the next Read return False.
    ''' </summary>
    Friend Function ReadStart(Optional Index As Integer = 0) As Boolean
        If mCount < Index Then
            Return False
        Else
            AktiverZeiger = Index
            Return True
        End If
    End Function

    ''' <summary>
    ''' Loads the row at the pointer and then advances it, so after LeseDaten the first Read returns
    ''' the first row again and each row is visited once. Example: with 3 rows Read returns True
    ''' three times, then False.
    ''' </summary>
    Friend Function Read() As Boolean

        If mCount > 0 And AktiverZeiger < mCount Then
            AktivRow = AlleRows(AktiverZeiger)
            SetPropertys()
            AktiverZeiger += 1
            Return True
        Else
            Return False
        End If

    End Function

#End Region

End Class
