' Prices a stay night by night for one article. The constructor builds one ClsEinzelTagespreis per
' night and tags it with an event and price list. Then each night is priced one of two ways: from
' the tiered columns of a clsPreislisten row, falling back to the clsArticle base price, or, for a
' package article, by the ClsPauschale rules. Those rules charge the package on the first night,
' then zero or extend the following nights. Prices add up in mGesamtpreis, and mstatus records why
' pricing stopped. Queries prepend Cnf.CID to IDs, and IDs read back lose their first two
' characters through Substring(2).
Imports System.Data.OleDb
Imports ValsaRex.ClsFuncLib

Public Class clsWebPreisfindung
    Private mSchnittpreis As Decimal
    Private mGesamtpreis As Decimal
    Private mProPerson As Boolean 'wird an übergebene Objecte weitergegeben
    Private mPauschale As Boolean ' die Pauschale wird einmal gebucht und nicht mehr verändert auch nicht bei der Temp differenz
    Private mEinmalBuchen As Boolean 'Pauschle einmalig beim Ereignis buchen
    Private mFixTage As Integer 'Fixtag einer Pauschale, 0= Ereignis komplett
    'Zuschlag und Verlängerungspreis die Pauschalen ersetzen Werte des Basispreises
    Private mZuschlag As Decimal
    Private mVerlaegerung As Decimal
    ''' <summary>
    ''' Unchanged copies of the article's base prices. PauschalPreiseSetzen overwrites BasisPreis
    ''' and BasisPreisAb per night and rebuilds extension prices from these copies.
    ''' </summary>
    Private mRettBasisPreis As Decimal
    Private mRettBasispreisAb As Decimal
    ''' <summary>
    ''' Copy of the category surcharge, so it can be restored after the fixed package nights set
    ''' mZuschlag to 0.
    ''' </summary>
    Private mRettZuschlag As Decimal
    Private mArtikel As String
    Private mFixPreisliste As String
    Private mKategorie As String
    Private mPesonen As Integer
    Private mVon As Date
    Private mBis As Date ' letzte der Nacht
    Private mAnzNacht As Integer ' neu von bis -1
    Private BasisPreis As Decimal
    Private Abdatum As Date
    Private BasisPreisAb As Decimal
    Private cArtikel As clsArticle
    Private cPreisliste As clsPreislisten
    Private mPreisliste, rt0, rt1, rt2, rt3 As String
    ''' <summary>
    ''' Price-list tier prices: Bp0 is the default, and Bp1..Bp3 apply once the stay reaches
    ''' abN1..abN3 nights. ABp0..Abp3 are the matching prices used from Abdatum on. All are zeroed
    ''' when the night has no list or the article is not on it.
    ''' </summary>
    Private Bp0, Bp1, Bp2, Bp3 As Decimal
    Private abN1, abN2, abN3 As Integer
    Private ABp0, Abp1, Abp2, Abp3 As Decimal
    ''' <summary>
    ''' 0 means priced, -1 article not found, -2 no package row, -3 stay outside package validity. A
    ''' positive value is the package's required fixed night count when the stay is shorter.
    ''' </summary>
    Private mstatus As Integer
    Private rdr As OleDb.OleDbDataReader
    Private ZwangsPreisliste As Boolean
    Private TagList As New ArrayList ' enthält alle Daten zum kopieren
    ''' <summary>
    ''' Created on the first package night only. Its presence tells PauschalPreiseSetzen that setup
    ''' is done.
    ''' </summary>
    Private obPauschale As ClsPauschale

    ''' <summary>
    ''' With an empty article the constructor returns before anything is set, so TagList stays
    ''' empty, mstatus stays 0 and the total stays 0. Example: arrival on the 10th and departure on
    ''' the 13th give mBis the 12th and mAnzNacht 3, so three nights are priced.
    ''' </summary>
    Public Sub New(Anreise As Date, Abreise As Date, Artikel As String, Preisliste As String, Kategorie As String, Personen As Integer)
        If IsLeerStr(Artikel) Then ' Ohne Artikel gec ich nix
            Exit Sub
        End If
        If Not IsLeerStr(Preisliste) Then
            mFixPreisliste = Preisliste
            ZwangsPreisliste = True
        Else
            ZwangsPreisliste = False
            mFixPreisliste = ""
        End If
        mPesonen = Personen
        ' A person count below 1 is raised to 1.
        If mPesonen < 1 Then
            mPesonen = 1
        End If
        mKategorie = Kategorie
        mBis = DateAdd(DateInterval.Day, -1, Abreise)
        mVon = Anreise
        mAnzNacht = DateDiff(DateInterval.Day, Anreise, Abreise)
        mArtikel = Artikel
        ' The order matters. TestEvents needs mVon, mBis and ZwangsPreisliste set above, and
        ' ErmittelPreisBasis walks the TagList that TestEvents fills.
        TestEvents() ' Ereignisse die als Pauschale einmal gebucht werden sollen
        ErmittelPreisBasis()
    End Sub
    ''' <summary>
    ''' Adds one day record per night from mVon to mBis inclusive. If departure is not after
    ''' arrival, mBis is before mVon and the list stays empty.
    ''' </summary>
    Private Sub TestEvents()
        Dim I As Double
        Dim tx As String
        Dim datY As Double = mVon.ToOADate
        Dim datX As Double = mBis.ToOADate
        Dim t As ClsEinzelTagespreis
        Dim Day, tmpPeiliste As String
        ' Dates are walked as OLE Automation doubles, so each step of 1 is one calendar day.
        For I = datY To datX
            t = New ClsEinzelTagespreis
            t.Datum = Date.FromOADate(I)
            t.Ereignis = ""
            t.Preisliste = mFixPreisliste
            ' Only without a forced price list is the Events table asked for the night's event and
            ' price list. Otherwise every night carries the forced list.
            If ZwangsPreisliste = False Then
                ' DatePart Weekday counts Sunday as 1 by default, so a Sunday checks column T1 and
                ' a Saturday checks T7.
                Day = "T" & CStr(DatePart(DateInterval.Weekday, t.Datum))
                tx = "SELECT TOP 1 Events.Events_ID, Events.Bezeichnung, Events.Preislisten_ID " & _
                    "FROM EventGroups INNER JOIN Events ON EventGroups.EventGroups_ID = Events.EventGroups_ID " & _
                    "WHERE ({@} Between Von And Bis) AND (" & Day & "={!}) " & _
                    "ORDER BY EventGroups.Prioritaet, Events.Prioritaet;"
                ' The night's date and the flag True are filled into the query placeholders.
                tx = ConDB.ImplantSQL(tx, Date.FromOADate(I), True)
                rdr = ConDB.ReaderRead(tx)
                ' TOP 1 with ascending group and event priority means at most one event, the first
                ' by priority, sets the night's event and list.
                Do While rdr.Read
                    t.Ereignis = GetString(0, rdr).Substring(2) ' als Pauschale einmal buchen
                    tmpPeiliste = GetString(2, rdr)
                    ' A list ID of two characters or fewer counts as no list. The night then falls
                    ' back to the article base price in ErmittlePreis.
                    If tmpPeiliste.Length > 2 Then
                        t.Preisliste = tmpPeiliste.Substring(2)
                    Else
                        t.Preisliste = ""
                    End If
                Loop
                ConDB.ReaderClos(rdr)
            Else
                t.Preisliste = mFixPreisliste
            End If

            TagList.Add(t)
        Next
    End Sub
    ''' <summary>
    ''' Loads the article, then prices each night. Normal articles use price lists. Package articles
    ''' go through PauschalPreiseSetzen, which can stop the loop early. If the article cannot be
    ''' loaded, mstatus becomes -1 and no night is priced.
    ''' </summary>
    Private Sub ErmittelPreisBasis()
        Dim tmpPreisl As String
        Dim tp As New ClsEinzelTagespreis
        tmpPreisl = ""

        cArtikel = New clsArticle(mArtikel)
        If Not cArtikel.ArtikelGeladen Then
            mstatus = -1
            Exit Sub
        Else
            mstatus = 0
        End If
        With cArtikel
            BasisPreis = .BasisPreis
            Abdatum = .NeuerPreisAbDatum
            ' The article's BasisPreisAbDatum property returns the alternate price value, not a
            ' date.
            BasisPreisAb = .BasisPreisAbDatum
            mProPerson = .ProPerson
            mPauschale = .Pauschale
        End With
        mRettBasisPreis = BasisPreis
        mRettBasispreisAb = BasisPreisAb

        cArtikel = Nothing
        ' A package article discards any forced price list, and no price list is loaded for it
        ' here. So its nights price from the article base price, because the tier fields stay
        ' zero.
        If mPauschale Then  'bei Preisliste eh False
            ZwangsPreisliste = False
        ElseIf ZwangsPreisliste Then
            GetPreislistenDaten(mFixPreisliste)
        End If
        ' Preislisten suchen falls keine vorgegeben
        For Each tp In TagList
            If mPauschale = False Then
                ' Price-list data is reloaded only when a night's list differs from the previous
                ' night's. Consecutive nights on the same list share one load. tmpPreisl starts
                ' empty, so the first night with a list always loads.
                If tmpPreisl <> tp.Preisliste Then
                    If tp.Preisliste.Length > 0 Then
                        GetPreislistenDaten(tp.Preisliste)
                    Else ' kpa ist wird also keine Preisliste gefunden
                        Bp0 = 0
                        Bp1 = 0
                        Bp2 = 0
                        Bp3 = 0
                        abN1 = 0
                        abN2 = 0
                        abN3 = 0
                        ABp0 = 0
                        Abp1 = 0
                        Abp2 = 0
                        Abp3 = 0
                    End If
                    tmpPreisl = tp.Preisliste
                End If
                ErmittlePreis(tp)
            ElseIf mPauschale Then
                ' Any nonzero return (-2, -3 or the fixed night count) ends pricing. Later nights
                ' keep Epreis 0 and are not added to the total.
                If PauschalPreiseSetzen(tp) Then
                    Exit Sub
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sets up package data on the first call and checks the stay against it. Then it adjusts
    ''' BasisPreis, BasisPreisAb and mZuschlag for this night before ErmittlePreis uses them. It
    ''' returns the status code on failure, or 0 (Return Nothing on an Integer) to continue.
    ''' </summary>
    Private Function PauschalPreiseSetzen(tp As ClsEinzelTagespreis) As Integer
        ' A Static local in an instance method lives as long as this object. It counts package
        ' nights already priced and is reset when obPauschale is first created.
        Static StTage As Integer ' Anzahl der bereits überschriebenen tage mit dem Basispreis 0
        Dim tx As String
        If IsNothing(obPauschale) Then
            obPauschale = New ClsPauschale(mArtikel)
            If obPauschale.Artikel = "" Then
                mstatus = -2
                Return mstatus
            End If
            'Pauschle überschriebne ggf die Preisliste
            With obPauschale
                StTage = 0
                ' The package overrides any forced price list for the rest of this object's life.
                ZwangsPreisliste = False
                mFixPreisliste = ""
                mEinmalBuchen = .Einmalbuchen 'Pauschale nur einmal buchen
                ' An event-bound package takes its validity dates from the event row. If the event
                ' is not found, the dates stay at MinDatum, so any stay after MinDatum fails the
                ' check below with -3.
                If Not IsLeerStr(.Ereignis) Then 'Datum neu setzen
                    tx = "SELECT Von, Bis FROM(Events) WHERE Events_ID={$};"
                    tx = ConDB.ImplantSQL(tx, Cnf.CID & .Ereignis)
                    rdr = ConDB.ReaderRead(tx)
                    Do While rdr.Read
                        .VonDatum = GetDate(0, rdr)
                        .BisDatum = GetDate(1, rdr)
                    Loop
                    ConDB.ReaderClos(rdr)
                End If
                ' The whole stay must lie inside the package dates. Example: package valid from
                ' the 1st to the 20th, stay nights from the 18th to the 21st. mBis, the 21st, is
                ' after the 20th, so the result is -3.
                If mVon < .VonDatum Or mBis > .BisDatum Then
                    mstatus = -3 'Pauschalengültigkeit passt nicht zum datum
                    Return mstatus
                End If
                If .AnzFixtage > 0 Then
                    ' Example: a package fixed at 3 nights and a 2-night stay set the status to 3
                    ' and stop pricing.
                    If mAnzNacht < .AnzFixtage Then
                        mstatus = .AnzFixtage ' Pauschalengültigkeit erfüllt nicht die Nacht Zahl
                        Return mstatus
                    End If
                End If

                ' When the category matches neither package category, mZuschlag keeps its current
                ' value. It is 0 unless set before, because nothing else assigns it.
                If mKategorie = .Kategorie1 Then
                    mZuschlag = .Zuschlag1
                ElseIf mKategorie = .Kategorie2 Then
                    mZuschlag = .Zuschlag2
                End If
                mRettZuschlag = mZuschlag
                If mKategorie = .Kategorie1 Then
                    mVerlaegerung = .VerlaengerungsPreis1
                ElseIf mKategorie = .Kategorie2 Then
                    mVerlaegerung = .VerlaengerungsPreis2
                Else
                    mVerlaegerung = .VerlaengerungsPreis0
                End If
                ' A category extension price of 0 falls back to the general extension price
                ' VerlaengerungsPreis0.
                If mVerlaegerung = 0 And .VerlaengerungsPreis0 <> 0 Then
                    mVerlaegerung = .VerlaengerungsPreis0
                End If
            End With
        End If
        tp.Verlaengerung = False
        With obPauschale
            ' Without one-time booking, nothing is changed, and every night is charged the full
            ' article base price plus the surcharge.
            If mEinmalBuchen Then ' wird nur einmal gebucht
                If .AnzFixtage > 0 Then
                    ' The first night (StTage 0) keeps the full package price and surcharge. The
                    ' remaining fixed nights cost 0. Later nights are extensions.
                    If StTage < .AnzFixtage Then ' ist StTage größer sind die Basis fixtage überschritten
                        If StTage > 0 Then
                            BasisPreis = 0
                            BasisPreisAb = 0
                            mZuschlag = 0
                        End If
                    Else
                        mZuschlag = mRettZuschlag
                        tp.Verlaengerung = True 'wird in die Grundpreise gestellt falls vorhanden

                        If mVerlaegerung <> 0 Then 'gesondert
                            BasisPreis = mVerlaegerung
                            BasisPreisAb = mVerlaegerung
                        Else
                            ' Without an extension price, the package price is spread over the
                            ' fixed nights. Example: a package of 300 with AnzFixtage 3 over 5
                            ' nights gives 300, 0, 0, 100, 100, plus the surcharge on nights 1, 4
                            ' and 5.
                            BasisPreis = mRettBasisPreis / .AnzFixtage
                            BasisPreisAb = mRettBasispreisAb / .AnzFixtage
                        End If
                    End If
                    StTage += 1
                Else
                    ' With no fixed night count, the package is charged once on the first night
                    ' and every later night costs 0.
                    If StTage > 0 Then
                        BasisPreis = 0
                        BasisPreisAb = 0
                        mZuschlag = 0
                    End If
                    StTage += 1
                End If
            End If
        End With
        ' Marks the night as a package night. Pricing then goes through the same ErmittlePreis
        ' path as normal nights, using the base prices adjusted above.
        tp.Pauschale = True
        ErmittlePreis(tp)

        Return Nothing
    End Function
    ''' <summary>
    ''' Copies the article's row from the given price list into the tier fields. When the article
    ''' has no row on that list, everything is zeroed, so ErmittlePreis falls back to the article
    ''' base price.
    ''' </summary>
    Private Sub GetPreislistenDaten(Preisliste As String)
        cPreisliste = New clsPreislisten(Preisliste)
        If cPreisliste.GetArtikelAusPreisklasse(mArtikel) Then
            With cPreisliste
                ' With no row found, the tier fields are reset below, so the previous list's
                ' values do not carry over.
                Bp0 = cPreisliste.Basispreis0
                ABp0 = cPreisliste.BasispreisAb0
                Bp1 = .Basispreis1
                Bp2 = .Basispreis2
                Bp3 = .Basispreis3
                abN1 = .Naechte1
                abN2 = .Naechte2
                abN3 = .Naechte3
                Abp1 = .BasispreisAb1
                Abp2 = .BasispreisAb2
                Abp3 = .BasispreisAb3
                rt0 = .RechnungsText0
                rt1 = .RechnungsText1
                rt2 = .RechnungsText2
                rt3 = .RechnungsText3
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
            Abp1 = 0
            Abp2 = 0
            Abp3 = 0
            rt0 = ""
            rt1 = ""
            rt2 = ""
            rt3 = ""
        End If
        cPreisliste = Nothing
    End Sub
    ''' <summary>
    ''' Finds one night's price, adds the surcharge and adds the result to mGesamtpreis. Tiers are
    ''' chosen by total stay length, not by the night's position in the stay. Example: abN1 3, abN2
    ''' 7, Bp0 100, Bp1 90 and Bp2 80 give 100 for 2 nights, 90 per night for 5 nights and 80 per
    ''' night for 8 nights.
    ''' </summary>
    Private Sub ErmittlePreis(tp As ClsEinzelTagespreis)
        Dim tmpBasisPreis As Decimal
        If tp.Preisliste.Length > 0 Then
            ' The cutover date Abdatum comes from the article, not from the price list. Nights on
            ' or after it use the ABp/Abp prices.
            If abN1 > 0 And mAnzNacht >= abN1 Then
                If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                    tmpBasisPreis = Abp1
                Else
                    tmpBasisPreis = Bp1
                End If
            End If
            ' A higher tier only overrides a lower one when its night threshold is larger, so
            ' misordered thresholds are ignored.
            If abN2 > 0 And abN2 > abN1 Then
                If mAnzNacht >= abN2 Then
                    If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                        tmpBasisPreis = Abp2
                    Else
                        tmpBasisPreis = Bp2
                    End If
                End If
            End If
            If abN3 > 0 And abN3 > abN1 And abN3 > abN2 Then
                If mAnzNacht >= abN3 Then
                    If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                        tmpBasisPreis = Abp3
                    Else
                        tmpBasisPreis = Bp3
                    End If
                End If
            End If
            ' A chosen tier price of 0 is treated as not set and falls back to the default list
            ' price.
            If tmpBasisPreis = 0 Then
                If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                    tmpBasisPreis = ABp0
                Else
                    tmpBasisPreis = Bp0
                End If
            End If
        End If

        ' With no list, or all list prices 0, the article base price applies. The alternate base
        ' price applies from Abdatum on, if it is nonzero.
        If tmpBasisPreis = 0 Then
            If BasisPreisAb <> 0 And Abdatum > MinDatum And tp.Datum >= Abdatum Then
                tmpBasisPreis = BasisPreisAb
            Else
                tmpBasisPreis = BasisPreis
            End If
        End If
        ' mZuschlag is only set on the package path. Ordinary nights add 0 here.
        tmpBasisPreis += mZuschlag
        mGesamtpreis += tmpBasisPreis
        tp.Epreis = tmpBasisPreis
    End Sub
    Public ReadOnly Property Status() As Integer
        Get
            Status = mstatus
        End Get
    End Property
    ''' <summary>
    ''' For a zero-night stay, the getter sets mAnzNacht to 1 permanently before dividing, so the
    ''' result equals the total. Example: a total of 450 over 3 nights gives 150.
    ''' </summary>
    Public ReadOnly Property Schnittpreis() As Decimal
        Get
            If mAnzNacht = 0 Then
                mAnzNacht = 1
            End If
            Schnittpreis = mGesamtpreis / mAnzNacht
        End Get
    End Property
    Public ReadOnly Property Gesamtpreis() As Decimal
        Get
            Gesamtpreis = mGesamtpreis
        End Get
    End Property
    ''' <summary>
    ''' Returns the internal list itself. Changes made by the caller affect this object's nights.
    ''' </summary>
    Public ReadOnly Property Tagesarry() As ArrayList
        Get
            Return TagList
        End Get
    End Property
    ''' <summary>
    ''' True only after a package with one-time booking has been set up.
    ''' </summary>
    Public ReadOnly Property EinalBuchen() As Boolean
        Get
            EinalBuchen = mEinmalBuchen
        End Get
    End Property
    Public ReadOnly Property ProPerson() As Boolean
        Get
            ProPerson = mProPerson
        End Get
    End Property
    Public ReadOnly Property FixTage() As Integer
        Get
            FixTage = mFixTage
        End Get
    End Property


End Class
''' <summary>
''' Holds one night of a stay: date, event, price list, the computed price, and whether it was
''' priced as a package night or an extension.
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
            Datum = mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
    End Property
    Public Property Ereignis() As String
        Get
            Ereignis = mEreignis
        End Get
        Set(ByVal Value As String)
            mEreignis = Value
        End Set
    End Property
    Public Property Preisliste() As String
        Get
            Preisliste = mPreisliste
        End Get
        Set(ByVal Value As String)
            mPreisliste = Value
        End Set
    End Property
    Public Property Epreis() As Decimal
        Get
            Epreis = mEPreis
        End Get
        Set(ByVal Value As Decimal)
            mEPreis = Value
        End Set
    End Property
    Public Property Pauschale() As Boolean
        Get
            Pauschale = mPauschale
        End Get
        Set(ByVal Value As Boolean)
            mPauschale = Value
        End Set
    End Property
    Public Property Verlaengerung() As Boolean
        Get
            Verlaengerung = mVerlaengerung
        End Get
        Set(ByVal Value As Boolean)
            mVerlaengerung = Value
        End Set
    End Property

End Class
''' <summary>
''' Loads one article row with its main group and exposes its prices and flags. ArtikelGeladen tells
''' whether the row was found.
''' </summary>
Public Class clsArticle
    Private mArtikel As String
    Private mBasispreis As Decimal
    Private mBasispreisAB As Decimal
    Private mBasisPreisAbDatum As Date
    Private mProPerson As Boolean
    Private mFS As Boolean
    Private mPauschale As Boolean
    Private mBasisPreisAktuell As Decimal
    Private mArtikelGeladen As Boolean

    Public Sub New()
        mArtikel = ""
        mBasispreis = 0
        mBasispreisAB = 0
        mBasisPreisAbDatum = MinDatum
        mProPerson = False
        mFS = False
        mPauschale = False
        mBasisPreisAktuell = 0
        mArtikelGeladen = False
        mArtikelGeladen = False
    End Sub
    ''' <summary>
    ''' Fields are reset before loading, so a failed load leaves zero prices, MinDatum and an empty
    ''' article ID.
    ''' </summary>
    Public Sub New(Artikel As String)
        mArtikel = ""
        mBasispreis = 0
        mBasispreisAB = 0
        mBasisPreisAbDatum = MinDatum
        mProPerson = False
        mFS = False
        mPauschale = False
        mBasisPreisAktuell = 0
        mArtikelGeladen = False
        mArtikel = Artikel
        mArtikelGeladen = False
        LoadArtikel()
        If mArtikelGeladen = False Then
            mArtikel = ""
        End If
    End Sub
    Private Sub LoadArtikel()
        Dim rdr As OleDb.OleDbDataReader
        Dim tx As String
        ' Ganzes Hauptgruppenobjekt eintragen
        tx = "SELECT Artikel.*, Hauptgruppen.Bereich, Hauptgruppen.Bezeichnung AS HGRechtext FROM Hauptgruppen INNER JOIN Artikel ON " & _
        "Hauptgruppen.Hauptgruppen_ID = Artikel.HauptGruppen_ID WHERE Artikel.CID={$} AND Artikel.Artikel_ID={$} ORDER BY Artikel_ID;"
        ' Both placeholders are filled, one with Cnf.CID and the other with the prefixed article
        ' ID.
        tx = ConDB.ImplantSQL(tx, Cnf.CID, Cnf.CID & mArtikel)
        rdr = ConDB.ReaderRead(tx)
        Do While rdr.Read
            ' The stored ID is read back without its first two characters.
            mArtikel = GetString("Artikel_ID", rdr).Substring(2)
            mBasispreis = GetDec("Basispreis", rdr)
            mBasispreisAB = GetDec("BasispreisAb", rdr)
            mBasisPreisAbDatum = GetDate("AbDatum", rdr)
            mProPerson = GetBool("ProPerson", rdr)
            mFS = GetBool("FS", rdr)
            mPauschale = GetBool("Pauschale", rdr)
            mArtikelGeladen = True
            SetzZusatzPropertys()
        Loop
        ConDB.ReaderClos(rdr)
    End Sub
    ''' <summary>
    ''' Picks the price valid on Cnf.Arbeitsdatum. Example: a base price of 80, an alternate price
    ''' of 90 from a date on or before the working date, gives 90. With an alternate price of 0, it
    ''' stays 80.
    ''' </summary>
    Friend Sub SetzZusatzPropertys()

        If mBasispreisAB <> 0 And Cnf.Arbeitsdatum >= mBasisPreisAbDatum Then
            mBasisPreisAktuell = mBasispreisAB
        Else
            mBasisPreisAktuell = mBasispreis
        End If

    End Sub
    Public ReadOnly Property ArtikelGeladen() As Boolean
        Get
            ArtikelGeladen = mArtikelGeladen
        End Get
    End Property
    Public Property Artikel() As String
        Get
            Artikel = mArtikel
        End Get
        Set(ByVal Value As String)
            mArtikel = Fl.TeststringLen(Value, 10)
        End Set
    End Property
    Public Property BasisPreis() As Decimal
        Get
            BasisPreis = mBasispreis
        End Get
        Set(ByVal Value As Decimal)
            mBasispreis = Value
        End Set
    End Property
    Public Property BasisPreisAktuell() As Decimal
        Get
            BasisPreisAktuell = mBasisPreisAktuell
        End Get
        Set(ByVal Value As Decimal)
            mBasisPreisAktuell = Value
        End Set
    End Property
    ''' <summary>
    ''' Despite its name and Decimal type, this property reads and writes the alternate base price,
    ''' not a date.
    ''' </summary>
    Public Property BasisPreisAbDatum() As Decimal
        Get
            BasisPreisAbDatum = mBasispreisAB
        End Get
        Set(ByVal Value As Decimal)
            mBasispreisAB = Value
        End Set
    End Property
    Public Property NeuerPreisAbDatum() As Date
        Get
            NeuerPreisAbDatum = mBasisPreisAbDatum
        End Get
        Set(ByVal Value As Date)
            mBasisPreisAbDatum = Value
        End Set
    End Property
    Public Property MitFruestueck() As Boolean
        Get
            MitFruestueck = mFS
        End Get
        Set(ByVal Value As Boolean)
            mFS = Value
        End Set
    End Property
    Public Property ProPerson() As Boolean
        Get
            ProPerson = mProPerson
        End Get
        Set(ByVal Value As Boolean)
            mProPerson = Value
        End Set
    End Property
    Public Property Pauschale() As Boolean
        Get
            Pauschale = mPauschale
        End Get
        Set(ByVal Value As Boolean)
            mPauschale = Value
        End Set
    End Property
End Class
''' <summary>
''' Holds the package rules for one article: validity dates or an event, one-time booking, fixed
''' night count, extension prices and two category surcharges. clsWebPreisfindung reads these when
''' pricing a package article.
''' </summary>
Public Class ClsPauschale
    Private mArtikel As String
    Private mEinmalBuchen As Boolean
    Private mVon As Date
    Private mBis As Date ' letzte der Nacht
    Private mEreignis As String
    Private mFixtage As Boolean
    Private mAnzFixtage As Integer
    Private mVerlaengerung0 As Decimal
    Private mVerlaengerung1 As Decimal
    Private mVerlaengerung2 As Decimal
    Private mKategorie1 As String
    Private mKategorie2 As String
    Private mZuschlag1 As Decimal
    Private mZuschlag2 As Decimal

    Public Sub New()
        mArtikel = ""
        mEinmalBuchen = False
        mVon = MinDatum
        mBis = MinDatum
        mEreignis = ""
        mFixtage = False
        mAnzFixtage = 0
        mVerlaengerung0 = 0
        mVerlaengerung1 = 0
        mVerlaengerung2 = 0
        mKategorie1 = ""
        mKategorie2 = ""
        mZuschlag1 = 0
        mZuschlag2 = 0
        mArtikel = ""
    End Sub
    Public Sub New(Artikel As String)
        mArtikel = ""
        mEinmalBuchen = False
        mVon = MinDatum
        mBis = MinDatum
        mEreignis = ""
        mFixtage = False
        mAnzFixtage = 0
        mVerlaengerung0 = 0
        mVerlaengerung1 = 0
        mVerlaengerung2 = 0
        mKategorie1 = ""
        mKategorie2 = ""
        mZuschlag1 = 0
        mZuschlag2 = 0
        mArtikel = Artikel
        LadePauschalen()
    End Sub
    ''' <summary>
    ''' Reads the package row by column position, so columns 1 to 14 must keep their order. mArtikel
    ''' is cleared first, so if no row is found the ID stays empty, which the caller reports as -2.
    ''' If several rows match, the last one wins.
    ''' </summary>
    Private Sub LadePauschalen()
        Dim tmp As String
        Dim rdr As OleDb.OleDbDataReader
        Dim tx As String
        tx = "SELECT * FROM Pauschalen WHERE Artikel_ID={$};"
        tx = ConDB.ImplantSQL(tx, Cnf.CID & mArtikel)
        rdr = ConDB.ReaderRead(tx)
        mArtikel = ""
        Do While rdr.Read
            With Fl
                mArtikel = GetString(1, rdr).Substring(2)
                mEinmalBuchen = GetBool(2, rdr)
                mVon = GetDate(3, rdr)
                mBis = GetDate(4, rdr)
                tmp = GetString(5, rdr)
                If tmp.Length > 2 Then
                    mEreignis = tmp.Substring(2)
                Else
                    mEreignis = ""
                End If
                mFixtage = GetBool(6, rdr)
                mAnzFixtage = GetInt(7, rdr)
                mVerlaengerung0 = GetDec(8, rdr)
                mVerlaengerung1 = GetDec(9, rdr)
                mVerlaengerung2 = GetDec(10, rdr)
                tmp = GetString(11, rdr)
                If tmp.Length > 2 Then
                    mKategorie1 = tmp.Substring(2)
                Else
                    mKategorie1 = ""
                End If
                tmp = GetString(12, rdr)
                If tmp.Length > 2 Then
                    mKategorie2 = tmp.Substring(2)
                Else
                    mKategorie2 = ""
                End If
                mZuschlag1 = GetDec(13, rdr)
                mZuschlag2 = GetDec(14, rdr)
            End With
        Loop
        ConDB.ReaderClos(rdr)

        ' A package with no dates at all is made open-ended by setting the end to MaxDatum.
        If mVon = MinDatum And mBis = MinDatum Then
            mBis = MaxDatum
        End If
        ' An event-bound package clears its own dates. The caller must then load them from the
        ' event, or the validity check fails.
        If Not IsLeerStr(mEreignis) Then
            mVon = MinDatum
            mBis = MinDatum
        End If
    End Sub
    Public Property Artikel() As String
        Get
            Artikel = mArtikel
        End Get
        Set(ByVal Value As String)
            mArtikel = Fl.TeststringLen(Value, 10)
        End Set
    End Property
    Public Property Einmalbuchen() As Boolean
        Get
            Einmalbuchen = mEinmalBuchen
        End Get
        Set(ByVal Value As Boolean)
            mEinmalBuchen = Value
        End Set
    End Property
    Public Property VonDatum() As Date
        Get
            VonDatum = mVon
        End Get
        Set(ByVal Value As Date)
            mVon = Value
        End Set
    End Property
    Public Property BisDatum() As Date
        Get
            BisDatum = mBis
        End Get
        Set(ByVal Value As Date)
            mBis = Value
        End Set
    End Property
    Public Property Ereignis() As String
        Get
            Ereignis = mEreignis
        End Get
        Set(ByVal Value As String)
            ' Setting a non-empty event also clears the dates, as in LadePauschalen.
            mEreignis = Value
            If Not IsLeerStr(mEreignis) Then
                mVon = MinDatum
                mBis = MinDatum
            End If
        End Set
    End Property
    Public Property Fixtage() As Boolean
        Get
            Fixtage = mFixtage
        End Get
        Set(ByVal Value As Boolean)
            mFixtage = Value
        End Set
    End Property
    Public Property AnzFixtage() As Integer
        Get
            AnzFixtage = mAnzFixtage
        End Get
        Set(ByVal Value As Integer)
            mAnzFixtage = Value
        End Set
    End Property
    Public Property VerlaengerungsPreis0() As Decimal
        Get
            VerlaengerungsPreis0 = mVerlaengerung0
        End Get
        Set(ByVal Value As Decimal)
            mVerlaengerung0 = Value
        End Set
    End Property
    Public Property VerlaengerungsPreis1() As Decimal
        Get
            VerlaengerungsPreis1 = mVerlaengerung1
        End Get
        Set(ByVal Value As Decimal)
            mVerlaengerung1 = Value
        End Set
    End Property
    Public Property VerlaengerungsPreis2() As Decimal
        Get
            VerlaengerungsPreis2 = mVerlaengerung2
        End Get
        Set(ByVal Value As Decimal)
            mVerlaengerung2 = Value
        End Set
    End Property
    Public Property Kategorie1() As String
        Get
            Kategorie1 = mKategorie1
        End Get
        Set(ByVal Value As String)
            mKategorie1 = Fl.TeststringLen(Value, 10)
        End Set
    End Property
    Public Property Kategorie2() As String
        Get
            Kategorie2 = mKategorie2
        End Get
        Set(ByVal Value As String)
            mKategorie2 = Fl.TeststringLen(Value, 10)
        End Set
    End Property
    Public Property Zuschlag1() As Decimal
        Get
            Zuschlag1 = mZuschlag1
        End Get
        Set(ByVal Value As Decimal)
            mZuschlag1 = Value
        End Set
    End Property
    Public Property Zuschlag2() As Decimal
        Get
            Zuschlag2 = mZuschlag2
        End Get
        Set(ByVal Value As Decimal)
            mZuschlag2 = Value
        End Set
    End Property
End Class
''' <summary>
''' Loads all article rows of one price list into a DataTable and exposes one row at a time through
''' the inherited clsPreisliste properties. GetArtikelAusPreisklasse narrows the rows to one
''' article, and ReadStart and Read walk the current row set.
''' </summary>
Public Class clsPreislisten
    Inherits clsPreisliste
    Private mCount As Integer
    Private dtL As DataTable
    Private AktivRow As DataRow
    Private AlleRows() As DataRow
    Private AktiverZeiger As Integer = -1
    Private AlleGeladen As Boolean
    Private Einschub As String
    Private mPreisliste As String

    ''' <summary>
    ''' The list name gets the Cnf.CID prefix, and the rows load straight away, with the first row
    ''' already exposed.
    ''' </summary>
    Public Sub New(PreislistenName As String)
        mPreisliste = Cnf.CID & PreislistenName
        LeseAlle()
    End Sub
    ''' <summary>
    ''' Deletes every article row of the list in the database, then reloads. After that the table is
    ''' empty and no row is exposed.
    ''' </summary>
    Public Sub DeleteAll(PreislistenName As String)
        Dim tx As String
        mPreisliste = Cnf.CID & PreislistenName
        tx = "DELETE FROM Preislisten_Artikel WHERE Preislisten_ID ={$};"
        tx = ConDB.ImplantSQL(tx, mPreisliste)
        ConDB.ExecuteNQ(tx)
        LeseAlle()
    End Sub
    ''' <summary>
    ''' Filters the in-memory table, not the database, and exposes the first match. When the table
    ''' is empty or nothing matches, the function ends without a Return and gives the Boolean
    ''' default, False. AlleRows is replaced by the matches, so a later Read walks only these.
    ''' </summary>
    Public Function GetArtikelAusPreisklasse(Artikel As String) As Boolean
        If dtL.Rows.Count() > 0 And AlleGeladen = True Then
            ' Single quotes are doubled so that an article ID containing one cannot break the
            ' DataTable.Select filter.
            AlleRows = dtL.Select("Artikel_ID= '" & (Cnf.CID & Artikel).Replace("'", "''") & "'")
            mCount = AlleRows.GetUpperBound(0) + 1
            If mCount > 0 Then
                AktiverZeiger = 0
                AktivRow = AlleRows(AktiverZeiger)
                SetPropertys()
                Return True
            End If
        End If
    End Function
    Private Sub LeseAlle()
        Dim tx As String
        tx = "SELECT * FROM Preislisten_Artikel WHERE Preislisten_ID ={$} ORDER BY Artikel_ID;"
        tx = ConDB.ImplantSQL(tx, mPreisliste)
        LeseDaten(tx)
        AlleGeladen = True
    End Sub
    ''' <summary>
    ''' Resets the row pointer and count, then exposes the first row if there is one. With no rows,
    ''' mCount stays 0, so Read returns False.
    ''' </summary>
    Private Sub LeseDaten(SQL As String)
        dtL = ConDB.TableRead("Preisliste", SQL, False)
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
    Private Sub SetPropertys()
        ' The list and article IDs lose their first two characters, matching the Cnf.CID prefix
        ' added in queries.
        Preisliste = GetString("Preislisten_ID", AktivRow).Substring(2)
        Artikel = GetString("Artikel_ID", AktivRow).Substring(2)
        RechnungsText0 = GetString("RechText0", AktivRow)
        RechnungsText1 = GetString("RechText1", AktivRow)
        RechnungsText2 = GetString("RechText2", AktivRow)
        RechnungsText3 = GetString("RechText3", AktivRow)
        Basispreis0 = GetDec("Bp0", AktivRow)
        Basispreis1 = GetDec("Bp1", AktivRow)
        Basispreis2 = GetDec("Bp2", AktivRow)
        Basispreis3 = GetDec("Bp3", AktivRow)
        BasispreisAb0 = GetDec("ABp0", AktivRow)
        BasispreisAb1 = GetDec("ABp1", AktivRow)
        BasispreisAb2 = GetDec("ABp2", AktivRow)
        BasispreisAb3 = GetDec("ABp3", AktivRow)
        Naechte1 = GetInt("abN1", AktivRow)
        Naechte2 = GetInt("abN2", AktivRow)
        Naechte3 = GetInt("abN3", AktivRow)
    End Sub
    Public Function ReadStart(Optional Index As Integer = 0) As Boolean
        ' Index may equal mCount. Read then returns False on its first call.
        If mCount < Index Then
            Return False
        End If
        AktiverZeiger = Index
        Return True
    End Function
    ''' <summary>
    ''' Exposes the row at the pointer and then advances it. Starting from the constructor, the
    ''' pointer is at 0, so the first Read gives the first row again.
    ''' </summary>
    Public Function Read() As Boolean
        If mCount > 0 And AktiverZeiger < mCount Then
            AktivRow = AlleRows(AktiverZeiger)
            SetPropertys()
            AktiverZeiger += 1
            Return True
        Else
            Return False
        End If
    End Function
End Class
