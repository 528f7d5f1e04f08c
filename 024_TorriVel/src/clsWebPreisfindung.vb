' Prices a stay for one article from arrival to departure and exposes a normal total, a total that
' uses special prices, and per-night averages. The constructor first builds one
' ClsEinzelTagespreis per night in TestEvents, attaching an event price list or a special price
' where the database has one. ErmittelPreisBasis then loads the article and prices each night in
' turn. Normal articles go through the night-count tiers of the night's price list. Package
' articles go through PauschalPreiseSetzen, which reshapes the base price night by night. Both
' paths end in ErmittlePreis, the only place that adds to the shared totals mGesamtpreis and
' mGesamtpreisSonder.
Imports System.Data
Imports System.Data.OleDb
Imports System.Math

''' <summary>
''' Computes the whole price in the constructor, so every read-only property just reports state that
''' already exists. A new stay needs a new instance, because the totals only grow.
''' </summary>
Public Class clsWebPreisfindung
    Private mSchnittpreis As Decimal
    Private mGesamtpreis As Decimal
    Private mGesamtpreisSonder As Decimal
    Private mProPerson As Boolean
    Private mPauschale As Boolean
    Private mEinmalBuchen As Boolean
    Private mFixTage As Integer
    Private mZuschlag As Decimal
    Private mVerlaegerung As Decimal
    ''' <summary>
    ''' Copies of the article's base prices that are taken before package pricing overwrites
    ''' BasisPreis and BasisPreisAb, so extension nights can fall back to the full values.
    ''' </summary>
    Private mRettBasisPreis As Decimal
    Private mRettBasispreisAb As Decimal
    Private mRettZuschlag As Decimal
    Private mArtikel As String
    Private mFixPreisliste As String
    Private mKategorie As String
    ''' <summary>
    ''' Person count, kept at 1 or more in the constructor and clamped to 1..4 before the
    ''' special-price lookup.
    ''' </summary>
    Private mPesonen As Integer
    Private mVon As Date
    ''' <summary>
    ''' Last night of the stay, which is the day before departure; TestEvents walks from mVon to
    ''' this date inclusive.
    ''' </summary>
    Private mBis As Date
    Private mAnzNacht As Integer
    ''' <summary>
    ''' Working base prices copied from the article. In package mode they change per night and are
    ''' not restored, so later nights see earlier changes.
    ''' </summary>
    Private BasisPreis As Decimal
    Private Abdatum As Date
    Private BasisPreisAb As Decimal

    Private cArtikel As clsArticle
    Private cPreisliste As clsPreislisten
    Private mPreisliste As String
    ''' <summary>
    ''' Tier prices of the current price list, where 0 is the plain price and 1..3 apply from
    ''' abN1..abN3 nights on. The ABp fields are the prices from Abdatum on.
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
    ''' 0 after a successful load. -1 means the article was not found, -2 that no package row
    ''' exists, and -3 that the stay lies outside the package dates. A positive value is the minimum
    ''' number of nights the package needs.
    ''' </summary>
    Private mStatus As Integer
    Private Rdr As OleDb.OleDbDataReader

    '=== Mit Pauschalen gelieferte Werte. 
    Private ZwangsPreisliste As Boolean  'Um sicher zu gehen dass es keinen konflikt mit feld Mitbuchen gibt ...

    ''' <summary>
    ''' One ClsEinzelTagespreis per night, in date order; filled by TestEvents and priced in place
    ''' by ErmittelPreisBasis.
    ''' </summary>
    Private TagList As New ArrayList
    Private obPauschale As ClsPauschale

    ''' <summary>
    ''' Passing a price list forces that list for every night and skips the event and special-price
    ''' lookups.
    ''' </summary>
    Public Sub New(ByVal Anreise As Date, ByVal Abreise As Date, ByVal Artikel As String, _
                    ByVal Preisliste As String, ByVal Kategorie As String, ByVal Personen As Integer)
        ' Without an article nothing is built, so the status stays 0 with empty totals and an
        ' empty day list.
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
        mBis = DateAdd(DateInterval.Day, -1, Abreise) 'Abreise muss minus 1 wildtragen weil Tag der abreise schon nicht mit berechnet wird
        mVon = Anreise
        ' Counts nights, not days. Arrival on the 10th and departure on the 13th give 3 nights
        ' (10th, 11th, 12th) and mBis on the 12th. Equal dates give 0 nights and no entries in
        ' TagList.
        mAnzNacht = DateDiff(DateInterval.Day, Anreise, Abreise)
        mArtikel = Artikel
        ' Order matters, because ErmittelPreisBasis iterates TagList and needs the per-night price
        ' lists and special prices already set.
        TestEvents()
        ErmittelPreisBasis()
    End Sub
    ''' <summary>
    ''' Builds TagList by stepping an OLE date number one day at a time, so each night gets exactly
    ''' one entry, whatever its time of day.
    ''' </summary>
    Private Sub TestEvents()
        Dim CycleDat As Double = mVon.ToOADate
        Dim EreignisName As String
        Dim EndDat As Double = mBis.ToOADate
        Dim Pw As String
        While CycleDat <= EndDat
            Dim aTP As New ClsEinzelTagespreis
            aTP.Datum = Date.FromOADate(CycleDat)
            aTP.Ereignis = ""
            aTP.Preisliste = mFixPreisliste

            If Not ZwangsPreisliste Then
                'Prüfen ob an dem Tag Das Ereignis statt findet und ob daran der Preis Gebunden ist 
                Pw = "T" & DatePart(DateInterval.Weekday, aTP.Datum.AddDays(-1), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1).ToString
                ' Pw is the weekday of the previous day with Sunday as 1, so Monday gives T1 and
                ' Sunday gives T7. The query keeps events whose Von..Bis range covers the date and
                ' whose column for that weekday is set, and takes the top priority first.
                EreignisName = "SELECT TOP 1 Events.Events_ID, Events.Bezeichnung, Events.Preislisten_ID " & _
                "FROM EventGroups INNER JOIN Events ON EventGroups.EventGroups_ID = Events.EventGroups_ID " & _
                "WHERE ({@} Between Von And Bis) AND (" & Pw & "={!}) ORDER BY EventGroups.Prioritaet, Events.Prioritaet;"
                EreignisName = pp.ConDB.ImplantSQL(EreignisName, New Object() {Date.FromOADate(CycleDat), True})
                Rdr = pp.ConDB.ReaderRead(EreignisName)
                ' TOP 1 limits this loop to one row. With no matching event the night keeps an
                ' empty Ereignis and the list set above.
                While Rdr.Read
                    aTP.Ereignis = pp.ConDB.GetString(0, Rdr).Substring(2)
                    Dim s As String = pp.ConDB.GetString(2, Rdr)
                    ' Stored IDs carry a prefix; a value of two characters or fewer is treated as
                    ' no price list.
                    If s.Length > 2 Then
                        aTP.Preisliste = s.Substring(2)
                    Else
                        aTP.Preisliste = ""
                    End If
                End While
                pp.ConDB.ReaderClos(Rdr)

                'Nun noch in der Sonderpreis Tabelle schauen ob an dem Tag ein Sonderpreis anzutreffen ist.
                If mKategorie <> "" Then
                    ' The special-price table is keyed by 1 to 4 persons, so larger groups are
                    ' looked up as 4.
                    If mPesonen < 1 Then mPesonen = 1
                    If mPesonen > 4 Then mPesonen = 4
                    ' A special price found here does not replace the normal price. ErmittlePreis
                    ' uses it only for the separate special total, and a value of 0 means none.
                    Pw = "SELECT Preis FROM Sonderpreise WHERE Categorys_ID={$} AND Datum={@} AND Personen={#};"
                    Pw = pp.ConDB.ImplantSQL(Pw, New Object() {pp.CID & mKategorie, Date.FromOADate(CycleDat), mPesonen})
                    aTP.Sonderpreis = pp.ConDB.ExecuteSCDec(Pw)
                End If
            Else
                aTP.Preisliste = mFixPreisliste
            End If
            ' Each night is added even when no event or special price applied, so TagList always
            ' has mAnzNacht entries.
            TagList.Add(aTP)
            CycleDat += 1
        End While
    End Sub
    ''' <summary>
    ''' Loads the article once, sets the status and prices every night in TagList, choosing the
    ''' package or price-list path from the article's Pauschale flag.
    ''' </summary>
    Private Sub ErmittelPreisBasis()

        Dim Tp As New ClsEinzelTagespreis
        Dim AktPreisliste As String = ""

        cArtikel = New clsArticle(mArtikel)
        ' With an unknown article no night is priced and the totals stay 0.
        If Not cArtikel.ArtikelGeladen Then
            mStatus = -1
            Exit Sub
        Else
            mStatus = 0
        End If
        ' BasisPreisAb is read from the property named BasisPreisAbDatum, which returns the later
        ' price. Abdatum is read from NeuerPreisAbDatum.
        With cArtikel
            BasisPreis = .BasisPreis
            Abdatum = .NeuerPreisAbDatum
            BasisPreisAb = .BasisPreisAbDatum
            mProPerson = .ProPerson
            mPauschale = .Pauschale
        End With
        mRettBasisPreis = BasisPreis
        mRettBasispreisAb = BasisPreisAb
        cArtikel = Nothing

        ' Packages ignore a forced price list. They are priced from the article's base price and
        ' the package rules.
        If mPauschale Then
            ZwangsPreisliste = False
        Else
            If ZwangsPreisliste Then
                GetPreislistenDaten(mFixPreisliste)
            End If
        End If

        ' Walks the nights in date order; the package counter in PauschalPreiseSetzen depends on
        ' this order.
        For Each Tp In TagList
            If mPauschale Then
                ' A non-zero result is a status (negative error or required night count). Pricing
                ' stops there, so the totals cover only nights already priced.
                If PauschalPreiseSetzen(Tp) <> 0 Then Exit Sub
            Else
                ' Price list data is reloaded only when the night's list differs from the previous
                ' night's. A run of nights under the same event costs one load.
                If AktPreisliste <> Tp.Preisliste Then
                    If Tp.Preisliste.Length > 0 Then
                        GetPreislistenDaten(Tp.Preisliste)
                    Else
                        ' A night without a price list clears every tier, so ErmittlePreis falls
                        ' through to the article's base price.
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
                    AktPreisliste = Tp.Preisliste
                End If
                ErmittlePreis(Tp)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Prices one package night. On the first call it loads the package, checks dates and minimum
    ''' nights, and picks surcharge and extension price. It returns mStatus on failure, and
    ''' otherwise falls off the end and returns 0, as any VB function does.
    ''' </summary>
    Private Function PauschalPreiseSetzen(ByVal tp As ClsEinzelTagespreis) As Integer
        ' A Static local lives as long as this instance and counts package nights across calls; it
        ' is reset only when the package is first loaded.
        Static AktTag As Integer
        If IsNothing(obPauschale) Then
            obPauschale = New ClsPauschale(mArtikel)
            ' An empty Artikel means no Pauschalen row was read, so the stay is rejected with -2.
            If obPauschale.Artikel = "" Then
                mStatus = -2
                Return mStatus
            End If
            With obPauschale
                AktTag = 0
                ZwangsPreisliste = False
                mFixPreisliste = ""
                mEinmalBuchen = .Einmalbuchen
                ' An event-bound package takes its valid dates from the event. If the event is not
                ' found the dates stay at MinDatum and the range check below fails with -3.
                If Not Fl.IsLeerStr(.Ereignis) Then
                    Dim ab As String = "SELECT Von, Bis FROM(Events) WHERE Events_ID={$};"
                    ab = pp.ConDB.ImplantSQL(ab, New Object() {pp.CID & .Ereignis})
                    Rdr = pp.ConDB.ReaderRead(ab)
                    While Rdr.Read
                        .VonDatum = pp.ConDB.GetDate(0, Rdr)
                        .BisDatum = pp.ConDB.GetDate(1, Rdr)
                    End While
                    pp.ConDB.ReaderClos(Rdr)
                End If
                ' The whole stay, arrival to last night, must lie inside the package dates.
                ' Packages without dates or event cover MinDatum..MaxDatum and always pass.
                If (mVon >= .VonDatum And mBis <= .BisDatum) = False Then
                    mStatus = -3
                    Return mStatus
                End If
                ' A stay shorter than the fixed days returns the fixed-day count as status, for
                ' example 3 for a 3-day package booked for 2 nights.
                If .AnzFixtage > 0 Then
                    If mAnzNacht < .AnzFixtage Then
                        mStatus = .AnzFixtage
                        Return mStatus
                    End If
                End If
                ' Only categories matching Kategorie1 or Kategorie2 get a surcharge; any other
                ' category keeps mZuschlag at its starting 0.
                If mKategorie = .Kategorie1 Then
                    mZuschlag = .Zuschlag1
                ElseIf mKategorie = .Kategorie2 Then
                    mZuschlag = .Zuschlag2
                End If
                ' Saved because first-booking nights set mZuschlag to 0, and extension nights must
                ' bring it back.
                mRettZuschlag = mZuschlag
                If mKategorie = .Kategorie1 Then
                    mVerlaegerung = .VerlaengerungsPreis1
                ElseIf mKategorie = .Kategorie2 Then
                    mVerlaegerung = .VerlaengerungsPreis2
                Else
                    mVerlaegerung = .VerlaengerungsPreis0
                End If
                ' A category-specific extension price of 0 falls back to the general
                ' VerlaengerungsPreis0.
                If mVerlaegerung = 0 And .VerlaengerungsPreis0 <> 0 Then
                    mVerlaegerung = .VerlaengerungsPreis0
                End If
            End With
        End If
        tp.Verlaengerung = False
        With obPauschale
            ' Package nights run on a per-night counter (AktTag). With Einmalbuchen, the first night
            ' carries the whole package price and later nights inside the fixed days cost 0 with
            ' no surcharge. Nights beyond AnzFixtage are extensions. Example: base 300, AnzFixtage
            ' 3, no extension price, 5 nights gives 300, 0, 0, 100, 100, with the surcharge on
            ' nights 1, 4 and 5. Without Einmalbuchen every night is charged the base price plus
            ' the surcharge.
            If mEinmalBuchen Then
                If .AnzFixtage > 0 Then
                    If AktTag < .AnzFixtage Then
                        If AktTag > 0 Then
                            BasisPreis = 0
                            BasisPreisAb = 0
                            mZuschlag = 0
                        End If
                    Else
                        ' Restores the surcharge that the free nights inside the fixed days
                        ' cleared.
                        mZuschlag = mRettZuschlag
                        tp.Verlaengerung = True
                        If mVerlaegerung <> 0 Then
                            BasisPreis = mVerlaegerung
                            BasisPreisAb = mVerlaegerung
                        Else
                            ' AnzFixtage is above zero in this branch, so the extension night
                            ' costs the package price spread evenly over the fixed days.
                            BasisPreis = mRettBasisPreis / .AnzFixtage
                            BasisPreisAb = mRettBasispreisAb / .AnzFixtage
                        End If
                    End If
                    AktTag = AktTag + 1
                Else
                    ' Without fixed days only the first night carries the package price.
                    ' BasisPreis stays 0 from then on, because nothing restores it in this branch.
                    If AktTag > 0 Then
                        BasisPreis = 0
                        BasisPreisAb = 0
                        mZuschlag = 0
                    End If
                    AktTag = AktTag + 1
                End If
            End If
        End With
        tp.Pauschale = True
        ' No price list is ever loaded on the package path, so the tier fields stay 0 and
        ' ErmittlePreis uses the BasisPreis set above.
        ErmittlePreis(tp)
    End Function

    ''' <summary>
    ''' Copies the tier data of one price list for the current article into the shared fields that
    ''' ErmittlePreis reads.
    ''' </summary>
    Private Sub GetPreislistenDaten(ByVal Preisliste As String)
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
            ' When the article is not in the list, all tiers are cleared, so values from the
            ' previously loaded list cannot leak into this night.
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
    ''' Picks the night's price and adds it to both totals. The tier rules apply only when the night
    ''' has a price list, and the article's base price is used whenever no tier yields a non-zero
    ''' price.
    ''' </summary>
    Private Sub ErmittlePreis(ByVal tp As ClsEinzelTagespreis)
        Dim Epreis As Decimal
        '--  Preislisten switch 
        If tp.Preisliste.Length > 0 Then
            ' Higher tiers override lower ones only when their threshold is larger. With abN1=3,
            ' abN2=7 and 8 nights, tier 1 is chosen first and tier 2 replaces it; with 5 nights
            ' tier 1 stays.
            If abN1 > 0 And mAnzNacht >= abN1 Then
                ' Abdatum comes from the article, not from the price list. When it is set and the
                ' night falls on or after it, the ABp prices are used.
                If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                    Epreis = ABp1
                Else
                    Epreis = Bp1
                End If
            End If
            If abN2 > 0 And abN2 > abN1 Then
                If mAnzNacht >= abN2 Then
                    If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                        Epreis = ABp2
                    Else
                        Epreis = Bp2
                    End If
                End If
            End If
            If abN3 > 0 And abN3 > abN1 And abN3 > abN2 Then
                If mAnzNacht >= abN3 Then
                    If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                        Epreis = ABp3
                    Else
                        Epreis = Bp3
                    End If
                End If
            End If

            ' No tier reached, or a tier priced at 0, falls back to the plain price of the list.
            If Epreis = 0 Then
                If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                    Epreis = ABp0
                Else
                    Epreis = Bp0
                End If
            End If
        End If
        ' The article's later price is used only when it is non-zero and the night is on or after
        ' Abdatum; otherwise the plain base price is used.
        If Epreis = 0 Then
            If BasisPreisAb <> 0 And Abdatum > MinDatum And tp.Datum >= Abdatum Then
                Epreis = BasisPreisAb
            Else
                Epreis = BasisPreis
            End If
        End If
        Epreis = Epreis + mZuschlag
        ' The special total uses the special price without the surcharge. With Epreis 80 + 10
        ' surcharge and a special price of 70, mGesamtpreis grows by 90 and mGesamtpreisSonder by
        ' 70.
        If tp.Sonderpreis <> 0 Then
            mGesamtpreisSonder += tp.Sonderpreis
        Else
            mGesamtpreisSonder += Epreis
        End If
        mGesamtpreis += Epreis
        ' The stored night price always includes the surcharge, even when the special total used a
        ' special price.
        tp.Epreis = Epreis
    End Sub


    Friend ReadOnly Property GesamtpreisSonder() As Decimal
        Get
            Return Round(mGesamtpreisSonder, 2)
        End Get
    End Property

    ''' <summary>
    ''' Average of the special total per night, rounded to 2 places; a zero-night stay is divided by
    ''' 1.
    ''' </summary>
    Friend ReadOnly Property SchnittpreisSonder() As Decimal
        Get
            ' This changes mAnzNacht for good, so every later read of the night count sees 1.
            If mAnzNacht = 0 Then mAnzNacht = 1
            Return Round(mGesamtpreisSonder / mAnzNacht, 2)
        End Get
    End Property


    ''' <summary>
    ''' True when the special total differs from the normal total, meaning some special price
    ''' changed the sum.
    ''' </summary>
    ReadOnly Property IsSonderPreis() As Boolean
        Get
            If mGesamtpreis <> mGesamtpreisSonder Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ReadOnly Property Status() As Integer
        Get
            Return mStatus
        End Get
    End Property

    ''' <summary>
    ''' Unlike the special average, this value is not rounded.
    ''' </summary>
    ReadOnly Property Schnittpreis() As Decimal
        Get
            If mAnzNacht = 0 Then mAnzNacht = 1
            Return mGesamtpreis / mAnzNacht
        End Get
    End Property
    ReadOnly Property Gesamtpreis() As Decimal
        Get
            Return mGesamtpreis
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list itself, so callers see and can change the priced nights.
    ''' </summary>
    ReadOnly Property Tagesarry() As ArrayList
        Get
            Return TagList
        End Get
    End Property
    ReadOnly Property EinalBuchen() As Boolean
        Get
            Return mEinmalBuchen
        End Get
    End Property
    ReadOnly Property ProPerson() As Boolean
        Get
            Return mProPerson
        End Get
    End Property
    ReadOnly Property FixTage() As Integer
        Get
            Return mFixTage
        End Get
    End Property
End Class

''' <summary>
''' One night of a stay: its date, event, price list, special price and the final price set by
''' ErmittlePreis. Package nights are flagged, and so are nights added at the extension price.
''' </summary>
Public Class ClsEinzelTagespreis
    Private mDatum As Date
    Private mEreignis As String
    Private mPreisliste As String
    Private mEPreis As Decimal
    Private mBezeichnung As String
    Private mPauschale As Boolean
    Private mVerlaengerung As Boolean 'Für Pauschalen Tage zugebucht durch verlängerungs Preis
    Private mSummeZusatzArtikel As Decimal = 0
    Private mEinmalBuchen As Boolean 'Noch nicht Genutzt
    ''' <summary>
    ''' 0 means no special price; ErmittlePreis adds Epreis to the special total in that case.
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
        Set(ByVal value As Boolean)
            mEinmalBuchen = value
        End Set
    End Property
    Friend Property SummeZusatzArtikel() As Decimal
        Get
            Return mSummeZusatzArtikel
        End Get
        Set(ByVal Wert As Decimal)
            mSummeZusatzArtikel = Wert
        End Set
    End Property
    Friend Property Datum() As Date
        Get
            Return mDatum
        End Get
        Set(ByVal Wert As Date)
            mDatum = Wert
        End Set
    End Property
    Friend Property Ereignis() As String
        Get
            Return mEreignis
        End Get
        Set(ByVal Wert As String)
            mEreignis = Wert
        End Set
    End Property
    Friend Property Preisliste() As String
        Get
            Return mPreisliste
        End Get
        Set(ByVal Wert As String)
            mPreisliste = Wert
        End Set
    End Property
    Friend Property Epreis() As Decimal
        Get
            Return mEPreis
        End Get
        Set(ByVal Wert As Decimal)
            mEPreis = Wert
        End Set
    End Property
    Friend Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Wert As String)
            mBezeichnung = Wert
        End Set
    End Property
    Friend Property Pauschale() As Boolean
        Get
            Return mPauschale
        End Get
        Set(ByVal Wert As Boolean)
            mPauschale = Wert
        End Set
    End Property
    Friend Property Verlaengerung() As Boolean
        Get
            Return mVerlaengerung
        End Get
        Set(ByVal Wert As Boolean)
            mVerlaengerung = Wert
        End Set
    End Property
End Class

''' <summary>
''' One article row, loaded by ID together with its Hauptgruppen join. It also loads its
''' arrangements, and it works out the base price that applies on pp.Arbeitsdatum.
''' </summary>
Public Class clsArticle

    Private mArtikel As String = ""
    Private mBasispreis As Decimal = 0
    Private mBasispreisAB As Decimal = 0
    Private mBasisPreisAbDatum As Date = MinDatum
    Private mProPerson As Boolean = False
    Private mFS As Boolean = False
    Private mPauschale As Boolean = False
    Private mIsArrangemntsEnthalten As Boolean = False
    Private mArrangements As clsArrangements = Nothing
    Private mBasisPreisAktuell As Decimal = 0
    Private mArtikelGeladen As Boolean = False


    Public Sub New()
        mArtikelGeladen = False
        mArrangements = Nothing
        mIsArrangemntsEnthalten = False
    End Sub
    ''' <summary>
    ''' If no row matches, Artikel is cleared and ArtikelGeladen stays False. That is the signal
    ''' clsWebPreisfindung checks.
    ''' </summary>
    Public Sub New(ByVal Artikel As String)

        mArtikelGeladen = False
        mArtikel = Artikel
        LoadArtikel()
        If Not mArtikelGeladen Then
            mArtikel = ""
        End If
    End Sub

    ''' <summary>
    ''' The query filters by pp.CID and by the ID with pp.CID prepended; stored IDs include that
    ''' prefix.
    ''' </summary>
    Private Sub LoadArtikel()
        Dim WQ As String = "SELECT Artikel.*, " & _
             "Hauptgruppen.Bereich, Hauptgruppen.Bezeichnung AS HGRechtext " & _
             "FROM Hauptgruppen INNER JOIN Artikel " & _
             "ON Hauptgruppen.Hauptgruppen_ID = Artikel.HauptGruppen_ID " & _
             "WHERE Artikel.CID={$} AND Artikel.Artikel_ID={$} " & _
             "ORDER BY Artikel_ID;"
        WQ = pp.ConDB.ImplantSQL(WQ, New Object() {pp.CID, pp.CID & mArtikel})
        Dim dr As OleDb.OleDbDataReader = pp.ConDB.ReaderRead(WQ)
        While dr.Read
            ' The first two characters of the stored ID are dropped to get the bare article ID.
            mArtikel = pp.ConDB.GetString("Artikel_ID", dr).Substring(2)
            mBasispreis = pp.ConDB.GetDec("Basispreis", dr)
            mBasispreisAB = pp.ConDB.GetDec("BasispreisAb", dr)
            mBasisPreisAbDatum = pp.ConDB.GetDate("AbDatum", dr)
            mProPerson = pp.ConDB.GetBool("ProPerson", dr)
            mFS = pp.ConDB.GetBool("FS", dr)
            mPauschale = pp.ConDB.GetBool("Pauschale", dr)
            ' Set inside the loop, so it becomes True only when at least one row was read.
            mArtikelGeladen = True
            SetzZusatzPropertys()
        End While
        pp.ConDB.ReaderClos(dr)
        ' Arrangements are loaded even when no article row was found, using the ID as it was
        ' passed in.
        mArrangements = New clsArrangements(mArtikel)
        If mArrangements.Count = 0 Then
            mIsArrangemntsEnthalten = False
        Else
            mIsArrangemntsEnthalten = True
        End If
    End Sub

    ''' <summary>
    ''' The later price counts as current only when it is non-zero and pp.Arbeitsdatum has reached
    ''' its start date.
    ''' </summary>
    Friend Sub SetzZusatzPropertys()
        If mBasispreisAB <> 0 And pp.Arbeitsdatum >= mBasisPreisAbDatum Then
            mBasisPreisAktuell = mBasispreisAB
        Else
            mBasisPreisAktuell = mBasispreis
        End If
    End Sub

    ReadOnly Property ArtikelGeladen() As Boolean
        Get
            Return mArtikelGeladen
        End Get
    End Property

    Property Artikel() As String
        Get
            Return mArtikel
        End Get
        Set(ByVal value As String)
            mArtikel = Fl.TeststringLen(value, 10)
        End Set
    End Property
    Property BasisPreis() As Decimal
        Get
            Return mBasispreis
        End Get
        Set(ByVal value As Decimal)
            mBasispreis = value

        End Set
    End Property

    Property BasisPreisAktuell() As Decimal
        Get
            Return mBasisPreisAktuell
        End Get
        Set(ByVal value As Decimal)
            mBasisPreisAktuell = value
        End Set
    End Property
    ''' <summary>
    ''' Despite its name and Decimal type, this gets and sets mBasispreisAB, the price that applies
    ''' from NeuerPreisAbDatum on.
    ''' </summary>
    Property BasisPreisAbDatum() As Decimal
        Get
            Return mBasispreisAB
        End Get
        Set(ByVal value As Decimal)
            mBasispreisAB = value
        End Set
    End Property
    Property NeuerPreisAbDatum() As Date
        Get
            Return mBasisPreisAbDatum
        End Get
        Set(ByVal value As Date)
            mBasisPreisAbDatum = value
        End Set
    End Property
    Property MitFruestueck() As Boolean
        Get
            Return mFS
        End Get
        Set(ByVal value As Boolean)
            mFS = value
        End Set
    End Property
    Property ProPerson() As Boolean
        Get
            Return mProPerson
        End Get
        Set(ByVal value As Boolean)
            mProPerson = value
        End Set
    End Property
    Property Pauschale() As Boolean
        Get
            Return mPauschale
        End Get
        Set(ByVal value As Boolean)
            mPauschale = value
        End Set
    End Property

    Friend ReadOnly Property Arrangements() As clsArrangements
        Get
            Return mArrangements
        End Get
    End Property
    Friend ReadOnly Property IsArrangemntsEnthalten() As Boolean
        Get
            Return mIsArrangemntsEnthalten
        End Get
    End Property

End Class

''' <summary>
''' Package rules of one article: valid dates or a bound event, first-booking flag, fixed night
''' count, and extension prices and surcharges for up to two categories.
''' </summary>
Public Class ClsPauschale
    Private mArtikel As String = ""
    Private mEinmalBuchen As Boolean = False
    Private mVon As Date = MinDatum
    Private mBis As Date = MinDatum
    Private mEreignis As String = ""
    Private mFixtage As Boolean = False
    Private mAnzFixtage As Integer = 0
    Private mVerlaengerung0 As Decimal = 0
    Private mVerlaengerung1 As Decimal = 0
    Private mVerlaengerung2 As Decimal = 0
    Private mKategorie1 As String = ""
    Private mKategorie2 As String = ""
    Private mZuschlag1 As Decimal = 0
    Private mZuschlag2 As Decimal = 0

    Public Sub New()
        mArtikel = ""
    End Sub
    
    ''' <summary>
    ''' An article without a Pauschalen row leaves Artikel empty, which PauschalPreiseSetzen reports
    ''' as status -2.
    ''' </summary>
    Public Sub New(ByVal Artikel As String)
        mArtikel = Artikel
        LadePauschalen()
    End Sub

    ''' <summary>
    ''' Reads Pauschalen columns by position 1 to 14, so the table's column order must stay as read
    ''' here. If several rows match, the last one read wins.
    ''' </summary>
    Private Sub LadePauschalen()
        Dim WQ As String = "SELECT * FROM Pauschalen WHERE Artikel_ID={$};"
        WQ = pp.ConDB.ImplantSQL(WQ, New Object() {pp.CID & mArtikel})
        Dim Rdr As OleDb.OleDbDataReader = pp.ConDB.ReaderRead(WQ)
        Dim lclTmp As String
        With Fl
            While Rdr.Read
                ' Stored IDs lose their first two characters here too, the same as the event and
                ' category columns below.
                mArtikel = pp.ConDB.GetString(1, Rdr).Substring(2)
                mEinmalBuchen = pp.ConDB.GetBool(2, Rdr)
                mVon = pp.ConDB.GetDate(3, Rdr)
                mBis = pp.ConDB.GetDate(4, Rdr)
                lclTmp = pp.ConDB.GetString(5, Rdr)
                If lclTmp.Length > 2 Then
                    mEreignis = lclTmp.Substring(2)
                Else
                    mEreignis = ""
                End If
                mFixtage = pp.ConDB.GetBool(6, Rdr)
                mAnzFixtage = pp.ConDB.GetInt(7, Rdr)
                mVerlaengerung0 = pp.ConDB.GetDec(8, Rdr)
                mVerlaengerung1 = pp.ConDB.GetDec(9, Rdr)
                mVerlaengerung2 = pp.ConDB.GetDec(10, Rdr)
                lclTmp = pp.ConDB.GetString(11, Rdr)
                If lclTmp.Length > 2 Then
                    mKategorie1 = lclTmp.Substring(2)
                Else
                    mKategorie1 = ""
                End If
                lclTmp = pp.ConDB.GetString(12, Rdr)
                If lclTmp.Length > 2 Then
                    mKategorie2 = lclTmp.Substring(2)
                Else
                    mKategorie2 = ""
                End If
                mZuschlag1 = pp.ConDB.GetDec(13, Rdr)
                mZuschlag2 = pp.ConDB.GetDec(14, Rdr)
            End While
            pp.ConDB.ReaderClos(Rdr)
            ' A package without any dates is valid at all times, from MinDatum to MaxDatum.
            If mVon = MinDatum And mBis = MinDatum Then
                mBis = MaxDatum
            End If
            ' An event-bound package drops its own dates. The caller must fill them from the
            ' event, or the range check rejects every stay.
            If Not .IsLeerStr(mEreignis) Then
                mVon = MinDatum
                mBis = MinDatum
            End If
        End With
    End Sub

    Property Artikel() As String
        Get
            Return mArtikel
        End Get
        Set(ByVal Wert As String)
            mArtikel = Fl.TeststringLen(Wert, 10)
        End Set
    End Property
    Property Einmalbuchen() As Boolean
        Get
            Return mEinmalBuchen
        End Get
        Set(ByVal Wert As Boolean)
            mEinmalBuchen = Wert
        End Set
    End Property

    Property VonDatum() As Date
        Get
            Return mVon
        End Get
        Set(ByVal Wert As Date)
            mVon = Wert
        End Set
    End Property
    Property BisDatum() As Date
        Get
            Return mBis
        End Get
        Set(ByVal Wert As Date)
            mBis = Wert
        End Set
    End Property
    Property Ereignis() As String
        Get
            Return mEreignis
        End Get
        Set(ByVal Wert As String)
            mEreignis = Wert
            ' Keeps the same rule as LadePauschalen: setting a non-empty event clears the dates,
            ' so they have to be set again after the event.
            If Not Fl.IsLeerStr(mEreignis) Then
                mVon = MinDatum
                mBis = MinDatum
            End If
        End Set
    End Property
    Property Fixtage() As Boolean
        Get
            Return mFixtage
        End Get
        Set(ByVal Wert As Boolean)
            mFixtage = Wert
        End Set
    End Property
    Property AnzFixtage() As Integer
        Get
            Return mAnzFixtage
        End Get
        Set(ByVal Wert As Integer)
            mAnzFixtage = Wert
        End Set
    End Property
    Property VerlaengerungsPreis0() As Decimal
        Get
            Return mVerlaengerung0
        End Get
        Set(ByVal Wert As Decimal)
            mVerlaengerung0 = Wert
        End Set
    End Property
    Property VerlaengerungsPreis1() As Decimal
        Get
            Return mVerlaengerung1
        End Get
        Set(ByVal Wert As Decimal)
            mVerlaengerung1 = Wert
        End Set
    End Property
    Property VerlaengerungsPreis2() As Decimal
        Get
            Return mVerlaengerung2
        End Get
        Set(ByVal Wert As Decimal)
            mVerlaengerung2 = Wert
        End Set
    End Property
    Property Kategorie1() As String
        Get
            Return mKategorie1
        End Get
        Set(ByVal Wert As String)
            mKategorie1 = Fl.TeststringLen(Wert, 10)
        End Set
    End Property
    Property Kategorie2() As String
        Get
            Return mKategorie2
        End Get
        Set(ByVal Wert As String)
            mKategorie2 = Fl.TeststringLen(Wert, 10)
        End Set
    End Property
    Property Zuschlag1() As Decimal
        Get
            Return mZuschlag1
        End Get
        Set(ByVal Wert As Decimal)
            mZuschlag1 = Wert
        End Set
    End Property
    Property Zuschlag2() As Decimal
        Get
            Return mZuschlag2
        End Get
        Set(ByVal Wert As Decimal)
            mZuschlag2 = Wert
        End Set
    End Property

End Class
