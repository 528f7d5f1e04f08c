''' <summary>
''' Turns an already billed account into a credit note. The constructor loads the original account
''' and stops unless it has a bill number, is billed, has no credit number and is not itself a
''' credit. Otherwise it builds a credit account copying the guest and address data, and optionally
''' a second plain account. It then reloads the original bill, negates every amount and saves it as
''' the credit bill, and copies each non-cancelled booking negated onto the credit account. Finally
''' it cross-links the account and bill numbers with the CID prefix. The order matters:
''' CreateNewKonto sets mKontoNrNew, which the other steps use as the target account, and
''' TransBillsDaten sets mGutBillNr for the final UPDATE.
''' </summary>
Public Class ClsRechnungsGutschrift

#Region "Declarations"
  Private iKontoNr As Integer = 0 '//Orginal Konto
  Private mKontoNrNew As Integer = 0 '//neues Gutschriftkonto
  Private Kto As ClsKonto '//Basiskonto
  Private KtoNew As ClsKonto '//Gutschriftkonto
  Private cBillGut As ClsBill = Nothing 'Billklasse der neuen Gustschrift
  Private KtoZusatz As ClsKonto '//Konto bis Trennungs Datum
  Private iNeuKonto As Boolean = False
  Private mGastID As Integer = 0
  Private mGutBillNr As String = ""
#End Region

  ''' <summary>
  ''' A KontoNr of 0 creates nothing, so NewBill returns Nothing and GastID returns 0; the same
  ''' happens when the guard in CreateGutschrift exits early.
  ''' </summary>
  Friend Sub New(ByVal KontoNr As Integer, ByVal NeuKonto As Boolean)
    If KontoNr <> 0 Then
      iKontoNr = KontoNr
      iNeuKonto = NeuKonto
      CreateGutschrift()
    End If
  End Sub

#Region "gutschrift erstellen"
  Private Sub CreateGutschrift()
    Kto = New ClsKonto(iKontoNr)
    '//es darf noch keine Gutschrift vorhanden sein
    '//nur Kunden haben Gutschriften
    '//nur berechnete Konten haben Gutschriften
    If (Kto.GutschriftNr <> "") Or (Kto.IsGutschrift) Or (Kto.BillNr = "" Or Kto.Berechnet = False) Then Exit Sub

    mGastID = Kto.GastID
    ' CreateNewKonto leaves mKontoNrNew at 0 when SaveKonto(True) returns no number; then no bill,
    ' bookings or links are written.
    CreateNewKonto()
    If mKontoNrNew <> 0 Then
      ' Starts from a fresh load of the original bill, which TransBillsDaten then rewrites in
      ' place into the credit bill.
      cBillGut = New ClsBill(Kto.BillNr)
      With cBillGut
        TransBillsDaten()
      End With
      ' Runs after the bill is saved; it relies on mKontoNrNew and, with NeuKonto, on KtoZusatz
      ' from CreateNewKonto.
      TransBuchungen()

      '//Basiskonto M
      KtoNew.GutschriftNr = CnF.CID & Kto.BillNr
      ' The credit account points back to the original bill through GutschriftNr and carries the
      ' number the credit bill received when saved.
      KtoNew.BillNr = CnF.CID & cBillGut.BillNr
      KtoNew.Berechnet = True
      KtoNew.BillDate = CnF.Arbeitsdatum

      KtoNew.SaveKonto(False)


      '//Gutschrift Konto BV
      Kto.GutschriftNr = CnF.CID & cBillGut.BillNr
      ' The original bill number gets the CID prefix here, and the UPDATE below uses this prefixed
      ' value as its key.
      Kto.BillNr = CnF.CID & Kto.BillNr
      Kto.Berechnet = True
      Kto.SaveKonto(False)

      ' FL.ImplantSQL fills the {$} placeholders in order, so the credit bill number is set on the
      ' original bill's row.
      Con.ExecuteNQ(FL.ImplantSQL("UPDATE Bills SET GutschriftBillNr={$} Where BillNr={$};", CnF.CID & mGutBillNr, Kto.BillNr))
    End If
  End Sub
  ''' <summary>
  ''' BillNr is cleared before SaveRechnung(False) and read back into mGutBillNr afterwards, so the
  ''' credit bill takes the number the save assigns. Header and all detail lines are negated
  ''' together so their sums stay consistent.
  ''' </summary>
  Private Sub TransBillsDAten()
    With cBillGut
      .BillNr = ""
      .IsGutschrift = True
      .GutschriftBillNr = CnF.CID & Kto.BillNr
      .BillDate = CnF.Arbeitsdatum
      ' For example, a Brutto of 119.00 becomes -119.00, and Netto 100.00 with MwstBetrag 19.00
      ' becomes -100.00 and -19.00.
      .Brutto *= -1
      .Netto *= -1
      .Zahlbetrag *= -1
      .MwstBetrag *= -1
      .aConto *= -1
      .Auslage *= -1
      .Gutschrift *= -1
      .Tip *= -1
      .Gutschein *= -1
      ' Moves the credit bill onto the new credit account rather than the original one.
      .KontoNr = mKontoNrNew
      For Each bi As ClsBillItem In .BillItems
        bi.BasisPreis *= -1
        bi.EPreis *= -1
        bi.RabattBetrag *= -1
      Next
      For Each bv As clsBillVat In .BillVats
        bv.BrtuttoBetrag *= -1
        bv.MwstBetrag *= -1
        bv.NettoBetrag *= -1
      Next
      For Each bzw As ClsBillZahlartItem In .ZahlartItems
        bzw.ZahlWegBetrag *= -1
      Next
      For Each ti As ClsTipItem In .TipItems
        ti.EPreis *= -1
      Next
      For Each ai As ClsAuslageItem In .AuslageItems
        ai.EPreis *= -1
      Next
      For Each ai As ClsAKontoItem In .AKontoItems
        ai.EPreis *= -1
      Next
      .SaveRechnung(False)
      mGutBillNr = .BillNr
    End With
  End Sub

  ''' <summary>
  ''' The credit account starts unbilled, flagged IsGutschrift and linked to the original bill.
  ''' SaveKonto(True) returns its new number, which is kept in mKontoNrNew.
  ''' </summary>
  Private Sub CreateNewKonto()
    KtoNew = New ClsKonto()
    With KtoNew
      .Berechnet = False
      .BillNr = ""
      .IsGutschrift = True
      .GutschriftNr = CnF.CID & Kto.BillNr
      .GastID = Kto.GastID
      .KontenTyp = Kto.KontenTyp
      .BillType = Kto.BillType
      .Anrede = Kto.Anrede
      .Titel = Kto.Titel
      .Vorname = Kto.Vorname
      .Name1 = Kto.Name1
      .Name2 = Kto.Name2
      .Strasse = Kto.Strasse
      .Nation = Kto.Nation
      .Land = Kto.Land
      .PLZ = Kto.PLZ
      .Ort = Kto.Ort
      .NationKurz = Kto.NationKurz
      .LandKurz = Kto.LandKurz
      .Briefanrede = Kto.Briefanrede
      .UmsatzsteuerID = Kto.UmsatzsteuerID
      .SteuerNr = Kto.SteuerNr
      mKontoNrNew = .SaveKonto(True)
    End With
    ' The extra account is made only when the credit account was saved. Its number is not stored
    ' here; TransBuchungen reads it from KtoZusatz.KontoNr.
    If iNeuKonto AndAlso mKontoNrNew <> 0 Then
      '//ein Konto ohne Gutschrift für die Bewegungen vor dem Change
      KtoZusatz = New ClsKonto()
      With KtoZusatz
        .Berechnet = False
        .BillNr = ""
        .IsGutschrift = False
        .GastID = Kto.GastID
        .KontenTyp = Kto.KontenTyp
        .BillType = Kto.BillType
        .Anrede = Kto.Anrede
        .Titel = Kto.Titel
        .Vorname = Kto.Vorname
        .Name1 = Kto.Name1
        .Name2 = Kto.Name2
        .Strasse = Kto.Strasse
        .Nation = Kto.Nation
        .Land = Kto.Land
        .PLZ = Kto.PLZ
        .Ort = Kto.Ort
        .NationKurz = Kto.NationKurz
        .LandKurz = Kto.LandKurz
        .Briefanrede = Kto.Briefanrede
        .UmsatzsteuerID = Kto.UmsatzsteuerID
        .SteuerNr = Kto.SteuerNr
        .SaveKonto(True)
      End With
    End If
  End Sub
  ''' <summary>
  ''' Each non-cancelled booking is copied to the credit account under the current user, with
  ''' BasisPreis, EPreis and RabattBetrag negated but Anzahl unchanged. For example, 2 x 25.00
  ''' becomes 2 x -25.00. Cancelled bookings are skipped in both copies.
  ''' </summary>
  Private Sub TransBuchungen()
    Dim bn As ClsBuchung
    Dim bnZ As ClsBuchung
    For Each bo As ClsBuchung In Kto.Buchungen
      If Not bo.Storniert Then
        bn = New ClsBuchung
        With bn
          .KontoNr = mKontoNrNew
          .UserID = CnF.Users_ID
          .AbweichenderPreis = bo.AbweichenderPreis
          .Anzahl = bo.Anzahl
          .Artikel = bo.Artikel
          .BasisPreis = bo.BasisPreis * -1
          .EPreis = bo.EPreis * -1
          .RabattBetrag = bo.RabattBetrag * -1
          .BelegDatum = bo.BelegDatum
          .BelegNr = bo.BelegNr
          .Bezeichnung = bo.Bezeichnung
          .BuchArt = bo.BuchArt
          .Buchdatum = bo.Buchdatum
          .EventText = bo.EventText
          .FixPreis = bo.FixPreis
          .GastID = bo.GastID
          .Hauptgruppe = bo.Hauptgruppe
          .HauptgruppenArt = bo.HauptgruppenArt
          .MwStKey = bo.MwStKey
          .MwStKeyZusatz = bo.MwStKeyZusatz
          .Pauschale = bo.Pauschale
          .Preisliste = bo.Preisliste
          .RabattProzent = bo.RabattProzent
          .Verlaengerung = bo.Verlaengerung
          .ZahlartAconto = bo.ZahlartAconto
          .Zimmer = bo.Zimmer
          .Zusatztext = bo.Zusatztext
          .SaveBuchung()
        End With
        KtoNew.Buchungen.Add(bn)
        ' With NeuKonto, an unnegated copy that keeps the original UserID also goes to the extra
        ' account.
        If iNeuKonto Then
          bnZ = New ClsBuchung
          With bnZ
            .KontoNr = KtoZusatz.KontoNr
            .UserID = bo.UserID
            .AbweichenderPreis = bo.AbweichenderPreis
            .Anzahl = bo.Anzahl
            .Artikel = bo.Artikel
            .BasisPreis = bo.BasisPreis
            .EPreis = bo.EPreis
            .RabattBetrag = bo.RabattBetrag
            .BelegDatum = bo.BelegDatum
            .BelegNr = bo.BelegNr
            .Bezeichnung = bo.Bezeichnung
            .BuchArt = bo.BuchArt
            .Buchdatum = bo.Buchdatum
            .EventText = bo.EventText
            .FixPreis = bo.FixPreis
            .GastID = bo.GastID
            .Hauptgruppe = bo.Hauptgruppe
            .HauptgruppenArt = bo.HauptgruppenArt
            .MwStKey = bo.MwStKey
            .MwStKeyZusatz = bo.MwStKeyZusatz
            .Pauschale = bo.Pauschale
            .Preisliste = bo.Preisliste
            .RabattProzent = bo.RabattProzent
            .Verlaengerung = bo.Verlaengerung
            .ZahlartAconto = bo.ZahlartAconto
            .Zimmer = bo.Zimmer
            .Zusatztext = bo.Zusatztext
            .SaveBuchung()
          End With
          KtoZusatz.Buchungen.Add(bnZ)
        End If
      End If
    Next
    ' Both accounts are saved again so that the bookings just added to their collections are
    ' written with them.
    If KtoNew IsNot Nothing Then
      KtoNew.SaveKonto(False)
    End If
    If KtoZusatz IsNot Nothing Then
      KtoZusatz.SaveKonto(False)
    End If
    ' Recalculates the balance for the guest on the credit account after all its bookings exist.
    Blog.Buchung.SaldoEintragenTotal(KtoNew.GastID, KtoNew.KontoNr)
  End Sub


#End Region
  Friend ReadOnly Property NewBill() As ClsBill
    Get
      Return cBillGut
    End Get
  End Property
  Friend ReadOnly Property GastID() As Integer
    Get
      Return mGastID
    End Get
  End Property
End Class

''' <summary>
''' A bill line for credits: it carries main and extra VAT keys and percentages, and its Buchart is
''' always eBuchArten.Gutschrift.
''' </summary>
Friend Class ClsGutschriftItem
  Inherits ClsBasBillItem

  ''' <summary>
  ''' Takes the CID from CnF when each item is created.
  ''' </summary>
  Private mCID As String = CnF.CID
  Private mBillNr As String = ""
  Private mMwstProzent As Single = 0.0F
  Private mMwstProzentZusatz As Single = 0.0F
  Private mBuchart As eBuchArten = eBuchArten.Gutschrift
  Private mMwstKey As Integer = 0
  Private mMwstKeyZusatz As Integer = 0

#Region "Postprocessing"
  Public Property MwstKeyZusatz() As Integer
    Get
      Return mMwstKeyZusatz
    End Get
    Set(ByVal value As Integer)
      mMwstKeyZusatz = value
    End Set
  End Property
  Public Property MwstKey() As Integer
    Get
      Return mMwstKey
    End Get
    Set(ByVal value As Integer)
      mMwstKey = value
    End Set
  End Property
  Friend Property BillNr() As String
    Get
      Return mBillNr
    End Get
    Set(ByVal value As String)
    End Set
  End Property
  Friend Property MwStProzent() As Single
    Get
      Return mMwstProzent
    End Get
    Set(ByVal value As Single)
      mMwstProzent = value
    End Set
  End Property
  Friend Property MwStProzentZusatz() As Single
    Get
      Return mMwstProzentZusatz
    End Get
    Set(ByVal value As Single)
      mMwstProzentZusatz = value
    End Set
  End Property
  Friend ReadOnly Property Buchart() As eBuchArten
    Get
      Return mBuchart
    End Get
  End Property

#End Region
End Class

''' <summary>
''' A collection of credit items, typed on access through the default Item property.
''' </summary>
Friend Class ClsGutschriftItems
  Inherits CollectionBase

  Private CItem As ClsGutschriftItem

  Friend Sub New()
    MyBase.List.Clear()
  End Sub
  ''' <summary>
  ''' Creates, appends and returns an item, so the caller can fill it after it is already in the
  ''' list.
  ''' </summary>
  Friend Function AddNew() As ClsGutschriftItem
    CItem = New ClsGutschriftItem
    MyBase.List.Add(CItem)
    Return CItem
  End Function
  Friend Sub Add(ByVal cItem As ClsGutschriftItem)
    MyBase.List.Add(cItem)
  End Sub
  Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsGutschriftItem
    Get
      Return MyBase.List.Item(index)
    End Get
  End Property
  ''' <summary>
  ''' Adds up GPreis over all items and returns 0 for an empty list. The loop reuses the CItem
  ''' field, so afterwards that field holds the last item.
  ''' </summary>
  Friend ReadOnly Property Summe() As Decimal
    Get
      Dim dBetrag As Decimal = 0D
      For Each CItem In MyBase.List
        dBetrag += CItem.GPreis
      Next
      Return dBetrag
    End Get
  End Property

End Class
