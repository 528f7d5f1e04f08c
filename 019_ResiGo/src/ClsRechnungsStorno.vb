''' <summary>
''' Builds a reversing counter-booking for a billed account. Everything runs from the constructor.
''' CreateGutschrift loads the account and checks that it qualifies. CreateNewKonto then copies the
''' guest data into a new account flagged IsGutschrift and, on request, into an extra open account;
''' this must come first because TransBillsDaten and TransBuchungen write to mKontoNrNew, KtoNew and
''' KtoZusatz. The bill and the postings are then copied with their amounts negated. Both accounts
''' are marked billed with numbers pointing at each other, and TSE signatures are written when the
''' company uses SignaturDE. NewBill and GastID expose the outcome.
''' </summary>
Public Class ClsRechnungsStorno
    Private iKontoNr As Integer = 0
    Private mKontoNrNew As Integer = 0
    Private Kto As ClsKonto
    Private KtoNew As ClsKonto
    Private cBillGut As ClsBill = Nothing
    Private KtoZusatz As ClsKonto
    Private iNeuKonto As Boolean = False
    Private mGastID As Integer = 0
    Private mGutBillNr As String = ""

    Friend Sub New(ByVal KontoNr As Integer, ByVal NeuKonto As Boolean)
        ' A zero account number leaves every field at its default, so NewBill returns Nothing and
        ' GastID returns 0.
        If KontoNr = 0 Then Exit Sub
        iKontoNr = KontoNr
        iNeuKonto = NeuKonto
        CreateGutschrift()
    End Sub
    Private Sub CreateGutschrift()
        Kto = New ClsKonto(iKontoNr)
        ' Proceeds only for an account that is billed, has a bill number, is not itself flagged
        ' IsGutschrift and has no GutschriftNr yet, so the same account cannot be reversed twice.
        If Not (Kto.GutschriftNr <> "" Or Kto.IsGutschrift Or Kto.BillNr = "" Or Not Kto.Berechnet) Then
            mGastID = Kto.GastID
            CreateNewKonto()
            ' A zero number from SaveKonto(True) in CreateNewKonto stops everything else, although
            ' the accounts are already saved.
            If mKontoNrNew <> 0 Then
                ' Loads the original bill; TransBillsDaten then turns this object into the new
                ' negated bill.
                cBillGut = New ClsBill(Kto.BillNr)
                TransBillsDaten()
                TransBuchungen()
                ' GutschriftNr points back to the original bill. BillNr is read after
                ' TransBillsDaten has saved the copy. With CID "A" and original bill "123",
                ' GutschriftNr becomes "A123".
                KtoNew.GutschriftNr = cnf.CID & Kto.BillNr
                KtoNew.BillNr = cnf.CID & cBillGut.BillNr
                KtoNew.Berechnet = True
                KtoNew.BillDate = cnf.Arbeitsdatum
                KtoNew.SaveKonto(False)
                ' TSEBase is built for KtoNew whatever eTSE is, but it is only used inside the
                ' SignaturDE branches.
                Dim eTSE As ClsFuncLib.eSignaturUnit = fl.TSE_GetSignaturUnitCompany
                Dim TSEBase As clsTSE_SignaturDE = New clsTSE_SignaturDE(KtoNew)
                If eTSE = ClsFuncLib.eSignaturUnit.SignaturDE Then
                    ' The connection opened here stays open across both WriteTSE calls and is
                    ' closed only in the second SignaturDE block.
                    fl.TSE_ConnectionStart()
                    ' Sends the new postings, which TransBuchungen marked NotSend, for each
                    ' account that received them.
                    If Not IsNothing(KtoNew) Then
                        Dim tseDE_KtoNeu As clsTSE_SignaturDE = New clsTSE_SignaturDE(KtoNew)
                        tseDE_KtoNeu.CheckSendTSEData(KtoNew)
                    End If
                    If Not IsNothing(KtoZusatz) Then
                        Dim tseDE_KtoZusatz As clsTSE_SignaturDE = New clsTSE_SignaturDE(KtoZusatz)
                        tseDE_KtoZusatz.CheckSendTSEData(KtoZusatz)
                    End If

                    ' Only on success are the returned finish, signature and counter copied into
                    ' KontoSignatur and persisted. The UPDATE touches only rows whose FINISH is
                    ' still false and sets FINISH to true.
                    If TSEBase.WriteTSE(eTabelle.ProcessUndBuchungen, iWorkstationID, clsTSE_SignaturDE.eTseTransaction.FinishWait, clsTSE_SignaturDE.eTSEProcessDataType.Bestellung, clsTSE_SignaturDE.eTseDBType.ProcessFinish, True, True) Then
                        KtoNew.KontoSignatur.TSEFINISH = TSEBase.TSEFinish
                        KtoNew.KontoSignatur.TSESIGNATUR = TSEBase.TSESigantur
                        KtoNew.KontoSignatur.TSETransactionCounter = TSEBase.TSECounter

                        ' An existing caption is kept; the returned one only fills an empty
                        ' caption.
                        If KtoNew.KontoSignatur.TSECaption = "" And TSEBase.TSECaption <> "" Then KtoNew.KontoSignatur.TSECaption = TSEBase.TSECaption

                        Dim cmdTrans As String = "UPDATE KontenSignatur SET TSESerialNumber={$},TSESignatur={$}, TSEFINISH={$}, TSESignaturCounter={$},TSECaption={$},FINISH={!} WHERE KontoID={#} AND FINISH={!};"
                        cmdTrans = fl.ImplantSQL(cmdTrans, KtoNew.KontoSignatur.TSESerialNumber, KtoNew.KontoSignatur.TSESIGNATUR, KtoNew.KontoSignatur.TSEFINISH, KtoNew.KontoSignatur.TSETransactionCounter, KtoNew.KontoSignatur.TSECaption, True, KtoNew.KontoNr, False)
                        con.ExecuteNQ(cmdTrans)
                    End If
                End If
                ' The original account now refers to the new bill, and its own number gets the CID
                ' prefix. With CID "A", "123" becomes "A123".
                Kto.GutschriftNr = cnf.CID & cBillGut.BillNr
                Kto.BillNr = cnf.CID & Kto.BillNr
                Kto.Berechnet = True
                Kto.SaveKonto(False)
                ' Repeats the signing for the original account with a fresh TSEBase bound to Kto.
                If eTSE = ClsFuncLib.eSignaturUnit.SignaturDE Then
                    TSEBase = New clsTSE_SignaturDE(Kto)
                    If TSEBase.WriteTSE(eTabelle.ProcessUndBuchungen, iWorkstationID, clsTSE_SignaturDE.eTseTransaction.FinishWait, clsTSE_SignaturDE.eTSEProcessDataType.Bestellung, clsTSE_SignaturDE.eTseDBType.ProcessFinish, True, True) Then
                        Kto.KontoSignatur.TSEFINISH = TSEBase.TSEFinish
                        Kto.KontoSignatur.TSESIGNATUR = TSEBase.TSESigantur
                        Kto.KontoSignatur.TSETransactionCounter = TSEBase.TSECounter
                        If Kto.KontoSignatur.TSECaption = "" And TSEBase.TSECaption <> "" Then Kto.KontoSignatur.TSECaption = TSEBase.TSECaption
                        Dim cmdTrans As String = "UPDATE KontenSignatur SET TSESerialNumber={$},TSESignatur={$}, TSEFINISH={$}, TSESignaturCounter={$},TSECaption={$},FINISH={!} WHERE KontoID={#} AND FINISH={!};"
                        cmdTrans = fl.ImplantSQL(cmdTrans, Kto.KontoSignatur.TSESerialNumber, Kto.KontoSignatur.TSESIGNATUR, Kto.KontoSignatur.TSEFINISH, Kto.KontoSignatur.TSETransactionCounter, Kto.KontoSignatur.TSECaption, True, Kto.KontoNr, False)
                        con.ExecuteNQ(cmdTrans)
                    End If
                    fl.TSE_ConnectionEnd()
                End If
                ' Kto.BillNr already carries the prefix here, so the WHERE clause matches the
                ' prefixed value, for example "A123".
                Dim cmd As String = fl.ImplantSQL("UPDATE Bills SET GutschriftBillNr={$} Where BillNr={$};", cnf.CID & mGutBillNr, Kto.BillNr)
                con.ExecuteNQ(cmd)
                ' Reloads the bill by the new account number, so NewBill returns the bill as
                ' stored for the credit account.
                cBillGut = New ClsBill(mKontoNrNew)
                cBillGut.Kopie = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Negates every amount on the loaded bill and its item collections. Quantities stay unchanged,
    ''' so an item at 12.50 becomes -12.50.
    ''' </summary>
    Private Sub TransBillsDaten()
        With cBillGut
            ' BillNr is cleared before SaveRechnung and read back into mGutBillNr right after the
            ' save.
            .BillNr = "" : .IsGutschrift = True : .GutschriftBillNr = cnf.CID & Kto.BillNr : .BillDate = cnf.Arbeitsdatum
            .Brutto *= -1 : .Netto *= -1 : .Zahlbetrag *= -1 : .MwstBetrag *= -1 : .aConto *= -1 : .Auslage *= -1 : .Tip *= -1 : .Gutschein *= -1
            .KontoNr = mKontoNrNew
            .Kopie = False
            For Each bi As ClsBillItem In .BillItems
                bi.BasisPreis *= -1 : bi.EPreis *= -1 : bi.RabattBetrag *= -1
            Next
            For Each bv As clsBillVat In .BillVats
                bv.BrtuttoBetrag *= -1 : bv.MwstBetrag *= -1 : bv.NettoBetrag *= -1
            Next
            For Each bz As ClsBillZahlartItem In .ZahlartItems
                bz.ZahlWegBetrag *= -1
            Next
            For Each ti As ClsTipItem In .TipItems
                ti.EPreis *= -1
            Next
            For Each ai As ClsAuslageItem In .AuslageItems
                ai.EPreis *= -1
            Next
            For Each a As ClsAKontoItem In .AKontoItems
                a.EPreis *= -1
            Next
            ' Saved only after all sign changes, so the stored bill holds negated totals and items
            ' together.
            .SaveRechnung(False, False)
            mGutBillNr = .BillNr
        End With
    End Sub
    ''' <summary>
    ''' Copies the guest and address data from Kto. The credit account starts unbilled and its new
    ''' number comes from SaveKonto(True).
    ''' </summary>
    Private Sub CreateNewKonto()
        KtoNew = New ClsKonto
        With KtoNew
            .Berechnet = False : .BillNr = "" : .IsGutschrift = True : .GutschriftNr = cnf.CID & Kto.BillNr : .GastID = Kto.GastID : .KontenTyp = Kto.KontenTyp : .BillType = Kto.BillType : .Anrede = Kto.Anrede : .Titel = Kto.Titel : .Vorname = Kto.Vorname : .Name1 = Kto.Name1 : .Name2 = Kto.Name2 : .Strasse = Kto.Strasse : .Nation = Kto.Nation
            .Land = Kto.Land : .PLZ = Kto.PLZ : .Ort = Kto.Ort : .NationKurz = Kto.NationKurz : .LandKurz = Kto.LandKurz : .Briefanrede = Kto.Briefanrede : .UmsatzsteuerID = Kto.UmsatzsteuerID : .SteuerNr = Kto.SteuerNr
            mKontoNrNew = .SaveKonto(True)
        End With

        ' The optional extra account is not flagged IsGutschrift and gets no GutschriftNr. It
        ' receives unnegated copies of the postings in TransBuchungen.
        If iNeuKonto Then
            KtoZusatz = New ClsKonto
            With KtoZusatz
                .Berechnet = False : .BillNr = "" : .IsGutschrift = False : .GastID = Kto.GastID : .KontenTyp = Kto.KontenTyp : .BillType = Kto.BillType : .Anrede = Kto.Anrede : .Titel = Kto.Titel : .Vorname = Kto.Vorname : .Name1 = Kto.Name1 : .Name2 = Kto.Name2 : .Strasse = Kto.Strasse : .Nation = Kto.Nation
                .Land = Kto.Land : .PLZ = Kto.PLZ : .Ort = Kto.Ort : .NationKurz = Kto.NationKurz : .LandKurz = Kto.LandKurz : .Briefanrede = Kto.Briefanrede : .UmsatzsteuerID = Kto.UmsatzsteuerID : .SteuerNr = Kto.SteuerNr
                .SaveKonto(True)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Copies every posting of Kto that is not cancelled. The credit account gets the negated
    ''' prices under the current user; the extra account gets the original prices and user. With
    ''' Anzahl 2 and EPreis 12.50, the credit posting keeps 2 × -12.50.
    ''' </summary>
    Private Sub TransBuchungen()
        For Each b As ClsBuchung In Kto.Buchungen
            If Not b.Storniert Then
                Dim bN As ClsBuchung = New ClsBuchung
                With bN
                    .KontoNr = mKontoNrNew : .UserID = cnf.Users_ID : .AbweichenderPreis = b.AbweichenderPreis : .Anzahl = b.Anzahl
                    .Artikel = b.Artikel : .BasisPreis = b.BasisPreis * -1 : .EPreis = b.EPreis * -1 : .RabattBetrag = b.RabattBetrag * -1 : .BelegDatum = b.BelegDatum
                    .BelegNr = b.BelegNr : .Bezeichnung = b.Bezeichnung : .BuchArt = b.BuchArt : .Buchdatum = b.Buchdatum : .EventText = b.EventText : .FixPreis = b.FixPreis
                    .GastID = b.GastID : .Hauptgruppe = b.Hauptgruppe : .HauptgruppenArt = b.HauptgruppenArt : .MwStKey = b.MwStKey : .MwStKeyZusatz = b.MwStKeyZusatz : .Pauschale = b.Pauschale : .Preisliste = b.Preisliste
                    .RabattProzent = b.RabattProzent : .Verlaengerung = b.Verlaengerung : .ZahlartAconto = b.ZahlartAconto : .Zimmer = b.Zimmer : .Zusatztext = b.Zusatztext
                    ' NotSend leaves the posting pending for the CheckSendTSEData calls in
                    ' CreateGutschrift.
                    .TSESendState = eTSESend.NotSend
                    .SaveBuchung()
                    KtoNew.Buchungen.Add(bN)
                    If iNeuKonto = True Then
                        Dim bNeu As ClsBuchung = New ClsBuchung
                        With bNeu
                            .KontoNr = KtoZusatz.KontoNr : .UserID = b.UserID : .AbweichenderPreis = b.AbweichenderPreis : .Anzahl = b.Anzahl
                            .Artikel = b.Artikel : .BasisPreis = b.BasisPreis : .EPreis = b.EPreis : .RabattBetrag = b.RabattBetrag : .BelegDatum = b.BelegDatum
                            .BelegNr = b.BelegNr : .Bezeichnung = b.Bezeichnung : .BuchArt = b.BuchArt : .Buchdatum = b.Buchdatum : .EventText = b.EventText : .FixPreis = b.FixPreis
                            .GastID = b.GastID : .Hauptgruppe = b.Hauptgruppe : .HauptgruppenArt = b.HauptgruppenArt : .MwStKey = b.MwStKey : .MwStKeyZusatz = b.MwStKeyZusatz : .Pauschale = b.Pauschale : .Preisliste = b.Preisliste
                            .RabattProzent = b.RabattProzent : .Verlaengerung = b.Verlaengerung : .ZahlartAconto = b.ZahlartAconto : .Zimmer = b.Zimmer : .Zusatztext = b.Zusatztext
                            .TSESendState = eTSESend.NotSend
                            .SaveBuchung()
                            KtoZusatz.Buchungen.Add(bNeu)
                        End With
                    End If
                End With
            End If
        Next
        ' Accounts are saved again after the loop so that the added postings are persisted with
        ' them.
        If Not KtoNew Is Nothing Then KtoNew.SaveKonto(False)
        If Not KtoZusatz Is Nothing Then KtoZusatz.SaveKonto(False)
        ' Books the balance for the credit account's guest and number.
        blog.Buchung.SaldoEintragenTotal(KtoNew.GastID, KtoNew.KontoNr)
    End Sub
    ''' <summary>
    ''' Nothing when the constructor returned early or the account did not qualify.
    ''' </summary>
    Friend ReadOnly Property NewBill() As ClsBill
        Get
            Return cBillGut
        End Get
    End Property
    ''' <summary>
    ''' Set only after the account passed the checks in CreateGutschrift; otherwise 0.
    ''' </summary>
    Friend ReadOnly Property GastID() As Integer
        Get
            Return mGastID
        End Get
    End Property
End Class
