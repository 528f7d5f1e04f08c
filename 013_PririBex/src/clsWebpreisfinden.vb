' Prices a stay of one article night by night and totals the result. The constructor builds one
' ClsEinzelTagespreis per night, from arrival to the day before departure, and gives each night
' either the forced price list or the price list of the best-ranked event for that date. It then
' prices every night. Normal articles take tiered prices from the night's price list and fall back
' to the article's base prices. Package articles are priced through ClsPauschale, which supplies
' the validity window, minimum nights, category surcharge and extension price. clsArticle and
' ClsPauschale each load their database row in their constructor, and callers read Status,
' Gesamtpreis, Schnittpreis and Tagesarry afterwards.
Imports System.Data.OleDb

Public Class clsWebPreisfindung
    Private mSchnittpreis As Decimal
    Private mGesamtpreis As Decimal
    Private mProPerson As Boolean
    Private mPauschale As Boolean
    Private mEinmalBuchen As Boolean
    Private mFixTage As Integer
    Private mZuschlag As Decimal
    Private mVerlaegerung As Decimal
    ' Gerettet von Ursprungswerten
    Private mRettBasisPreis As Decimal
    Private mRettBasispreisAb As Decimal
    Private mRettZuschlag As Decimal
    ' *******************************
    ' Hilfs Membervariablen
    Private mArtikel As String
    Private mFixPreisliste As String
    Private mKategorie As String
    Private mPesonen As Integer
    Private mVon As Date
    Private mBis As Date
    ''' <summary>
    ''' Nights between arrival and departure. It selects the price tier, is checked against a
    ''' package's minimum nights and divides the total in Schnittpreis.
    ''' </summary>
    Private mAnzNacht As Integer

    ''' <summary>
    ''' Working prices used as the last fallback in ErmittlePreis. PauschalPreiseSetzen changes
    ''' BasisPreis and BasisPreisAb per night.
    ''' </summary>
    Private BasisPreis As Decimal
    Private Abdatum As Date
    Private BasisPreisAb As Decimal
    Private cArtikel As clsArticle
    Private cPreisliste As clsPreislisten
    Private mPreisliste As String
    '*************************************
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
    Private Rdr As OleDbDataReader
    ''' <summary>
    ''' True when the caller passed a price list, so every night uses that list and no event lookup
    ''' runs.
    ''' </summary>
    Private ZwangsPreisliste As Boolean
    Private TagList As New ArrayList
    ''' <summary>
    ''' Created on the first package night and reused for the following nights of this object.
    ''' </summary>
    Private obPauschale As ClsPauschale
    ''' <summary>
    ''' TestEvents must fill TagList before ErmittelPreisBasis walks it, so the order of the two
    ''' calls matters. An empty article returns before either call, leaving TagList empty and the
    ''' totals at zero.
    ''' </summary>
    Public Sub New(ByVal Anreise As Date, ByVal Abreise As Date, ByVal Artikel As String, ByVal Preisliste As String, ByVal Kategorie As String, ByVal Personen As Integer)
        If Fl.IsLeerStr(Artikel) Then Exit Sub
        If Not Fl.IsLeerStr(Preisliste) Then
            mFixPreisliste = Preisliste
            ZwangsPreisliste = True
        Else
            ZwangsPreisliste = False
            mFixPreisliste = ""
        End If
        mPesonen = Personen
        If mPesonen < 1 Then mPesonen = 1
        mKategorie = Kategorie
        ' Arrival on the 10th and departure on the 13th give mBis = 12th and mAnzNacht = 3, so the
        ' nights 10, 11 and 12 are priced. Arrival equal to departure gives zero nights and an
        ' empty TagList.
        mBis = DateAdd(DateInterval.Day, -1, Abreise)
        mVon = Anreise
        mAnzNacht = DateDiff(DateInterval.Day, Anreise, Abreise)
        mArtikel = Artikel
        ' Vorab alle Tagespreise ermitteln
        TestEvents()
        ErmittelPreisBasis()
    End Sub
    ''' <summary>
    ''' Builds TagList with one entry per night and decides which price list each night uses.
    ''' </summary>
    Private Sub TestEvents()
        Dim d As Double
        Dim s As String
        Dim S1 As String
        Dim Select1 As String
        Dim S2 As String
        ' OA dates are whole days here, so stepping by 1 visits each night once.
        For d = mVon.ToOADate To mBis.ToOADate
            Dim oneTagPreis As New ClsEinzelTagespreis
            oneTagPreis.Datum = Date.FromOADate(d)
            oneTagPreis.Ereignis = ""
            ' Set Global Preisliste ab
            oneTagPreis.Preisliste = mFixPreisliste
            If Not ZwangsPreisliste Then
                ' With DatePart's default week start on Sunday, this yields a column name from T1
                ' (Sunday) to T7 (Saturday), so only events enabled for that weekday match.
                S1 = "T" & CStr(DatePart(DateInterval.Weekday, oneTagPreis.Datum))
                Select1 = "SELECT TOP 1 Events.Events_ID, Events.Bezeichnung, Events.Preislisten_ID" & _
                    " FROM EventGroups INNER JOIN Events ON EventGroups.EventGroups_ID = Events.EventGroups_ID" & _
                    " WHERE ({@} Between Von And Bis) AND (" & S1 & "={!}) ORDER BY EventGroups.Prioritaet, Events.Prioritaet;"
                s = pp.ConDB.ImplantSQL(Select1, Date.FromOADate(d), True)
                Rdr = pp.ConDB.ReaderRead(s)
                ' TOP 1 together with the ORDER BY returns at most one row: the event with the
                ' lowest group priority, then the lowest event priority.
                While Rdr.Read
                    oneTagPreis.Ereignis = pp.ConDB.GetString(0, Rdr).Substring(2)
                    S2 = pp.ConDB.GetString(2, Rdr)
                    ' A list ID of two characters or fewer counts as no list, and the night is
                    ' then priced from the article alone.
                    If S2.Length > 2 Then
                        oneTagPreis.Preisliste = S2.Substring(2)
                    Else
                        oneTagPreis.Preisliste = ""
                    End If
                End While
                pp.ConDB.ReaderClos(Rdr)
            Else
                oneTagPreis.Preisliste = mFixPreisliste
            End If
            TagList.Add(oneTagPreis)
        Next
    End Sub

    ''' <summary>
    ''' Loads the article prices, then prices each night in TagList, either from price lists or
    ''' through the package rules.
    ''' </summary>
    Private Sub ErmittelPreisBasis()
        Dim t1 As New ClsEinzelTagespreis
        Dim GeladeneListe As String
        GeladeneListe = ""
        cArtikel = New clsArticle(mArtikel)
        If Not cArtikel.ArtikelGeladen Then
            ' -1 marks an article that could not be loaded, and no night is then priced.
            mStatus = -1
            Exit Sub
        Else
            mStatus = 0
        End If
        With cArtikel
            BasisPreis = .BasisPreis
            Abdatum = .NeuerPreisAbDatum
            ' BasisPreisAbDatum returns the article's later price, a Decimal. The switch-over date
            ' comes from NeuerPreisAbDatum on the line above.
            BasisPreisAb = .BasisPreisAbDatum
            mProPerson = .ProPerson
            mPauschale = .Pauschale
        End With
        mRettBasisPreis = BasisPreis
        mRettBasispreisAb = BasisPreisAb
        cArtikel = Nothing
        '
        If mPauschale Then
            ZwangsPreisliste = False
        ElseIf ZwangsPreisliste Then
            GetPreislistenDaten(mFixPreisliste)
        End If
        ' Einzeltage durchrechen
        For Each t1 In TagList
            If Not mPauschale Then
                ' The tier cache is reloaded only when a night's list differs from the previous
                ' night's, so a run of nights on the same list costs one load.
                If GeladeneListe <> t1.Preisliste Then
                    If t1.Preisliste.Length > 0 Then
                        GetPreislistenDaten(t1.Preisliste)
                    Else
                        ' A night without a list clears the tier cache, so ErmittlePreis falls
                        ' through to the article's base prices.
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
                    GeladeneListe = t1.Preisliste
                End If
                ErmittlePreis(t1)
            ElseIf mPauschale Then
                ' Any nonzero status stops pricing here. Nights already handled stay in
                ' Gesamtpreis, and later nights keep Epreis at 0.
                Dim S As Integer = PauschalPreiseSetzen(t1)
                If S <> 0 Then Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Prices one package night and returns the status. The first call loads the package, checks
    ''' the stay against it and fixes the surcharge and extension price. Later calls only adjust the
    ''' working prices.
    ''' </summary>
    Private Function PauschalPreiseSetzen(ByVal tp As ClsEinzelTagespreis) As Integer
        ' A Static local in an instance method persists per object between calls. It counts the
        ' package nights already priced and is reset when the package is first loaded.
        Static AktTag As Integer
        If IsNothing(obPauschale) Then
            obPauschale = New ClsPauschale(mArtikel)
            ' LadePauschalen leaves Artikel empty when no package row exists, and this is reported
            ' as -2.
            If obPauschale.Artikel = "" Then
                mStatus = -2
                Return mStatus
            End If
            With obPauschale
                AktTag = 0
                ' Preisliste wird von Pauschale geliefert daher auf Null
                ZwangsPreisliste = False
                mFixPreisliste = ""
                mEinmalBuchen = .Einmalbuchen
                mFixTage = .AnzFixtage
                ' Event Falls Vorh.....
                If Not Fl.IsLeerStr(.Ereignis) Then
                    ' When the package is tied to an event, the event's Von and Bis replace the
                    ' package window. LadePauschalen cleared both to MinDatum for this case.
                    Dim S As String = "SELECT Von, Bis FROM(Events) WHERE Events_ID={$};"
                    S = pp.ConDB.ImplantSQL(S, pp.CID & .Ereignis)
                    Rdr = pp.ConDB.ReaderRead(S)
                    While Rdr.Read
                        .VonDatum = pp.ConDB.GetDate(0, Rdr)
                        .BisDatum = pp.ConDB.GetDate(1, Rdr)
                    End While
                    pp.ConDB.ReaderClos(Rdr)
                End If
                ' The whole stay must lie inside the window. If the event row is missing, both
                ' dates stay MinDatum, mBis <= MinDatum fails, and the status becomes -3.
                If Not (mVon >= .VonDatum And mBis <= .BisDatum) Then
                    mStatus = -3
                    Return mStatus
                End If
                ' Mindest Nächte exirstant
                If .AnzFixtage > 0 Then
                    If mAnzNacht < .AnzFixtage Then
                        mStatus = .AnzFixtage
                        Return mStatus
                    End If
                End If
                ' Get Zuschlag
                If mKategorie = .Kategorie1 Then
                    mZuschlag = .Zuschlag1
                ElseIf mKategorie = .Kategorie2 Then
                    mZuschlag = .Zuschlag2
                End If
                mRettZuschlag = mZuschlag
                ' Get Verlängerungspreis
                If mKategorie = .Kategorie1 Then
                    mVerlaegerung = .VerlaengerungsPreis1
                ElseIf mKategorie = .Kategorie2 Then
                    mVerlaegerung = .VerlaengerungsPreis2
                Else
                    mVerlaegerung = .VerlaengerungsPreis0
                End If
                ' A category-specific extension price of 0 falls back to VerlaengerungsPreis0.
                If mVerlaegerung = 0 And .VerlaengerungsPreis0 <> 0 Then
                    mVerlaegerung = .VerlaengerungsPreis0
                End If
            End With
        End If
        '------------------------------------------------
        tp.Verlaengerung = False
        With obPauschale
            ' Without Einmalbuchen, no working price is changed, and every night costs BasisPreis
            ' plus mZuschlag.
            If mEinmalBuchen Then
                If .AnzFixtage > 0 Then
                    ' With AnzFixtage 3 and 5 nights, night 0 keeps the full package price and
                    ' surcharge, nights 1 and 2 cost 0, and nights 3 and 4 are extension nights.
                    If AktTag < .AnzFixtage Then
                        If AktTag > 0 Then
                            ' Kein Preis mehr !! Da im Paket inkl.
                            BasisPreis = 0
                            BasisPreisAb = 0
                            mZuschlag = 0
                        End If
                    Else
                        ' Verlängerungs Preis oder SprungPreis wie Pauschale / anzahl Fixtage
                        mZuschlag = mRettZuschlag
                        tp.Verlaengerung = True
                        If mVerlaegerung <> 0 Then
                            BasisPreis = mVerlaegerung
                            BasisPreisAb = mVerlaegerung
                        Else
                            ' Without an extension price, an extension night costs the package
                            ' price spread over the fixed nights. For example, 300 over 3 fixed
                            ' nights gives 100 plus the restored surcharge.
                            BasisPreis = mRettBasisPreis / .AnzFixtage
                            BasisPreisAb = mRettBasispreisAb / .AnzFixtage
                        End If
                    End If
                    AktTag += 1
                Else
                    ' With no fixed nights, only the first night carries the package price, and
                    ' every later night is 0.
                    If AktTag > 0 Then
                        ' Kein Preis mehr !! Da im Paket inkl.
                        BasisPreis = 0
                        BasisPreisAb = 0
                        mZuschlag = 0
                    End If
                    AktTag += 1
                End If
            End If
        End With
        ' The tier cache is never loaded in package mode, so its fields stay 0 and ErmittlePreis
        ' ends on the working BasisPreis values set above.
        tp.Pauschale = True
        ErmittlePreis(tp)
    End Function
    ''' <summary>
    ''' Fills the tier cache from one price list. If the article has no entry in that list, every
    ''' tier price, night threshold and invoice text is reset.
    ''' </summary>
    Private Sub GetPreislistenDaten(ByVal Preisliste As String)
        cPreisliste = New clsPreislisten(Preisliste)
        If cPreisliste.GetArtikelAusPreisklasse(mArtikel) Then
            With cPreisliste
                ' Schnittpreis Chache
                ' *********************************************************************
                Bp0 = cPreisliste.Basispreis0
                ABp0 = cPreisliste.BasispreisAb0
                Bp1 = .Basispreis1
                Bp2 = .Basispreis2
                Bp3 = .Basispreis3
                ' Übernehmen Naechte> für Anbrechen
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
    ''' Works out one night's price and adds it to Gesamtpreis. The order is: the highest tier the
    ''' stay reaches, then tier 0, then the article's base price. The surcharge is added last.
    ''' </summary>
    Private Sub ErmittlePreis(ByVal tp As ClsEinzelTagespreis)
        Dim CalcPreis As Decimal
        If tp.Preisliste.Length > 0 Then
            ' Preis ist aus Preisliste zu ermitteln
            If abN1 > 0 And mAnzNacht >= abN1 Then
                ' Prices from ABp apply only when the article has a switch-over date and this
                ' night falls on or after it.
                If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                    CalcPreis = ABp1
                Else
                    CalcPreis = Bp1
                End If
            End If
            ' A later tier counts only if its threshold is above the earlier ones. For example,
            ' abN1 = 3 and abN2 = 7 give Bp1 for 5 nights and Bp2 for 8.
            If abN2 > 0 And abN2 > abN1 Then
                ' Bei einer 2.en Staffelung und des erreichten abN2 (Wird es jetzt angewendet)
                If mAnzNacht >= abN2 Then
                    If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                        CalcPreis = ABp2
                    Else
                        CalcPreis = Bp2
                    End If
                End If
            End If
            If abN3 > 0 And abN3 > abN1 And abN3 > abN2 Then
                If mAnzNacht >= abN3 Then
                    If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                        CalcPreis = ABp3
                    Else
                        CalcPreis = Bp3
                    End If
                End If
            End If
            ' A stay below every threshold, or a tier price of 0, falls back to tier 0.
            If CalcPreis = 0 Then
                If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                    CalcPreis = ABp0
                Else
                    CalcPreis = Bp0
                End If
            End If
        End If
        ' With no list, or with every list price at 0, the article's working base price is used.
        ' For example, 2 nights with Bp0 = 0 and BasisPreis = 80 gives 80.
        If CalcPreis = 0 Then
            If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                CalcPreis = BasisPreisAb
            Else
                CalcPreis = BasisPreis
            End If
        End If
        ' Zuschlag addieren 
        CalcPreis += mZuschlag
        ' The total is built only here, once per priced night.
        mGesamtpreis += CalcPreis
        tp.Epreis = CalcPreis
    End Sub

    Public ReadOnly Property Status() As Integer
        Get
            Return mStatus
        End Get
    End Property
    ''' <summary>
    ''' Average price per night. A stay of zero nights is divided by 1 instead, which returns the
    ''' total unchanged.
    ''' </summary>
    Public ReadOnly Property Schnittpreis() As Decimal
        Get
            If mAnzNacht = 0 Then mAnzNacht = 1
            Return (mGesamtpreis / mAnzNacht)
        End Get
    End Property
    Public ReadOnly Property Gesamtpreis() As Decimal
        Get
            Return mGesamtpreis
        End Get
    End Property
    ''' <summary>
    ''' Returns the live list, so the nights' Epreis values can be read from it after construction.
    ''' </summary>
    Public ReadOnly Property Tagesarry() As ArrayList
        Get
            Return TagList
        End Get
    End Property
    Public ReadOnly Property EinalBuchen() As Boolean
        Get
            Return mEinmalBuchen
        End Get
    End Property
    Public ReadOnly Property ProPerson() As Boolean
        Get
            Return mProPerson
        End Get
    End Property
    Public ReadOnly Property FixTage() As Integer
        Get
            Return mFixTage
        End Get
    End Property
End Class
''' <summary>
''' One night of a stay: its date, matched event, price list, computed price and package flags.
''' </summary>
Public Class ClsEinzelTagespreis
    Private mDatum As Date
    Private mEreignis As String
    Private mPreisliste As String
    Private mEPreis As Decimal
    Private mPauschale As Boolean
    Private mVerlaengerung As Boolean
    Public Property Datum() As Date
        Get
            Return mDatum
        End Get
        Set(ByVal value As Date)
            mDatum = value
        End Set
    End Property
    Public Property Ereignis() As String
        Get
            Return mEreignis
        End Get
        Set(ByVal value As String)
            mEreignis = value
        End Set
    End Property
    Public Property Preisliste() As String
        Get
            Return mPreisliste
        End Get
        Set(ByVal value As String)
            mPreisliste = value
        End Set
    End Property
    Public Property Epreis() As Decimal
        Get
            Return mEPreis
        End Get
        Set(ByVal value As Decimal)
            mEPreis = value
        End Set
    End Property
    Public Property Pauschale() As Boolean
        Get
            Return mPauschale
        End Get
        Set(ByVal value As Boolean)
            mPauschale = value
        End Set
    End Property
    Public Property Verlaengerung() As Boolean
        Get
            Return mVerlaengerung
        End Get
        Set(ByVal value As Boolean)
            mVerlaengerung = value
        End Set
    End Property
End Class

''' <summary>
''' Loads one article row in its constructor and exposes its base price, the later price and its
''' switch-over date, and its flags.
''' </summary>
Public Class clsArticle
    Private mArtikel As String = ""
    Private mBasispreis As Decimal = 0
    Private mBasispreisAB As Decimal = 0
    Private mBasisPreisAbDatum As Date = MinDatum
    Private mProPerson As Boolean = False
    Private mFS As Boolean = False
    Private mPauschale As Boolean = False
    Private mBasisPreisAktuell As Decimal = 0
    Private mArtikelGeladen As Boolean = False
    Public Sub New()
        mArtikelGeladen = False
    End Sub
    Public Sub New(ByVal Artikel As String)
        mArtikelGeladen = False
        mArtikel = Artikel
        LoadArtikel()
        ' A failed load clears Artikel, and ArtikelGeladen stays False.
        If Not mArtikelGeladen Then
            mArtikel = ""
        End If
    End Sub
    Private Sub LoadArtikel()
        Dim Rdr As OleDbDataReader
        Dim S As String = "SELECT Artikel.*, Hauptgruppen.Bereich, Hauptgruppen.Bezeichnung AS HGRechtext FROM Hauptgruppen INNER JOIN Artikel ON Hauptgruppen.Hauptgruppen_ID = Artikel.HauptGruppen_ID WHERE Artikel.CID={$} AND Artikel.Artikel_ID={$} ORDER BY Artikel_ID;"
        S = pp.ConDB.ImplantSQL(S, pp.CID, pp.CID & mArtikel)
        Rdr = pp.ConDB.ReaderRead(S)
        While Rdr.Read
            ' Substring(2) drops the first two characters of the stored key, matching the pp.CID
            ' prefix added to the lookup above.
            mArtikel = pp.ConDB.GetString("Artikel_ID", Rdr).Substring(2)
            mBasispreis = pp.ConDB.GetDec("Basispreis", Rdr)
            mBasispreisAB = pp.ConDB.GetDec("BasispreisAb", Rdr)
            mBasisPreisAbDatum = pp.ConDB.GetDate("AbDatum", Rdr)
            mProPerson = pp.ConDB.GetBool("ProPerson", Rdr)
            mFS = pp.ConDB.GetBool("FS", Rdr)
            mPauschale = pp.ConDB.GetBool("Pauschale", Rdr)
            mArtikelGeladen = True
            SetzZusatzPropertys()
        End While
        pp.ConDB.ReaderClos(Rdr)
    End Sub
    Friend Sub SetzZusatzPropertys()
        ' The current price switches to the later price only when that price is nonzero and the
        ' working date has reached its start date.
        If mBasispreisAB <> 0 And pp.Arbeitsdatum >= mBasisPreisAbDatum Then
            mBasisPreisAktuell = mBasispreisAB
        Else
            mBasisPreisAktuell = mBasispreis
        End If
    End Sub
    Public ReadOnly Property ArtikelGeladen() As Boolean
        Get
            Return mArtikelGeladen
        End Get
    End Property
    Public Property Artikel() As String
        Get
            Return mArtikel
        End Get
        Set(ByVal value As String)
            mArtikel = Fl.TeststringLen(value, 10)
        End Set
    End Property
    Public Property BasisPreis() As Decimal
        Get
            Return mBasispreis
        End Get
        Set(ByVal value As Decimal)
            mBasispreis = value
        End Set
    End Property
    'Aktueller Basispreis / Unter Beaghtung der Preisänderungsen
    Public Property BasisPreisAktuell() As Decimal
        Get
            Return mBasisPreisAktuell
        End Get
        Set(ByVal value As Decimal)
            mBasisPreisAktuell = value
        End Set
    End Property
    Public Property BasisPreisAbDatum() As Decimal
        Get
            Return mBasispreisAB
        End Get
        Set(ByVal value As Decimal)
            mBasispreisAB = value
        End Set
    End Property
    Public Property NeuerPreisAbDatum() As Date
        Get
            Return mBasisPreisAbDatum
        End Get
        Set(ByVal value As Date)
            mBasisPreisAbDatum = value
        End Set
    End Property
    Public Property MitFruestueck() As Boolean
        Get
            Return mFS
        End Get
        Set(ByVal value As Boolean)
            mFS = value
        End Set
    End Property
    Public Property ProPerson() As Boolean
        Get
            Return mProPerson
        End Get
        Set(ByVal value As Boolean)
            mProPerson = value
        End Set
    End Property
    Public Property Pauschale() As Boolean
        Get
            Return mPauschale
        End Get
        Set(ByVal value As Boolean)
            mPauschale = value
        End Set
    End Property
End Class

''' <summary>
''' Loads the package row for an article. The row holds the validity window or linked event, the
''' fixed nights, extension prices and two category-specific surcharges.
''' </summary>
Public Class ClsPauschale
    Private mArtikel As String = ""
    Private mEinmalBuchen As Boolean = False
    Private mVon As Date = MinDatum
    Private mBis As Date = MinDatum
    Private mEreignis As String = ""
    Private mFixtage As Boolean = False
    Private mAnzFixtage As Integer = 0
    Private mVerlaengerung0 As Decimal = 0D
    Private mVerlaengerung1 As Decimal = 0D
    Private mVerlaengerung2 As Decimal = 0D
    Private mKategorie1 As String = ""
    Private mKategorie2 As String = ""
    Private mZuschlag1 As Decimal = 0D
    Private mZuschlag2 As Decimal = 0D
    Public Sub New()
        mArtikel = ""
    End Sub
    Public Sub New(ByVal Artikel As String)
        mArtikel = Artikel
        LadePauschalen()
    End Sub
    Private Sub LadePauschalen()
        Dim S As String = "SELECT * FROM Pauschalen WHERE Artikel_ID={$};"
        S = pp.ConDB.ImplantSQL(S, pp.CID & mArtikel)
        Dim Rdr As OleDbDataReader = pp.ConDB.ReaderRead(S)
        ' Cleared before reading, so Artikel stays empty when no row matches. clsWebPreisfindung
        ' reads that as status -2.
        mArtikel = ""
        With Fl
            Dim t1 As String
            ' Columns are read by position. With several matching rows, the last one read wins.
            While Rdr.Read
                mArtikel = pp.ConDB.GetString(1, Rdr).Substring(2)
                mEinmalBuchen = pp.ConDB.GetBool(2, Rdr)
                mVon = pp.ConDB.GetDate(3, Rdr)
                mBis = pp.ConDB.GetDate(4, Rdr)
                t1 = pp.ConDB.GetString(5, Rdr)
                If t1.Length > 2 Then
                    mEreignis = t1.Substring(2)
                Else
                    mEreignis = ""
                End If
                mFixtage = pp.ConDB.GetBool(6, Rdr)
                mAnzFixtage = pp.ConDB.GetInt(7, Rdr)
                mVerlaengerung0 = pp.ConDB.GetDec(8, Rdr)
                mVerlaengerung1 = pp.ConDB.GetDec(9, Rdr)
                mVerlaengerung2 = pp.ConDB.GetDec(10, Rdr)
                t1 = pp.ConDB.GetString(11, Rdr)
                If t1.Length > 2 Then
                    mKategorie1 = t1.Substring(2)
                Else
                    mKategorie1 = ""
                End If
                t1 = pp.ConDB.GetString(12, Rdr)
                If t1.Length > 2 Then
                    mKategorie2 = t1.Substring(2)
                Else
                    mKategorie2 = ""
                End If
                mZuschlag1 = pp.ConDB.GetDec(13, Rdr)
                mZuschlag2 = pp.ConDB.GetDec(14, Rdr)
            End While
        End With
        pp.ConDB.ReaderClos(Rdr)
        ' A package with no dates at all gets an open window up to MaxDatum, so any stay passes
        ' the date check.
        If mVon = MinDatum And mBis = MinDatum Then mBis = MaxDatum
        ' A linked event overrides the stored dates. Both are cleared so that the caller fills
        ' them from the event.
        If Not Fl.IsLeerStr(mEreignis) Then mVon = MinDatum : mBis = MinDatum
    End Sub
    Public Property Artikel() As String
        Get
            Return mArtikel
        End Get
        Set(ByVal value As String)
            mArtikel = Fl.TeststringLen(value, 10)
        End Set
    End Property
    Public Property Einmalbuchen() As Boolean
        Get
            Return mEinmalBuchen
        End Get
        Set(ByVal value As Boolean)
            mEinmalBuchen = value
        End Set
    End Property
    Public Property VonDatum() As Date
        Get
            Return mVon
        End Get
        Set(ByVal value As Date)
            mVon = value
        End Set
    End Property
    Public Property BisDatum() As Date
        Get
            Return mBis
        End Get
        Set(ByVal value As Date)
            mBis = value
        End Set
    End Property
    Public Property Ereignis() As String
        Get
            Return mEreignis
        End Get
        Set(ByVal value As String)
            mEreignis = value
            ' Setting an event clears the window dates in the same way as loading does.
            If Not Fl.IsLeerStr(mEreignis) Then mVon = MinDatum : mBis = MinDatum
        End Set
    End Property
    Public Property Fixtage() As Boolean
        Get
            Return mFixtage
        End Get
        Set(ByVal value As Boolean)
            mFixtage = value
        End Set
    End Property
    Public Property AnzFixtage() As Integer
        Get
            Return mAnzFixtage
        End Get
        Set(ByVal value As Integer)
            mAnzFixtage = value
        End Set
    End Property
    Public Property VerlaengerungsPreis0() As Decimal
        Get
            Return mVerlaengerung0
        End Get
        Set(ByVal value As Decimal)
            mVerlaengerung0 = value
        End Set
    End Property
    Public Property VerlaengerungsPreis1() As Decimal
        Get
            Return mVerlaengerung1
        End Get
        Set(ByVal value As Decimal)
            mVerlaengerung1 = value
        End Set
    End Property
    Public Property VerlaengerungsPreis2() As Decimal
        Get
            Return mVerlaengerung2
        End Get
        Set(ByVal value As Decimal)
            mVerlaengerung2 = value
        End Set
    End Property
    Public Property Kategorie1() As String
        Get
            Return mKategorie1
        End Get
        Set(ByVal value As String)
            mKategorie1 = Fl.TeststringLen(value, 10)
        End Set
    End Property
    Public Property Kategorie2() As String
        Get
            Return mKategorie2
        End Get
        Set(ByVal value As String)
            mKategorie2 = Fl.TeststringLen(value, 10)
        End Set
    End Property
    Public Property Zuschlag1() As Decimal
        Get
            Return mZuschlag1
        End Get
        Set(ByVal value As Decimal)
            mZuschlag1 = value
        End Set
    End Property
    Public Property Zuschlag2() As Decimal
        Get
            Return mZuschlag2
        End Get
        Set(ByVal value As Decimal)
            mZuschlag2 = value
        End Set
    End Property
End Class
