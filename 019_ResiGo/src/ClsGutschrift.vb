''' <summary>
''' Creates a credit note for an account that has already been billed. It loads the original account
''' and aborts unless that account is billed, calculated, not itself a credit and not yet credited.
''' It then saves a new credit account with the same address and tax data, copies each non-cancelled
''' posting into it with negated prices, saves a bill for it, and cross-links the credit on the
''' original account and in the Bills table. With NeuKonto set, an additional ordinary account also
''' receives unchanged copies of the postings. Storno relies on the fields set during construction
''' to undo all of this.
''' </summary>
Public Class ClsGutschrift
    ''' <summary>
    ''' Number of the original account; when the constructor gets zero, nothing is created, so
    ''' Storno does nothing and the properties return Nothing or zero.
    ''' </summary>
    Dim iKontoNr As Int32 = 0
    ''' <summary>
    ''' Number returned by SaveKonto for the credit account; if it stays zero, CreateGutschrift
    ''' stops before any posting or bill is written.
    ''' </summary>
    Dim mKontoNrNew As Int32 = 0

    Dim Kto As ClsKonto
    Dim KtoNew As ClsKonto
    Dim cBillGut As ClsBill = Nothing
    Dim KtoZusatz As ClsKonto

    ''' <summary>
    ''' When True, CreateNewKonto and TransBuchungen also build the additional account KtoZusatz.
    ''' </summary>
    Dim iNeuKonto As Boolean = False
    Dim mGastID As Int32 = 0

    Friend Sub New(KontoNr As Int32, NeuKonto As Boolean)

        If KontoNr <> 0 Then
            iKontoNr = KontoNr
            iNeuKonto = NeuKonto
            CreateGutschrift()
        End If
    End Sub

    Private Sub CreateGutschrift()

        Kto = New ClsKonto(iKontoNr)

        ' Guard against crediting twice or crediting the wrong account: once a credit exists,
        ' GutschriftNr is non-empty, so a second run leaves everything unchanged; an account
        ' without a bill number or not yet calculated is never credited.
        If Kto.GutschriftNr <> "" Or Kto.IsGutschrift = True Or Kto.BillNr = "" Or Kto.Berechnet = False Then Exit Sub

        ' Set only after the guard passes, so GastID returns 0 when no credit was made.
        mGastID = Kto.GastID

        Call CreateNewKonto()

        If mKontoNrNew = 0 Then Exit Sub

        ' Besides copying the postings, TransBuchungen saves both new accounts and recalculates
        ' the balance, so the bill below is created for an account that already holds the negated
        ' postings.
        Call TransBuchungen()

        cBillGut = New ClsBill(mKontoNrNew)

        With cBillGut
            .IsGutschrift = True
            ' The credit bill refers back to the original bill number with the Cnf.CID prefix, the
            ' same form used as the key in the Bills table below.
            .GutschriftBillNr = Cnf.CID & Kto.BillNr
            .SaveRechnung(False)
        End With

        Kto.GutschriftNr = Cnf.CID & cBillGut.BillNr
        ' Kto.BillNr is rewritten with the prefix here, so the UPDATE below and a later Storno
        ' match the prefixed Bills.BillNr; the guard above stops a second run from prefixing it
        ' again, because GutschriftNr is now set.
        Kto.BillNr = Cnf.CID & Kto.BillNr
        Kto.SaveKonto(False)
        Con.ExecuteNQ(Fl.ImplantSQL("UPDATE Bills SET GutschriftBillNr={$} Where BillNr={$};", Cnf.CID & cBillGut.BillNr, Kto.BillNr))

    End Sub

    ''' <summary>
    ''' Builds the credit account as unbilled, with an empty bill number, marked as credit and
    ''' pointing to the prefixed original bill number, copying name, address and tax fields from the
    ''' original.
    ''' </summary>
    Private Sub CreateNewKonto()

        KtoNew = New ClsKonto

        With KtoNew
            .Berechnet = False
            .BillNr = ""
            .IsGutschrift = True
            .GutschriftNr = Cnf.CID & Kto.BillNr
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

            ' The value returned by SaveKonto is taken as the new account number; zero makes
            ' CreateGutschrift stop.
            mKontoNrNew = .SaveKonto(False)

        End With

        ' The additional account is created only when requested and only if the credit account was
        ' saved; it is an ordinary, unbilled account with the same customer data.
        If iNeuKonto AndAlso mKontoNrNew <> 0 Then

            KtoZusatz = New ClsKonto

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
    ''' For each non-cancelled posting, saves a copy on the credit account under the current user
    ''' with BasisPreis, EPreis and RabattBetrag negated, while Anzahl and RabattProzent stay the
    ''' same; e.g. EPreis 25.00 with Anzahl 2 becomes EPreis -25.00 with Anzahl 2, so the sign comes
    ''' only from the prices.
    ''' </summary>
    Private Sub TransBuchungen()

        Dim BuNeu As ClsBuchung
        Dim BuZusatz As ClsBuchung

        For Each bu As ClsBuchung In Kto.Buchungen

            ' Cancelled postings are left out of both copies.
            If bu.Storniert = True Then Continue For

            BuNeu = New ClsBuchung

            With BuNeu
                .KontoNr = mKontoNrNew
                .UserID = Cnf.Users_ID
                .AbweichenderPreis = bu.AbweichenderPreis
                .Anzahl = bu.Anzahl
                .Artikel = bu.Artikel
                .BasisPreis = bu.BasisPreis * -1
                .EPreis = bu.EPreis * -1
                .RabattBetrag = bu.RabattBetrag * -1
                .BelegDatum = bu.BelegDatum
                .BelegNr = bu.BelegNr
                .Bezeichnung = bu.Bezeichnung
                .BuchArt = bu.BuchArt
                .Buchdatum = bu.Buchdatum
                .EventText = bu.EventText
                .FixPreis = bu.FixPreis
                .GastID = bu.GastID
                .Hauptgruppe = bu.Hauptgruppe
                .HauptgruppenArt = bu.HauptgruppenArt
                .MwStKey = bu.MwStKey
                .MwStKeyZusatz = bu.MwStKeyZusatz
                .Pauschale = bu.Pauschale
                .Preisliste = bu.Preisliste
                .RabattProzent = bu.RabattProzent
                .Verlaengerung = bu.Verlaengerung
                .ZahlartAconto = bu.ZahlartAconto
                .Zimmer = bu.Zimmer
                .Zusatztext = bu.Zusatztext
                .SaveBuchung()
            End With

            ' Adding to the in-memory list means the SaveKonto calls after the loop run with the
            ' new postings attached.
            KtoNew.Buchungen.Add(BuNeu)

            ' KtoZusatz exists here, because CreateNewKonto builds it whenever iNeuKonto is set
            ' and mKontoNrNew is non-zero, which CreateGutschrift has already checked; this copy
            ' keeps the original UserID and unchanged prices.
            If iNeuKonto Then

                BuZusatz = New ClsBuchung

                With BuZusatz
                    .KontoNr = KtoZusatz.KontoNr
                    .UserID = bu.UserID
                    .AbweichenderPreis = bu.AbweichenderPreis
                    .Anzahl = bu.Anzahl
                    .Artikel = bu.Artikel
                    .BasisPreis = bu.BasisPreis
                    .EPreis = bu.EPreis
                    .RabattBetrag = bu.RabattBetrag
                    .BelegDatum = bu.BelegDatum
                    .BelegNr = bu.BelegNr
                    .Bezeichnung = bu.Bezeichnung
                    .BuchArt = bu.BuchArt
                    .Buchdatum = bu.Buchdatum
                    .EventText = bu.EventText
                    .FixPreis = bu.FixPreis
                    .GastID = bu.GastID
                    .Hauptgruppe = bu.Hauptgruppe
                    .HauptgruppenArt = bu.HauptgruppenArt
                    .MwStKey = bu.MwStKey
                    .MwStKeyZusatz = bu.MwStKeyZusatz
                    .Pauschale = bu.Pauschale
                    .Preisliste = bu.Preisliste
                    .RabattProzent = bu.RabattProzent
                    .Verlaengerung = bu.Verlaengerung
                    .ZahlartAconto = bu.ZahlartAconto
                    .Zimmer = bu.Zimmer
                    .Zusatztext = bu.Zusatztext
                    .SaveBuchung()
                End With

                KtoZusatz.Buchungen.Add(BuZusatz)
            End If
        Next

        If KtoNew IsNot Nothing Then KtoNew.SaveKonto(False)
        If KtoZusatz IsNot Nothing Then KtoZusatz.SaveKonto(False)

        ' Only the credit account's balance is recalculated here.
        Blog.Buchung.SaldoEintragenTotal(KtoNew.GastID, KtoNew.KontoNr)
    End Sub

    ''' <summary>
    ''' Undoes a credit inside one transaction: records the credit bill's number and type in
    ''' BillRettNum, deletes the bill and the created account or accounts, clears the link on the
    ''' original bill and account, and recalculates the original balance. Nothing happens unless
    ''' construction got as far as creating the credit bill.
    ''' </summary>
    Friend Sub Storno()
        If KtoNew IsNot Nothing AndAlso IsNothing(cBillGut) = False AndAlso IsNothing(Kto) = False Then

            Dim sql As String
            Con.TransactionStart()

            Dim x As String, y As Int32

            x = cBillGut.BillNr
            y = cBillGut.BillType
            ' The number is stored here without the CID prefix, while the Bills row below is
            ' deleted by its prefixed number, matching how CreateGutschrift wrote them.
            sql = Fl.ImplantSQL("INSERT INTO BillRettNum (RechnungsNr, BillType, CID) VALUES ({$},{#},{$});", x, y, Cnf.CID)
            Con.ExecuteNQ(sql)

            sql = Fl.ImplantSQL("DELETE FROM Bills WHERE BillNr={$};", Cnf.CID & x)
            Con.ExecuteNQ(sql)

            sql = "DELETE FROM Konten WHERE KontoID=" & KtoNew.KontoNr.ToString & ";"
            Con.ExecuteNQ(sql)

            If KtoZusatz IsNot Nothing Then
                sql = "DELETE FROM Konten WHERE KontoID=" & KtoZusatz.KontoNr.ToString & ";"
                Con.ExecuteNQ(sql)
            End If

            ' Kto.BillNr already carries the prefix from CreateGutschrift, so this clears the link
            ' on the original bill row.
            Con.ExecuteNQ(Fl.ImplantSQL("UPDATE Bills SET GutschriftBillNr={$} Where BillNr={$};", "", Kto.BillNr))

            Kto.GutschriftNr = ""
            Kto.SaveKonto(False)

            Blog.Buchung.SaldoEintragenTotal(Kto.GastID, Kto.KontoNr)

            Con.TransactionEnde()
        End If
    End Sub


    ''' <summary>
    ''' Nothing until a credit bill has been created.
    ''' </summary>
    Friend ReadOnly Property NewBill() As ClsBill
        Get
            Return cBillGut
        End Get
    End Property

    Friend ReadOnly Property KontoNrNew() As Int32
        Get
            Return mKontoNrNew
        End Get
    End Property

    Friend ReadOnly Property GastID As Int32
        Get
            Return mGastID
        End Get
    End Property

End Class
