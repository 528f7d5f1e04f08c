' Prices a stay of one article night by night. The constructor first builds one day record per
' night in TestEvents, resolving each day's event, price list and special price.
' ErmittelPreisBasis then loads the article, adds its arrangement extras, and prices each day
' either directly through ErmittlePreis or through the package rules in PauschalPreiseSetzen,
' which also ends in ErmittlePreis. The tier fields, base prices and mZuschlag are class state
' shared by these methods, so GetPreislistenDaten must run before ErmittlePreis whenever the day's
' price list changes. All work happens during construction; the read-only properties only report
' the accumulated totals and Status afterwards.
Imports System.data.oledb

Friend Class clsPreisFindung

  ''' <summary>
  ''' Running totals filled by ErmittlePreis: mGesamtpreis adds every day's price,
  ''' mGesamtpreisSonder adds the special price instead wherever a day has one.
  ''' </summary>
  Dim mGesamtpreisSonder, mGesamtpreis As Decimal
  Dim mFixPreis, mRabattErlaubt, mProPerson, mPauschale, mEinmalBuchen As Boolean
  Dim mFixTage As Integer
  Dim mZuschlag As Decimal, mVerlaegerung As Decimal
  ''' <summary>
  ''' Copies of the article's base prices and the package surcharge taken before
  ''' PauschalPreiseSetzen starts overwriting BasisPreis, BasisPreisAb and mZuschlag day by day.
  ''' </summary>
  Dim mRettBasisPreis, mRettBasispreisAb, mRettZuschlag As Decimal

  Dim mArtikel, mFixPreisliste As String
  Dim mKategorie As String
  Dim mPersonen As Integer
  Dim mVon, mBis As Date
  Dim mAnzNacht As Integer

  ''' <summary>
  ''' Working base prices read by ErmittlePreis; for packages they are changed per day, so they do
  ''' not always hold the article's values.
  ''' </summary>
  Dim BasisPreis As Decimal
  Dim Abdatum As Date
  Dim BasisPreisAb As Decimal
  Dim mHauptgruppe As String
  Dim mHauptgruppenArt As Dris21StartModul.HauptgruppenArten
  Dim mArtikelBezeichnung As String
  Dim mMwstKey As Integer
  Dim mMwstKeyZusatz As Integer
  Dim mRechnungZusatztext As String = ""

  Dim cArtikel As clsarticleResiGo
  Dim cPreisliste As clsPreislisten

  Dim mArrangementTagesPreis As Decimal
  Dim mArrangementGesamtPreis As Decimal
  Dim mIsArrangementEnthalten As Boolean = False

  Dim mPreisliste As String

  ''' <summary>
  ''' Duration tiers of the current price list: index 0 is the default, 1 to 3 apply from abN1 to
  ''' abN3 nights, the ABp values replace the Bp values from Abdatum on, and Rt holds each tier's
  ''' invoice text.
  ''' </summary>
  Dim Bp0, Bp1, Bp2, Bp3 As Decimal
  Dim abN1, abN2, abN3 As Integer
  Dim ABp0, ABp1, ABp2, ABp3 As Decimal
  Dim Rt0, Rt1, Rt2, Rt3 As String
  Dim mStatus As Integer
  Dim Rdr As OleDbDataReader
  Dim ZwangsPreisliste As Boolean
  ''' <summary>
  ''' One ClsEinzelTagespreisResiGo per night, in date order, filled by TestEvents and priced in
  ''' place by ErmittlePreis.
  ''' </summary>
  Dim TagList As New ArrayList
  Dim obPauschale As ClsPauschale

  'Preisfindung einzelner Tagespreise
  Friend Sub New(ByVal Anreise As Date, ByVal Abreise As Date, ByVal Artikel As String, ByVal Preisliste As String, ByVal Kategorie As String, ByVal Personen As Integer)
    ' With no article the object keeps an empty day list, zero totals and Status 0.
    If Fl.IsLeerStr(Artikel) Then Return

    If Not Fl.IsLeerStr(Preisliste) Then
      mFixPreisliste = Preisliste
      ZwangsPreisliste = True
    Else
      ZwangsPreisliste = False
      mFixPreisliste = ""
    End If

    mPersonen = Personen
    ' Persons below one count as one, so per-person extras never become zero or negative.
    If mPersonen < 1 Then mPersonen = 1
    mKategorie = Kategorie
    ' mBis is the last night, not the departure day. Example: arrival on the 10th and departure on
    ' the 13th give mBis on the 12th, three day records (10th, 11th, 12th) and mAnzNacht 3. A
    ' same-day departure produces no day records and mAnzNacht 0.
    mBis = DateAdd(DateInterval.Day, -1, Abreise)
    mVon = Anreise
    'Anzahl Nächte ermitteln
    mAnzNacht = DateDiff(DateInterval.Day, Anreise, Abreise)

    mArtikel = Artikel
    TestEvents()
    'Preis bilden
    ErmittelPreisBasis()
  End Sub

  Private Sub TestEvents()
    'Ereignisse und Preislisten (sofern keine feste Preisliste vorgegeben)
    For D As Double = mVon.ToOADate To mBis.ToOADate
      Dim tp As ClsEinzelTagespreisResiGo = New ClsEinzelTagespreisResiGo
      Dim DAT As Date = Date.FromOADate(D)
      tp.Datum = DAT
      tp.Ereignis = ""
      tp.Preisliste = mFixPreisliste
      Dim sql As String
      Dim obj As String
      If Not ZwangsPreisliste Then
        ' DatePart counts Sunday as 1, and shifting back one day makes Monday yield T1 and Sunday
        ' T7, selecting the matching weekday column of Events.
        Dim wheretag As String = "T" & DatePart(DateInterval.Weekday, tp.Datum.AddDays(-1)).ToString
        sql = "SELECT TOP 1 Events.Events_ID, Events.Bezeichnung, Events.Preislisten_ID FROM " & _
              "EventGroups INNER JOIN Events ON EventGroups.EventGroups_ID = Events.EventGroups_ID " & _
              "WHERE ({@} Between Von And Bis) AND (" & wheretag & "={!}) " & _
              "ORDER BY EventGroups.Prioritaet, Events.Prioritaet;"
        sql = pp.ConDB.ImplantSQL(sql, DAT, True)
        Rdr = pp.ConDB.ReaderRead(sql)
        ' Only the first event by group priority and then event priority is used. Values of two
        ' characters or fewer count as empty; otherwise the first two characters are dropped. An
        ' event with no usable price list leaves the day without a price list.
        If Rdr.Read Then
          obj = pp.ConDB.GetString(0, Rdr)
          If obj.Length > 2 Then
            tp.Ereignis = obj.Substring(2)
            obj = pp.ConDB.GetString(2, Rdr)
            If obj.Length > 2 Then tp.Preisliste = obj.Substring(2)
          End If
        End If
        pp.ConDB.ReaderClos(Rdr)

        ' Special prices are only looked up when a category is known and no fixed price list was
        ' passed.
        If mKategorie <> "" Then  'mPersonen würde ich hier auslassen, Existieren die Sonderpreise?
          Dim SonderPersonen As Integer = mPersonen
          If SonderPersonen < 1 Then SonderPersonen = 1
          ' The clamp applies to the special price lookup only, so per-person extras in
          ' ErmittelPreisBasis use the full person count.
          If SonderPersonen > 4 Then SonderPersonen = 4
          sql = "SELECT Preis FROM Sonderpreise WHERE Categorys_ID={$} AND Datum={@} AND Personen={#};"
          sql = pp.ConDB.ImplantSQL(sql, pp.CID & mKategorie, DAT, SonderPersonen)
          tp.Sonderpreis = pp.ConDB.ExecuteSCDec(sql)
        End If
      Else
        tp.Preisliste = mFixPreisliste
      End If
      TagList.Add(tp)
    Next D
  End Sub

  ''' <summary>
  ''' Loads the article into the fields, builds the daily arrangement sum, then prices every day
  ''' record. Stops early with Status -1 when the article cannot be loaded.
  ''' </summary>
  Private Sub ErmittelPreisBasis()

    'Preisermittlung eines Artikels, Grundpreis (+ evt. Zusatzartikel)

    Dim tp As New ClsEinzelTagespreisResiGo
    Dim LastPreisliste As String = ""


    'Prüfung, wurde der Hautpartikel geladen
    cArtikel = New clsarticleResiGo(mArtikel)
    If cArtikel.ArtikelGeladen = False Then
      mStatus = -1
      Exit Sub
    Else
      mStatus = 0
    End If

    'Felder füllen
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

    ' Saved before the day loop because the package path overwrites BasisPreis and BasisPreisAb.
    mRettBasisPreis = BasisPreis
    mRettBasispreisAb = BasisPreisAb

    'Zusatzartikel 
    If cArtikel.IsArrangemntsEnthalten Then
      mIsArrangementEnthalten = True
      For Each ar As clsArrangement In cArtikel.Arrangements
        Dim ArtikelID As String = ar.ZusatzArtikel
        Dim PersonBuchung As Boolean = TestProperson(ArtikelID)
        ' Only arrangement entries of type 1 add to the daily sum. Example: EPreis 12.50, Anzahl
        ' 2, a per-person extra and 3 persons add 75.00 per night. The value passes through Single
        ' before rounding to two places.
        If ar.Typ = 1 Then
          'Aussengast
          If PersonBuchung Then
            mArrangementTagesPreis += Fl.CommercialRound(CDec(CSng(ar.EPreis) * ar.Anzahl * mPersonen), 2)
          Else
            mArrangementTagesPreis += Fl.CommercialRound(CDec(CSng(ar.EPreis) * ar.Anzahl), 2)
          End If
        End If
      Next

    Else
      mIsArrangementEnthalten = False
    End If

    cArtikel = Nothing
    '----------------------------------------------

    'Vorbereitung für eine Pauschale
    If mPauschale Then
      ZwangsPreisliste = False
    Else
      If ZwangsPreisliste Then
        'Eigentlich sollte sich der Preis auf mFixPreisliste beziehen (wenn vorgegeben)
        GetPreislistenDaten(mFixPreisliste)
      End If
    End If

    'Berechnung des Preises über jeden einzelnen Tag
    For Each tp In TagList
      tp.EinmalBuchen = mEinmalBuchen
      'Preis ermitteln, keine Paschale
      If Not mPauschale Then
        ' Price-list data is reloaded only when the list differs from the previous day's. A day
        ' without a list clears the tiers so the previous list's prices do not carry over.
        If LastPreisliste <> tp.Preisliste Then
          'Für jeden Tag der Anreise, Preislisten können sich ändernd
          If tp.Preisliste.Length > 0 Then
            GetPreislistenDaten(tp.Preisliste)
          Else
            Bp0 = 0 : Bp1 = 0 : Bp2 = 0 : Bp3 = 0
            abN1 = 0 : abN2 = 0 : abN3 = 0
            ABp0 = 0 : ABp1 = 0 : ABp2 = 0 : ABp3 = 0
          End If
          LastPreisliste = tp.Preisliste
        End If

        tp.SummeZusatzArtikel = mArrangementTagesPreis
        tp.Bezeichnung = mArtikelBezeichnung
        ErmittlePreis(tp)

      ElseIf mPauschale Then
        '=======================================================================
        '=================== Preisfindung Pauschale ============================

        'Preis ermitteln, handelt es sich um eine Pauschale 

        'Pauschale
        tp.SummeZusatzArtikel = mArrangementTagesPreis
        ' A non-zero return means the package could not be priced; the loop stops and the
        ' remaining days keep no price.
        If PauschalPreiseSetzen(tp) Then Exit Sub
      End If

    Next

  End Sub

  ''' <summary>
  ''' Reads the ProPerson flag of an arrangement's extra article to decide whether its price is
  ''' multiplied by the person count.
  ''' </summary>
  Private Function TestProperson(ByVal Artikel As String) As Boolean
    Dim sql As String = pp.ConDB.ImplantSQL("SELECT ProPerson FROM Artikel WHERE Artikel_ID ={$};", pp.CID & Artikel)
    Return (pp.ConDB.ExecuteSCBool(sql))
  End Function

  ''' <summary>
  ''' Returns mStatus only when it stops early (-2 package not found, -3 stay outside the package
  ''' dates, or the minimum night count). Otherwise it reaches the end and returns 0, which lets the
  ''' caller continue.
  ''' </summary>
  Private Function PauschalPreiseSetzen(ByVal tp As ClsEinzelTagespreisResiGo) As Integer

    ' Counts the days already priced for this object. A Static local in an instance method exists
    ' once per instance and is reset to 0 when the package is first loaded.
    Static TestGoOn As Integer

    ' The package is loaded and checked only on the first day; later days reuse obPauschale and
    ' the values set here.
    If IsNothing(obPauschale) Then
      obPauschale = New ClsPauschale(mArtikel)
      If obPauschale.Artikel = "" Then
        mStatus = -2
        Return mStatus
      End If
      With obPauschale
        TestGoOn = 0
        ZwangsPreisliste = False
        mFixPreisliste = ""
        mEinmalBuchen = .Einmalbuchen
        If Not Fl.IsLeerStr(.Ereignis) Then
          Dim sql As String = "SELECT Von, Bis FROM Events WHERE Events_ID={$};"
          sql = pp.ConDB.ImplantSQL(sql, pp.CID & .Ereignis)
          Rdr = pp.ConDB.ReaderRead(sql)
          ' When several rows are returned, the last row's dates win.
          Do While Rdr.Read
            .VonDatum = pp.ConDB.GetDate(0, Rdr)
            .BisDatum = pp.ConDB.GetDate(1, Rdr)
          Loop
          pp.ConDB.ReaderClos(Rdr)
        End If
        ' Example: a package valid from the 1st to the 20th rejects a stay whose last night is the
        ' 21st.
        If mVon < .VonDatum OrElse mBis > .BisDatum Then
          mStatus = -3
          Return mStatus
        End If

        If .AnzFixtage > 0 Then
          mFixTage = .AnzFixtage
          ' Example: with AnzFixtage 3 and a two-night stay, Status becomes 3 and no day is
          ' priced.
          If mAnzNacht < .AnzFixtage Then
            mStatus = .AnzFixtage
            Return mStatus
          End If
        End If

        ' A category matching neither package category leaves mZuschlag at 0.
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

        'Wenn Kategoryspezifischer VerlPr 0 war, VerlPr0 nehmen (VerPr0 default)
        If mVerlaegerung = 0 And .VerlaengerungsPreis0 <> 0 Then mVerlaegerung = .VerlaengerungsPreis0

      End With
    End If

    tp.Verlaengerung = False

    With obPauschale
      ' One-time booking: the first day carries the full base price and surcharge. The remaining
      ' fixed days cost 0. Days beyond AnzFixtage are extension days at the extension price, or at
      ' the base price divided by AnzFixtage. Example: base 300, AnzFixtage 3, no extension price,
      ' 5 nights gives 300, 0, 0, 100, 100.
      If mEinmalBuchen Then
        '===========================================================================
        'Einmalig verrechnen, zurücksetzen nach AnzFixtage

        mFixTage = .AnzFixtage

        'With AnzFixTage kannst du natürlich dann noch herumspielen ... wenn es ab dem Mittwoch einmal dann den halben preis kostet -> immer AnzFixtage/2 tage genommen
        If .AnzFixtage > 0 Then

          If TestGoOn < .AnzFixtage Then

            If TestGoOn > 0 Then
              BasisPreis = 0
              BasisPreisAb = 0
              mZuschlag = 0
            End If
          Else
            mZuschlag = mRettZuschlag
            tp.Verlaengerung = True
            If Not mVerlaegerung = 0 Then
              BasisPreis = mVerlaegerung
              BasisPreisAb = mVerlaegerung
            Else
              BasisPreis = mRettBasisPreis / (.AnzFixtage)
              BasisPreisAb = mRettBasispreisAb / (.AnzFixtage)
            End If
          End If
          TestGoOn += 1
        Else
          ' Without fixed days every day after the first is free.
          If TestGoOn > 0 Then
            BasisPreis = 0
            BasisPreisAb = 0
            mZuschlag = 0
          End If

          TestGoOn += 1
        End If


        '===========================================================================


      Else
        '-- Falls Verlängerung und Fixtage
        mFixTage = .AnzFixtage
        ' Normal package: the first AnzFixtage days cost the base price, later days the extension
        ' price. Without fixed days or an extension price, every day costs the base price.
        If .AnzFixtage > 0 And Not mVerlaegerung = 0 Then
          If TestGoOn < .AnzFixtage Then
            BasisPreis = mRettBasisPreis
            BasisPreisAb = mRettBasispreisAb
          Else
            BasisPreis = mVerlaegerung
            BasisPreisAb = mVerlaegerung
          End If
          TestGoOn += 1
        Else
          BasisPreis = mRettBasisPreis
          BasisPreisAb = mRettBasispreisAb
          TestGoOn += 1
        End If
      End If
    End With

    tp.Pauschale = True
    tp.EinmalBuchen = mEinmalBuchen
    tp.Bezeichnung = mArtikelBezeichnung
    ErmittlePreis(tp)


  End Function

  ''' <summary>
  ''' Copies the tiers of the named price list for mArtikel into the shared fields. When the article
  ''' is not in that list, all tiers become zero, which sends ErmittlePreis to the article's own
  ''' base price.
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
      Bp0 = 0 : Bp1 = 0 : Bp2 = 0 : Bp3 = 0
      abN1 = 0 : abN2 = 0 : abN3 = 0
      ABp0 = 0 : ABp1 = 0 : ABp2 = 0 : ABp3 = 0
      Rt0 = "" : Rt1 = "" : Rt2 = "" : Rt3 = ""
    End If

    cPreisliste = Nothing
  End Sub

  ''' <summary>
  ''' Picks the day's price from the duration tiers. A higher tier counts only if its night
  ''' threshold exceeds the lower ones. Example: abN1 3, abN2 7 and a 5-night stay select tier 1; 8
  ''' nights select tier 2. From Abdatum on, the ABp price of the chosen tier is used.
  ''' </summary>
  Private Sub ErmittlePreis(ByVal tp As ClsEinzelTagespreisResiGo)
    Dim Preis As Decimal
    Dim Bezeichnung As String = ""
    '------------------
    'Preis für einzelnte Tag ermitteln
    '------------------

    'Basispreis ermitteln aufgrund Buchungsdauer-Bereiches
    If tp.Preisliste.Length > 0 Then
      If abN1 > 0 AndAlso mAnzNacht >= abN1 Then
        If Abdatum > Dris21StartModul.MinDatum AndAlso tp.Datum >= Abdatum Then
          Preis = ABp1
        Else
          Preis = Bp1
        End If
        Bezeichnung = Rt1
      End If
      If abN2 > 0 AndAlso abN2 > abN1 Then
        If mAnzNacht >= abN2 Then
          If Abdatum > Dris21StartModul.MinDatum AndAlso tp.Datum >= Abdatum Then
            Preis = ABp2
          Else
            Preis = Bp2
          End If
          Bezeichnung = Rt2
        End If
      End If
      If abN3 > 0 AndAlso abN3 > abN1 AndAlso abN3 > abN2 Then
        If mAnzNacht >= abN3 Then
          If Abdatum > Dris21StartModul.MinDatum AndAlso tp.Datum >= Abdatum Then
            Preis = ABp3
          Else
            Preis = Bp3
          End If
          Bezeichnung = Rt3
        End If
      End If
      ' A zero tier price, or no tier reached, falls back to the default tier 0.
      If Not Preis <> 0 Then
        If Abdatum > Dris21StartModul.MinDatum AndAlso tp.Datum >= Abdatum Then
          Preis = ABp0
        Else
          Preis = Bp0
        End If
        Bezeichnung = Rt0
      End If
    End If
    ' Still zero, or no price list for the day: the article's base price is used with the
    ' article's name.
    If Preis = 0 Then
      If Abdatum > Dris21StartModul.MinDatum AndAlso tp.Datum >= Abdatum Then
        Preis = BasisPreisAb
      Else
        Preis = BasisPreis
      End If
      Bezeichnung = mArtikelBezeichnung
    End If

    ' mZuschlag is only set in the package path, so for ordinary articles it stays 0.
    Preis += mZuschlag

    If Fl.IsLeerStr(Bezeichnung) Then
      Bezeichnung = mArtikelBezeichnung
    End If

    ' A special price replaces the day's price only in the special total; Epreis and mGesamtpreis
    ' keep the calculated price.
    If Not tp.Sonderpreis = 0 Then
      mGesamtpreisSonder += tp.Sonderpreis
    Else
      mGesamtpreisSonder += Preis
    End If
    mGesamtpreis += Preis
    ' Adds the daily arrangement sum once per priced day, so a three-night stay at 75.00 reaches
    ' 225.00.
    mArrangementGesamtPreis += tp.SummeZusatzArtikel


    tp.Epreis = Preis
    tp.Bezeichnung = Bezeichnung
    tp.EinmalBuchen = mEinmalBuchen

  End Sub

  '############################ Properties ###################################
#Region "properties"

  ''' <summary>
  ''' True when at least one day's special price differed from its calculated price; equal values do
  ''' not count.
  ''' </summary>
  Public ReadOnly Property IsSonderPreis() As Boolean
    Get
      If mGesamtpreis <> mGesamtpreisSonder Then Return True
      Return False
    End Get
  End Property

  '###########################################################################
  'Wurden die Arrangements betrachtet
  Public ReadOnly Property IsArrangementEnthalten() As Boolean
    Get
      Return mIsArrangementEnthalten
    End Get
  End Property
  '###########################################################################

  '###########################################################################
  'Gibt den Preis des Arrangement für eine Person/Artikel zurück
  Public ReadOnly Property ArrangementGesamtPreis() As Decimal
    Get
      Return mArrangementGesamtPreis
    End Get
  End Property
  '###########################################################################

  '###########################################################################
  'Gibt einen Zusatztext für eine Rechnungsposition
  '
  Public ReadOnly Property RechnungZusatztext() As String
    Get
      Return mRechnungZusatztext
    End Get
  End Property
  '###########################################################################
  '###########################################################################
  'Ausgabe der Werte Status =0 Okay, Status < 0 ausgewählter Artikel nicht gefunden,
  'Status > 0 Mindesbuchungstage bei Ausgabe von Pauschalangeboten
  '
  Friend ReadOnly Property Status() As Integer
    Get
      Return mStatus
    End Get
  End Property

  '###########################################################################
  Friend ReadOnly Property Schnittpreis() As Decimal
    Get
      ' A zero night count is replaced by 1 in the field itself, so the total is returned as the
      ' average. Example: a total of 250 over 3 nights gives 83.33.
      If mAnzNacht = 0 Then mAnzNacht = 1
      Return Math.Round(mGesamtpreis / mAnzNacht, 2)
    End Get
  End Property

  Friend ReadOnly Property SchnittpreisSonder() As Decimal
    Get
      If mAnzNacht = 0 Then mAnzNacht = 1
      Return Math.Round(mGesamtpreisSonder / mAnzNacht, 2)
    End Get
  End Property

  Friend ReadOnly Property SchnittpreisArrangement() As Decimal
    'Gibt den Arrangementpreis über den gesamten Zeitraum der Nächte aus
    Get
      If mAnzNacht = 0 Then mAnzNacht = 1
      If Not mArrangementGesamtPreis = 0 Then
        Return Math.Round((mArrangementGesamtPreis / mAnzNacht), 2)
      Else
        Return 0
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
  ''' Returns the live list, so callers read and can change the same day objects this class filled.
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

  Friend ReadOnly Property HauptgruppenArt() As Dris21StartModul.HauptgruppenArten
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
''' One night of a priced stay: date, event, price list and special price from TestEvents, then
''' price, text and package flags from ErmittlePreis.
''' </summary>
Friend Class ClsEinzelTagespreisResiGo
  Dim mDatum As Date
  Dim mEreignis, mPreisliste As String
  Dim mEPreis As Decimal
  Dim mBezeichnung As String
  Dim mPauschale, mVerlaengerung As Boolean
  Dim mSummeZusatzArtikel As Decimal = 0
  Dim mEinmalBuchen As Boolean
  Dim mSonderpreis As Decimal = 0

  Friend Property Sonderpreis() As Decimal
    Get
      Return mSonderpreis
    End Get
    Set(ByVal Val As Decimal)
      mSonderpreis = Val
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
    Set(ByVal value As Decimal)
      mSummeZusatzArtikel = value
    End Set
  End Property

  Friend Property Datum() As Date
    Get
      Return mDatum
    End Get
    Set(ByVal Val As Date)
      mDatum = Val
    End Set
  End Property

  Friend Property Ereignis() As String
    Get
      Return mEreignis
    End Get
    Set(ByVal Val As String)
      mEreignis = Val
    End Set
  End Property

  Friend Property Preisliste() As String
    Get
      Return mPreisliste
    End Get
    Set(ByVal Val As String)
      mPreisliste = Val
    End Set
  End Property

  Friend Property Epreis() As Decimal
    Get
      Return mEPreis
    End Get
    Set(ByVal Val As Decimal)
      mEPreis = Val
    End Set
  End Property

  Friend Property Bezeichnung() As String
    Get
      Return mBezeichnung
    End Get
    Set(ByVal Val As String)
      mBezeichnung = Val
    End Set
  End Property

  Friend Property Pauschale() As Boolean
    Get
      Return mPauschale
    End Get
    Set(ByVal value As Boolean)
      mPauschale = value
    End Set
  End Property

  Friend Property Verlaengerung() As Boolean
    Get
      Return mVerlaengerung
    End Get
    Set(ByVal value As Boolean)
      mVerlaengerung = value
    End Set
  End Property

End Class
