''' <summary>
''' Builds an invoice from a guest account and writes it to the database. A constructor either
''' starts an empty bill or calls GetKonto, which copies address and tax data from the account,
''' sorts each non-cancelled booking into item collections, fills the VAT buckets and totals, and
''' passes article bookings to GruppenEinsammeln for group, date and per-guest summaries.
''' SaveRechnung then updates or inserts the Bills row inside one transaction, drawing a new number
''' from IncrementBillNr when needed, rewrites child rows and links the account to the bill.
''' OPSchreiben records open items per payment method, and mKopie decides how much is rewritten.
''' </summary>
Class ClsBill
    Inherits ClsAdresse

    ''' <summary>
    ''' One VAT bucket. The class keeps six of them, indices 0 to 5, addressed directly by a
    ''' booking's MwstKey or MwstKeyZusatz. GetKonto copies rate, label and the additional-rate flag
    ''' from pp.Mwst, and the gross, net and VAT sums grow while bookings are read.
    ''' </summary>
    Private Structure MwstSum
        Dim Prozent As Single
        Dim SummeBrutto As Decimal
        Dim SummeNetto As Decimal
        Dim SummeMwst As Decimal
        Dim Zusatz As Boolean
        Dim Bezeichnung As String

    End Structure

    'Erbt den Adressteil


    'privater Teil
    Private Mwst(5) As MwstSum

    ''' Items
    Friend BillItems As ClsBillItems
    ''' <summary>
    ''' Each item collection here is filled by GetKonto from one booking type of the account and
    ''' written back row by row in SaveRechnung, so its content always reflects the last loaded
    ''' account.
    ''' </summary>
    Friend TipItems As ClsTipItems
    Friend AKontoItems As ClsAKontoItems
    Friend AuslageItems As ClsAuslageItems
    Friend GutschriftItems As ClsGutschriftItems
    Friend GutscheinItems As ClsGutscheinItems
    ''' <summary>
    ''' Holds one entry per VAT bucket whose gross or net sum is non-zero, built at the end of
    ''' GetKonto and written to the BillVats table on save.
    ''' </summary>
    Friend BillVats As ClsBillVats
    Friend ZahlartItems As ClsBillZahlartItems
    Friend GuestItems As ClsBillGuests
    ''' <summary>
    ''' HauptgruppenItems collects article items per main group; DatumSummen and TotalSummen hold
    ''' bill-wide summaries, and GuestItems the same split per guest, all filled through
    ''' GruppenEinsammeln.
    ''' </summary>
    Friend HauptgruppenItems As ClsBillHauptgruppen
    Friend DatumSummen As ClsBillDatumSummen
    Friend TotalSummen As ClsBillTotalSummen
    Friend BillSummenVariablen As ClsBillSumme
    Friend BillTargetGast As ClsBillGast
    ' Private Items
    Private mBillNr As String
    ''' <summary>
    ''' Defaults to the working date; GetKonto replaces it with the account's stored bill date when
    ''' the account is already billed. It is also the date key for the per-guest total summaries.
    ''' </summary>
    Private mBilldate As Date
    ''' <summary>
    ''' Company id that is prefixed to the bill number, article ids and group ids in every key
    ''' written to the database, so mBillNr itself never carries it.
    ''' </summary>
    Private mCID As String
    Private mUserID As String
    Private mGastID As Integer
    Private mGastArt As Gastarten
    ''' <summary>
    ''' Totals computed by GetKonto from the bookings; mRabattBetrag is only changed through its
    ''' property and is not written by SaveRechnung.
    ''' </summary>
    Private mBrutto, mNetto, mZahlbetrag, mMwstBetrag, mRabattBetrag As Decimal
    Private mAConto As Decimal
    Private mTip As Decimal
    Private mAuslage, mGutschein, mGutschrift As Decimal

    Private mKontoNr As Integer
    Private mZahlungsbedingung As String
    Private mZahlungsbedingungsText As String
    Private mSteuerNr As String
    Private mUmsatzSteuerID As String
    Private mFussText As String

    ''' <summary>
    ''' Account loaded by GetKonto. SaveRechnung writes the address and the bill link back through
    ''' it, so a bill must have gone through GetKonto before it is saved.
    ''' </summary>
    Private Kto As ClsKonto
    ''' <summary>
    ''' Selects the number range: 0 uses the company counter RechnungsNr, any other value
    ''' RechnungsNr1, and its digits also start every newly generated bill number.
    ''' </summary>
    Private mBillType As Integer
    Private mPostenSort, mNurTotal As Boolean
    Private mZusatztext As String
    ''' <summary>
    ''' Marks the bill as a credit note; OPSchreiben then writes no open items for it and instead
    ''' removes those of mGutschriftBillNr.
    ''' </summary>
    Private mIsGutschrift As Boolean
    Private mGutschriftBillNr As String
    ''' <summary>
    ''' Numeric counter part of mBillNr, taken from the characters after the first three (type digit
    ''' plus two year digits).
    ''' </summary>
    Private mBillNrInt As Integer
    Private Ca As ClsCompanyAdress
    ''' <summary>
    ''' True when the account already carried a bill number, that is the bill is being reprinted or
    ''' edited. SaveRechnung then leaves items and VAT rows untouched and only rewrites the payment
    ''' rows.
    ''' </summary>
    Private mKopie As Boolean
    'privater Teil

    '--------------------------------

    'Public Teil

    Friend Sub New()
        ' Creates an empty bill for the current company dated on the working date; no account is
        ' loaded, so all totals and collections stay empty.
        MyBase.New()

        BillItems = New ClsBillItems
        TipItems = New ClsTipItems
        AKontoItems = New ClsAKontoItems
        AuslageItems = New ClsAuslageItems
        GutschriftItems = New ClsGutschriftItems
        GutscheinItems = New ClsGutscheinItems
        BillVats = New ClsBillVats
        ZahlartItems = New ClsBillZahlartItems
        GuestItems = New ClsBillGuests
        HauptgruppenItems = New ClsBillHauptgruppen
        DatumSummen = New ClsBillDatumSummen
        TotalSummen = New ClsBillTotalSummen

        mBillNr = ""
        mBilldate = pp.Arbeitsdatum
        mCID = pp.CID
        mUserID = ""
        mGastID = 0
        mGastArt = Gastarten.Gast
        mBrutto = 0
        mNetto = 0
        mZahlbetrag = 0
        mMwstBetrag = 0
        mRabattBetrag = 0
        mAConto = 0
        mTip = 0
        mAuslage = 0
        mGutschein = 0
        mGutschrift = 0
        mZahlungsbedingung = ""
        mZahlungsbedingungsText = ""
        mSteuerNr = ""
        mUmsatzSteuerID = ""
        mFussText = ""
        mBillType = 0
        mIsGutschrift = False
        mGutschriftBillNr = ""
        mBillNrInt = 0
        Ca = New ClsCompanyAdress

        mKopie = False

    End Sub

    ''' <summary>
    ''' Same initial state as the parameterless constructor, then loads the account and its bookings
    ''' only when KontoNr is positive.
    ''' </summary>
    Friend Sub New(ByVal KontoNr As Integer)
        MyBase.New()

        BillItems = New ClsBillItems
        TipItems = New ClsTipItems
        AKontoItems = New ClsAKontoItems
        AuslageItems = New ClsAuslageItems
        GutschriftItems = New ClsGutschriftItems
        GutscheinItems = New ClsGutscheinItems
        BillVats = New ClsBillVats
        ZahlartItems = New ClsBillZahlartItems
        GuestItems = New ClsBillGuests
        HauptgruppenItems = New ClsBillHauptgruppen
        DatumSummen = New ClsBillDatumSummen
        TotalSummen = New ClsBillTotalSummen

        mBillNr = ""
        mBilldate = pp.Arbeitsdatum
        mCID = pp.CID
        mUserID = ""
        mGastID = 0
        mGastArt = Gastarten.Gast
        mBrutto = 0
        mNetto = 0
        mZahlbetrag = 0
        mMwstBetrag = 0
        mRabattBetrag = 0
        mAConto = 0
        mTip = 0
        mAuslage = 0
        mGutschein = 0
        mGutschrift = 0
        mZahlungsbedingung = ""
        mZahlungsbedingungsText = ""
        mSteuerNr = ""
        mUmsatzSteuerID = ""
        mFussText = ""
        mBillType = 0
        mIsGutschrift = False
        mGutschriftBillNr = ""
        mBillNrInt = 0
        Ca = New ClsCompanyAdress

        mKopie = False

        If KontoNr > 0 Then
            GetKonto(KontoNr)
        End If


    End Sub

    ''' <summary>
    ''' Same initial state, then loads the account that the given bill number points to; a blank
    ''' number, as judged by Fl.IsLeerStr, leaves the bill empty.
    ''' </summary>
    Friend Sub New(ByVal BillNr As String)
        MyBase.New()

        BillItems = New ClsBillItems
        TipItems = New ClsTipItems
        AKontoItems = New ClsAKontoItems
        AuslageItems = New ClsAuslageItems
        GutschriftItems = New ClsGutschriftItems
        GutscheinItems = New ClsGutscheinItems
        BillVats = New ClsBillVats
        ZahlartItems = New ClsBillZahlartItems
        GuestItems = New ClsBillGuests
        HauptgruppenItems = New ClsBillHauptgruppen
        DatumSummen = New ClsBillDatumSummen
        TotalSummen = New ClsBillTotalSummen

        mBillNr = ""
        mBilldate = pp.Arbeitsdatum
        mCID = pp.CID
        mUserID = ""
        mGastID = 0
        mGastArt = Gastarten.Gast
        mBrutto = 0
        mNetto = 0
        mZahlbetrag = 0
        mMwstBetrag = 0
        mRabattBetrag = 0
        mAConto = 0
        mTip = 0
        mAuslage = 0
        mGutschein = 0
        mGutschrift = 0
        mZahlungsbedingung = ""
        mZahlungsbedingungsText = ""
        mSteuerNr = ""
        mUmsatzSteuerID = ""
        mFussText = ""
        mBillType = 0
        mIsGutschrift = False
        mGutschriftBillNr = ""
        mBillNrInt = 0
        Ca = New ClsCompanyAdress

        mKopie = False

        If Not Fl.IsLeerStr(BillNr) Then
            GetBill(BillNr)
        End If


    End Sub

    ''' <summary>
    ''' Writes the bill header, its child rows and the account update inside one transaction opened
    ''' here and closed by TransactionEnde. SaldoEintragen runs after the transaction has closed, so
    ''' the balance update is not part of it.
    ''' </summary>
    Friend Sub SaveRechnung()
        Dim sqlstr, s As String
        Dim insert As Boolean
        Dim temp As String
        pp.ConDB.TransactionStart()

        ' Checks whether the bill row really exists. The stored key is CID followed by the number,
        ' so the first two characters are dropped: with CID "01" and number "12542" the stored
        ' "0112542" yields "12542" again. A missing row clears mBillNr, which forces the insert
        ' path with a freshly drawn number.
        If Not Fl.IsLeerStr(mBillNr) Then
            sqlstr = pp.ConDB.ImplantSQL("SELECT BillNr FROM Bills Where CID={$} and BillNr={$};", mCID, mCID + mBillNr)
            temp = pp.ConDB.ExecuteSCString(sqlstr)
            If temp IsNot Nothing Then
                If temp.Length > 2 Then
                    mBillNr = temp.Substring(2)
                Else
                    mBillNr = ""
                End If
            Else
                mBillNr = ""
            End If
        End If

        ' Update path for an existing row. The flag set here means the row was found, and it later
        ' triggers deleting the old payment, VAT and item rows before they are written anew.
        If Not Fl.IsLeerStr(mBillNr) Then
            insert = True
            sqlstr = "UPDATE Bills SET BillDate={@}, CID={$}, GastID={$}, GastArt={#}, " & _
                        "KontoNr={#}, Anrede={$}, Titel={$}, Vorname={$}, Name1={$}, Name2={$}, " & _
                        "StrasseNr={$}, Plz={$}, Ort={$},Land={$}, Brutto={€}, " & _
                        "Netto={€}, Zahlbetrag={€}, aConto={€}, Tip={€}, Auslage={€}, " & _
                        "Gutschrift={€}, Gutschein={€}, Zahlungsbedingung={$}," & _
                        "ZahlungsbedingungsText={$}, FussText={$},BillType={#}," & _
                        "SteuerNr={$},UmsatzsteuerID={$}, Zusatztext={$},GutschriftBillNr={$},IsGutschrift={!},BillNrInt={#} WHERE BillNr={$};"
            ' ImplantSQL fills the placeholders strictly in order, so each argument must stay at
            ' the same position as its column; the last argument is the full key CID plus number
            ' for the WHERE clause.
            sqlstr = pp.ConDB.ImplantSQL(sqlstr, mBilldate, mCID, mGastID, CInt(mGastArt),
                                         mKontoNr, Anrede, Titel, Vorname, Name1, Name2, Strasse, PLZ, Ort, Land, mBrutto,
                                         mNetto, mZahlbetrag, mAConto, mTip, mAuslage,
                                         mGutschrift, mGutschein, mZahlungsbedingung,
                                         mZahlungsbedingungsText, mFussText, mBillType, mSteuerNr, mUmsatzSteuerID,
                                         mZusatztext, mGutschriftBillNr, mIsGutschrift, mBillNrInt, mCID + mBillNr)
            pp.ConDB.ExecuteNQ(sqlstr)
        Else
            ' Insert path: IncrementBillNr sets mBillNr from the pool or the company counter. With
            ' type 1, year digits YY and counter 42 the number is "1YY42", and Substring(3) gives
            ' the integer 42.
            insert = False
            IncrementBillNr(mBillType)
            If mBillNr.Length > 3 Then
                mBillNrInt = CInt(mBillNr.Substring(3))
            End If
            sqlstr = "INSERT INTO Bills (BillNr, BillDate, CID, GastID, GastArt, KontoNr, " & _
                     "Users_ID,Anrede, Titel, Vorname, Name1, Name2, StrasseNr, Plz, " & _
                     "Ort, Land, Brutto, Netto, Zahlbetrag, aConto, Tip, Auslage, " & _
                     "Gutschrift, Gutschein, Zahlungsbedingung, ZahlungsbedingungsText, " & _
                     "FussText, BillType, SteuerNr, UmsatzsteuerID,Zusatztext,GutschriftBillNr,IsGutschrift,BillNrInt" & _
                     ") VALUES({$},{@},{$},{#},{#},{#},{$}, {$},{$},{$},{$},{$}," & _
                     "{$},{$},{$},{$}, {€},{€},{€},{€},{€},{€},{€},{€}, " & _
                     "{$},{$},{$},{#},{$},{$},{$},{$},{!},{#})"
            ' Column values follow the same order as in the update, with the full key first and a
            ' fixed Users_ID; BillNrInt returns the mBillNrInt just derived above.
            sqlstr = pp.ConDB.ImplantSQL(sqlstr, mCID + mBillNr, mBilldate, mCID, mGastID, CInt(mGastArt),
                                         mKontoNr, "Lanlavik", Anrede, Titel, Vorname, Name1, Name2, Strasse, PLZ, Ort, Land, mBrutto,
                                         mNetto, mZahlbetrag, mAConto, mTip, mAuslage,
                                         mGutschrift, mGutschein, mZahlungsbedingung,
                                         mZahlungsbedingungsText, mFussText, mBillType, mSteuerNr, mUmsatzSteuerID,
                                         mZusatztext, mGutschriftBillNr, mIsGutschrift, BillNrInt)
            pp.ConDB.ExecuteNQ(sqlstr)
        End If

        ' For a bill that is not a copy, every child table is rewritten from the in-memory
        ' collections.
        If Not mKopie Then
            s = mCID & mBillNr
            If insert Then
                ' Old child rows exist only when the header row existed, so the deletes run only
                ' on the update path; a new bill has nothing to remove.
                pp.ConDB.ExecuteNQ(pp.ConDB.ImplantSQL("DELETE FROM BillZahlarten WHERE BillNr={$};", s))
                pp.ConDB.ExecuteNQ(pp.ConDB.ImplantSQL("DELETE FROM BillVats WHERE BillNr={$};", s))

                pp.ConDB.ExecuteNQ(pp.ConDB.ImplantSQL("DELETE FROM BillItems WHERE BillNr={$};", s))
            End If

            'schreiben der Zahlarten
            For Each ZahlartItem As ClsBillZahlartItem In ZahlartItems
                ' One BillZahlarten row per payment method, keyed by the full bill key; cash
                ' payments are mirrored into the cash book when that feature is on.
                With ZahlartItem
                    sqlstr = "INSERT INTO BillZahlarten (BillNr, CID, Betrag, " & _
                             "Zahlart, ZahlartGruppe, ZahlartText) " & _
                             "VALUES({$},{$},{€},{$},{#},{$});"
                    sqlstr = pp.ConDB.ImplantSQL(sqlstr, mCID + mBillNr, mCID, .ZahlWegBetrag, _
                                                 .Zahlweg, CInt(.ZahlWegGruppe), .ZahlWegText)
                    pp.ConDB.ExecuteNQ(sqlstr)
                    'eintragen in das Kassenbuch
                    If pp.Kassenbuch Then
                        ' Only cash payments with a non-zero amount create a cash book entry;
                        ' other payment groups touch only BillZahlarten.
                        If ZahlartItem.ZahlWegGruppe = ZahlArten.Bar And ZahlartItem.ZahlWegBetrag <> 0 Then

                            Dim kb As New clsKassenbuchung
                            kb.CID = mCID
                            kb.Datum = mBilldate
                            ' The sign decides income or expense while the stored amount is
                            ' absolute: a cash amount of -20 becomes an expense of 20.
                            If ZahlartItem.ZahlWegBetrag < 0 Then
                                kb.Einnahme = False
                            Else
                                kb.Einnahme = True
                            End If
                            kb.Betrag = Math.Abs(ZahlartItem.ZahlWegBetrag)
                            ' The cash book gets the counter part of the number without type and
                            ' year, plus the full CID-prefixed key used later to find or delete
                            ' the entry.
                            kb.RechnungsNr = mBillNr.Substring(3)
                            kb.RechnungsNrInt = mCID & mBillNr
                            ' With two number ranges the text tells company bills (type 0) from
                            ' private bills (any other type); with one range every entry reads the
                            ' same.
                            If pp.DoppelterNummernKreis Then
                                If mBillType = 0 Then
                                    kb.BuchText = Mu.TransText("Firmenrechnung")
                                Else
                                    kb.BuchText = Mu.TransText("Privatrechnung")
                                End If
                            Else
                                kb.BuchText = Mu.TransText("Rechnung")
                            End If
                            kb.SaveKassenbuch()
                        End If
                    End If
                End With
            Next

            'schreiben der Mwstitems
            For Each BillVat As clsBillVat In BillVats
                ' Writes one row per VAT entry prepared by GetKonto, with rate, VAT, gross and net
                ' amounts and the additional-rate flag.
                sqlstr = "INSERT INTO BillVats (BillNr, MwstProzent, MwstBetrag, " & _
                         "BruttoBetrag, NettoBetrag, Bezeichnung, Zusatz )" & _
                         "VALUES({$},{%},{€},{€},{€},{$},{!});"
                sqlstr = pp.ConDB.ImplantSQL(sqlstr, mCID + mBillNr, BillVat.MwStProzent, BillVat.MwstBetrag, BillVat.BrtuttoBetrag, _
                                             BillVat.NettoBetrag, BillVat.Bezeichnung, BillVat.Zusatz)
                pp.ConDB.ExecuteNQ(sqlstr)
            Next
            'schreiben der Artikelpositionen
            Dim d As Decimal
            Dim ar As Boolean
            ' Each bill item is checked against its article; a package article is written as one
            ' row per included extra plus one row for the main article carrying the remaining
            ' price.
            For Each BillItem As ClsBillItem In BillItems
                ar = False
                Dim act As New clsarticleResiGo(BillItem.Artikel)

                ' Only loaded articles that contain arrangements are expanded; d starts at the
                ' main item's unit price and is reduced by each extra's price.
                If act.ArtikelGeladen And act.IsArrangemntsEnthalten Then
                    d = BillItem.EPreis
                    For Each Arr As clsArrangement In act.Arrangements
                        ' Only arrangements of type 0 are split into separate rows; others leave
                        ' the main item unchanged.
                        If Arr.Typ = 0 Then
                            ar = True
                            Dim zact As New clsarticleResiGo(Arr.ZusatzArtikel)

                            Dim bit As New ClsBillItem
                            bit.Hauptgruppe = zact.Hauptgruppe
                            bit.HauptgruppenArt = zact.HauptgruppenBereich
                            bit.Artikel = zact.Artikel
                            ' The extra's label falls back from the arrangement's own label to the
                            ' article label and finally to its main group.
                            bit.Bezeichnung = Arr.AbwBezeichnung
                            If bit.Bezeichnung = "" Then
                                bit.Bezeichnung = zact.Bezeichnung
                            End If
                            If bit.Bezeichnung = "" Then
                                bit.Bezeichnung = zact.Hauptgruppe
                            End If
                            bit.EPreis = Arr.EPreis
                            bit.Anzahl = Arr.Anzahl
                            'd = EPreis des Arrangements
                            ' davon wird der EPreis der Zusatzarrangements abgezogen
                            ' so bleibt der Anteil übrig der dem Hauptartikel
                            ' zugeschrieben wird.
                            d = d - bit.GPreis
                            ' The quantity is scaled only after the price share has been
                            ' subtracted, so d stays a per-unit value: an arrangement quantity of
                            ' 2 on a main item with quantity 3 gives a row quantity of 6.
                            bit.Anzahl = bit.Anzahl * BillItem.Anzahl

                            sqlstr = "INSERT INTO BillItems (BillNr, CID, BuchDatum, Artikel_ID, " & _
                                     "Bezeichnung, Anzahl, Epreis, GPreis, MwstProzent, " & _
                                     "BuchArt, Hauptgruppen_ID, HauptgruppenArt, BuchGastID, " &
                                     "MwStBezeichnung, MwstProzentZusatz, MwStBezeichnungZusatz,RabattProzent,RabattBetrag,BasisPreis " & _
                                     ") VALUES({$},{$},{@},{$},{$},{%},{€},{€}, " & _
                                     "{%},{#},{$},{#},{#},{$}, {%}, {$},{%},{€},{€});"
                            ' Extra rows take article, label, group and price from the extra but
                            ' booking date, VAT, discount and base price from the main item.
                            sqlstr = pp.ConDB.ImplantSQL(sqlstr, mCID + mBillNr, mCID, BillItem.Buchdatum, _
                                           mCID + bit.Artikel, bit.Bezeichnung, bit.Anzahl, bit.EPreis, _
                                           bit.GPreis, BillItem.MwStProzent, CInt(BillItem.Buchart), _
                                           mCID & bit.Hauptgruppe, CInt(bit.HauptgruppenArt), BillItem.BuchGastID, BillItem.MwstBezeichnung, _
                                           BillItem.MwStProzentZusatz, BillItem.MwstBezeichnungZusatz, BillItem.RabattProzent, BillItem.RabattBetrag, BillItem.BasisPreis)

                            pp.ConDB.ExecuteNQ(sqlstr)

                        End If
                    Next

                End If
                Dim bti As ClsBillItem
                bti = BillItem
                Dim ep As Decimal = bti.EPreis
                ' The main row is written with the leftover price d when extras were split off: a
                ' main price of 100 with extras whose GPreis totals 30 leaves 70 on the main row.
                If ar Then
                    bti.EPreis = d
                End If

                sqlstr = "INSERT INTO BillItems (BillNr, CID, BuchDatum, Artikel_ID, " & _
                                         "Bezeichnung, Anzahl, Epreis, GPreis, MwstProzent, " & _
                                         "BuchArt, Hauptgruppen_ID, HauptgruppenArt, BuchGastID, " &
                                         "MwStBezeichnung, MwstProzentZusatz, MwStBezeichnungZusatz,RabattProzent,RabattBetrag,BasisPreis  " & _
                                         ") VALUES({$},{$},{@},{$},{$},{%},{€},{€}, " & _
                                         "{%},{#},{$},{#},{#},{$}, {%}, {$},{%},{€},{€});"
                sqlstr = pp.ConDB.ImplantSQL(sqlstr, mCID + mBillNr, mCID, bti.Buchdatum, _
                               mCID + bti.Artikel, bti.Bezeichnung, bti.Anzahl, bti.EPreis, _
                               bti.GPreis, BillItem.MwStProzent, CInt(bti.Buchart), _
                               mCID & bti.Hauptgruppe, CInt(bti.HauptgruppenArt), bti.BuchGastID, bti.MwstBezeichnung, _
                               bti.MwStProzentZusatz, bti.MwstBezeichnungZusatz, bti.RabattProzent, bti.RabattBetrag, bti.BasisPreis)
                ' The original unit price is put back after building the SQL, so the in-memory
                ' item keeps its full price for printing and later saves.
                If ar Then
                    bti.EPreis = ep
                End If


                pp.ConDB.ExecuteNQ(sqlstr)

            Next

            'schreiben der Gutschriftpositionen
            For Each GutschriftItem As ClsGutschriftItem In GutschriftItems
                ' Credit rows carry VAT rate but no article, group or discount columns.
                sqlstr = "INSERT INTO BillItems (BillNr, CID, BuchDatum,  Bezeichnung, " & _
                         "Anzahl, Epreis, GPreis, MwstProzent, " & _
                         "BuchArt, BuchGastID) " & _
                         "VALUES({$},{$},{@},{$},{%},{€},{€}, {%},{#},{#});"
                sqlstr = pp.ConDB.ImplantSQL(sqlstr, mCID + mBillNr, mCID, GutschriftItem.Buchdatum, _
                               GutschriftItem.Bezeichnung, GutschriftItem.Anzahl, GutschriftItem.EPreis, _
                                GutschriftItem.GPreis, GutschriftItem.MwStProzent, CInt(GutschriftItem.Buchart), _
                                GutschriftItem.BuchGastID)


                pp.ConDB.ExecuteNQ(sqlstr)
            Next
            'schreiben der Aconto Posts
            For Each AKontoItem As ClsAKontoItem In AKontoItems
                ' Advance payments store which payment method they came with in ZahlartAconto.
                sqlstr = "INSERT INTO BillItems (BillNr, CID, BuchDatum, Bezeichnung, " & _
                         "Anzahl, Epreis, GPreis, BuchArt, BuchGastID, ZahlartAconto) " & _
                         "VALUES({$},{$},{@},{$},{%},{€},{€}, {#},{#},{$});"
                sqlstr = pp.ConDB.ImplantSQL(sqlstr, mCID + mBillNr, mCID, AKontoItem.Buchdatum, _
                               AKontoItem.Bezeichnung, AKontoItem.Anzahl, AKontoItem.EPreis, _
                                AKontoItem.GPreis, CInt(AKontoItem.Buchart), AKontoItem.BuchGastID, AKontoItem.ZahlartAconto)
                pp.ConDB.ExecuteNQ(sqlstr)
            Next
            'schreiben der Auslagen
            For Each AuslageItem As ClsAuslageItem In AuslageItems
                ' Expenses paid out for the guest keep their receipt number and receipt date.
                sqlstr = "INSERT INTO BillItems (BillNr, CID, BuchDatum, Bezeichnung, " & _
                         "Anzahl, Epreis, GPreis, BuchArt, BuchGastID, BelegNr, BelegDatum) " & _
                         "VALUES({$},{$},{@},{$},{%},{€},{€}, {#},{#},{$},{@});"
                sqlstr = pp.ConDB.ImplantSQL(sqlstr, mCID + mBillNr, mCID, AuslageItem.Buchdatum, _
                               AuslageItem.Bezeichnung, AuslageItem.Anzahl, AuslageItem.EPreis, _
                                AuslageItem.GPreis, CInt(AuslageItem.Buchart), AuslageItem.BuchGastID, AuslageItem.BelegNr, _
                                AuslageItem.BelegDatum)
                pp.ConDB.ExecuteNQ(sqlstr)
            Next
            'schreiben der Gutscheine
            For Each GutscheinItem As ClsGutscheinItem In GutscheinItems
                ' Vouchers use the same columns as expenses, including receipt number and date.
                sqlstr = "INSERT INTO BillItems (BillNr, CID, BuchDatum, Bezeichnung, " & _
                         "Anzahl, Epreis, GPreis, BuchArt, BuchGastID, BelegNr, BelegDatum) " & _
                         "VALUES({$},{$},{@},{$},{%},{€},{€}, {#},{#},{$},{@});"
                sqlstr = pp.ConDB.ImplantSQL(sqlstr, mCID + mBillNr, mCID, GutscheinItem.Buchdatum, _
                               GutscheinItem.Bezeichnung, GutscheinItem.Anzahl, GutscheinItem.EPreis, _
                                GutscheinItem.GPreis, CInt(GutscheinItem.Buchart), GutscheinItem.BuchGastID, GutscheinItem.BelegNr, _
                                GutscheinItem.BelegDatum)
                pp.ConDB.ExecuteNQ(sqlstr)
            Next
            'schreiben der Trinkgelder
            For Each TipItem As ClsTipItem In TipItems
                ' Tips use the smallest column set: date, label, quantity, prices, booking type
                ' and guest.
                sqlstr = "INSERT INTO BillItems (BillNr, CID, BuchDatum, Bezeichnung, " & _
                         "Anzahl, Epreis, GPreis, BuchArt, BuchGastID) " & _
                         "VALUES({$},{$},{@},{$},{%},{€},{€}, {#},{#});"
                sqlstr = pp.ConDB.ImplantSQL(sqlstr, mCID + mBillNr, mCID, TipItem.Buchdatum, _
                               TipItem.Bezeichnung, TipItem.Anzahl, TipItem.EPreis, _
                                TipItem.GPreis, CInt(TipItem.Buchart), TipItem.BuchGastID)
                pp.ConDB.ExecuteNQ(sqlstr)
            Next

        Else
            ' Copy path: items and VAT rows stay as saved, but payment methods may have changed,
            ' so only they are rewritten, and only when the header row was found.
            If insert Then
                ' Payments of a bill whose cash book period is already closed must stay as they
                ' are, so nothing is rewritten then.
                If Not IsPeriodeFuerRechnungAbgeschlossen(mCID & mBillNr) Then
                    s = mCID & mBillNr
                    pp.ConDB.ExecuteNQ(pp.ConDB.ImplantSQL("DELETE FROM BillZahlarten WHERE BillNr={$};", s))
                    ' The old cash book entry is removed by full key and date before the new
                    ' payment rows create fresh ones, so a changed cash amount is not booked
                    ' twice.
                    If pp.Kassenbuch Then
                        Dim kb As New clsKassenbuchung
                        kb.DeleteKassenbuchEintrag(mCID & mBillNr, mBilldate)
                    End If
                    For Each ZahlartItem As ClsBillZahlartItem In ZahlartItems
                        With ZahlartItem
                            sqlstr = "INSERT INTO BillZahlarten (BillNr, CID, Betrag, " & _
                                     "Zahlart, ZahlartGruppe, ZahlartText) " & _
                                     "VALUES({$},{$},{€},{$},{#},{$});"
                            sqlstr = pp.ConDB.ImplantSQL(sqlstr, mCID + mBillNr, mCID, .ZahlWegBetrag, _
                                                         .Zahlweg, CInt(.ZahlWegGruppe), .ZahlWegText)
                            pp.ConDB.ExecuteNQ(sqlstr)
                            If pp.Kassenbuch Then
                                'transaction betrag geändert!
                                If ZahlartItem.ZahlWegGruppe = ZahlArten.Bar And ZahlartItem.ZahlWegBetrag <> 0 Then

                                    Dim kb As New clsKassenbuchung
                                    kb.CID = mCID
                                    kb.Datum = mBilldate
                                    If ZahlartItem.ZahlWegBetrag < 0 Then
                                        kb.Einnahme = False
                                    Else
                                        kb.Einnahme = True
                                    End If
                                    kb.Betrag = Math.Abs(ZahlartItem.ZahlWegBetrag)
                                    kb.RechnungsNr = mBillNr.Substring(3)
                                    kb.RechnungsNrInt = mCID & mBillNr
                                    ' On this path the booking text is always the plain bill text,
                                    ' regardless of the number range setting.
                                    kb.BuchText = Mu.TransText("Rechnung")
                                    kb.SaveKassenbuch()
                                End If
                            End If
                        End With
                    Next
                Else
                    'Eintrag darf nicht geändert werden da die Periode bereits abgeschlossen ist.
                End If

            End If
        End If

        ' Copies the address back to the account and marks it as billed with the full key and
        ' date, so a later GetKonto on this account loads it as a copy.
        With Kto
            .Anrede = Anrede
            .Titel = Titel
            .Vorname = Vorname
            .Name1 = Name1
            .Name2 = Name2
            .Strasse = Strasse
            .PLZ = PLZ
            .Ort = Ort
            .Land = Land
            .Nation = Nation
            .LandKurz = LandKurz
            .NationKurz = NationKurz
            .BillNr = mCID & mBillNr
            .BillDate = mBilldate
            .Berechnet = True

            .BillType = mBillType
            .SaveKonto(False)
        End With
        pp.ConDB.TransactionEnde()
        ' Este proceso me hara el saldo actual
        SaldoEintragen(mGastID, mKontoNr)


    End Sub
    ' Kontrolliert ob die Rechnung in einer abgeschlossenen Periode erstellt wurde.
    ' Hier soll überprüft werden oder für die RechnungsNummer bereits ein Eintrag im 
    ' Kassenbuch existiert welches als Abgeschlossen markiert ist. Beispiel:
    ' Bei manueller Änderung der Zahlungsweise bei einer Sammelvorgangsrechnung
    ' in der Tankstelle
    Friend Function IsPeriodeFuerRechnungAbgeschlossen(ByVal BillNr As String) As Boolean
        ' Without a cash book there is nothing to close, so the result is always False then;
        ' otherwise the Abschluss flag of the entry with the full key decides.
        Dim ret As Boolean = False
        'Prüfen ob im Kassenbuch die Rechnung als Abgeschlossen markiert ist.
        If pp.Kassenbuch Then
            Dim Sqlstr As String = pp.ConDB.ImplantSQL("SELECT Abschluss FROM Kassenbuch WHERE RechnungsNrInt={$};", BillNr)
            ret = pp.ConDB.ExecuteSCBool(Sqlstr)
        End If


        Return ret
    End Function
    ''' <summary>
    ''' Looks up the account that carries the given bill number, prefixed with the company id, and
    ''' loads it.
    ''' </summary>
    Private Sub GetBill(ByVal BillNr As String)
        Dim sql As String
        Dim kontoNr As Integer
        sql = pp.ConDB.ImplantSQL("SELECT KontoID FROM Konten WHERE BillNr ={$};", pp.CID + BillNr)
        kontoNr = pp.ConDB.ExecuteSCInt(sql)
        ' A result of zero or less means no matching account, and the bill stays empty.
        If kontoNr > 0 Then
            GetKonto(kontoNr)
            ' Marks the bill as a copy even if the account itself carries no bill number,
            ' overriding what GetKonto decided.
            mKopie = True
        End If
    End Sub

    ''' <summary>
    ''' Loads the account, converts its bookings into bill items and derives every total of the
    ''' bill. Must run before SaveRechnung or OPSchreiben, since those read Kto and the collections
    ''' it fills.
    ''' </summary>
    Private Sub GetKonto(ByVal KontoNr As Integer)
        'Steuern rücksetzen
        Dim i As Integer
        Dim mb As ClsMwstBasis
        ' Copies rate, label and flag of all six rates from the global settings and clears the
        ' gross and VAT sums before bookings are added.
        For i = 0 To 5
            mb = pp.Mwst(i)
            Mwst(i).Prozent = mb.Prozent
            Mwst(i).Bezeichnung = mb.Bezeichnung
            Mwst(i).Zusatz = mb.Zusatz
            Mwst(i).SummeBrutto = 0
            Mwst(i).SummeMwst = 0
        Next
        Kto = New ClsKonto(KontoNr)

        With Kto
            mKontoNr = .KontoNr
            mGastID = .GastID
            mBillType = .BillType
            mBillNr = .BillNr
            ' A stored bill number means the account was billed before: the bill becomes a copy
            ' and keeps its original date, otherwise it gets the working date.
            If mBillNr <> "" Then
                mKopie = True
                mBilldate = .BillDate
                ' Numbers of three characters or fewer leave mBillNrInt unchanged.
                If mBillNr.Length > 3 Then
                    mBillNrInt = CInt(mBillNr.Substring(3))
                End If
            Else
                mKopie = False
                mBilldate = pp.Arbeitsdatum

            End If
            Anrede = .Anrede
            Titel = .Titel
            Vorname = .Vorname
            Name1 = .Name1
            Name2 = .Name2
            Land = .Land
            Nation = .Nation
            Strasse = .Strasse
            PLZ = .PLZ
            Ort = .Ort
            LandKurz = .LandKurz
            NationKurz = .NationKurz
            mUmsatzSteuerID = .UmsatzsteuerID
            mSteuerNr = .SteuerNr
            mIsGutschrift = .IsGutschrift 'Zeigt an ob über dieses Konto eine Gutschrift gemacht ist.
            mGutschriftBillNr = .GutschriftNr
        End With
        Dim KtoBuchungen As ClsBuchung
        Dim gp As Decimal
        Dim BillItem As ClsBillItem

        ' Cancelled bookings are skipped; the rest are sorted by booking type, and types not
        ' listed here are ignored.
        For Each KtoBuchungen In Kto.Buchungen
            If Not KtoBuchungen.Storniert Then
                If KtoBuchungen.BuchArt = eBuchArten.Artikel Then
                    BillItem = BillItems.AddNew
                    With BillItem
                        .Anzahl = KtoBuchungen.Anzahl
                        .Artikel = KtoBuchungen.Artikel
                        .Bezeichnung = KtoBuchungen.Bezeichnung
                        .Zusatztext = KtoBuchungen.Zusatztext
                        .Buchdatum = KtoBuchungen.Buchdatum
                        .EPreis = KtoBuchungen.EPreis
                        .BuchGastID = KtoBuchungen.GastID
                        .Hauptgruppe = KtoBuchungen.Hauptgruppe
                        .HauptgruppenArt = KtoBuchungen.HauptgruppenArt
                        .MwstKey = KtoBuchungen.MwStKey
                        .MwstKeyZusatz = KtoBuchungen.MwStKeyZusatz
                        .MwStProzent = Mwst(.MwstKey).Prozent
                        .MwStProzentZusatz = Mwst(.MwstKeyZusatz).Prozent
                        .MwstBezeichnung = Mwst(.MwstKey).Bezeichnung
                        .MwstBezeichnungZusatz = Mwst(.MwstKeyZusatz).Bezeichnung
                        .RabattProzent = KtoBuchungen.RabattProzent
                        .RabattBetrag = KtoBuchungen.RabattBetrag
                        .BasisPreis = KtoBuchungen.BasisPreis

                        ' Line amounts are rounded to two places after converting the unit price
                        ' to Single: 3 units at 2.50 give 7.50, the amount added to both the bill
                        ' total and the VAT bucket.
                        gp = Fl.CommercialRound(CSng(.EPreis) * .Anzahl, 2)
                        ' Settings decide whether prices are net or gross; the amount goes into
                        ' the matching sum of the main bucket.
                        If pp.Netto Then
                            mNetto += gp

                            Mwst(.MwstKey).SummeNetto += gp
                            ' An additional tax is applied on the same amount, so the line also
                            ' counts toward the additional bucket when its rate is above zero.
                            If Mwst(.MwstKeyZusatz).Prozent > 0 Then
                                Mwst(.MwstKeyZusatz).SummeNetto += gp
                            End If
                        Else
                            mBrutto += gp
                            Mwst(.MwstKey).SummeBrutto += gp
                            If Mwst(.MwstKeyZusatz).Prozent > 0 Then
                                Mwst(.MwstKeyZusatz).SummeBrutto += gp
                            End If
                        End If
                    End With

                    ' Only article bookings feed the group, date and guest summaries.
                    GruppenEinsammeln(KtoBuchungen, BillItem)

                ElseIf KtoBuchungen.BuchArt = eBuchArten.aConto Then
                    Dim AKontoItem As ClsAKontoItem = AKontoItems.AddNew
                    With AKontoItem
                        .Anzahl = KtoBuchungen.Anzahl
                        .Bezeichnung = KtoBuchungen.Bezeichnung
                        .Buchdatum = KtoBuchungen.Buchdatum
                        .EPreis = KtoBuchungen.EPreis
                        .ZahlartAconto = KtoBuchungen.ZahlartAconto
                        .BuchGastID = KtoBuchungen.GastID
                        ' Advance payments are summed into mAConto and later added to the amount
                        ' due, without touching any VAT bucket.
                        mAConto = mAConto + Fl.CommercialRound(CSng(.EPreis) * .Anzahl, 2)
                    End With

                ElseIf KtoBuchungen.BuchArt = eBuchArten.Auslage Then
                    Dim AuslageItem As ClsAuslageItem = AuslageItems.AddNew
                    With AuslageItem
                        .Anzahl = KtoBuchungen.Anzahl
                        .Bezeichnung = KtoBuchungen.Bezeichnung
                        .Buchdatum = KtoBuchungen.Buchdatum
                        .BuchGastID = KtoBuchungen.GastID
                        .EPreis = KtoBuchungen.EPreis
                        .BelegNr = KtoBuchungen.BelegNr
                        .BelegDatum = KtoBuchungen.BelegDatum
                        ' Expenses add to mAuslage only and carry no VAT.
                        mAuslage += Fl.CommercialRound(CSng(.EPreis) * .Anzahl, 2)
                    End With

                ElseIf KtoBuchungen.BuchArt = eBuchArten.Gutschein Then
                    Dim GutscheinItem As ClsGutscheinItem = GutscheinItems.AddNew
                    With GutscheinItem
                        .Anzahl = KtoBuchungen.Anzahl
                        .Bezeichnung = KtoBuchungen.Bezeichnung
                        .Buchdatum = KtoBuchungen.Buchdatum
                        .EPreis = KtoBuchungen.EPreis
                        .BelegNr = KtoBuchungen.BelegNr
                        .BelegDatum = KtoBuchungen.BelegDatum
                        .BuchGastID = KtoBuchungen.GastID
                        ' Vouchers add to mGutschein only and carry no VAT.
                        mGutschein += Fl.CommercialRound(CSng(.EPreis) * .Anzahl, 2)
                    End With

                ElseIf KtoBuchungen.BuchArt = eBuchArten.Gutschrift Then
                    Dim GutschriftItem As ClsGutschriftItem = GutschriftItems.AddNew
                    With GutschriftItem
                        .Anzahl = KtoBuchungen.Anzahl
                        .Bezeichnung = KtoBuchungen.Bezeichnung
                        .Buchdatum = KtoBuchungen.Buchdatum
                        .EPreis = KtoBuchungen.EPreis
                        .BuchGastID = KtoBuchungen.GastID
                        .MwstKey = KtoBuchungen.MwStKey
                        .MwstKeyZusatz = KtoBuchungen.MwStKeyZusatz
                        .MwStProzent = Mwst(.MwstKey).Prozent
                        .MwStProzentZusatz = Mwst(.MwstKeyZusatz).Prozent
                        ' Credits are rounded like articles and affect the VAT buckets, but their
                        ' total goes to mGutschrift instead of the net or gross total.
                        gp = Fl.CommercialRound(CSng(.EPreis) * .Anzahl, 2)
                        If pp.Netto Then
                            ' Credits go into the additional bucket only when its key differs from
                            ' the main key and its rate is above zero.
                            Mwst(.MwstKey).SummeNetto += gp
                            If .MwstKeyZusatz <> .MwstKey AndAlso Mwst(.MwstKeyZusatz).Prozent > 0 Then
                                Mwst(.MwstKeyZusatz).SummeNetto += gp
                            End If
                        Else
                            Mwst(.MwstKey).SummeBrutto += gp
                            If .MwstKeyZusatz <> .MwstKey AndAlso Mwst(.MwstKeyZusatz).Prozent > 0 Then
                                Mwst(.MwstKeyZusatz).SummeBrutto += gp
                            End If
                        End If

                        mGutschrift += gp
                    End With

                ElseIf KtoBuchungen.BuchArt = eBuchArten.Tip Then
                    Dim TipItem As ClsTipItem = TipItems.AddNew
                    With TipItem
                        .Anzahl = KtoBuchungen.Anzahl
                        .Bezeichnung = KtoBuchungen.Bezeichnung
                        .Buchdatum = KtoBuchungen.Buchdatum
                        .BuchGastID = KtoBuchungen.GastID
                        .EPreis = KtoBuchungen.EPreis
                        ' Tips add to mTip only and carry no VAT.
                        mTip += Fl.CommercialRound(CSng(KtoBuchungen.EPreis) * KtoBuchungen.Anzahl, 2)
                    End With
                End If
            End If

        Next
        'sammeln der Mwst
        Dim mbz As Decimal
        ' Each bucket's VAT is derived from its sum and rounded to two places; the rounded bucket
        ' values add up to mMwstBetrag.
        For i = 0 To 5
            If pp.Netto Then
                ' Net mode adds VAT on top: a net sum of 100 at 7 percent gives 7.00.
                mbz = CSng(Mwst(i).SummeNetto) * Mwst(i).Prozent / 100
            Else
                ' Gross mode extracts the contained VAT: a gross sum of 119 at 19 percent gives
                ' 119 / 119 * 19 = 19.00.
                mbz = CSng(Mwst(i).SummeBrutto) / (100 + Mwst(i).Prozent) * Mwst(i).Prozent
            End If
            mbz = Fl.CommercialRound(mbz, 2)
            Mwst(i).SummeMwst = mbz
            mMwstBetrag = mMwstBetrag + Mwst(i).SummeMwst
            ' Only buckets that received any amount become a VAT line on the bill.
            If Mwst(i).SummeBrutto <> 0 Or Mwst(i).SummeNetto <> 0 Then
                Dim BillVat As clsBillVat = BillVats.AddNew
                BillVat.BillNr = mBillNr
                BillVat.MwstBetrag = Mwst(i).SummeMwst
                BillVat.MwStProzent = Mwst(i).Prozent
                If pp.Netto Then
                    BillVat.NettoBetrag = Mwst(i).SummeNetto
                    ' The other amount is derived from the rounded VAT, so net plus VAT always
                    ' equals gross on each line.
                    BillVat.BrtuttoBetrag = BillVat.NettoBetrag + BillVat.MwstBetrag
                Else
                    BillVat.BrtuttoBetrag = Mwst(i).SummeBrutto
                    BillVat.NettoBetrag = BillVat.BrtuttoBetrag - BillVat.MwstBetrag
                End If
                BillVat.Zusatz = Mwst(i).Zusatz
                BillVat.Bezeichnung = Mwst(i).Bezeichnung
            End If
        Next
        ' In net mode gross is derived and the amount due adds VAT explicitly: net 100, VAT 19,
        ' aConto -50 and nothing else gives 69. In gross mode VAT is already inside the gross
        ' total.
        If pp.Netto Then
            mBrutto = mNetto + mMwstBetrag
            mZahlbetrag = mNetto + mAConto + mGutschein + mGutschrift + mAuslage + mTip + mMwstBetrag
        Else
            mNetto = mBrutto - mMwstBetrag
            mZahlbetrag = mBrutto + mAConto + mGutschein + mGutschrift + mAuslage + mTip
        End If

        ' A copy reloads its payment methods from the saved bill instead of starting with none.
        If mKopie Then
            ZahlartItems = New ClsBillZahlartItems(mBillNr)
        End If
    End Sub


    'machen der Summen
    Private Sub GruppenEinsammeln(ByVal buch As ClsBuchung, ByVal BillItem As ClsBillItem)
        ' Static locals keep the last group and guest between calls on the same bill, so
        ' consecutive bookings of the same group or guest skip the search.
        Static BGruppe As ClsBillHauptgruppe
        Static GrName As String
        Dim ex As Boolean
        ' The list is searched only when the group changed or nothing is cached yet; an unknown
        ' group gets a new entry.
        If GrName <> buch.Hauptgruppe Or IsNothing(BGruppe) Then
            'suchen nach der Gruppe
            For Each BGruppe In HauptgruppenItems
                If BGruppe.Hauptgruppe = buch.Hauptgruppe Then
                    ex = True
                    Exit For
                End If
            Next
            If Not ex Then
                BGruppe = HauptgruppenItems.AddNew(buch.Hauptgruppe)

            End If
        End If
        GrName = buch.Hauptgruppe
        ' Every article item is linked to its group, and the group sum adds the booking's GPreis
        ' and quantity.
        BGruppe.HauptgruppenBillItems.Add(BillItem) 'Diese Liste vereinfacht das Bauen der Rechnung
        BGruppe.Summe += buch.GPreis
        BGruppe.Anzahl += buch.Anzahl
        '''Buchungen sammeln nach Datum
        GruppenUndPostenNachDatum(buch)
        '' Nach Gastsummen sammeln
        Static BGuestItem As ClsBillGast
        Static GuestID As Integer
        ex = False
        ' The guest is looked up the same way as the group; ex is reset first because the group
        ' search may have set it.
        If GuestID <> buch.GastID Or IsNothing(BGuestItem) Then
            'suchen nach dem Gast
            For Each BGuestItem In GuestItems
                If BGuestItem.GastID = buch.GastID Then
                    ex = True
                    Exit For
                End If
            Next
            If Not ex Then
                BGuestItem = GuestItems.AddNew(buch.GastID)
            End If
        End If
        GuestID = buch.GastID
        BGuestItem.GastBillItems.Add(BillItem)
        BGuestItem.Summe += buch.GPreis
        BGuestItem.Anzahl += buch.Anzahl

        ' The guest's date and total summaries are built after the guest entry is known, since
        ' they are stored inside it.
        GruppenUndPostenNachDatumGast(BGuestItem, buch)
        GruppenUndPostenNachTotalGast(BGuestItem, buch)

    End Sub

    ''' <summary>
    ''' Reads a main group's label by its CID-prefixed id; the summary methods call it once per
    ''' booking, and matching is done on this label.
    ''' </summary>
    Private Function GetBezeichnugZurGruppe(ByVal Hauptgruppe As String) As String
        Dim sql As String
        sql = pp.ConDB.ImplantSQL("SELECT Bezeichnung FROM Hauptgruppen WHERE Hauptgruppen_ID={$};", pp.CID + Hauptgruppe)
        Return pp.ConDB.ExecuteSCString(sql)
    End Function

    ''' <summary>
    ''' Builds one total summary per guest, keyed by the bill date, with a group list and an item
    ''' list. Lines merge when label, unit price, both VAT keys and discount rate match: two coffees
    ''' at 2.50, quantities 2 and 3, become one line with quantity 5 and 12.50.
    ''' </summary>
    Private Sub GruppenUndPostenNachTotalGast(ByVal ga As ClsBillGast, ByVal buch As ClsBuchung)
        Dim TotalSumme As ClsBillTotalSumme
        Dim s As Boolean = False
        Dim bezgruppe As String
        TotalSumme = Nothing
        ' Summaries are keyed by BillDate, not the booking date, so all bookings of a guest
        ' normally share one entry.
        For Each TotalSumme In ga.TotalSummen
            If TotalSumme.Datum = BillDate Then
                s = True
                Exit For
            End If
        Next

        Dim gSumme As New ClsBillSumme
        Dim pSumme As New ClsBillSumme

        If s Then
            ' Es gibt bereits Gruppen in der TotalSumme
            s = False
            'Suchen nach der Angefangenen Gruppen zur Totalsumme
            bezgruppe = GetBezeichnugZurGruppe(buch.Hauptgruppe)
            ' A group line matches on the group label plus price, VAT keys and discount rate; a
            ' different price of the same group opens a separate line.
            For Each gSumme In TotalSumme.GetGruppensummen

                If gSumme.Bezeichnung = bezgruppe And
                gSumme.EPreis = buch.EPreis And
                gSumme.MwstKy = buch.MwStKey And
                gSumme.MwstKyZusatz = buch.MwStKeyZusatz And
                gSumme.RabattProzent = buch.RabattProzent Then
                    s = True
                    Exit For
                End If
            Next
            If s Then

                'Wenn Gruppe vorhanden: dazu addieren
                With gSumme
                    .Anzahl += buch.Anzahl
                    .GPreis += Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                End With
            Else
                ' Wenn nicht vorhanden: Summeneintrag und Gruppeneintrag machen
                'Summe addieren bei ungleichem Einzelpreis
                gSumme = TotalSumme.GetGruppensummen.AddNew
                ' A new group line starts with this booking's quantity and rounded amount and is
                ' dated with the bill date as a short date string.
                With gSumme
                    .Anzahl = buch.Anzahl
                    .GPreis = Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                    .Bezeichnung = bezgruppe
                    .EPreis = buch.EPreis
                    .Zusatztext = buch.Zusatztext
                    .MwstKy = buch.MwStKey
                    .MwstKyZusatz = buch.MwStKeyZusatz
                    .RabattProzent = buch.RabattProzent
                    .RabattBetrag = buch.RabattBetrag
                    .Buchdatum = BillDate.ToShortDateString
                End With
            End If


            'machen Spezifikation
            ' Wenn vorhanden: dazu addieren
            'Suchen nach den Posten zur Summensumme
            s = False

            ' Item lines match on the booking's own label instead of the group label, with the
            ' same price, VAT and discount keys.
            For Each pSumme In TotalSumme.GetPostenSummen
                If pSumme.Bezeichnung = buch.Bezeichnung And
                pSumme.EPreis = buch.EPreis And
                pSumme.MwstKy = buch.MwStKey And
                pSumme.MwstKyZusatz = buch.MwStKeyZusatz And
                pSumme.RabattProzent = buch.RabattProzent Then
                    s = True
                    Exit For
                End If
            Next
            If s Then

                'Wenn Posten vorhanden: dazu addieren
                With pSumme
                    .Anzahl += buch.Anzahl
                    .GPreis += Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                End With

            Else

                'Wenn Posten nicht vorhanden: neu anlegen
                pSumme = TotalSumme.GetPostenSummen.AddNew
                With pSumme
                    .Anzahl = buch.Anzahl
                    .GPreis = Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                    .Bezeichnung = buch.Bezeichnung
                    .EPreis = buch.EPreis
                    .Zusatztext = buch.Zusatztext
                    .MwstKy = buch.MwStKey
                    .MwstKyZusatz = buch.MwStKeyZusatz
                    .RabattProzent = buch.RabattProzent
                    .RabattBetrag = buch.RabattBetrag
                    .Buchdatum = BillDate.ToShortDateString
                End With
            End If
        Else
            'Es gibt noch keine Gruppen zu der TotalSumme
            TotalSumme = ga.TotalSummen.AddNew
            ' First booking for this guest: the summary is created and gets one group line and one
            ' item line from this booking.
            TotalSumme.Datum = BillDate

            bezgruppe = GetBezeichnugZurGruppe(buch.Hauptgruppe)
            gSumme = TotalSumme.GetGruppensummen.AddNew
            With gSumme
                .Anzahl = buch.Anzahl
                .GPreis = Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                .Bezeichnung = bezgruppe
                .EPreis = buch.EPreis
                .Zusatztext = buch.Zusatztext
                .MwstKy = buch.MwStKey
                .MwstKyZusatz = buch.MwStKeyZusatz
                .RabattProzent = buch.RabattProzent
                .RabattBetrag = buch.RabattBetrag
                .Buchdatum = BillDate.ToShortDateString
            End With

            'machen Spezifikation
            'TotalPostenSumme
            pSumme = TotalSumme.GetPostenSummen.AddNew
            With pSumme
                .Anzahl = buch.Anzahl
                .Bezeichnung = buch.Bezeichnung
                .Zusatztext = buch.Zusatztext
                .GPreis = Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                .EPreis = buch.EPreis
                .MwstKy = buch.MwStKey
                .MwstKyZusatz = buch.MwStKeyZusatz
                .RabattProzent = buch.RabattProzent
                .RabattBetrag = buch.RabattBetrag
                .Buchdatum = BillDate.ToShortDateString
            End With
        End If

    End Sub

    ''' <summary>
    ''' Same merging as the per-guest total summary, but keyed by each booking's own date and
    ''' without discount matching or discount fields, giving one block per guest per date.
    ''' </summary>
    Private Sub GruppenUndPostenNachDatumGast(ByVal ga As ClsBillGast, ByVal buch As ClsBuchung)
        Dim DatumSumme As ClsBillDatumSumme
        Dim s As Boolean = False
        Dim bezgruppe As String
        DatumSumme = Nothing
        ' Dates are compared as full Date values, so only bookings with exactly equal values share
        ' a date entry.
        For Each DatumSumme In ga.DatumSummen
            If DatumSumme.Datum = buch.Buchdatum Then
                s = True
                Exit For
            End If
        Next
        Dim gSumme As New ClsBillSumme
        Dim pSumme As New ClsBillSumme
        If s Then
            ' Es gibt bereits Gruppen in der datumsumme
            s = False
            'Suchen nach der Angefangenen Gruppen zur Datumsumme
            bezgruppe = GetBezeichnugZurGruppe(buch.Hauptgruppe)
            ' Group lines match on group label, unit price and both VAT keys.
            For Each gSumme In DatumSumme.GetGruppensummen

                If gSumme.Bezeichnung = bezgruppe And
                gSumme.EPreis = buch.EPreis And
                gSumme.MwstKy = buch.MwStKey And
                gSumme.MwstKyZusatz = buch.MwStKeyZusatz Then
                    s = True
                    Exit For
                End If
            Next
            If s Then

                'Wenn Gruppe vorhanden: dazu addieren
                With gSumme
                    .Anzahl += buch.Anzahl
                    .GPreis += Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                End With

            Else
                ' Wenn nicht vorhanden: Summeneintrag und Gruppeneintrag machen
                'Summe addieren bei ungleichem Einzelpreis
                gSumme = DatumSumme.GetGruppensummen.AddNew
                With gSumme
                    .Anzahl = buch.Anzahl
                    .GPreis = Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                    .Bezeichnung = bezgruppe
                    .EPreis = buch.EPreis
                    .Zusatztext = buch.Zusatztext
                    .MwstKy = buch.MwStKey
                    .MwstKyZusatz = buch.MwStKeyZusatz
                    .Buchdatum = buch.Buchdatum.ToShortDateString
                End With

            End If


            'machen Spezifikation
            ' Wenn vorhanden: dazu addieren
            'Suchen nach den Posten zur Summensumme
            s = False

            For Each pSumme In DatumSumme.GetPostenSummen
                If pSumme.Bezeichnung = buch.Bezeichnung And
                pSumme.EPreis = buch.EPreis And
                pSumme.MwstKy = buch.MwStKey And
                pSumme.MwstKyZusatz = buch.MwStKeyZusatz Then
                    s = True
                    Exit For
                End If
            Next
            If s Then

                'Wenn Posten vorhanden: dazu addieren
                With pSumme
                    .Anzahl += buch.Anzahl
                    .GPreis += Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                End With

            Else

                'Wenn Posten nicht vorhanden: neu anlegen
                pSumme = DatumSumme.GetPostenSummen.AddNew
                With pSumme
                    .Anzahl = buch.Anzahl
                    .GPreis = Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                    .Bezeichnung = buch.Bezeichnung
                    .EPreis = buch.EPreis
                    .Zusatztext = buch.Zusatztext
                    .MwstKy = buch.MwStKey
                    .MwstKyZusatz = buch.MwStKeyZusatz
                    .Buchdatum = buch.Buchdatum.ToShortDateString
                End With
            End If
        Else
            'Es gibt noch keine Gruppen zu der Datumsumme
            DatumSumme = ga.DatumSummen.AddNew
            ' A new date entry gets one group line and one item line built from this booking.
            DatumSumme.Datum = buch.Buchdatum

            bezgruppe = GetBezeichnugZurGruppe(buch.Hauptgruppe)
            gSumme = DatumSumme.GetGruppensummen.AddNew
            With gSumme
                .Anzahl = buch.Anzahl
                .GPreis = Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                .Bezeichnung = bezgruppe
                .EPreis = buch.EPreis
                .Zusatztext = buch.Zusatztext
                .MwstKy = buch.MwStKey
                .MwstKyZusatz = buch.MwStKeyZusatz
                .Buchdatum = buch.Buchdatum.ToShortDateString
            End With

            'machen Spezifikation
            pSumme = DatumSumme.GetPostenSummen.AddNew
            With pSumme
                .Anzahl = buch.Anzahl
                .Bezeichnung = buch.Bezeichnung
                .Zusatztext = buch.Zusatztext
                .GPreis = Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                .EPreis = buch.EPreis
                .MwstKy = buch.MwStKey
                .MwstKyZusatz = buch.MwStKeyZusatz
                .Buchdatum = buch.Buchdatum.ToShortDateString
            End With


        End If


    End Sub

    ''' <summary>
    ''' Bill-wide version of the per-date summary across all guests, with the same matching rules
    ''' but without the additional text field.
    ''' </summary>
    Private Sub GruppenUndPostenNachDatum(ByVal buch As ClsBuchung)
        Dim DatumSumme As ClsBillDatumSumme
        Dim s As Boolean = False
        Dim bezgruppe As String
        DatumSumme = Nothing
        ' Searches the bill's own DatumSummen instead of a guest's list.
        For Each DatumSumme In DatumSummen
            If DatumSumme.Datum = buch.Buchdatum Then
                s = True
                Exit For
            End If
        Next
        Dim gSumme As New ClsBillSumme
        Dim pSumme As New ClsBillSumme
        If s Then
            ' Es gibt bereits Gruppen in der datumsumme
            s = False
            'Suchen nach der Angefangenen Gruppen zur Datumsumme
            bezgruppe = GetBezeichnugZurGruppe(buch.Hauptgruppe)
            For Each gSumme In DatumSumme.GetGruppensummen

                ' Group lines match on label, unit price and both VAT keys; a booking with another
                ' price opens a new line.
                If gSumme.Bezeichnung = bezgruppe And
                gSumme.EPreis = buch.EPreis And
                gSumme.MwstKy = buch.MwStKey And
                gSumme.MwstKyZusatz = buch.MwStKeyZusatz Then
                    s = True
                    Exit For
                End If
            Next
            If s Then

                'Wenn Gruppe vorhanden: dazu addieren
                With gSumme
                    .Anzahl += buch.Anzahl
                    .GPreis += Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                End With

            Else
                ' Wenn nicht vorhanden: Summeneintrag und Gruppeneintrag machen
                'Summe addieren bei ungleichem Einzelpreis
                gSumme = DatumSumme.GetGruppensummen.AddNew
                With gSumme
                    .Anzahl = buch.Anzahl
                    .GPreis = Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                    .Bezeichnung = bezgruppe
                    .EPreis = buch.EPreis
                    .MwstKy = buch.MwStKey
                    .MwstKyZusatz = buch.MwStKeyZusatz
                    .Buchdatum = buch.Buchdatum.ToShortDateString
                End With

            End If


            'machen Spezifikation
            ' Wenn vorhanden: dazu addieren
            'Suchen nach den Posten zur Summensumme
            s = False

            For Each pSumme In DatumSumme.GetPostenSummen
                If pSumme.Bezeichnung = buch.Bezeichnung And
                pSumme.EPreis = buch.EPreis And
                pSumme.MwstKy = buch.MwStKey And
                pSumme.MwstKyZusatz = buch.MwStKeyZusatz Then
                    s = True
                    Exit For
                End If
            Next
            If s Then

                'Wenn Posten vorhanden: dazu addieren
                With pSumme
                    .Anzahl += buch.Anzahl
                    .GPreis += Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                End With

            Else

                'Wenn Posten nicht vorhanden: neu anlegen
                pSumme = DatumSumme.GetPostenSummen.AddNew
                With pSumme
                    .Anzahl = buch.Anzahl
                    .GPreis = Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                    .Bezeichnung = buch.Bezeichnung
                    .EPreis = buch.EPreis
                    .MwstKy = buch.MwStKey
                    .MwstKyZusatz = buch.MwStKeyZusatz
                    .Buchdatum = buch.Buchdatum.ToShortDateString
                End With
            End If
        Else
            'Es gibt noch keine Gruppen zu der Datumsumme
            DatumSumme = DatumSummen.AddNew
            ' First booking on this date: the entry is created with one group line and one item
            ' line.
            DatumSumme.Datum = buch.Buchdatum

            bezgruppe = GetBezeichnugZurGruppe(buch.Hauptgruppe)
            gSumme = DatumSumme.GetGruppensummen.AddNew
            With gSumme
                .Anzahl = buch.Anzahl
                .GPreis = Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                .Bezeichnung = bezgruppe
                .EPreis = buch.EPreis
                .MwstKy = buch.MwStKey
                .MwstKyZusatz = buch.MwStKeyZusatz
                .Buchdatum = buch.Buchdatum.ToShortDateString
            End With

            'machen Spezifikation
            pSumme = DatumSumme.GetPostenSummen.AddNew
            With pSumme
                .Anzahl = buch.Anzahl
                .Bezeichnung = buch.Bezeichnung
                .GPreis = Fl.CommercialRound(CSng(buch.EPreis) * buch.Anzahl, 2)
                .EPreis = buch.EPreis
                .MwstKy = buch.MwStKey
                .MwstKyZusatz = buch.MwStKeyZusatz
                .Buchdatum = buch.Buchdatum.ToShortDateString
            End With


        End If


    End Sub

    ''' <summary>
    ''' Sets mBillNr to a new number for the given type, preferring a number returned to the pool
    ''' BillRettNum over the company counter.
    ''' </summary>
    Private Sub IncrementBillNr(ByVal BillType As Integer)
        Dim sql As String
        Dim temp As String = ""
        Dim rField As String = ""
        ' Type 0 draws from the counter column RechnungsNr, every other type from RechnungsNr1.
        If BillType = 0 Then
            rField = "RechnungsNr"
        Else
            rField = "RechnungsNr1"
        End If
        ' Takes pool entries one at a time until one is usable or the pool yields nothing usable.
        Do
            'Erst Gucken ob noch eine nicht verbrauchte Nummer im Pool ist
            sql = pp.ConDB.ImplantSQL("SELECT TOP 1 RechnungsNR FROM BillRettNum WHERE CID = {$} AND BillType={#};", pp.CID, BillType)
            temp = pp.ConDB.ExecuteSCString(sql)
            ' A pool number longer than three characters is used only if no bill with the
            ' CID-prefixed key exists yet.
            If temp <> "" AndAlso temp.Length > 3 Then
                'Überprüfen ob die Nummer nicht schon verbraucht wurde.
                Dim c As String = pp.ConDB.ExecuteSCString(pp.ConDB.ImplantSQL("SELECT BillNr FROM Bills Where CID={$} and BillNr={$};", mCID, mCID & temp))
                ' An already used number is removed from the pool and the loop fetches the next
                ' one.
                If c = mCID & temp Then
                    'Nummer ist schon vergeben. Aus Pool entfernen und nächste versuchen
                    sql = pp.ConDB.ImplantSQL("DELETE FROM BillRettNum WHERE RechnungsNr={$} and CID={$};", temp, pp.CID)
                    pp.ConDB.ExecuteNQ(sql)
                Else
                    'Nummer ist noch nicht vergeben. Kann also verwendet werden. Pool bleibt vorerst unverändert.
                    Exit Do
                End If
            ElseIf temp <> "" AndAlso temp.Length < 3 Then
                'Wenn die Nummer sehr kurz ist, vermutlich ein Fehler. Pool wird nun darum bereinigt, Neue Nummer wird verbraucht.
                sql = pp.ConDB.ImplantSQL("DELETE FROM BillRettNum WHERE RechnungsNr={$} and CID={$};", temp, pp.CID)
                pp.ConDB.ExecuteNQ(sql)
                ' A number shorter than three characters is deleted and the search continues with
                ' the next pool entry.
                temp = ""
            Else
                ' An empty result, or a number of exactly three characters, ends the search
                ' without a pool number and the counter is used instead.
                temp = ""
                Exit Do
            End If
        Loop

        ' A usable pool number is removed from the pool only now, when it is actually taken.
        If temp <> "" Then
            'Nummer wurde aus Pool ausgewählt und wird nun verwendet.
            sql = pp.ConDB.ImplantSQL("DELETE FROM BillRettNum WHERE RechnungsNr={$} and CID={$};", temp, pp.CID)
            pp.ConDB.ExecuteNQ(sql)
            mBillNr = temp
        Else
            ' Reads the next counter value of this number range; a non-numeric value restarts at
            ' 1.
            mBillNr = pp.ConDB.ExecuteSCString(pp.ConDB.ImplantSQL("SELECT " & rField & " FROM Companys Where CID={$};", mCID))
            Dim BillNrInt As Integer
            If IsNumeric(mBillNr) Then
                BillNrInt = CInt(mBillNr)
            Else
                BillNrInt = 1
            End If
            Do
                ' The counter part wraps from above 99999 back to 1.
                If BillNrInt > 99999 Then
                    BillNrInt = 1
                End If
                ' Takes the last two digits of the working year, so numbers are type digit, two
                ' year digits and counter: type 0, year digits YY, counter 7 gives "0YY7".
                Dim Jahr As String = pp.Arbeitsdatum.Year.ToString.Substring(2, 2)
                mBillNr = BillType.ToString & Jahr & BillNrInt.ToString
                Dim d As String = pp.ConDB.ExecuteSCString(pp.ConDB.ImplantSQL("SELECT BillNr FROM Bills Where CID={$} and BillNr={$};", mCID, mCID & mBillNr))
                ' A number with no existing bill is taken; the counter then advances past it. With
                ' counter 7 and "0YY7" taken, "0YY8" is used and 9 is stored.
                If d <> mCID & mBillNr Then
                    BillNrInt = BillNrInt + 1
                    Exit Do
                End If
                BillNrInt = BillNrInt + 1

            Loop
            ' The stored counter always points to the value after the one used, as text.
            pp.ConDB.ExecuteNQ(pp.ConDB.ImplantSQL("UPDATE Companys SET " & rField & "={$} WHERE CID={$};", BillNrInt.ToString, mCID))
        End If

    End Sub

    ''' <summary>
    ''' Writes one open-item row per payment method, each with the bill total and that method's
    ''' amount; for a credit note it instead removes the open items of the credited bill.
    ''' </summary>
    Friend Sub OPSchreiben()
        Dim sql As String = ""
        Dim ausgebucht As Boolean
        Dim ZaAr As ClsBillZahlartItem
        Dim adresse As String
        ' Runs only when pp.Version is above zero and the bill is not a credit note.
        If pp.Version > 0 And Not mIsGutschrift Then

            If Not IsNothing(ZahlartItems) Then
                ' A copy replaces its old rows but keeps their Ausgebucht flag, read before the
                ' delete, so settled items stay settled.
                If mKopie Then
                    sql = pp.ConDB.ImplantSQL("SELECT Ausgebucht FROM OPVerwaltung WHERE BillNr={$};", mCID & mBillNr)
                    ausgebucht = pp.ConDB.ExecuteSCBool(sql)
                    sql = pp.ConDB.ImplantSQL("DELETE FROM OPVerwaltung WHERE BillNr={$};", mCID & mBillNr)
                    pp.ConDB.ExecuteNQ(sql)
                Else
                    ausgebucht = False
                End If

                ' The address line is cut to 255 characters before it is stored in the Gast
                ' column.
                adresse = MachAdresszeile()
                If adresse.Length > 255 Then
                    adresse = adresse.Substring(0, 255)
                End If
                ' Each row repeats the same bill total, so the open amount per bill is not the sum
                ' of the rows.
                For Each ZaAr In ZahlartItems
                    sql = "INSERT INTO OPVerwaltung (CID,BillNr,Billdate,ZahlBetrag,ZahlartBetrag, Zahlart," &
                                                "Zahlartgruppe,ZahlartText,Gast,KontoNr,Ausgebucht) " &
                                                "VALUES ({$},{$},{@},{€},{€}, {$},{#},{$},{$},{#},{!});"
                    sql = pp.ConDB.ImplantSQL(sql, mCID, mCID & mBillNr, mBilldate, mZahlbetrag, ZaAr.ZahlWegBetrag, ZaAr.Zahlweg, _
                                              ZaAr.ZahlWegGruppe, ZaAr.ZahlWegText, adresse, mKontoNr, ausgebucht)
                    pp.ConDB.ExecuteNQ(sql)
                Next

            End If
        End If
        ' A credit note clears the open items of the bill it credits, using the stored number as
        ' it stands.
        If mIsGutschrift And mGutschriftBillNr <> "" Then
            sql = pp.ConDB.ImplantSQL("DELETE FROM OPVerwaltung WHERE BillNr={$};", mGutschriftBillNr)
            pp.ConDB.ExecuteNQ(sql)
        End If

    End Sub

    ''' <summary>
    ''' Joins the non-blank address parts, each trimmed and followed by one space, so the result
    ''' ends with a space.
    ''' </summary>
    Private Function MachAdresszeile() As String
        Dim sb As New Text.StringBuilder(100)
        With sb
            If Not Fl.IsLeerStr(Anrede) Then .Append(Anrede.Trim & " ")
            If Not Fl.IsLeerStr(Titel) Then .Append(Titel.Trim & " ")
            If Not Fl.IsLeerStr(Vorname) Then .Append(Vorname.Trim & " ")
            If Not Fl.IsLeerStr(Name1) Then .Append(Name1.Trim & " ")
            If Not Fl.IsLeerStr(Name2) Then .Append(Name2.Trim & " ")
            If Not Fl.IsLeerStr(Strasse) Then
                ' Carriage returns become spaces and line feeds are dropped, so a street of "Main
                ' 1" CR LF "Rear" becomes "Main 1 Rear".
                Dim temp As String = Strasse.Replace(ControlChars.Cr, " "c)
                temp = temp.Replace(vbLf, "")
                .Append(temp.Trim & " ")
            End If
            If Not Fl.IsLeerStr(PLZ) Then .Append(PLZ.Trim & " ")
            If Not Fl.IsLeerStr(Ort) Then .Append(Ort.Trim & " ")
        End With
        Return sb.ToString

    End Function
    ''' <summary>
    ''' Counter part of the bill number; SaveRechnung sets it when a new number is drawn and stores
    ''' it in the BillNrInt column.
    ''' </summary>
    Friend Property BillNrInt() As Integer
        Get
            Return mBillNrInt
        End Get
        Set(ByVal Value As Integer)
            mBillNrInt = Value
        End Set
    End Property

    Friend Property IsGutschrift() As Boolean
        Get
            Return mIsGutschrift
        End Get
        Set(ByVal Value As Boolean)
            mIsGutschrift = Value
        End Set
    End Property

    Friend Property GutschriftBillNr() As String
        Get
            Return mGutschriftBillNr
        End Get
        Set(ByVal Value As String)
            ' The value passes through Fl.TeststringLen with limit 10; the other text setters use
            ' the same helper with their column limits.
            mGutschriftBillNr = Fl.TeststringLen(Value, 10)
        End Set
    End Property

    Friend Property Zusatztext() As String
        Get
            Return mZusatztext
        End Get
        Set(ByVal Value As String)
            mZusatztext = Fl.TeststringLen(Value, 255)
        End Set
    End Property

    Friend Property UmsatzsteuerID() As String
        Get
            Return mUmsatzSteuerID
        End Get
        Set(ByVal Value As String)
            mUmsatzSteuerID = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Friend Property SteuerNr() As String
        Get
            Return mSteuerNr
        End Get
        Set(ByVal Value As String)
            mSteuerNr = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Friend Property RabattBetrag() As Decimal
        Get
            Return mRabattBetrag
        End Get
        Set(ByVal Value As Decimal)
            mRabattBetrag = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this before SaveRechnung switches between rewriting all child rows and rewriting
    ''' only payment methods.
    ''' </summary>
    Friend Property Kopie() As Boolean
        Get
            Return mKopie
        End Get
        Set(ByVal Value As Boolean)
            mKopie = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the first save, since IncrementBillNr reads it to pick the number range.
    ''' </summary>
    Friend Property BillType() As Integer
        Get
            Return mBillType
        End Get
        Set(ByVal Value As Integer)
            mBillType = value
        End Set
    End Property

    Friend Property UserID() As String
        Get
            Return mUserID
        End Get
        Set(ByVal Value As String)
            mUserID = value
        End Set
    End Property

    Friend Property PostenSort() As Boolean
        Get
            Return mPostenSort
        End Get
        Set(ByVal Value As Boolean)
            mPostenSort = value
        End Set
    End Property

    Friend Property NurTotal() As Boolean
        Get
            Return mNurTotal
        End Get
        Set(ByVal Value As Boolean)
            mNurTotal = value
        End Set
    End Property

    Friend Property FussText() As String
        Get
            Return mFussText
        End Get
        Set(ByVal Value As String)
            mFussText = Fl.TeststringLen(Value, 255)
        End Set
    End Property

    Friend Property Zahlungsbedingung() As String
        Get
            Return mZahlungsbedingung
        End Get
        Set(ByVal Value As String)
            mZahlungsbedingung = Fl.TeststringLen(Value, 20)
        End Set
    End Property
    Friend Property ZahlungsbedingungsText() As String
        Get
            Return mZahlungsbedingungsText
        End Get
        Set(ByVal Value As String)
            mZahlungsbedingungsText = Fl.TeststringLen(Value, 100)
        End Set
    End Property
    Friend Property Gutschrift() As Decimal
        Get
            Return mGutschrift
        End Get
        Set(ByVal Value As Decimal)
            mGutschrift = value
        End Set
    End Property

    Friend Property Gutschein() As Decimal
        Get
            Return mGutschein
        End Get
        Set(ByVal Value As Decimal)
            mGutschein = value
        End Set
    End Property

    Friend Property Auslage() As Decimal
        Get
            Return mAuslage
        End Get
        Set(ByVal Value As Decimal)
            mAuslage = value
        End Set
    End Property

    Friend Property GastID() As Integer
        Get
            Return mGastID
        End Get
        Set(ByVal Value As Integer)
            mGastID = value
        End Set
    End Property

    Friend Property GastArt() As Gastarten
        Get
            Return mGastArt
        End Get
        Set(ByVal Value As Gastarten)
            mGastArt = value
        End Set
    End Property

    ''' <summary>
    ''' Also the date key of the per-guest total summaries, so changing it after GetKonto does not
    ''' move entries already built.
    ''' </summary>
    Friend Property BillDate() As Date
        Get
            Return mBilldate
        End Get
        Set(ByVal Value As Date)
            mBilldate = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the number without the company prefix; every database key uses CID followed by this
    ''' value.
    ''' </summary>
    Friend Property BillNr() As String
        Get
            Return mBillNr
        End Get
        Set(ByVal Value As String)
            mBillNr = value
        End Set
    End Property

    Friend Property Brutto() As Decimal
        Get
            Return mBrutto
        End Get
        Set(ByVal Value As Decimal)
            mBrutto = value
        End Set
    End Property

    Friend Property Netto() As Decimal
        Get
            Return mNetto
        End Get
        Set(ByVal Value As Decimal)
            mNetto = value
        End Set
    End Property

    ''' <summary>
    ''' Amount due as computed by GetKonto; OPSchreiben writes it into every open-item row.
    ''' </summary>
    Friend Property Zahlbetrag() As Decimal
        Get
            Return mZahlbetrag
        End Get
        Set(ByVal Value As Decimal)
            mZahlbetrag = value
        End Set
    End Property

    Friend Property MwstBetrag() As Decimal
        Get
            Return mMwstBetrag
        End Get
        Set(ByVal Value As Decimal)
            mMwstBetrag = value
        End Set
    End Property

    Friend Property aConto() As Decimal
        Get
            Return mAConto
        End Get
        Set(ByVal Value As Decimal)
            mAConto = value
        End Set
    End Property


    Friend Property Tip() As Decimal
        Get
            Return mTip
        End Get
        Set(ByVal Value As Decimal)
            mTip = value
        End Set
    End Property


    'Public Teil

End Class
