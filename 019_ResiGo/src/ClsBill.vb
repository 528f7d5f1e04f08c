''' <summary>
''' Builds an invoice from an account's bookings, totals it per VAT slot, writes it to the database,
''' signs it under the Austrian chain or the German TSE scheme, and fills print layouts. GetKonto
''' walks the bookings into the item lists and the six VAT slots. It feeds article bookings through
''' GruppenEinsammeln into group, guest and date sums, and may run a second pass with stored rates
''' when reloading a numbered bill. SaveRechnung settles the number, writes the header, payments,
''' VAT rows and items between Con.TransactionStart and Con.TransactionEnde, then calls the signing
''' units. Printing goes through FuelleVariablen, which clones template zones per row and swaps
''' bracketed tokens using the shared lists and the BillSummenVariablen and BillTargetGast cursors.
''' Every database key is mCID &amp; mBillNr, while mBillNr itself never carries the CID.
''' </summary>
Friend Class ClsBill
	Inherits ClsAdresse
	''' <summary>
	''' Running totals of one VAT slot while bookings are summed; Prozent, Bezeichnung and Zusatz
	''' are copied from Cnf.Mwst on every pass of GetKonto, and the three sums restart at zero each
	''' time.
	''' </summary>
	Private Structure MwstSum
		Dim Prozent As Single
		Dim SummeBrutto As Decimal
		Dim SummeNetto As Decimal
		Dim SummeMwst As Decimal
		Dim Zusatz As Boolean
		Dim Bezeichnung As String
	End Structure
	''' <summary>
	''' Six slots, indexes 0 to 5, matching Cnf.Mwst; booking MwStKey and MwStKeyZusatz values index
	''' straight into it, and each slot with a nonzero sum becomes one BillVats row whose MwstKey is
	''' the slot index.
	''' </summary>
	Private Mwst(5) As MwstSum
	'BillItem Liste Laden 
	Friend BillItems As New ClsBillItems
	'Tips Liste laden
	Friend TipItems As New ClsTipItems
	'AKonten Liste Laden
	Friend AKontoItems As New ClsAKontoItems
	'Auslagen laden
	Friend AuslageItems As New ClsAuslageItems
	'Gutscheine laden
	Friend GutscheinItems As New ClsGutscheinItems
	'Zahlbetrag Profile Laden 
	Friend BillVats As New ClsBillVats
	'Zahlarten laden 
	Friend ZahlartItems As New ClsBillZahlartItems
	''' <summary>
	''' One entry per guest, filled by GruppenEinsammeln; FuelleVariablen prints one guest block per
	''' entry, in this order.
	''' </summary>
	Friend GuestItems As New ClsBillGuests
	''' <summary>
	''' Per main-group item lists with summed GPreis and Anzahl, filled by GruppenEinsammeln.
	''' </summary>
	Friend HauptgruppenItems As New ClsBillHauptgruppen

	''' <summary>
	''' Bill-wide sums per booking date, filled by GruppenUndPostenNachDatum and replaced on a
	''' recalculation pass of GetKonto.
	''' </summary>
	Friend DatumSummen As New ClsBillDatumSummen
	Friend TotalSummen As New ClsBillTotalSummen

	''' <summary>
	''' Print cursor: FuelleVariablen points it at one group or post sum before each BillPosten zone
	''' is filled, and InterpretiereVariablePosten reads only from it.
	''' </summary>
	Friend BillSummenVariablen As ClsBillSumme '0 Dummy Varible für Datumsumme bzw. Total Summe
	''' <summary>
	''' Print cursor for the guest block being filled; InterpretiereVariableTargetGast reads it, so
	''' it must be set before any TargetGastBill zone is resolved.
	''' </summary>
	Friend BillTargetGast As ClsBillGast '0 Dummy Varible für Datumsumme bzw. Total Summe
	''' <summary>
	''' Bill number without the CID: type digit, two year digits, then counter or preview suffix,
	''' e.g. 12442; stored keys and child rows use mCID &amp; mBillNr.
	''' </summary>
	Private mBillNr As String = ""
	Private mBilldate As Date = Now
	Private mCID As String = Cnf.CID
	Private mUserID As String = ""

	Private mGastID As Integer = 0
	Private mGastArt As Gastarten = Gastarten.Gast
	Private mBrutto As Decimal = 0
	Private mNetto As Decimal = 0
	''' <summary>
	''' Amount to pay: bill total plus down payments, vouchers, expenses and tips, worked out at the
	''' end of each GetKonto pass.
	''' </summary>
	Private mZahlbetrag As Decimal = 0
	Private mMwstBetrag As Decimal = 0
	Private mRabattBetrag As Decimal = 0
	Private mAConto As Decimal = 0
	Private mTip As Decimal = 0
	Private mAuslage As Decimal = 0
	Private mGutschein As Decimal = 0
	Private mKontoNr As Integer
	Private mZahlungsbedingung As String = ""
	Private mZahlungsbedingungsText As String = ""
	Private mSteuerNr As String = ""
	Private mUmsatzSteuerID As String = ""
	Private mFussText As String = ""
	''' <summary>
	''' Account the bill is built from; GetKonto creates it, and SaveRechnung writes the address,
	''' bill number and date back to it.
	''' </summary>
	Private Kto As ClsKonto
	''' <summary>
	''' 0 picks the Companys.RechnungsNr counter and the company-bill cash book texts, any other
	''' value the RechnungsNr1 counter; the value also becomes the first character of the bill
	''' number.
	''' </summary>
	Private mBillType As Integer = 0
	''' <summary>
	''' When set, printed rows come from group sums instead of post sums.
	''' </summary>
	Private mPostenSort As Boolean
	''' <summary>
	''' When set, each guest prints its single per-bill total entry instead of its per-date entries.
	''' </summary>
	Private mNurTotal As Boolean

	Private mZusatztext As String
	Private mIsGutschrift As Boolean = False
	Private mGutschriftBillNr As String = ""
	''' <summary>
	''' Counter part of the bill number, or a negative value for a preview; KillVorschau and the
	''' [BD010] and [BD015] tokens test for negative values.
	''' </summary>
	Private mBillNrInt As Integer = 0
	Private Ca As New ClsCompanyAdress
	''' <summary>
	''' True when the loaded account already carries a bill number; SaveRechnung then keeps the
	''' stored payment, VAT and item rows and skips signing for it.
	''' </summary>
	Private mKopie As Boolean = False
	Private mPaypalID As String = ""
	Private mVorschauText As String = ""
	''' <summary>
	''' Chooses the cumulative-signature path in SaveRechnung; set by TesteSummenspeicher in every
	''' constructor.
	''' </summary>
	Private IsSummenSpeicher As Boolean = False
	Private mQRCodeDateiName As String = ""
	''' <summary>
	''' Receipt chain for the cumulative signature; recreated on each signing so the last signature
	''' and total are read fresh.
	''' </summary>
	Private BarSummenListe As clsBarSumme

	Private mHashCode As String = ""
	Private mSigBezeichnung As String = ""
	Private mQRCodeText As String = ""
	''' <summary>
	''' Marks a zero-value receipt; together with the start, collective or annual designation it
	''' changes signing, and it gates the [BD064] token.
	''' </summary>
	Private mNullBeleg As Boolean = False

	Private mFiskalCaption As String = ""
	''' <summary>
	''' Status returned by the signature unit or reloaded from Bills; 2 makes [BD063] append the
	''' system-failure line.
	''' </summary>
	Private mFiskalStatus As Integer = 0
	Private mSignature As String = ""
	''' <summary>
	''' Set when a zero-value start, collective or annual receipt got a nonzero signing status;
	''' exposed read-only as SignaturAusfall.
	''' </summary>
	Private mSignatureAusfall As Boolean = False
	''' <summary>
	''' When true, SaveRechnung shows no signature-unit messages.
	''' </summary>
	Private mSilentMessage As Boolean = False
	''' <summary>
	''' Handed to clsAT_Signatur on every cumulative signing.
	''' </summary>
	Private mSignaturZerstoeren As Boolean = True
	Private mCashboxid As String = ""
	''' <summary>
	''' Cumulative total the receipt chain reports after this bill was added, stored in the BSTotal
	''' column.
	''' </summary>
	Private mBSTotal As Decimal = 0
	Private mTSETransactionID As String = ""
	Private mTSETransactionCounter As Integer = 0
	Private mTSECaption As String = ""
	Private mTSEStatus As Integer = 0
	Private mTSESerialNumber As String = ""
	Private mTSEBegin As String = ""
	Private mTSEFinish As String = ""
	Private mTSESignatur As String = ""
	Private mTSEPublicKey As String
	Private mTSESigAlgorithm As String
	Private mTSEDateFormat As String
	''' <summary>
	''' Overwritten from iWorkstationID on every save; Get_QRCodeSignaturDE derives the client ID
	''' from it.
	''' </summary>
	Private mWorkstationID As String = ""
	''' <summary>
	''' Final transaction data of the bill's own TSE transaction, as against the account-level mTSE
	''' fields above; filled by the German signing path and by LoadTSEInformationBills.
	''' </summary>
	Private mTSEFinalBEGIN As String
	Private mTSEFinalEND As String
	Private mTSEFinalTRANSID As String
	Private mTSEFinalSignaturCounter As Integer
	Private mTSEFinalCaption As String
	Private mTSEFinalSignatur As String
	''' <summary>
	''' Empty bill without account; only the signature mode is determined.
	''' </summary>
	Friend Sub New()
		TesteSummenspeicher()
	End Sub

	''' <summary>
	''' A positive account number loads its bookings and totals; zero or negative leaves an empty
	''' bill with no account object.
	''' </summary>
	Friend Sub New(KontoNr As Integer)
		If KontoNr > 0 Then
			GetKonto(KontoNr)
		End If
		TesteSummenspeicher()
	End Sub

	''' <summary>
	''' An empty number, or one no account carries, leaves the instance empty; otherwise the bill is
	''' loaded through its account.
	''' </summary>
	Friend Sub New(BillNr As String)
		TesteSummenspeicher()
		If Not Fl.IsLeerStr(BillNr) Then
			GetBill(BillNr)
		End If
	End Sub

	''' <summary>
	''' Deletes this instance's preview row. Only negative BillNrInt values, as made from
	''' ErzeugeZufallsBillNr, lead to a delete; zero or positive values leave Bills untouched.
	''' </summary>
	Friend Sub KillVorschau()
		Dim SQL As String
		If Me.mBillNrInt < 0 Then
			SQL = "DELETE FROM Bills WHERE BillNrInt=" & Me.mBillNrInt.ToString & ";"
			Con.ExecuteNQ(SQL)
		End If
	End Sub

	Private Sub TesteSummenspeicher()
		Dim CashboxID As String = Fl.GetCashboxID()
		' And binds tighter than Or, so the whole condition takes the value of
		' Fl.SignatureVerwendet: true when it returns true, false otherwise.
		If (Cnf.NationKurzzeichen = "AT" Or Cnf.CompanyNationKurz = "AT") And Fl.SignatureVerwendet() Or Fl.SignatureVerwendet() Then
			IsSummenSpeicher = True
		Else
			IsSummenSpeicher = False
		End If
	End Sub

	''' <summary>
	''' Saves the bill. Order matters: the number is settled first because every child row is keyed
	''' by mCID &amp; mBillNr, the header goes before payments, VAT rows and items, and signing
	''' follows once all of these exist. Vorschau uses a random negative number and skips signing,
	''' cash book entries and the account save.
	''' </summary>
	Friend Sub SaveRechnung(Vorschau As Boolean, Optional NoPrint As Boolean = False)
		Dim ISBill As Boolean
		Dim SQL As String
		Dim SumSpeicherLiefernErfolgreich As Boolean
		Dim BillNrTest As String
		Dim ZP As ClsBillZahlartItem
		' Everything up to Con.TransactionEnde runs between these two calls.
		Con.TransactionStart()
		'Testen ob Billnummer schon vorhanden wenn ja muss diese Neu bestimmt werden 
		If Not Fl.IsLeerStr(Me.mBillNr) Then
			' The lookup uses the CID-prefixed key; a hit means the bill row exists and is
			' updated, a miss clears the number so a new one is assigned below.
			SQL = Fl.ImplantSQL("SELECT BillNr FROM Bills Where CID={$} and BillNr={$};", mCID, mCID & mBillNr)
			BillNrTest = Con.ExecuteSCString(SQL)
			If BillNrTest Is Nothing = False Then
				If BillNrTest.Length > 2 Then
					' Drops the first two characters, the CID as this code stores it, so mBillNr
					' keeps its unprefixed form; a stored key of two characters or fewer gives an
					' empty number and a new bill.
					Me.mBillNr = BillNrTest.Substring(2) 'Länder Code abschneiden
				Else
					Me.mBillNr = ""
				End If
			Else
				Me.mBillNr = "" 'soll die Billnummer neu bestimmen
			End If
		End If
		' Quantity, text, total price and VAT rate of every item go into cFiskalBelgienCol; its
		' CreateHash result is written to the HashCode column by both the update and the insert.
		Dim CFbe As New cFiskalBelgienCol
		Dim fbe As cFiskalBelgien
		Dim hashItem As ClsBillItem
		For Each hashItem In Me.BillItems
			fbe = New cFiskalBelgien
			fbe.Anzahl = hashItem.Anzahl
			fbe.Bezeichnung = hashItem.Bezeichnung
			fbe.Betrag = hashItem.GPreis
			fbe.MwSt = hashItem.MwStProzent.ToString
			CFbe.Add(fbe)
		Next
		CFbe.CreateHash()
		Me.mHashCode = CFbe.Hashcode
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		''' Arbeitsstations ID
		Me.mWorkstationID = iWorkstationID
		' A number here means the row exists: its header is overwritten and ISBill makes the later
		' step delete the old child rows first.
		If Not Fl.IsLeerStr(Me.mBillNr) Then
			'Speichert Bill Wenn schon vorhanden
			ISBill = True
			SQL = "UPDATE Bills SET BillDate={@}, CID={$}, GastID={$}, GastArt={#}, KontoNr={#}, Anrede={$}, Titel={$}, Vorname={$}, Name1={$}, Name2={$}, StrasseNr={$}, Plz={$}, Ort={$},Land={$}, Brutto={€}, Netto={€}, Zahlbetrag={€}, aConto={€}, Tip={€}, Auslage={€},  Gutschein={€}, Zahlungsbedingung={$},ZahlungsbedingungsText={$}, FussText={$},BillType={#},SteuerNr={$},UmsatzsteuerID={$}, Zusatztext={$},GutschriftBillNr={$},IsGutschrift={!},BillNrInt={#},PaypalID={$},QRCodeDateiName={$},HashCode={$},Nullbeleg={!},Workstations_ID={$} WHERE BillNr={$};"
			SQL = Fl.ImplantSQL(SQL, mBilldate, mCID, mGastID, mGastArt, mKontoNr, Anrede, Titel, Vorname, Name1, Name2, Strasse, PLZ, Ort, Land, mBrutto, mNetto, mZahlbetrag, mAConto, mTip, mAuslage, mGutschein, mZahlungsbedingung, mZahlungsbedingungsText, mFussText, mBillType, mSteuerNr, mUmsatzSteuerID, mZusatztext, mGutschriftBillNr, mIsGutschrift, mBillNrInt, mPaypalID, mQRCodeDateiName, mHashCode, mNullBeleg, mWorkstationID, mCID & mBillNr)
			Con.ExecuteNQ(SQL)
		Else
			ISBill = False
			' A newly inserted bill is never a copy, so its child rows are always written below.
			mKopie = False
			Dim _Year As String
			Dim tmpBillNr As String
			If Vorschau Then
				' Two-digit year from the working date, e.g. 2024 gives 24.
				_Year = Cnf.Arbeitsdatum.Year.ToString.Substring(2, 2)
				tmpBillNr = ErzeugeZufallsBillNr()
				' Preview number, e.g. type 0 in 2024 with suffix -4721 gives 024-4721;
				' CInt("-4721") makes mBillNrInt negative, the preview marker.
				Me.mBillNr = mBillType.ToString & _Year & tmpBillNr
				Me.mBillNrInt = CInt(tmpBillNr)

			Else
				'*****************************************************************
				'Hier eine Fortlaufende BillNr Generieren 
				'****************************************************************
				IncrementBillNr(Me.mBillType)
				' IncrementBillNr has set mBillNr; the part after type digit and year digits is
				' the counter, e.g. 12442 gives 42.
				If Me.mBillNr.Length > 3 Then
					Me.mBillNrInt = CInt(Me.mBillNr.Substring(3))
				End If
			End If
			'Speichert Bill wenn nicht vorhanden 
			SQL = "INSERT INTO Bills (BillNr, BillDate, CID, GastID, GastArt, KontoNr, Users_ID,Anrede, Titel, Vorname, Name1, Name2, StrasseNr, Plz, Ort, Land, Brutto, Netto, Zahlbetrag, aConto, Tip, Auslage,  Gutschein, Zahlungsbedingung, ZahlungsbedingungsText, FussText, BillType, SteuerNr, UmsatzsteuerID,Zusatztext,GutschriftBillNr,IsGutschrift,BillNrInt,PaypalID,QRCodeDateiName,HashCode,Nullbeleg,Workstations_ID) VALUES({$},{@},{$},{#},{#},{#},{$}, {$},{$},{$},{$},{$},{$},{$},{$},{$}, {€},{€},{€},{€},{€},{€},{€}, {$},{$},{$},{#},{$},{$},{$},{$},{!},{#},{$},{$},{$},{!},{$});"
			' Unlike the update, the insert also records Cnf.Users_ID; the BillNrInt property
			' returns mBillNrInt, so the value set just above is stored.
			SQL = Fl.ImplantSQL(SQL, mCID & mBillNr, mBilldate, mCID, mGastID, mGastArt, mKontoNr, Cnf.Users_ID, Anrede, Titel, Vorname, Name1, Name2, Strasse, PLZ, Ort, Land, mBrutto, mNetto, mZahlbetrag, mAConto, mTip, mAuslage, mGutschein, mZahlungsbedingung, mZahlungsbedingungsText, mFussText, mBillType, mSteuerNr, mUmsatzSteuerID, mZusatztext, mGutschriftBillNr, mIsGutschrift, BillNrInt, mPaypalID, mQRCodeDateiName, mHashCode, mNullBeleg, mWorkstationID)
			Con.ExecuteNQ(SQL)
		End If
		'Alle Zahlarten zu Bill schreiben 
		If Not mKopie Then 'Abbruch wenn Kopie
			Dim BNr As String = mCID & mBillNr
			' Old child rows are removed so the loops below can insert the current lists without
			' doubling them.
			If ISBill Then
				'Bestehende Billdaten Löschen
				Con.ExecuteNQ(Fl.ImplantSQL("DELETE FROM BillZahlarten WHERE BillNr={$};", BNr))
				Con.ExecuteNQ(Fl.ImplantSQL("DELETE FROM BillVats WHERE BillNr={$};", BNr))
				Con.ExecuteNQ(Fl.ImplantSQL("DELETE FROM BillItems WHERE BillNr={$};", BNr))
			End If
			ISBill = False
			' The flag starts true; with the cumulative mode on, each payment line overwrites it,
			' false for a preview or a debitor line and true otherwise. The last line decides,
			' e.g. Bar then Debitor leaves false.
			SumSpeicherLiefernErfolgreich = True
			For Each ZPI As ClsBillZahlartItem In Me.ZahlartItems
				ZP = ZPI
				SQL = "INSERT INTO BillZahlarten (BillNr, CID, Betrag, Zahlart, ZahlartGruppe, ZahlartText) VALUES({$},{$},{€},{$},{#},{$});"
				SQL = Fl.ImplantSQL(SQL, mCID & mBillNr, mCID, ZP.ZahlWegBetrag, ZP.Zahlweg, ZP.ZahlWegGruppe, ZP.ZahlWegText)
				ZP = Nothing
				Con.ExecuteNQ(SQL)
				If IsSummenSpeicher Then
					If Vorschau = False Then
						If Not ZPI.ZahlWegGruppe = ZahlArten.Debitor Then
							SumSpeicherLiefernErfolgreich = True
						Else
							SumSpeicherLiefernErfolgreich = False
						End If
					Else
						SumSpeicherLiefernErfolgreich = False
					End If
				End If
				' Cash book entries only for real bills and for cash lines with a nonzero amount;
				' a negative amount is booked as outgoing, a positive one as income, both as
				' absolute values.
				If Cnf.Kassenbuch And Not Vorschau Then
					If ZPI.ZahlWegGruppe = ZahlArten.Bar And ZPI.ZahlWegBetrag <> 0 Then
						' A cash book object for the bill date; the new booking is added to its
						' current period and then saved through SaveBuchung.
						Dim kb As New ClsKassenbuch(Me.mBilldate)
						Dim tmpBuchung As cKassenbuchung
						tmpBuchung = kb.BuchPeriode.Buchungen.AddNew
						tmpBuchung.CID = mCID
						tmpBuchung.Datum = mBilldate
						If ZPI.ZahlWegBetrag < 0 Then
							tmpBuchung.BetragAusgaben = Math.Abs(ZPI.ZahlWegBetrag)
						Else
							tmpBuchung.BetragEinnahmen = Math.Abs(ZPI.ZahlWegBetrag)
						End If
						' RechnungsNr drops the type digit and the two year digits, e.g. 12442
						' becomes 42; RechnungsNrInt receives the full CID-prefixed key.
						tmpBuchung.RechnungsNr = mBillNr.Substring(3)
						tmpBuchung.RechnungsNrInt = mCID & mBillNr
						' With two number ranges the text also says company bill (type 0) or
						' private bill; in both modes an outgoing amount is labelled as a credit
						' note.
						If Cnf.DoppelterNummernKreis Then
							If tmpBuchung.BetragAusgaben > 0 Then '=Gutschrift
								If mBillType = 0 Then
									tmpBuchung.BuchText = Mu.TransText("Gutschrift Firmenrechnung")
								Else
									tmpBuchung.BuchText = Mu.TransText("Gutschrift Privatrechnung")
								End If
							Else
								If mBillType = 0 Then
									tmpBuchung.BuchText = Mu.TransText("Firmenrechnung")
								Else
									tmpBuchung.BuchText = Mu.TransText("Privatrechnung")
								End If
							End If
						Else
							If tmpBuchung.BetragAusgaben > 0 Then '=Gutschrift
								tmpBuchung.BuchText = Mu.TransText("Gutschrift")
							Else
								tmpBuchung.BuchText = Mu.TransText("Rechnung")
							End If
						End If
						kb.SaveBuchung(tmpBuchung, False)
						ZPI = Nothing
					End If
				End If
			Next
			' One BillVats row for each VAT slot that GetKonto found in use.
			For Each bv As clsBillVat In Me.BillVats
				Dim bvj As clsBillVat
				bvj = bv
				SQL = "INSERT INTO BillVats (BillNr, MwstProzent, MwstBetrag, BruttoBetrag, NettoBetrag, Bezeichnung, Zusatz )VALUES({$},{%},{€},{€},{€},{$},{!});"
				SQL = Fl.ImplantSQL(SQL, mCID & mBillNr, bvj.MwStProzent, bvj.MwstBetrag, bvj.BrtuttoBetrag, bvj.NettoBetrag, bvj.Bezeichnung, bvj.Zusatz)
				bvj = Nothing
				Con.ExecuteNQ(SQL)
			Next
			'Alle Positionen speichern
			'BillItems
			For Each bi As ClsBillItem In BillItems
				Dim HatSubItems As Boolean = False
				Dim ZusatzPreis As Decimal
				Dim art As New clsArticle(bi.Artikel)
				If art.ArtikelGeladen And art.IsArrangemntsEnthalten Then
					' Starts at the main unit price; each component's rounded price times its own
					' quantity is subtracted, e.g. 100 with components 30 x 1 and 20 x 2 leaves
					' 100 - 30 - 40 = 30.
					ZusatzPreis = bi.EPreis
					For Each zusatz As clsArrangement In art.Arrangements
						If zusatz.Typ = EinzelArtikelTypen.StandartArtikel Then
							HatSubItems = True
							Dim zusatzArt As New clsArticle(zusatz.ZusatzArtikel)
							Dim zusatzBill As New ClsBillItem
							With zusatzBill
								.Hauptgruppe = zusatzArt.Hauptgruppe
								.HauptgruppenArt = zusatzArt.HauptgruppenBereich
								.Artikel = zusatzArt.Artikel
								.Bezeichnung = zusatz.AbwBezeichnung
								If .Bezeichnung = "" Then .Bezeichnung = zusatzArt.Bezeichnung
								If .Bezeichnung = "" Then .Bezeichnung = zusatzArt.Hauptgruppe
								' For a credit note the component price is negated before it is
								' subtracted from the main price.
								If mIsGutschrift Then
									.EPreis = zusatz.EPreis * -1
								Else
									.EPreis = zusatz.EPreis
								End If
								' Component quantity scales with the booked quantity, e.g. 2 per
								' arrangement and 3 arrangements give 6.
								.Anzahl = zusatz.Anzahl * bi.Anzahl
								ZusatzPreis = ZusatzPreis - Fl.CommercialRound(.EPreis * CDec(zusatz.Anzahl), 2)
								SQL = "INSERT INTO BillItems (BillNr, CID, BuchDatum, Artikel_ID, Bezeichnung, Anzahl, Epreis, GPreis, MwstProzent, BuchArt, Hauptgruppen_ID, HauptgruppenArt, BuchGastID, MwStBezeichnung, MwstProzentZusatz, MwStBezeichnungZusatz,RabattProzent,RabattBetrag,BasisPreis,isBettensteuer,isKurTaxe ) VALUES({$},{$},{@},{$},{$},{%},{€},{€}, {%},{#},{$},{#},{#},{$}, {%}, {$},{%},{€},{€},{!},{!});"
								' VAT percentages and base price come from the component article,
								' the discount amount from the main item bi.
								SQL = Fl.ImplantSQL(SQL, mCID & mBillNr, mCID, zusatzBill.Buchdatum, mCID & .Artikel, .Bezeichnung, .Anzahl, .EPreis, .GPreis, zusatzArt.MwStProzent, zusatzBill.Buchart, mCID & .Hauptgruppe, .HauptgruppenArt, zusatzBill.BuchGastID, zusatzBill.MwstBezeichnung, zusatzArt.MwStProzentZusatz, zusatzBill.MwstBezeichnungZusatz, zusatzBill.RabattProzent, bi.RabattBetrag, zusatzArt.BasisPreis, zusatzBill.Bettensteuer, zusatzBill.Kurtaxe)
							End With
							Con.ExecuteNQ(SQL)
						End If
					Next
				End If
				With bi
					Dim EPReis As Decimal = .EPreis
					Dim GPreis As Decimal = .GPreis
					' With components the main row carries the remainder, e.g. remainder 30 and
					' quantity 2 give GPreis 60.00.
					If HatSubItems Then
						EPReis = ZusatzPreis
						GPreis = Fl.CommercialRound(EPReis * CDec(.Anzahl), 2)
					End If
					SQL = "INSERT INTO BillItems (BillNr, CID, BuchDatum, Artikel_ID, Bezeichnung, Anzahl, Epreis, GPreis, MwstProzent, BuchArt, Hauptgruppen_ID, HauptgruppenArt, BuchGastID, MwStBezeichnung, MwstProzentZusatz, MwStBezeichnungZusatz,RabattProzent,RabattBetrag,BasisPreis,isBettensteuer,isKurTaxe ) VALUES({$},{$},{@},{$},{$},{%},{€},{€}, {%},{#},{$},{#},{#},{$}, {%}, {$},{%},{€},{€},{!},{!});"
					SQL = Fl.ImplantSQL(SQL, mCID & mBillNr, mCID, .Buchdatum, mCID & .Artikel, .Bezeichnung, .Anzahl, EPReis, GPreis, .MwStProzent, .Buchart, mCID & .Hauptgruppe, .HauptgruppenArt, .BuchGastID, .MwstBezeichnung, .MwStProzentZusatz, .MwstBezeichnungZusatz, .RabattProzent, .RabattBetrag, .BasisPreis, .Bettensteuer, .Kurtaxe)
				End With
				Con.ExecuteNQ(SQL)
			Next
			'AKontoItems
			For Each ak As ClsAKontoItem In AKontoItems
				SQL = "INSERT INTO BillItems (BillNr, CID, BuchDatum, Bezeichnung, Anzahl, Epreis, GPreis, BuchArt, BuchGastID, ZahlartAconto,MwstProzent) VALUES({$},{$},{@},{$},{%},{€},{€}, {#},{#},{$},{%});"
				SQL = Fl.ImplantSQL(SQL, mCID & mBillNr, mCID, ak.Buchdatum, ak.Bezeichnung, ak.Anzahl, ak.EPreis, ak.GPreis, ak.Buchart, ak.BuchGastID, ak.ZahlartAconto, ak.MwStProzent)
				Con.ExecuteNQ(SQL)
			Next
			'Auslage
			For Each au As ClsAuslageItem In AuslageItems
				SQL = "INSERT INTO BillItems (BillNr, CID, BuchDatum, Bezeichnung, Anzahl, Epreis, GPreis, BuchArt, BuchGastID, BelegNr, BelegDatum) VALUES({$},{$},{@},{$},{%},{€},{€}, {#},{#},{$},{@});"
				SQL = Fl.ImplantSQL(SQL, mCID & mBillNr, mCID, au.Buchdatum, au.Bezeichnung, au.Anzahl, au.EPreis, au.GPreis, au.Buchart, au.BuchGastID, au.BelegNr, au.BelegDatum)
				Con.ExecuteNQ(SQL)
			Next
			'Gutscheine 
			For Each gus As ClsGutscheinItem In GutscheinItems
				SQL = "INSERT INTO BillItems (BillNr, CID, BuchDatum, Bezeichnung, Anzahl, Epreis, GPreis, BuchArt, BuchGastID, BelegNr, BelegDatum) VALUES({$},{$},{@},{$},{%},{€},{€}, {#},{#},{$},{@});"
				SQL = Fl.ImplantSQL(SQL, mCID & mBillNr, mCID, gus.Buchdatum, gus.Bezeichnung, gus.Anzahl, gus.EPreis, gus.GPreis, gus.Buchart, gus.BuchGastID, gus.BelegNr, gus.BelegDatum)
				Con.ExecuteNQ(SQL)
			Next
			'Tip Speichern 
			For Each t As ClsTipItem In TipItems
				SQL = "INSERT INTO BillItems (BillNr, CID, BuchDatum, Bezeichnung, Anzahl, Epreis, GPreis, BuchArt, BuchGastID,MwstProzent) VALUES({$},{$},{@},{$},{%},{€},{€}, {#},{#},{%});"
				SQL = Fl.ImplantSQL(SQL, mCID & mBillNr, mCID, t.Buchdatum, t.Bezeichnung, t.Anzahl, t.EPreis, t.GPreis, t.Buchart, t.BuchGastID, t.MwStProzent)
				Con.ExecuteNQ(SQL)
			Next

			' Signing only for real bills: the cumulative path when its mode is on and the last
			' payment line allowed it, otherwise the German unit when the company uses it.
			If Not Vorschau Then
				Dim temp_TSE_kart As Integer = 0
				Dim temp_TSE_KassenBuchcode As String = ""
				Dim temp_BillNr_Now As String = mBillNr
				If IsSummenSpeicher AndAlso SumSpeicherLiefernErfolgreich Then
					mCashboxid = Fl.GetCashboxID()
					Dim LSAuth As String = ""
					Dim Total As Decimal = 0 ' das ist bei der Oesterr. signur sowas wie das Sigkey
					Dim TSEUmsatzChiffriert As String = ""
					Dim TSEUSiganur As String = ""
					Dim TSEHeader As String = ""
					Dim TSEValue As String = ""
					Dim TSECaption As String = ""
					Dim Betrag_1stufe As Decimal = 0
					Dim Betrag_2stufe As Decimal = 0
					Dim Betrag_13prozent As Decimal = 0
					Dim Betrag_0prozent As Decimal = 0
					Dim Betrag_Sonder As Decimal = 0
					Dim TSE_BillAusfall As Boolean = False
					Dim LSCT As String = ""

					BarSummenListe = New clsBarSumme
					With BarSummenListe
						' Last signature in short and full form and the last cumulative total,
						' read before this bill joins the chain.
						LSAuth = .LastSignatur10Stellen
						LSCT = .LastSignatur
						Total = .LastTotal

						' Bill gross plus whatever Fl.GetSonderBillItems returns for the
						' CID-prefixed key; this is what the chain adds.
						Dim Zw_Total As Decimal = mBrutto + Fl.GetSonderBillItems(Cnf.CID & mBillNr, False)
						.BetragBrutto = Zw_Total
						' The chain gets the number without its leading type digit.
						.BillNr = mBillNr.Substring(1)
						' A zero-value start receipt opens a chain: no previous signature goes out
						' and only this bill's gross is encrypted. Otherwise the running total is
						' used, e.g. last total 1000 and bill 50 encrypt 1050.
						If mSigBezeichnung.ToUpper = "**STARTBELEG**" And NullBeleg Then
							LSAuth = "" 'darf keine vorherige anga rausgesendet werden

							TSE_BillAusfall = True
							TSEUmsatzChiffriert = .GetTotalUmsatzAES256NEU(mBrutto, mBillNr)
						Else
							TSEUmsatzChiffriert = .GetTotalUmsatzAES256NEU(Total + Zw_Total, mBillNr)
						End If
						' A credit note replaces the encrypted turnover with the Base64 form of
						' the text STO, and the chain receives the same value.
						If IsGutschrift Then
							TSEUmsatzChiffriert = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes("STO"))
							.AES_Umsatz = TSEUmsatzChiffriert
						End If

						' Gross per rate bucket: 20, 10, 13 and 0 percent, any other rate in the
						' special bucket; the Fl.GetSonderBillItems amount is then added to the 0
						' percent bucket.
						For Each vt As clsBillVat In Me.BillVats
							Select Case vt.MwStProzent
								Case 20
									Betrag_1stufe += vt.BrtuttoBetrag
								Case 10
									Betrag_2stufe += vt.BrtuttoBetrag
								Case 13
									Betrag_13prozent += vt.BrtuttoBetrag
								Case 0
									Betrag_0prozent += vt.BrtuttoBetrag
								Case Else
									Betrag_Sonder += vt.BrtuttoBetrag
							End Select
						Next
						Betrag_0prozent = Betrag_0prozent + Fl.GetSonderBillItems(Cnf.CID & mBillNr, False)
						' Wait cursor and spinner stay up while the signature unit works and are
						' cleared after the fiscal update below.
						Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

						Dim waitspinner As New Waitform("Signatur wird erstellt")
						waitspinner.Show()
						waitspinner.BringToFront()
						Dim beginnmilliseconds = Now.TimeOfDay
						' The number goes without its type digit; mSignaturZerstoeren is passed on
						' unchanged.
						Dim SigAT As New clsAT_Signatur(Me.mBillNr.Substring(1), TSEUmsatzChiffriert, LSAuth, Betrag_0prozent, Betrag_1stufe, Betrag_2stufe, Betrag_13prozent, Betrag_Sonder, Me.mSignaturZerstoeren)
						TSEUSiganur = SigAT.signatur
						TSEHeader = SigAT.Payload
						TSECaption = SigAT.Header
						TSEValue = SigAT.Value
						temp_TSE_KassenBuchcode = SigAT.Caption
						temp_TSE_kart = SigAT.Status
						Dim endmilliseconds = Now.TimeOfDay

						' A message only when the unit returned information text and messages are
						' not silenced; status 1 and status 2 select different texts.
						If Not SigAT.Information = "" AndAlso Not Me.mSilentMessage Then
							If temp_TSE_kart = 1 Then
								Mel.Message(tmptexte(1))
							ElseIf temp_TSE_kart = 2 Then
								Mel.Message(tmptexte(2))
							End If

						End If
						Dim dif = endmilliseconds.TotalMilliseconds - beginnmilliseconds.TotalMilliseconds
						.Signatur = TSEUSiganur
						.Payload = TSEHeader
						.Value = TSEValue
						.Header = TSECaption
						' Any nonzero status counts as true. For a zero-value start, collective or
						' annual receipt it sets the failure flag and skips the chain insert;
						' every other case inserts, with TSE_BillAusfall true only for the
						' zero-value start receipt.
						If temp_TSE_kart Then
							If (mSigBezeichnung = "**STARTBELEG**" Or mSigBezeichnung = "**SAMMELBELEG**" Or mSigBezeichnung = "**JAHRESBELEG**") And mNullBeleg Then
								mSignatureAusfall = True
								NoPrint = True
							Else
								.Insert(TSE_BillAusfall)
							End If
						Else
							.Insert(TSE_BillAusfall)
						End If
						' The chain's new cumulative total is kept on the bill and saved as
						' BSTotal.
						Me.mBSTotal = .Total
						Dim is_gs As Boolean = Me.mIsGutschrift
						TSEUSiganur = Fl.b64_url_decode(TSEUSiganur)
						' QR text is the signed value, an underscore, then the URL-decoded
						' signature.
						Me.mQRCodeText = TSEValue & "_" & TSEUSiganur

						Me.mFiskalCaption = temp_TSE_KassenBuchcode
						Me.mFiskalStatus = temp_TSE_kart
						' Fiscal fields go in a second update because they exist only after
						' numbering and signing.
						SQL = "UPDATE Bills SET QRCodeText={$},Fiskalcaption={$},FiskalStatus={#},Cashboxid={$},BSTotal={€},SigBezeichnung={$} WHERE BillNr={$};"
						SQL = Fl.ImplantSQL(SQL, mQRCodeText, temp_TSE_KassenBuchcode, temp_TSE_kart, mCashboxid, Me.mBSTotal, mSigBezeichnung, mCID & mBillNr)
						Con.ExecuteNQ(SQL)
						waitspinner.Close()
						waitspinner.Dispose()
						Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

					End With
				ElseIf Fl.TSE_GetSignaturUnitCompany() = ClsFuncLib.eSignaturUnit.SignaturDE Then
					' Integer overload: loads the account's KontenSignatur row into the mTSE
					' fields that the QR text and the print tokens read.
					LoadTSEInformation(mKontoNr)

					' The German unit gets the whole bill, so header and lists must be complete at
					' this point.
					Dim tntseBills As New clsTSE_SignaturDE(Me)
					Dim tnbufftabel As eTabelle = eTabelle.BillsUndBillItems
					Dim Waitspinner As New Waitform("Signatur wird erstellt")
					If IsNothing(tntseBills) = False Then

						Waitspinner.Show()
						Waitspinner.BringToFront()
						Dim waitspinnerKFinal = clsTSE_SignaturDE.eTSEProcessDataType.KassenBeleg

						' Start transaction first; its ID and, if still empty, its begin time
						' become the bill's final transaction data.
						If tntseBills.WriteTSE(tnbufftabel, iWorkstationID, clsTSE_SignaturDE.eTseTransaction.StartWait, waitspinnerKFinal, clsTSE_SignaturDE.eTseDBType.BillsFinal, False, True) Then
							mTSEFinalTRANSID = tntseBills.TSEID
							If mTSEFinalBEGIN = "" Then
								mTSEFinalBEGIN = tntseBills.TSEBegin
								If (tntseBills.TSEBegin = "" And tntseBills.TSEFinish <> "") Then
									Dim iquest As Integer = 12
								End If
							End If
							mTSEFinalCaption = tntseBills.TSECaption
						End If
						' Finish transaction: counter, end time, signature and serial number come
						' from it, and the QR text is then built from these final values.
						If tntseBills.WriteTSE(tnbufftabel, iWorkstationID, clsTSE_SignaturDE.eTseTransaction.FinishWait, waitspinnerKFinal, clsTSE_SignaturDE.eTseDBType.BillsFinalFinish, True, True) Then

							mTSEFinalSignaturCounter = tntseBills.TSECounter
							If mTSEFinalCaption = "" Then
								mTSEFinalCaption = tntseBills.TSECaption
							End If
							mTSESerialNumber = tntseBills.TSEUnitSerialNumber
							mTSEFinalEND = tntseBills.TSEFinish
							mTSEFinalSignatur = tntseBills.TSESigantur
							Me.mQRCodeText = Get_QRCodeSignaturDE(Me, True)
							' In Visual Basic a Nothing string equals "", so these fields, which
							' start out Nothing, are filled from the unit as well.
							If mTSESigAlgorithm = "" Then mTSESigAlgorithm = tntseBills.TSEAlgorithm
							If mTSEDateFormat = "" Then mTSEDateFormat = tntseBills.TSEDateFormat
							If mTSEPublicKey = "" Then mTSEPublicKey = tntseBills.TSEPublicKey
							SQL = "UPDATE Bills SET QRCodeText={$},TSEFINALTRANSID={$},TSESerialNumber={$},TSEFINALSIGNATUR={$}, TSEFINALBEGIN={$},TSEFINALEND={$}, TSEFINALSIGNATURCOUNTER={#},TSEALGORITHM={$},TSEDATEFORMAT={$},TSEPUBKEY={$},TSEFINALCAPTION={$} WHERE BillNr={$};"
							SQL = Fl.ImplantSQL(SQL, mQRCodeText, mTSEFinalTRANSID, mTSESerialNumber, mTSEFinalSignatur, mTSEFinalBEGIN, mTSEFinalEND, mTSEFinalSignaturCounter, mTSESigAlgorithm, mTSEDateFormat, mTSEPublicKey, mTSEFinalCaption, mCID & mBillNr)
							Con.ExecuteNQ(SQL)
						End If
					End If
					Waitspinner.Close()
					Waitspinner.Dispose()
				End If

			End If
		End If
		' Address, bill number and date go back to the account, which is marked as billed.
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
			If Not mKopie Then
				' For the German unit the account's own process transaction is finished and its
				' open signature row, the one with FINISH false, is closed.
				If Fl.TSE_GetSignaturUnitCompany() = ClsFuncLib.eSignaturUnit.SignaturDE Then
					Dim TSEKasse As New clsTSE_SignaturDE(Kto)
					If TSEKasse.WriteTSE(eTabelle.ProcessUndBuchungen, iWorkstationID, clsTSE_SignaturDE.eTseTransaction.FinishWait, clsTSE_SignaturDE.eTSEProcessDataType.Bestellung, clsTSE_SignaturDE.eTseDBType.ProcessFinish, True, True) Then
						.KontoSignatur.TSEFINISH = TSEKasse.TSEFinish
						.KontoSignatur.TSESIGNATUR = TSEKasse.TSESigantur
						.KontoSignatur.TSETransactionCounter = TSEKasse.TSECounter
						If .KontoSignatur.TSECaption = "" And TSEKasse.TSECaption <> "" Then
							.KontoSignatur.TSECaption = TSEKasse.TSECaption
						End If
						Dim TSEKassenSqlfinal As String = "UPDATE KontenSignatur SET TSESerialNumber={$},TSESignatur={$}, TSEFINISH={$}, TSESignaturCounter={$},TSECaption={$},FINISH={!} WHERE KontoID={#} AND FINISH={!};"
						TSEKassenSqlfinal = Fl.ImplantSQL(TSEKassenSqlfinal, .KontoSignatur.TSESerialNumber, .KontoSignatur.TSESIGNATUR, .KontoSignatur.TSEFINISH, .KontoSignatur.TSETransactionCounter, .KontoSignatur.TSECaption, True, .KontoNr, False)
						Con.ExecuteNQ(TSEKassenSqlfinal)
					End If
				End If
			End If
			' The account is saved only for real bills; a preview leaves the stored account as it
			' was.
			If Not Vorschau Then
				.SaveKonto(False)
			End If
		End With
		' Ends the span opened by Con.TransactionStart; the balance update runs after it.
		Con.TransactionEnde()
		Blog.Buchung.SaldoEintragen(Me.mGastID, Me.mKontoNr)
	End Sub

	''' <summary>
	''' Returns a dash and four digits; Random.Next(1, 9) excludes 9, so each digit is 1 to 8, e.g.
	''' -4721. The dash makes CInt negative, which marks previews.
	''' </summary>
	Private Function ErzeugeZufallsBillNr() As String
		Dim ranZ As New Random
		Dim rn As Byte
		Dim IDString As String = "-"
		For rn = 1 To 4
			IDString = IDString & ranZ.Next(1, 9)
		Next
		Return IDString
	End Function
	'Liest die Bill aus den Buchungen 
	Private Sub GetBill(BillNr As String)
		' Finds the account whose BillNr holds the CID-prefixed number; a positive KontoID loads
		' it and marks the bill as a copy.
		Dim KontoNr As Integer
		Dim SQL As String
		SQL = Fl.ImplantSQL("SELECT KontoID FROM Konten WHERE BillNr ={$};", Cnf.CID & BillNr)
		KontoNr = Con.ExecuteSCInt(SQL)
		If KontoNr > 0 Then
			GetKonto(KontoNr)
			mKopie = True
		End If
	End Sub
	'Liest die Bill aus Buchungen aus
	Private Sub GetKonto(KontoNr As Integer)
		' Rebuilds the bill from the account's bookings. The Do loop runs once, or twice when a
		' numbered bill's stored VAT rows show the other rate of a 19/16 or 7/5 pair; the second
		' pass clears all sums and lists and recomputes with the stored rates for those slots.
		Dim MWNoetig As Boolean = False
		' Slot overrides found on the first pass, each holding a slot index and the stored rate.
		Dim vatAnderungen As New ArrayList
		Dim i As Integer
		Dim BruttoBillItem As Decimal
		Dim mwstBasis As ClsMwstBasis
		Do
			' Alle Variablen leeren 
			If MWNoetig Then
				mBrutto = 0
				mNetto = 0
				mZahlbetrag = 0
				mMwstBetrag = 0
				mRabattBetrag = 0
				mAConto = 0
				mTip = 0
				mAuslage = 0
				mGutschein = 0
				Me.DatumSummen = New ClsBillDatumSummen
				Me.TotalSummen = New ClsBillTotalSummen
				BillSummenVariablen = New ClsBillSumme
				BillItems = New ClsBillItems
				TipItems = New ClsTipItems
				AKontoItems = New ClsAKontoItems
				AuslageItems = New ClsAuslageItems
				GutscheinItems = New ClsGutscheinItems
				BillVats = New ClsBillVats
				ZahlartItems = New ClsBillZahlartItems
				GuestItems = New ClsBillGuests
				HauptgruppenItems = New ClsBillHauptgruppen
				GruppenEinsammeln(Nothing, Nothing, True) 'Summenspeicher resetten
			End If
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			''' Mwst Laden
			For i = 0 To 5
				mwstBasis = Cnf.Mwst(i)
				Me.Mwst(i).Prozent = mwstBasis.Prozent
				Me.Mwst(i).Bezeichnung = mwstBasis.Bezeichnung
				Me.Mwst(i).Zusatz = mwstBasis.Zusatz
				Me.Mwst(i).SummeBrutto = 0
				Me.Mwst(i).SummeNetto = 0
				Me.Mwst(i).SummeMwst = 0
				If MWNoetig Then
					For Each vati As HelpMwSt In vatAnderungen
						If i = vati.ID Then
							Me.Mwst(i).Prozent = vati.Vat
						End If
					Next
				End If
			Next
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			Kto = New ClsKonto(KontoNr)
			' A stored bill number makes this a copy with its stored date; without one the working
			' date becomes the bill date.
			With Kto
				mKontoNr = .KontoNr
				mGastID = .GastID
				mBillType = .BillType
				mBillNr = .BillNr
				If mBillNr <> "" Then
					mKopie = True
					mBilldate = .BillDate
					' Counter part after type and year digits, e.g. 12442 gives 42.
					If mBillNr.Length > 3 Then
						mBillNrInt = CInt(mBillNr.Substring(3))
					End If
				Else
					mKopie = False
					mBilldate = Cnf.Arbeitsdatum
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
				mIsGutschrift = .IsGutschrift
				mGutschriftBillNr = .GutschriftNr
			End With
			' Buchungen durchlaufen und Werte summieren
			For Each b As ClsBuchung In Kto.Buchungen

				' Cancelled bookings are skipped; each other one lands in exactly one list by its
				' BuchArt, and unlisted kinds are ignored.
				If b.Storniert = False Then
					If b.BuchArt = eBuchArten.Artikel Then
						' AddNew puts the item into BillItems before its fields are set.
						Dim bi As ClsBillItem = BillItems.AddNew
						With bi
							.Anzahl = b.Anzahl
							.Artikel = b.Artikel
							.Bezeichnung = b.Bezeichnung
							.Zusatztext = b.Zusatztext
							.Buchdatum = b.Buchdatum
							.EPreis = b.EPreis
							.BuchGastID = b.GastID
							.Hauptgruppe = b.Hauptgruppe
							.HauptgruppenArt = b.HauptgruppenArt
							.MwstKey = b.MwStKey
							.MwstKeyZusatz = b.MwStKeyZusatz
							' Percent and text come from the slot, so a second-pass override also
							' reaches the item.
							.MwStProzent = Mwst(.MwstKey).Prozent
							.MwStProzentZusatz = Mwst(.MwstKeyZusatz).Prozent
							.MwstBezeichnung = Mwst(.MwstKey).Bezeichnung
							.MwstBezeichnungZusatz = Mwst(.MwstKeyZusatz).Bezeichnung
							.RabattProzent = b.RabattProzent
							.RabattBetrag = b.RabattBetrag
							.BasisPreis = b.BasisPreis
							.Bettensteuer = b.Bettensteuer
							.Kurtaxe = b.Kurtaxe
							' Line gross rounded to two places through Fl.CommercialRound, e.g. 3
							' x 12.50 gives 37.50.
							BruttoBillItem = Fl.CommercialRound(.EPreis * CDec(.Anzahl), 2)
							Dim ZusatzBetrag As Decimal = BruttoBillItem
							'''''''''''''''''''''''''''''''''''''''''''''''
							'Billitem zerlegen wegen Mehrwertsteuer
							'''''''''''''''''''''''''''''''''''''''''''''''
							Dim zusatzArt As New clsArticle(b.Artikel)
							If zusatzArt.ArtikelGeladen And zusatzArt.IsArrangemntsEnthalten Then
								For Each zusatz As clsArrangement In zusatzArt.Arrangements
									If zusatz.Typ = EinzelArtikelTypen.StandartArtikel Then
										' Uses the component's own price and quantity, not the
										' booked quantity.
										BruttoBillItem = Fl.CommercialRound(zusatz.EPreis * CDec(zusatz.Anzahl), 2)
										If mIsGutschrift Then
											BruttoBillItem = BruttoBillItem * -1
										End If
										ZusatzBetrag = ZusatzBetrag - BruttoBillItem

										Dim zusatzArt2 As New clsArticle(zusatz.ZusatzArtikel)
										If Cnf.Netto Then
											Me.mNetto += BruttoBillItem
											Me.Mwst(zusatzArt2.MwStSchluessel).SummeNetto += BruttoBillItem
											If Me.Mwst(zusatzArt2.MwStSchluesselZusatz).Prozent > 0 Then
												Me.Mwst(zusatzArt2.MwStSchluesselZusatz).SummeNetto += BruttoBillItem
											End If
										Else
											Me.mBrutto += BruttoBillItem
											Me.Mwst(zusatzArt2.MwStSchluessel).SummeBrutto += BruttoBillItem
											If Me.Mwst(zusatzArt2.MwStSchluesselZusatz).Prozent > 0 Then
												Me.Mwst(zusatzArt2.MwStSchluesselZusatz).SummeBrutto += BruttoBillItem 'Summieren Wenn Zusatz vorhanden
											End If
										End If
									End If
								Next
							End If
							' A zero remainder, e.g. when the components cover the whole price,
							' adds nothing.
							If ZusatzBetrag <> 0 Then
								' Net mode sums into SummeNetto and mNetto, gross mode into
								' SummeBrutto and mBrutto; a slot whose additional rate is above
								' zero receives the same amount again.
								If Cnf.Netto Then
									Me.mNetto += ZusatzBetrag 'Überleitung BillItmes Bruttosumme. bei NeuAufbau des BillItems
									Me.Mwst(.MwstKey).SummeNetto += ZusatzBetrag	' Summieren für MwST
									If Me.Mwst(.MwstKeyZusatz).Prozent > 0 Then
										Me.Mwst(.MwstKeyZusatz).SummeNetto += ZusatzBetrag	' Summieren für HachMwST
									End If
								Else
									Me.mBrutto += ZusatzBetrag 'Überleitung BillItmes Bruttosumme. bei NeuAufbau des BillItems
									Me.Mwst(.MwstKey).SummeBrutto += ZusatzBetrag	' Summieren für MwST
									If Me.Mwst(.MwstKeyZusatz).Prozent > 0 Then
										Me.Mwst(.MwstKeyZusatz).SummeBrutto += ZusatzBetrag	' Summieren für HachMwST
									End If
								End If
							End If
						End With
						' Only article bookings are grouped for printing.
						GruppenEinsammeln(b, bi)
					ElseIf b.BuchArt = eBuchArten.aConto Then
						Dim ai As ClsAKontoItem = AKontoItems.AddNew()
						ai.Anzahl = b.Anzahl
						ai.Bezeichnung = b.Bezeichnung
						ai.Buchdatum = b.Buchdatum
						ai.EPreis = b.EPreis
						ai.ZahlartAconto = b.ZahlartAconto
						ai.BuchGastID = b.GastID
						' Down payments get a VAT rate only with SonderVorauszahlung on.
						If Cnf.SonderVorauszahlung Then
							ai.MwstKey = b.MwStKey
							ai.MwStProzent = Mwst(ai.MwstKey).Prozent
						End If
						' Down payments, expenses, vouchers and tips each keep their own rounded
						' total, added to the amount to pay after the VAT step.
						mAConto += Fl.CommercialRound(ai.EPreis * CDec(ai.Anzahl), 2)
					ElseIf b.BuchArt = eBuchArten.Auslage Then
						Dim au As ClsAuslageItem   'Konten- billitems
						au = AuslageItems.AddNew()
						au.Anzahl = b.Anzahl
						au.Bezeichnung = b.Bezeichnung
						au.Buchdatum = b.Buchdatum
						au.BuchGastID = b.GastID
						au.EPreis = b.EPreis
						au.BelegNr = b.BelegNr
						au.BelegDatum = b.BelegDatum
						mAuslage += Fl.CommercialRound(au.EPreis * CDec(au.Anzahl), 2)
					ElseIf b.BuchArt = eBuchArten.Gutschein Then
						Dim gu As ClsGutscheinItem
						gu = GutscheinItems.AddNew
						gu.Anzahl = b.Anzahl
						gu.Bezeichnung = b.Bezeichnung
						gu.Buchdatum = b.Buchdatum
						gu.EPreis = b.EPreis
						gu.BelegNr = b.BelegNr
						gu.BelegDatum = b.BelegDatum
						gu.BuchGastID = b.GastID
						mGutschein += Fl.CommercialRound(gu.EPreis * CDec(gu.Anzahl), 2)
					ElseIf b.BuchArt = eBuchArten.Tip Then
						Dim ti As ClsTipItem
						ti = TipItems.AddNew
						ti.Anzahl = b.Anzahl
						ti.Bezeichnung = b.Bezeichnung
						ti.Buchdatum = b.Buchdatum
						ti.BuchGastID = b.GastID
						ti.EPreis = b.EPreis
						' With Cnf.SonderTip the tip enters its VAT slot with EPreis × Anzahl,
						' like mTip below.
						If Cnf.SonderTip Then
							ti.MwStProzent = Mwst(b.MwStKey).Prozent
							If Cnf.Netto Then
								Me.Mwst(b.MwStKey).SummeNetto += Fl.CommercialRound(b.EPreis * CDec(b.Anzahl), 2)
							Else
								Me.Mwst(b.MwStKey).SummeBrutto += Fl.CommercialRound(b.EPreis * CDec(b.Anzahl), 2)
							End If
						End If
						mTip += Fl.CommercialRound(b.EPreis * CDec(b.Anzahl), 2)
					End If
				End If
			Next
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			''' Mwst Korrektur und Erstellung der Bill Vats
			For i = 0 To 5
				' Net mode adds the rate on top, gross mode extracts it, e.g. net 100.00 at 7
				' gives 7.00 and gross 119.00 at 19 gives 119 / 119 x 19 = 19.00; the rounded
				' value adds to mMwstBetrag.
				Dim mwstWert As Decimal
				If Cnf.Netto Then
					mwstWert = Me.Mwst(i).SummeNetto * Me.Mwst(i).Prozent / 100
				Else
					mwstWert = Me.Mwst(i).SummeBrutto / (100 + Me.Mwst(i).Prozent) * Me.Mwst(i).Prozent
				End If
				mwstWert = Fl.CommercialRound(mwstWert, 2)
				Me.Mwst(i).SummeMwst = mwstWert
				Me.mMwstBetrag += Me.Mwst(i).SummeMwst
				' Only slots with a nonzero sum become a BillVats row; the missing net or gross
				' figure is derived from the rounded VAT.
				If Me.Mwst(i).SummeBrutto <> 0 Or Me.Mwst(i).SummeNetto <> 0 Then
					'Mwst eintragen
					Dim vat As clsBillVat
					vat = BillVats.AddNew
					vat.BillNr = mBillNr
					vat.MwstBetrag = Me.Mwst(i).SummeMwst
					vat.MwStProzent = Me.Mwst(i).Prozent
					If Cnf.Netto Then
						vat.NettoBetrag = Me.Mwst(i).SummeNetto
						vat.BrtuttoBetrag = vat.NettoBetrag + vat.MwstBetrag
					Else
						vat.BrtuttoBetrag = Me.Mwst(i).SummeBrutto
						vat.NettoBetrag = vat.BrtuttoBetrag - vat.MwstBetrag
					End If
					vat.Zusatz = Me.Mwst(i).Zusatz
					vat.Bezeichnung = Me.Mwst(i).Bezeichnung
					' The slot index is kept so a second pass can override exactly this slot.
					vat.MwstKey = i
					vat = Nothing
				End If
			Next
			'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'''   Variablen setzen für die Bill Summen 
			'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			If Cnf.Netto Then
				' Net mode: gross = net + VAT, and the amount to pay adds down payments, vouchers,
				' expenses, tips and VAT to net. Gross mode: net = gross - VAT, and the amount to
				' pay is gross plus the other four.
				mBrutto = mNetto + mMwstBetrag
				mZahlbetrag = mNetto + mAConto + mGutschein + mAuslage + mTip + mMwstBetrag
			Else
				mNetto = mBrutto - mMwstBetrag
				mZahlbetrag = mBrutto + mAConto + mGutschein + mAuslage + mTip
			End If
			' A numbered bill reloads its stored designation, QR text, zero-value flag and fiscal
			' status, so reprints show the original values.
			If mBillNr <> "" Then
				Dim SQL As String
				SQL = Fl.ImplantSQL("SELECT SigBezeichnung,QRCodeText,NullBeleg,FiskalCaption,FiskalStatus FROM Bills WHERE BillNr={$}", Cnf.CID & mBillNr)
				' The reader is closed whether or not a row was found.
				Dim tmpreader As OleDb.OleDbDataReader = Con.ReaderRead(SQL)
				If tmpreader.Read Then
					mSigBezeichnung = Fl.GetString(0, tmpreader)
					mQRCodeText = Fl.GetString(1, tmpreader)
					mNullBeleg = Fl.GetBool(2, tmpreader)
					mFiskalCaption = Fl.GetString(3, tmpreader)
					mFiskalStatus = Fl.GetInt(4, tmpreader)
				End If
				Con.ReaderClos(tmpreader)
			End If
			' A copy uses the payment rows stored with the bill.
			If mKopie Then
				ZahlartItems = New ClsBillZahlartItems(mBillNr)
			End If


			' Exits after the first pass for an unnumbered bill and always after the second, so
			' the loop runs at most twice.
			If mBillNr = "" OrElse MWNoetig Then Exit Do
			Dim vatASql As String
			Dim i_Kopievat As Single
			' Each computed VAT row is matched to the stored row with the same gross amount, e.g.
			' computed 16 but stored 19 records an override of 19 for that slot and forces the
			' second pass.
			For Each vatData As clsBillVat In BillVats
				vatASql = "SELECT MwStProzent FROM BillVats WHERE BruttoBetrag ={€} AND BillNr={$}"
				vatASql = Fl.ImplantSQL(vatASql, vatData.BrtuttoBetrag, mCID & mBillNr)
				i_Kopievat = Con.ExecuteSCDec(vatASql)
				If vatData.MwStProzent <> i_Kopievat Then
					If i_Kopievat = 19 And vatData.MwStProzent = 16 Or i_Kopievat = 16 And vatData.MwStProzent = 19 _
					 Or i_Kopievat = 7 And vatData.MwStProzent = 5 Or i_Kopievat = 5 And vatData.MwStProzent = 7 Then
						'Falscher Steuersatz in der Bille muss neu berechnet werden 
						Dim newvat As New HelpMwSt
						newvat.ID = vatData.MwstKey
						newvat.Vat = i_Kopievat
						vatAnderungen.Add(newvat)
						MWNoetig = True
					End If
				End If
			Next
		Loop While MWNoetig
		' Account-level TSE data from KontenSignatur first, then the bill's final data from Bills,
		' which overwrites the final fields when that row exists.
		LoadTSEInformation(eTabelle.ProcessUndBuchungen)
		LoadTSEInformation(eTabelle.BillsUndBillItems)
	End Sub

	''' <summary>
	''' Adds one article booking to its main group and its guest, then to the bill-wide date sums
	''' and the guest's date and per-bill sums. The Static locals live per instance and cache the
	''' last group and guest; reset clears them and must follow any replacement of the collections.
	''' </summary>
	Private Sub GruppenEinsammeln(buch As ClsBuchung, BillItem As ClsBillItem, Optional reset As Boolean = False)
		Static gs3 As ClsBillHauptgruppe
		Static gsCode3 As String
		Static tmpGast3 As ClsBillGast
		Static varGastID3 As Integer
		Dim v As Boolean = False
		If reset Then
			gs3 = Nothing
			gsCode3 = ""
			tmpGast3 = Nothing
			varGastID3 = 0
			Exit Sub
		End If
		' Searches only on a change of group or with an empty cache; an unknown group is created.
		If gsCode3 <> buch.Hauptgruppe Or IsNothing(gs3) Then
			For Each gs3 In HauptgruppenItems
				If gs3.Hauptgruppe = buch.Hauptgruppe Then
					v = True
					Exit For
				End If
			Next
			If Not v Then
				gs3 = HauptgruppenItems.AddNew(buch.Hauptgruppe)
			End If
		End If
		gsCode3 = buch.Hauptgruppe
		gs3.HauptgruppenBillItems.Add(BillItem)
		' Group and guest sums add the booking's GPreis, while the date and total sums recompute
		' rounded EPreis x Anzahl.
		gs3.Summe += buch.GPreis
		gs3.Anzahl += buch.Anzahl
		GruppenUndPostenNachDatum(buch)
		v = False
		If varGastID3 <> buch.GastID Or IsNothing(tmpGast3) Then
			For Each tmpGast3 In GuestItems
				If tmpGast3.GastID = buch.GastID Then
					v = True
					Exit For
				End If
			Next
			If Not v Then
				tmpGast3 = GuestItems.AddNew(buch.GastID)
			End If
		End If
		varGastID3 = buch.GastID
		tmpGast3.GastBillItems.Add(BillItem)
		tmpGast3.Summe += buch.GPreis
		tmpGast3.Anzahl += buch.Anzahl
		GruppenUndPostenNachDatumGast(tmpGast3, buch)
		GruppenUndPostenNachTotalGast(tmpGast3, buch)
	End Sub

	''' <summary>
	''' One database lookup per call, keyed by CID &amp; group; grouped rows are labelled and
	''' matched by this text.
	''' </summary>
	Private Function GetBezeichnugZurGruppe(Hauptgruppe As String) As String
		Dim SQL As String
		SQL = Fl.ImplantSQL("SELECT Bezeichnung FROM Hauptgruppen WHERE Hauptgruppen_ID={$};", Cnf.CID & Hauptgruppe)
		Return Con.ExecuteSCString(SQL)
	End Function

	''' <summary>
	''' Per guest, one total entry keyed by the bill date, so all bookings merge into it whatever
	''' their booking date. Rows match on text, unit price, both VAT keys and discount percent, e.g.
	''' the same 12.00 item on two days gives one post row, quantity 2, 24.00.
	''' </summary>
	Private Sub GruppenUndPostenNachTotalGast(ga As ClsBillGast, buch As ClsBuchung)
		'Testen ob Datum schon vorhanden ist
		Dim hatDatum As Boolean = False
		Dim totalSum As ClsBillTotalSumme = Nothing
		Dim gruppe As String
		Dim gruppenBill As ClsBillSumme
		Dim posBill As ClsBillSumme
		' After Exit For, totalSum holds the matching entry; it is read only when hatDatum is
		' true.
		For Each totalSum In ga.TotalSummen
			If totalSum.Datum = mBilldate Then
				hatDatum = True
				Exit For
			End If
		Next
		gruppenBill = New ClsBillSumme
		posBill = New ClsBillSumme
		' hatDatum is reused as the found flag of the group and post searches.
		If hatDatum Then
			hatDatum = False
			gruppe = GetBezeichnugZurGruppe(buch.Hauptgruppe)
			For Each gruppenBill In totalSum.GetGruppensummen()
				If gruppenBill.Bezeichnung = gruppe And gruppenBill.EPreis = buch.EPreis And gruppenBill.MwstKy = buch.MwStKey And gruppenBill.MwstKyZusatz = buch.MwStKeyZusatz And gruppenBill.RabattProzent = buch.RabattProzent Then
					hatDatum = True
					Exit For
				End If
			Next
			If hatDatum Then
				gruppenBill.Anzahl += buch.Anzahl
				gruppenBill.GPreis += Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
			Else
				gruppenBill = totalSum.GetGruppensummen.AddNew()
				gruppenBill.Anzahl = buch.Anzahl
				gruppenBill.GPreis = Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
				gruppenBill.Bezeichnung = gruppe
				gruppenBill.EPreis = buch.EPreis
				gruppenBill.Zusatztext = buch.Zusatztext
				gruppenBill.MwstKy = buch.MwStKey
				gruppenBill.MwstKyZusatz = buch.MwStKeyZusatz
				gruppenBill.RabattProzent = buch.RabattProzent
				gruppenBill.RabattBetrag = buch.RabattBetrag
				gruppenBill.Buchdatum = mBilldate.ToShortDateString
			End If
			' Posten
			hatDatum = False
			For Each posBill In totalSum.GetPostenSummen()
				If posBill.Bezeichnung = buch.Bezeichnung And posBill.EPreis = buch.EPreis And posBill.MwstKy = buch.MwStKey And posBill.MwstKyZusatz = buch.MwStKeyZusatz And posBill.RabattProzent = buch.RabattProzent Then
					hatDatum = True
					Exit For
				End If
			Next
			If hatDatum Then
				posBill.Anzahl += buch.Anzahl
				posBill.GPreis += Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
			Else
				posBill = totalSum.GetPostenSummen.AddNew()
				posBill.Anzahl = buch.Anzahl
				posBill.GPreis = Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
				posBill.Bezeichnung = buch.Bezeichnung
				posBill.EPreis = buch.EPreis
				posBill.Zusatztext = buch.Zusatztext
				posBill.MwstKy = buch.MwStKey
				posBill.MwstKyZusatz = buch.MwStKeyZusatz
				posBill.RabattProzent = buch.RabattProzent
				posBill.RabattBetrag = buch.RabattBetrag
				posBill.Buchdatum = mBilldate.ToShortDateString
			End If
		Else
			Dim tmp_ds As ClsBillTotalSumme = ga.TotalSummen.AddNew
			tmp_ds.Datum = mBilldate
			gruppe = GetBezeichnugZurGruppe(buch.Hauptgruppe)
			gruppenBill = tmp_ds.GetGruppensummen.AddNew
			gruppenBill.Anzahl = buch.Anzahl
			gruppenBill.GPreis = Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
			gruppenBill.Bezeichnung = gruppe
			gruppenBill.EPreis = buch.EPreis
			gruppenBill.Zusatztext = buch.Zusatztext
			gruppenBill.MwstKy = buch.MwStKey
			gruppenBill.MwstKyZusatz = buch.MwStKeyZusatz
			gruppenBill.RabattProzent = buch.RabattProzent
			gruppenBill.RabattBetrag = buch.RabattBetrag
			gruppenBill.Buchdatum = mBilldate.ToShortDateString
			' Posten
			posBill = tmp_ds.GetPostenSummen.AddNew
			posBill.Anzahl = buch.Anzahl
			posBill.Bezeichnung = buch.Bezeichnung
			posBill.Zusatztext = buch.Zusatztext
			posBill.GPreis = Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
			posBill.EPreis = buch.EPreis
			posBill.MwstKy = buch.MwStKey
			posBill.MwstKyZusatz = buch.MwStKeyZusatz
			posBill.RabattProzent = buch.RabattProzent
			posBill.RabattBetrag = buch.RabattBetrag
			posBill.Buchdatum = mBilldate.ToShortDateString
		End If
	End Sub

	''' <summary>
	''' Per guest and booking date; rows match on text, unit price and both VAT keys but not
	''' discount, so equal items with different discounts merge here.
	''' </summary>
	Private Sub GruppenUndPostenNachDatumGast(ga As ClsBillGast, buch As ClsBuchung)
		Dim hatDatum As Boolean = False
		Dim tmpDS As ClsBillDatumSumme = Nothing
		Dim gruppe As String
		Dim gruppenBill = New ClsBillSumme
		Dim posBill = New ClsBillSumme
		For Each tmpDS In ga.DatumSummen
			If tmpDS.Datum = buch.Buchdatum Then
				hatDatum = True
				Exit For
			End If
		Next
		If hatDatum Then
			hatDatum = False
			gruppe = GetBezeichnugZurGruppe(buch.Hauptgruppe)
			For Each gruppenBill In tmpDS.GetGruppensummen
				If gruppenBill.Bezeichnung = gruppe And gruppenBill.EPreis = buch.EPreis And gruppenBill.MwstKy = buch.MwStKey And gruppenBill.MwstKyZusatz = buch.MwStKeyZusatz Then
					hatDatum = True
					Exit For
				End If
			Next
			If hatDatum Then
				gruppenBill.Anzahl += buch.Anzahl
				gruppenBill.GPreis += Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
			Else
				gruppenBill = tmpDS.GetGruppensummen.AddNew
				gruppenBill.Anzahl = buch.Anzahl
				gruppenBill.GPreis = Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
				gruppenBill.Bezeichnung = gruppe
				gruppenBill.EPreis = buch.EPreis
				gruppenBill.Zusatztext = buch.Zusatztext
				gruppenBill.MwstKy = buch.MwStKey
				gruppenBill.MwstKyZusatz = buch.MwStKeyZusatz
				gruppenBill.Buchdatum = buch.Buchdatum.ToShortDateString
			End If
			'Posten 
			hatDatum = False
			For Each posBill In tmpDS.GetPostenSummen
				If posBill.Bezeichnung = buch.Bezeichnung And posBill.EPreis = buch.EPreis And posBill.MwstKy = buch.MwStKey And posBill.MwstKyZusatz = buch.MwStKeyZusatz Then
					hatDatum = True
					Exit For
				End If
			Next
			If hatDatum Then
				posBill.Anzahl += buch.Anzahl
				posBill.GPreis += Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
			Else
				posBill = tmpDS.GetPostenSummen.AddNew
				posBill.Anzahl = buch.Anzahl
				posBill.GPreis = Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
				posBill.Bezeichnung = buch.Bezeichnung
				posBill.EPreis = buch.EPreis
				posBill.Zusatztext = buch.Zusatztext
				posBill.MwstKy = buch.MwStKey
				posBill.MwstKyZusatz = buch.MwStKeyZusatz
				posBill.Buchdatum = buch.Buchdatum.ToShortDateString
			End If
		Else
			Dim tmp_ds As ClsBillDatumSumme = ga.DatumSummen.AddNew
			tmp_ds.Datum = buch.Buchdatum
			gruppe = GetBezeichnugZurGruppe(buch.Hauptgruppe)
			gruppenBill = tmp_ds.GetGruppensummen.AddNew
			gruppenBill.Anzahl = buch.Anzahl
			gruppenBill.GPreis = Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
			gruppenBill.Bezeichnung = gruppe
			gruppenBill.EPreis = buch.EPreis
			gruppenBill.Zusatztext = buch.Zusatztext
			gruppenBill.MwstKy = buch.MwStKey
			gruppenBill.MwstKyZusatz = buch.MwStKeyZusatz
			gruppenBill.Buchdatum = buch.Buchdatum.ToShortDateString
			' Posten
			posBill = tmp_ds.GetPostenSummen.AddNew
			posBill.Anzahl = buch.Anzahl
			posBill.Bezeichnung = buch.Bezeichnung
			posBill.Zusatztext = buch.Zusatztext
			posBill.GPreis = Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
			posBill.EPreis = buch.EPreis
			posBill.MwstKy = buch.MwStKey
			posBill.MwstKyZusatz = buch.MwStKeyZusatz
			posBill.Buchdatum = buch.Buchdatum.ToShortDateString
		End If

	End Sub

	''' <summary>
	''' Bill-wide per booking date, matched like the per-guest date sums but without Zusatztext on
	''' the rows.
	''' </summary>
	Private Sub GruppenUndPostenNachDatum(buch As ClsBuchung)
		Dim hatDatum As Boolean = False
		Dim tmpDS As ClsBillDatumSumme = Nothing
		Dim gruppe As String
		Dim gruppenBill As ClsBillSumme
		Dim posBill As ClsBillSumme
		For Each tmpDS In DatumSummen
			If tmpDS.Datum = buch.Buchdatum Then
				hatDatum = True
				Exit For
			End If
		Next
		gruppenBill = New ClsBillSumme
		posBill = New ClsBillSumme
		If hatDatum Then
			hatDatum = False
			gruppe = GetBezeichnugZurGruppe(buch.Hauptgruppe)
			For Each gruppenBill In tmpDS.GetGruppensummen
				If gruppenBill.Bezeichnung = gruppe And gruppenBill.EPreis = buch.EPreis And gruppenBill.MwstKy = buch.MwStKey And gruppenBill.MwstKyZusatz = buch.MwStKeyZusatz Then
					hatDatum = True
					Exit For
				End If
			Next
			If hatDatum Then
				gruppenBill.Anzahl += buch.Anzahl
				gruppenBill.GPreis += Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
			Else
				gruppenBill = tmpDS.GetGruppensummen.AddNew
				gruppenBill.Anzahl = buch.Anzahl
				gruppenBill.GPreis = Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
				gruppenBill.Bezeichnung = gruppe
				gruppenBill.EPreis = buch.EPreis
				gruppenBill.MwstKy = buch.MwStKey
				gruppenBill.MwstKyZusatz = buch.MwStKeyZusatz
				gruppenBill.Buchdatum = buch.Buchdatum.ToShortDateString
			End If
			'Posten 
			hatDatum = False
			For Each posBill In tmpDS.GetPostenSummen
				If posBill.Bezeichnung = buch.Bezeichnung And posBill.EPreis = buch.EPreis And posBill.MwstKy = buch.MwStKey And posBill.MwstKyZusatz = buch.MwStKeyZusatz Then
					hatDatum = True
					Exit For
				End If
			Next
			If hatDatum Then
				posBill.Anzahl += buch.Anzahl
				posBill.GPreis += Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
			Else
				posBill = tmpDS.GetPostenSummen.AddNew
				posBill.Anzahl = buch.Anzahl
				posBill.GPreis = Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
				posBill.Bezeichnung = buch.Bezeichnung
				posBill.EPreis = buch.EPreis
				posBill.MwstKy = buch.MwStKey
				posBill.MwstKyZusatz = buch.MwStKeyZusatz
				posBill.Buchdatum = buch.Buchdatum.ToShortDateString
			End If
		Else
			Dim tmp_ds As ClsBillDatumSumme = DatumSummen.AddNew
			tmp_ds.Datum = buch.Buchdatum
			gruppe = GetBezeichnugZurGruppe(buch.Hauptgruppe)
			gruppenBill = tmp_ds.GetGruppensummen.AddNew
			gruppenBill.Anzahl = buch.Anzahl
			gruppenBill.GPreis = Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
			gruppenBill.Bezeichnung = gruppe
			gruppenBill.EPreis = buch.EPreis
			gruppenBill.MwstKy = buch.MwStKey
			gruppenBill.MwstKyZusatz = buch.MwStKeyZusatz
			gruppenBill.Buchdatum = buch.Buchdatum.ToShortDateString
			' Posten
			posBill = tmp_ds.GetPostenSummen.AddNew
			posBill.Anzahl = buch.Anzahl
			posBill.Bezeichnung = buch.Bezeichnung
			posBill.GPreis = Fl.CommercialRound(buch.EPreis * CDec(buch.Anzahl), 2)
			posBill.EPreis = buch.EPreis
			posBill.MwstKy = buch.MwStKey
			posBill.MwstKyZusatz = buch.MwStKeyZusatz
			posBill.Buchdatum = buch.Buchdatum.ToShortDateString
		End If

	End Sub

	'Bills nummer Inkrementieren
	Private Sub IncrementBillNr(BillType As Integer)
		' Reads the next counter from Companys, uses 1 if it is not numeric, wraps past 99999 to 1
		' and skips numbers already in Bills. E.g. type 1, year 2024, counter 41 with 12441 taken
		' gives 12442 and stores 43, always one past the number used.
		Dim tmpS As String = ""
		If BillType = 0 Then
			tmpS = "RechnungsNr"
		Else
			tmpS = "RechnungsNr1"
		End If
		Me.mBillNr = Con.ExecuteSCString(Fl.ImplantSQL("SELECT " & tmpS & " FROM Companys Where CID={$};", mCID))
		Dim tmpI As Integer
		If IsNumeric(Me.mBillNr) Then
			tmpI = CInt(mBillNr)
		Else
			tmpI = 1
		End If
		Do
			If tmpI > 99999 Then
				tmpI = 1
			End If
			Dim _Year As String = Cnf.Arbeitsdatum.Year.ToString.Substring(2, 2)
			' No zero padding: counter 7 for type 0 in 2024 gives 0247.
			Me.mBillNr = BillType.ToString & _Year & tmpI.ToString
			Dim listBN As String = Con.ExecuteSCString(Fl.ImplantSQL("SELECT BillNr FROM Bills Where CID={$} and BillNr={$};", mCID, mCID & mBillNr))
			If listBN = mCID & mBillNr Then
				tmpI += 1 'Billnummer 
			Else
				tmpI += 1 'Billnummer 
				Exit Do
			End If
		Loop
		'Billnummer zurückspeichern
		Con.ExecuteNQ(Fl.ImplantSQL("UPDATE Companys SET " & tmpS & "={$} WHERE CID={$};", tmpI.ToString, mCID))
	End Sub

	''' <summary>
	''' Writes open items for debitor and card lines of a normal bill. A copy first reads its stored
	''' Ausgebucht flag and deletes its old rows, so the flag survives the rewrite; a credit note
	''' removes the open items of the bill it refers to.
	''' </summary>
	Friend Sub OPSchreiben()
		Dim SQL As String = ""
		Dim Ausgebucht As Boolean ' Für kopien aus der Datenbank laden 
		' Credit notes write no open items of their own.
		If mIsGutschrift = False Then
			If Not IsNothing(ZahlartItems) Then
				If mKopie Then
					'Ausgebucht Variable laden 
					SQL = Fl.ImplantSQL("SELECT Ausgebucht FROM OPVerwaltung WHERE BillNr={$};", mCID & mBillNr)
					Ausgebucht = Con.ExecuteSCBool(SQL)
					SQL = Fl.ImplantSQL("DELETE FROM OPVerwaltung WHERE BillNr={$};", mCID & mBillNr)
					Con.ExecuteNQ(SQL)
				Else
					Ausgebucht = False
				End If

				Dim Adresse As String
				Adresse = MachAdresszeile()
				' Address is cut to 255 characters.
				If Adresse.Length > 255 Then
					Adresse = Adresse.Substring(0, 255)
				End If

				' Each open item carries both the bill's amount to pay and its own line amount.
				For Each za As ClsBillZahlartItem In ZahlartItems
					If za.ZahlWegGruppe = ZahlArten.Debitor Or za.ZahlWegGruppe = ZahlArten.Kreditkarte Then
						SQL = "INSERT INTO OPVerwaltung (CID,BillNr,Billdate,ZahlBetrag,ZahlartBetrag, Zahlart,Zahlartgruppe,ZahlartText,Gast,KontoNr,Ausgebucht) VALUES ({$},{$},{@},{€},{€}, {$},{#},{$},{$},{#},{!});"
						SQL = Fl.ImplantSQL(SQL, mCID, mCID & mBillNr, mBilldate, mZahlbetrag, za.ZahlWegBetrag, za.Zahlweg, za.ZahlWegGruppe, za.ZahlWegText, Adresse, mKontoNr, Ausgebucht)
						Con.ExecuteNQ(SQL)
					End If
				Next
			End If
		End If
		'Bei Gutschriften die Original Buche Löschen
		If mIsGutschrift = True And mGutschriftBillNr <> "" Then
			SQL = Fl.ImplantSQL("DELETE FROM OPVerwaltung WHERE BillNr={$};", mGutschriftBillNr)
			Con.ExecuteNQ(SQL)
		End If
	End Sub

	''' <summary>
	''' Joins the non-empty trimmed parts, each followed by a space, so the result ends in a space.
	''' Street line breaks become one line: CR turns into a space and LF is dropped, e.g. Hauptstr.
	''' 1, CR LF, Hof gives Hauptstr. 1 Hof.
	''' </summary>
	Private Function MachAdresszeile() As String
		Dim temp As New Text.StringBuilder(100)
		Dim work As Text.StringBuilder
		work = temp
		If Not Fl.IsLeerStr(Anrede) Then
			work.Append(Anrede.Trim & " ")
		End If
		If Not Fl.IsLeerStr(Titel) Then
			work.Append(Titel.Trim & " ")
		End If
		If Not Fl.IsLeerStr(Vorname) Then
			work.Append(Vorname.Trim & " ")
		End If
		If Not Fl.IsLeerStr(Name1) Then
			work.Append(Name1.Trim & " ")
		End If
		If Not Fl.IsLeerStr(Name2) Then
			work.Append(Name2.Trim & " ")
		End If
		Dim tmpStr As String
		If Not Fl.IsLeerStr(Strasse) Then
			tmpStr = Strasse.Replace(Chr(13), " "c)
			tmpStr = tmpStr.Replace(Chr(10), "")
			work.Append(tmpStr.Trim & " ")
		End If
		If Not Fl.IsLeerStr(PLZ) Then
			work.Append(PLZ.Trim & " ")
		End If
		If Not Fl.IsLeerStr(Ort) Then
			work.Append(Ort.Trim & " ")
		End If
		work = Nothing
		Return temp.ToString
	End Function

	''' <summary>
	''' Duckart 0 prints directly.
	''' </summary>
	Friend Sub PrintBill(DocumentName As String, Storno As Boolean)
		DruckeRechnung(DocumentName, 0, , Storno)
	End Sub

	''' <summary>
	''' Duckart 1 opens a preview, never with the storno flag.
	''' </summary>
	Friend Sub PrintVorschau(DocumentName As String)
		DruckeRechnung(DocumentName, 1)
	End Sub
	''' <summary>
	''' Duckart 2 prints through the given dialog.
	''' </summary>
	Friend Sub PrintDuckerauswahl(DocumentName As String, pd As Windows.Forms.PrintDialog, Storno As Boolean)
		DruckeRechnung(DocumentName, 2, pd, Storno)
	End Sub
	''' <summary>
	''' Resolves all tokens and cloned zones through FuelleVariablen, then hands the layout to
	''' ClsPrint with the copy flag and the QR text; a layout that does not load prints nothing.
	''' </summary>
	Private Sub DruckeRechnung(DocumentName As String, Duckart As Integer, Optional pd As Windows.Forms.PrintDialog = Nothing, Optional Storno As Boolean = False)
		Dim pp As New ClsPrintParm
		Dim Dn As ClsDruckDocument
		Dn = pp.LoadDocument(DocumentName, 2)
		If Not Dn Is Nothing Then
			FuelleVariablen(Dn)
			Dim pr As New ClsPrint(Dn, Me.Kopie, Storno)
			pr.QRCode = Me.mQRCodeText
			If Duckart = 0 Then
				pr.Print()
			ElseIf Duckart = 1 Then
				pr.PrintPreview()
			ElseIf Duckart = 2 Then
				pr.PrintDialog(pd)
			End If
			pr.Dispose()
			Dn = Nothing
		End If
	End Sub

	''' <summary>
	''' Resolves every non-exclusive zone and the exclusive receiver address zone, then builds one
	''' guest block per guest in Mitte1 from template zones and clones. Finally it reorders
	''' MitteFuss1: each table zone is removed and put back at the running position Zi only when it
	''' has rows, so empty tables disappear and filled ones follow in fixed order.
	''' </summary>
	Private Sub FuelleVariablen(Document As ClsDruckDocument)
		Dim Dz As ClsDruckZone
		Dim dj As ClsDruckObject
		Dim TestZone As ClsDruckZone
		For Each db As ClsDruckBereich In Document.Bereiche
			For Each Dz In db.Zonen
				If Not Dz.Exklusiv Then
					For Each dj In Dz.Objecte
						TauscheVariablenAlle(dj, Dz.ZonenTyp, 0)
					Next
				Else
					If Dz.ZonenTyp = drZonenTypen.ReceiverAdresse Then
						For Each dj In Dz.Objecte
							TauscheVariablenAlle(dj, Dz.ZonenTyp, 0)
						Next
					End If
				End If
			Next
		Next
		TestZone = Nothing
		Dim i As Integer
		Dim j As Integer
		' Counts guests after the first; once above zero the row template is never reused, so
		' every later row is a clone.
		Dim ij As Integer = 0
		Dim dji As ClsDruckZone
		' Guest header template in Mitte1; the first guest fills it, later guests get clones.
		Dz = Document.Bereiche(drBereichsTypen.Mitte1).Zonen(drZonenTypen.TargetGastBill) 'Block Gast
		If GuestItems.Count > 0 Then
			For i = 0 To GuestItems.Count - 1 'Schleife Für Grupierung
				BillTargetGast = GuestItems(i)
				' NurTotal prints each guest's per-bill entry, otherwise its per-date entries;
				' PostenSort picks group rows over post rows.
				If mNurTotal Then
					If BillTargetGast.TotalSummen.Count > 0 Then
						If i = 0 Then
							dji = Dz
							TestZone = Dz
						Else
							' A later guest's header clone is appended at the end of Mitte1, after
							' the previous guest's rows.
							dji = Me.InsertNewZoneInBereich(TestZone, drBereichsTypen.Mitte1, Document)
							ij += 1
						End If
						For Each dj In dji.Objecte
							TauscheVariablenAlle(dj, dji.ZonenTyp, 0)
						Next
					End If
					Dz = Document.Bereiche(drBereichsTypen.Mitte1).Zonen(drZonenTypen.BillPosten)
					If BillTargetGast.TotalSummen.Count > 0 Then
						For j = 0 To BillTargetGast.TotalSummen.Count - 1
							Dim Datum As Date = BillTargetGast.TotalSummen(j).Datum
							Dim AnzahlItems As Integer
							If mPostenSort Then
								AnzahlItems = BillTargetGast.TotalSummen(j).GetGruppensummen.Count - 1
							Else
								AnzahlItems = BillTargetGast.TotalSummen(j).GetPostenSummen.Count - 1
							End If
							For k As Integer = 0 To AnzahlItems
								If mPostenSort Then
									BillSummenVariablen = BillTargetGast.TotalSummen(j).GetGruppensummen.Item(k)
								Else
									BillSummenVariablen = BillTargetGast.TotalSummen(j).GetPostenSummen.Item(k)
								End If
								' Only the very first row fills the template; TauscheVariablenAlle
								' writes TextReal and leaves Text, so later clones still copy the
								' tokens.
								If (j = 0 And k = 0) And ij = 0 Then
									dji = Dz
								Else
									dji = Me.InsertNewZoneInBereich(Dz, drBereichsTypen.Mitte1, Document)
								End If
								For Each dj In dji.Objecte
									TauscheVariablenAlle(dj, dji.ZonenTyp, 0)
								Next
							Next
						Next
					End If
				Else
					If BillTargetGast.DatumSummen.Count > 0 Then
						If i = 0 Then
							dji = Dz
							TestZone = Dz
						Else
							dji = InsertNewZoneInBereich(TestZone, drBereichsTypen.Mitte1, Document)
							ij += 1
						End If
						For Each dj In dji.Objecte
							TauscheVariablenAlle(dj, dji.ZonenTyp, 0)
						Next
					End If
					Dz = Document.Bereiche(drBereichsTypen.Mitte1).Zonen(drZonenTypen.BillPosten)
					If BillTargetGast.DatumSummen.Count > 0 Then
						' Hier geht es los mit den Gäste
						For j = 0 To BillTargetGast.DatumSummen.Count - 1
							Dim Datum As Date = BillTargetGast.DatumSummen(j).Datum
							Dim AnzahlItems As Integer
							If mPostenSort Then
								AnzahlItems = BillTargetGast.DatumSummen(j).GetGruppensummen.Count - 1
							Else
								AnzahlItems = BillTargetGast.DatumSummen(j).GetPostenSummen.Count - 1
							End If
							For k As Integer = 0 To AnzahlItems
								'  Aggregated Billitems durchsausen 
								If mPostenSort Then
									BillSummenVariablen = BillTargetGast.DatumSummen.Item(j).GetGruppensummen.Item(k)
								Else
									BillSummenVariablen = BillTargetGast.DatumSummen.Item(j).GetPostenSummen.Item(k)
								End If
								If (j = 0 And k = 0) And ij = 0 Then
									dji = Dz
								Else
									dji = InsertNewZoneInBereich(Dz, drBereichsTypen.Mitte1, Document)
								End If
								For Each dj In dji.Objecte
									TauscheVariablenAlle(dj, dji.ZonenTyp, 0)
								Next
							Next
						Next
					End If
				End If
			Next
		End If
		If Not TestZone Is Nothing Then TestZone = Nothing

		' The bill total zone is filled once.
		Dz = Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen(drZonenTypen.BillRechnungsbetrag) 'RechnungsBetrag Zone
		For Each dj In Dz.Objecte
			TauscheVariablenAlle(dj, Dz.ZonenTyp, 0)
		Next
		'''''''''''''''''''''''''''''
		'###################################################################################
		Dim Zi As Integer = 1 'Zähler der Aktuellen Position
		Dz = Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen(drZonenTypen.BillTblGastAuslagen) 'Auslage Einfügen
		Dz.IsZusatzZone = True
		Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen.Remove(Dz)
		' Row i of the expense list fills the i-th zone through the Count argument.
		If AuslageItems.Count > 0 Then
			Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen.Insert(Zi, Dz)
			For i = 0 To AuslageItems.Count - 1
				If i = 0 Then
					dji = Dz
				Else
					dji = InsertNewZoneInBereich(Dz, drBereichsTypen.MitteFuss1, Document)
				End If
				For Each dj In dji.Objecte
					TauscheVariablenAlle(dj, dji.ZonenTyp, i)
				Next
			Next
			Zi = Zi + AuslageItems.Count
		End If
		'###################################################################################
		Dz = Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen(drZonenTypen.BillTblTips) 'Block Tip
		Dz.IsZusatzZone = True
		Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen.Remove(Dz)
		If TipItems.Count > 0 Then
			Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen.Insert(Zi, Dz)
			For i = 0 To TipItems.Count - 1
				If i = 0 Then
					dji = Dz
				Else
					dji = InsertNewZoneInBereich(Dz, drBereichsTypen.MitteFuss1, Document)
				End If
				For Each dj In dji.Objecte
					TauscheVariablenAlle(dj, dji.ZonenTyp, i)
				Next
			Next
			Zi = Zi + TipItems.Count
		End If
		'###################################################################################
		Dz = Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen(drZonenTypen.BillTblGutscheine)
		Dz.IsZusatzZone = True
		Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen.Remove(Dz)
		If GutscheinItems.Count > 0 Then
			Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen.Insert(Zi, Dz)
			For i = 0 To GutscheinItems.Count - 1
				If i = 0 Then
					dji = Dz
				Else
					dji = InsertNewZoneInBereich(Dz, drBereichsTypen.MitteFuss1, Document)
				End If
				For Each dj In dji.Objecte
					TauscheVariablenAlle(dj, dji.ZonenTyp, i)
				Next
			Next
			Zi = Zi + GutscheinItems.Count
		End If
		'###################################################################################
		Dz = Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen(drZonenTypen.BillTblAKonto)
		Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen.Remove(Dz)
		If AKontoItems.Count > 0 Then
			Dz.IsZusatzZone = True
			Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen.Insert(Zi, Dz)
			For i = 0 To AKontoItems.Count - 1
				If i = 0 Then
					dji = Dz
				Else
					dji = Me.InsertNewZoneInBereich(Dz, drBereichsTypen.MitteFuss1, Document)
				End If
				For Each dj In dji.Objecte
					TauscheVariablenAlle(dj, dji.ZonenTyp, i)
				Next
			Next
			Zi = Zi + AKontoItems.Count
		End If
		'###################################################################################
		Dz = Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen(drZonenTypen.BillZahlbetrag)
		Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen.Remove(Dz)
		' The amount-to-pay zone appears only when expenses, tips, vouchers or down payments
		' exist; otherwise the bill total stands alone.
		If Not (AuslageItems.Count = 0 And TipItems.Count = 0 And GutscheinItems.Count = 0 And AKontoItems.Count = 0) Then
			Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen.Insert(Zi, Dz)
			Dz.IsZusatzZone = True
			For Each dj In Dz.Objecte
				TauscheVariablenAlle(dj, Dz.ZonenTyp, 0)
			Next
			Zi = Zi + 1
		End If
		'###################################################################################
		Dz = Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen(drZonenTypen.BillVatTolal)  ' von Tblvats neue extra Zone 
		Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen.Remove(Dz)
		Dz.IsZusatzZone = True
		Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen.Insert(Zi, Dz)
		Zi = Zi + 1
		'###################################################################################
		Dz = Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen(drZonenTypen.BillTblVats)
		Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen.Remove(Dz)
		If BillVats.Count > 0 Then
			Dz.IsZusatzZone = True
			Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen.Insert(Zi, Dz)
			For i = 0 To Me.BillVats.Count - 1
				If i = 0 Then
					dji = Dz
				Else
					dji = InsertNewZoneInBereich(Dz, drBereichsTypen.MitteFuss1, Document)
				End If
				For Each dj In dji.Objecte
					TauscheVariablenAlle(dj, dji.ZonenTyp, i)
				Next
			Next
			Zi = Zi + BillVats.Count
		End If
		'###################################################################################
		Dz = Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen(drZonenTypen.BillTblZahlarten)
		Dz.IsZusatzZone = True
		If ZahlartItems.Count > 0 Then
			For i = 0 To ZahlartItems.Count - 1
				If i = 0 Then
					dji = Dz
				Else
					dji = InsertNewZoneInBereich(Dz, drBereichsTypen.MitteFuss1, Document)
				End If
				For Each dj In dji.Objecte
					TauscheVariablenAlle(dj, dji.ZonenTyp, i)
				Next
			Next
			Zi = Zi + ZahlartItems.Count
		Else

			Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen.Remove(Dz)
		End If
		'###################################################################################
		Dz = Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen(drZonenTypen.BillZahlungsBedingung)
		Dz.IsZusatzZone = True
		' The payment terms zone is resolved only when terms are set.
		If mZahlungsbedingung <> "" Then
			For Each dj In Dz.Objecte
				TauscheVariablenAlle(dj, Dz.ZonenTyp, 0)
			Next
		End If
	End Sub


	''' <summary>
	''' Replaces every bracketed token in the object's Text and writes the result to TextReal,
	''' keeping Text for later clones; the zone type picks the resolver and Count the table row.
	''' E.g. Nr. [BD010] for bill 024123 without signing becomes Nr. 123.
	''' </summary>
	Private Sub TauscheVariablenAlle(Doj As ClsDruckObject, ZonenTyp As drZonenTypen, Optional Count As Integer = 0)
		Dim temp As String = Doj.Text
		' Capacity of twice the text length leaves room for longer values.
		Dim DCopie As New Text.StringBuilder(temp, temp.Length * 2)
		Dim Start As Integer = 1
		Dim Ende As Integer = 0
		Dim Variable As String = ""
		Dim Laenge As Integer = 0
		Dim fVariable As String
		Dim IstImplementierbar As Boolean = False
		Dim IstVariableLeer As Boolean
		IstVariableLeer = False
		' Runs until no further opening bracket is found.
		Do Until 1 > 2
			fVariable = DCopie.ToString
			Ende = 0
			' suche öffnendes Textfeld
			Start = InStr(Start, fVariable, "[")
			Dim T As New Text.StringBuilder
			Dim WordT As Text.StringBuilder = T
			If Start <= 0 Then
				Exit Do
			Else
				Ende = InStr(Start + 1, fVariable, "]")
				If Ende > 0 Then
					Variable = Mid(fVariable, Start, Ende - Start + 1)
					Laenge = Len(Variable)
					IstImplementierbar = False
					' [DC020], [DC021] and [DC022] are stepped over and stay in the text.
					If Variable = "[DC020]" Or Variable = "[DC021]" Or Variable = "[DC022]" Then
						IstImplementierbar = False
					Else
						Select Case ZonenTyp
							Case drZonenTypen.ReceiverAdresse
								WordT.Append(InterpretiereVariableReceiver(Variable))
								IstImplementierbar = True
							Case drZonenTypen.TargetGastBill
								WordT.Append(InterpretiereVariableTargetGast(Variable))
								IstImplementierbar = True
							Case drZonenTypen.BillPosten 'Einzelne Billitems 
								WordT.Append(InterpretiereVariablePosten(Variable))
								IstImplementierbar = True
							Case drZonenTypen.BillTblGastAuslagen ' Zone Für den Auslagen 
								WordT.Append(InterpretiereVariableAuslagen(Variable, Count))
								IstImplementierbar = True
							Case drZonenTypen.BillTblTips 'zone Trinkgeld
								WordT.Append(InterpretiereVariableTip(Variable, Count))
								IstImplementierbar = True
							Case drZonenTypen.BillTblGutscheine 'zone gutscheine
								WordT.Append(InterpretiereVariableGutschein(Variable, Count))
								IstImplementierbar = True
							Case drZonenTypen.BillTblAKonto '#zone AKonten
								WordT.Append(InterpretiereVariableAkonto(Variable, Count))
								IstImplementierbar = True
							Case drZonenTypen.BillTblVats
								WordT.Append(InterpretiereVariableVat(Variable, Count))
								IstImplementierbar = True
							Case drZonenTypen.BillTblZahlarten
								WordT.Append(InterpretiereVariableZahlart(Variable, Count))
								IstImplementierbar = True
							Case Else
								WordT.Append(InterpretiereVariableAllgemein(Variable))
								IstImplementierbar = True
						End Select
					End If
					' Unknown tokens resolve to an empty string and are removed; any empty result
					' marks the whole object's variable as empty.
					If IstImplementierbar Then
						DCopie.Remove(Start - 1, Laenge)
						DCopie.Insert(Start - 1, T)
						If T.Length = 0 Then
							IstVariableLeer = True
						End If
						' Scanning resumes after the inserted value, so brackets inside a value
						' are not resolved again.
						Start = Start + T.Length
					Else
						Start = Start + Laenge
					End If
				Else
					' An opening bracket with no closing one is stepped over.
					Start = Start + 1
				End If
			End If

		Loop
		Doj.VariableIstLeer = IstVariableLeer
		Doj.TextReal = DCopie.ToString
	End Sub

	''' <summary>
	''' Count is the row index into the list; unknown tokens give an empty string.
	''' </summary>
	Private Function InterpretiereVariableZahlart(Variable As String, Count As Integer) As String
		Dim Zahlart As String = ""
		Select Case Variable
			Case "[BZT10]"
				Zahlart = ZahlartItems.Item(Count).Zahlweg
			Case "[BZT11]"
				Zahlart = ZahlartItems.Item(Count).ZahlWegText
			Case "[BZT20]"
				Zahlart = FormatCurrency(ZahlartItems.Item(Count).ZahlWegBetrag)
		End Select
		Return Zahlart
	End Function

	Private Function InterpretiereVariableVat(Variable As String, Count As Integer) As String
		Dim rechnungsText As String = ""
		Select Case Variable
			Case "[BVT10]"
				rechnungsText = BillVats.Item(Count).MwStProzent.ToString
			Case "[BVT20]"
				rechnungsText = BillVats.Item(Count).Bezeichnung
			Case "[BVT30]"
				rechnungsText = FormatCurrency(BillVats.Item(Count).MwstBetrag)
			Case "[BVT40]"
				rechnungsText = FormatCurrency(BillVats.Item(Count).BrtuttoBetrag)
			Case "[BVT50]"
				rechnungsText = FormatCurrency(BillVats.Item(Count).NettoBetrag)
		End Select
		Return rechnungsText
	End Function

	Private Function InterpretiereVariableAkonto(Variable As String, Count As Integer) As String
		Dim AKontoText As String = ""
		Select Case Variable
			Case "[BTK10]"
				AKontoText = AKontoItems.Item(Count).Bezeichnung
			Case "[BTK12]"
				AKontoText = AKontoItems.Item(Count).Anzahl.ToString
			Case "[BTK13]"
				AKontoText = FormatCurrency(AKontoItems.Item(Count).EPreis)
			Case "[BTK14]"
				AKontoText = FormatCurrency(AKontoItems.Item(Count).GPreis)
			Case "[BTK15]"
				AKontoText = AKontoItems.Item(Count).MwStProzent.ToString
			Case "[BTK11]"
				' A date not after MinDatum prints as empty.
				If AKontoItems.Item(Count).Buchdatum > MinDatum Then
					AKontoText = AKontoItems.Item(Count).Buchdatum.ToShortDateString
				Else
					AKontoText = ""
				End If
		End Select
		Return AKontoText
	End Function

	Private Function InterpretiereVariableGutschein(Variable As String, Count As Integer) As String
		Dim GutscheinText As String = ""
		Select Case Variable
			Case "[BTV10]"
				GutscheinText = GutscheinItems.Item(Count).Bezeichnung
			Case "[BTV12]"
				GutscheinText = GutscheinItems.Item(Count).Anzahl.ToString
			Case "[BTV13]"
				GutscheinText = FormatCurrency(GutscheinItems.Item(Count).EPreis)
			Case "[BTV14]"
				GutscheinText = FormatCurrency(GutscheinItems.Item(Count).GPreis)
			Case "[BTV15]"
				GutscheinText = GutscheinItems.Item(Count).BelegNr
			Case "[BTV11]"
				If GutscheinItems.Item(Count).BelegDatum > MinDatum Then
					GutscheinText = GutscheinItems.Item(Count).BelegDatum.ToShortDateString
				Else
					GutscheinText = ""
				End If
		End Select
		Return GutscheinText
	End Function

	Private Function InterpretiereVariableTip(Variable As String, Count As Integer) As String
		Dim TipText As String = ""
		Select Case Variable
			Case "[BTT10]"
				TipText = TipItems.Item(Count).Bezeichnung
			Case "[BTT12]"
				TipText = TipItems.Item(Count).Anzahl.ToString
			Case "[BTT13]"
				TipText = FormatCurrency(TipItems.Item(Count).EPreis)
			Case "[BTT14]"
				TipText = FormatCurrency(TipItems.Item(Count).GPreis)
			Case "[BTT15]"
				TipText = TipItems.Item(Count).MwStProzent.ToString
			Case "[BTT11]"
				If TipItems.Item(Count).Buchdatum > MinDatum Then
					TipText = TipItems.Item(Count).Buchdatum.ToShortDateString
				Else
					TipText = ""
				End If
		End Select
		Return TipText
	End Function

	Private Function InterpretiereVariableAuslagen(Variable As String, Count As Integer) As String
		Dim AuslagenText As String = ""
		Select Case Variable
			Case "[BTA10]"
				AuslagenText = AuslageItems.Item(Count).Bezeichnung
			Case "[BTA12]"
				AuslagenText = AuslageItems.Item(Count).Anzahl.ToString
			Case "[BTA13]"
				AuslagenText = FormatCurrency(AuslageItems.Item(Count).EPreis)
			Case "[BTA14]"
				AuslagenText = FormatCurrency(AuslageItems.Item(Count).GPreis)
			Case "[BTA15]"
				AuslagenText = AuslageItems.Item(Count).BelegNr
			Case "[BTA11]"
				If AuslageItems.Item(Count).Buchdatum > MinDatum Then
					AuslagenText = AuslageItems.Item(Count).Buchdatum.ToShortDateString
				Else
					AuslagenText = ""
				End If
		End Select
		Return AuslagenText
	End Function

	''' <summary>
	''' Reads the current BillSummenVariablen row; [BP045] and [BP046] turn its VAT keys into slot
	''' percentages.
	''' </summary>
	Private Function InterpretiereVariablePosten$(Variable$)
		Dim Posten As String = ""
		Select Case Variable
			Case "[BP015]"
				Posten = Me.BillSummenVariablen.Bezeichnung
			Case "[BP016]"
				Posten = Me.BillSummenVariablen.Zusatztext
			Case "[BP020]"
				Posten = Me.BillSummenVariablen.Anzahl.ToString
			Case "[BP025]"
				Posten = FormatCurrency(Me.BillSummenVariablen.EPreis)
			Case "[BP030]"
				Posten = FormatCurrency(Me.BillSummenVariablen.GPreis)
			Case "[BP040]"
				Posten = Me.BillSummenVariablen.MwstKy.ToString
			Case "[BP041]"
				Posten = Me.BillSummenVariablen.MwstKyZusatz.ToString
			Case "[BP050]"
				Posten = Me.BillSummenVariablen.Buchdatum
			Case "[BP045]"
				Posten = Me.Mwst(BillSummenVariablen.MwstKy).Prozent.ToString
			Case "[BP046]"
				Posten = Me.Mwst(BillSummenVariablen.MwstKyZusatz).Prozent.ToString
			Case "[BP054]"
				Posten = Me.BillSummenVariablen.RabattProzent.ToString
			Case "[BP055]"
				Posten = FormatCurrency(Me.BillSummenVariablen.RabattBetrag)
		End Select
		Return Posten
	End Function

	''' <summary>
	''' Reads the guest currently set in BillTargetGast.
	''' </summary>
	Private Function InterpretiereVariableTargetGast(Variable As String) As String
		Dim Gast As String = ""
		Dim OS As Boolean = False
		Select Case Variable
			Case "[GT010]"
				Gast = Me.BillTargetGast.Anrede
			Case "[GT015]"
				Gast = Me.BillTargetGast.Titel
			Case "[GT020]"
				Gast = Me.BillTargetGast.Vorname
			Case "[GT025]" 'Gastname
				Gast = Me.BillTargetGast.Name1
			Case "[GT030]"
				Gast = Me.BillTargetGast.Name2
			Case "[GT035]"
				Gast = Me.BillTargetGast.Strasse
			Case "[GT040]"
				Gast = Me.BillTargetGast.PLZ
			Case "[GT045]"
				Gast = Me.BillTargetGast.Ort
			Case "[GT050]"
				Gast = Me.BillTargetGast.Nation
			Case "[GT051]"
				Gast = Me.BillTargetGast.NationKurz
			Case "[GT055]"
				Gast = Me.BillTargetGast.Land
			Case "[GT056]"
				Gast = Me.BillTargetGast.LandKurz
			Case "[GT057]"
				Gast = Me.BillTargetGast.NullBelegNr
			Case "[GT060]"
				If Me.BillTargetGast.Anreise > MinDatum Then
					Gast = Me.BillTargetGast.Anreise.ToShortDateString
				Else
					Gast = ""
				End If
			Case "[GT070]"
				' The departure date prints only when the arrival date is after MinDatum.
				If Me.BillTargetGast.Anreise > MinDatum Then
					Gast = Me.BillTargetGast.Abreise.ToShortDateString
				Else
					Gast = ""
				End If
			Case "[GT080]"
				Gast = Me.BillTargetGast.AktuellesZimmer
			Case "[GT085]"
				Gast = Me.BillTargetGast.AktuelleKategorie
			Case "[GT090]"
				Gast = Me.BillTargetGast.ReservierungsNr
			Case "[GT091]"
				' Discount formatted with F, two decimals.
				Gast = Format(Me.BillTargetGast.Rabatt, "F")
			Case "[GT100]"
				Gast = Me.BillTargetGast.AdressZeile
		End Select
		Return Gast
	End Function

	''' <summary>
	''' Receiver address fields and the bill's tax numbers.
	''' </summary>
	Private Function InterpretiereVariableReceiver$(Variable$)
		Dim Receiver As String = ""
		Select Case Variable
			Case "[GA010]"
				Receiver = Me.Anrede
			Case "[GA015]"
				Receiver = Me.Titel
			Case "[GA020]"
				Receiver = Me.Vorname
			Case "[GA025]" 'Gastname
				Receiver = Me.Name1
			Case "[GA030]"
				Receiver = Me.Name2
			Case "[GA035]"
				Receiver = Me.Strasse
			Case "[GA040]"
				Receiver = Me.PLZ
			Case "[GA045]"
				Receiver = Me.Ort
			Case "[GA050]"
				Receiver = Me.Nation
			Case "[GA051]"
				Receiver = Me.NationKurz
			Case "[GA055]"
				Receiver = Me.Land
			Case "[GA056]"
				Receiver = Me.LandKurz
			Case "[GA060]"
				Receiver = Me.UmsatzsteuerID
			Case "[GA065]"
				Receiver = Me.SteuerNr
		End Select
		Return Receiver
	End Function

	''' <summary>
	''' Company, receiver, date, bill and TSE tokens; the [GA...] codes repeat the receiver ones so
	''' they work in any zone type.
	''' </summary>
	Private Function InterpretiereVariableAllgemein(Variable As String) As String
		Dim temp As String = "" ' ersetzten Text 
		Select Case Variable
			Case "[CA025]"
				temp = Ca.Name1
			Case "[CA030]"
				temp = Ca.Name2
			Case "[CA035]"
				temp = Ca.Strasse
			Case "[CA040]" 'Postleitzahl
				temp = Ca.PLZ
			Case "[CA045]" 'Ort
				temp = Ca.Ort
			Case "[CA050]"
				temp = Ca.Nation
			Case "[CA051]"
				temp = Ca.NationKurz
			Case "[CA055]"
				temp = Ca.Land
			Case "[CA056]"
				temp = Ca.LandKurz
			Case "[CAA10]"
				temp = Ca.Absender
			Case "[CC010]"
				temp = Ca.Telefon
			Case "[CC020]"
				temp = Ca.TeleFax
			Case "[CC030]"
				temp = Ca.Mobile
			Case "[CC040]"
				temp = Ca.EMail
			Case "[CC050]"
				temp = Ca.URL
			Case "[CB010]"
				temp = Ca.Bank1
			Case "[CB011]"
				temp = Ca.Konto1
			Case "[CB012]"
				temp = Ca.BLZ1
			Case "[CB013]"
				temp = Ca.Iban1
			Case "[CB014]"
				temp = Ca.BIC1
			Case "[CB020]"
				temp = Ca.Bank2
			Case "[CB021]"
				temp = Ca.Konto2
			Case "[CB022]"
				temp = Ca.BLZ2
			Case "[CB023]"
				temp = Ca.Iban2
			Case "[CB024]"
				temp = Ca.BIC2
			Case "[CV010]"
				temp = Ca.Steuernummer
			Case "[CV020]"
				temp = Ca.UmsatzSteuerID
			Case "[GA010]"
				temp = Me.Anrede
			Case "[GA015]"
				temp = Me.Titel
			Case "[GA020]"
				temp = Me.Vorname
			Case "[GA025]" 'Gastname
				temp = Me.Name1
			Case "[GA030]"
				temp = Me.Name2
			Case "[GA035]"
				temp = Me.Strasse
			Case "[GA040]"
				temp = Me.PLZ
			Case "[GA045]"
				temp = Me.Ort
			Case "[GA050]"
				temp = Me.Nation
			Case "[GA051]"
				temp = Me.NationKurz
			Case "[GA055]"
				temp = Me.Land
			Case "[GA056]"
				temp = Me.LandKurz
			Case "[GA100]"
				temp = Me.Briefanrede
			Case "[DC010]"
				temp = Cnf.UserKurzzeichen
			Case "[DC030]" 'Datum heute
				temp = Now.ToShortDateString
			Case "[DC040]" 'Datum heute
				temp = Now.ToLongDateString
			Case "[BD010]"
				' Previews print mVorschauText; with signing on, the number without type digit;
				' otherwise only the counter, e.g. 024123 gives 24123 or 123.
				If Me.mBillNrInt < 0 Then
					temp = mVorschauText
				ElseIf Fl.Signatur_SignierungAktiviert(True) Then
					temp = Me.mBillNr.Substring(1)
				Else
					If mBillNr.Length > 3 Then
						temp = Me.mBillNr.Substring(3)
					End If
				End If
			Case "[BD015]"
				If Me.mBillNrInt < 0 Then
					temp = mVorschauText
				Else
					temp = Me.mBillNr.Substring(1)
				End If
			Case "[BD020]"
				temp = Me.mBilldate.ToShortDateString
			Case "[BD030]"
				temp = FormatCurrency(Me.mBrutto)
			Case "[BD035]"
				temp = FormatCurrency(Me.mNetto)
			Case "[BD040]"
				temp = FormatCurrency(Me.mZahlbetrag)
			Case "[BD050]"
				temp = FormatCurrency(Me.mMwstBetrag)
			Case "[BD060]"
				temp = mFussText
			Case "[BD061]"
				' Derived from the QR text through Fl.GetOCRCode.
				temp = Fl.GetOCRCode(Me.mQRCodeText)
			Case "[BD062]"
				temp = Fl.GetCashboxID()
			Case "[BD063]"
				' Status 2 appends a failure line, worded as a second copy when the bill is a
				' copy.
				If Me.mFiskalStatus = 2 Then
					If mKopie Then
						temp = mFiskalCaption & vbCrLf & "Zweitschrift, elektronisches Aufzeichnungssystem ausgefallen"
					Else
						temp = mFiskalCaption & vbCrLf & "Elektronisches Aufzeichnungssystem ausgefallen"
					End If
				Else
					temp = mFiskalCaption
				End If
			Case "[BD064]"
				If mNullBeleg Then
					temp = mSigBezeichnung
				End If
			Case "[BD070]"
				temp = Me.mZusatztext
			' [TS060] to [TS070] print account-level data; [TS062] and [TS071] to [TS075] print
			' the bill's final transaction data.
			Case "[TS060]" 'TSE Transaktionsnummer
				temp = mTSETransactionID
			Case "[TS061]" 'TSE Signaturzaehler
				temp = mTSETransactionCounter.ToString()
			Case "[TS062]" 'TSE Signatur
				temp = mTSEFinalSignatur
			Case "[TS063]" 'TSE Begin
				temp = mTSEBegin
			Case "[TS064]" 'TSE Finish
				temp = mTSEFinish
			Case "[TS065]"
				temp = mTSESerialNumber
			Case "[TS066]"
				temp = mTSESigAlgorithm
			Case "[TS067]"
				temp = mTSEDateFormat
			Case "[TS068]"
				temp = mTSEPublicKey
			Case "[TS069]"
				temp = mTSEStatus.ToString
			Case "[TS070]"
				temp = mTSECaption
			Case "[TS071]"
				temp = mTSEFinalTRANSID
			Case "[TS072]"
				temp = mTSEFinalSignaturCounter.ToString
			Case "[TS073]"
				temp = mTSEFinalBEGIN
			Case "[TS074]"
				temp = mTSEFinalEND
			Case "[TS075]"
				temp = mTSEFinalCaption
			Case "[TS076]"
				Dim RueckgabeString As String = ""
				' Second field split on semicolons; in a German QR text from Get_QRCodeSignaturDE
				' that is the client ID. A text without a semicolon throws on index 1, which is
				' caught, and the token stays empty.
				If Not Me.mQRCodeText = "" Then
					Try
						RueckgabeString = Me.mQRCodeText.Split(";")(1)
					Catch ex As Exception
						gbl_ErrorBehandelt = True
					End Try
				End If
				temp = RueckgabeString
			Case "[BB010]"
				' Prints net in net mode, gross otherwise.
				If Cnf.Netto Then
					temp = FormatCurrency(Me.mNetto)
				Else
					temp = FormatCurrency(Me.mBrutto)
				End If
			Case "[BZB10]"
				temp = FormatCurrency(Me.mZahlbetrag)
			Case "[BVG10]"
				temp = FormatCurrency(Me.mMwstBetrag)
			Case "[BZB20]"
				temp = Me.mZahlungsbedingungsText
		End Select
		Return temp
	End Function

	''' <summary>
	''' Clones a template zone with all its objects, inserts it and returns it; objects get the
	''' template's Text, so the clone is resolved afresh. Outside Mitte1, with zones A, T, T', B and
	''' template T at 1, the index starts at 2, T' moves it to 3, and the clone goes before B.
	''' </summary>
	Private Function InsertNewZoneInBereich(VorZone As ClsDruckZone, BereichsTyp As drBereichsTypen, doc As ClsDruckDocument) As ClsDruckZone

		Dim TempZone As New ClsDruckZone
		Dim dz As ClsDruckObject
		Dim NeueIndex As Integer
		Dim newObject As ClsDruckObject
		With TempZone
			' The clone's Top is reset to 0.
			.Top = 0
			.Width = VorZone.Width
			.Height = VorZone.Height
			.Left = VorZone.Left
			.BackColor = VorZone.BackColor
			.Forecolor = VorZone.Forecolor
			.Frame = VorZone.Frame
			.IsZusatzZone = True
			.ZonenTyp = VorZone.ZonenTyp
			.Picture = VorZone.Picture
			' In Mitte1 clones go to the end of the area. Elsewhere they go after the template
			' and its earlier clones.
			If BereichsTyp = drBereichsTypen.Mitte1 Then
				NeueIndex = doc.Bereiche(BereichsTyp).Zonen.Count
			Else
				NeueIndex = doc.Bereiche(BereichsTyp).Zonen.IndexOf(VorZone) + 1
				Dim zPos As Integer = 0
				For Each zz As ClsDruckZone In doc.Bereiche(BereichsTyp).Zonen
					If zPos = NeueIndex AndAlso zz.ZonenTyp = VorZone.ZonenTyp Then NeueIndex += 1
					zPos += 1
				Next
			End If
			.Index = NeueIndex
			doc.Bereiche(BereichsTyp).Zonen.Insert(NeueIndex, TempZone)
			' Objects are copied field by field, including Font.
			For Each dz In VorZone.Objecte
				newObject = New ClsDruckObject
				newObject.ObjectTyp = dz.ObjectTyp
				newObject.Ausrichtung = dz.Ausrichtung
				newObject.Font = dz.Font
				newObject.Forecolor = dz.Forecolor
				newObject.Left = dz.Left
				newObject.Height = dz.Height
				newObject.Top = dz.Top
				newObject.Width = dz.Width
				newObject.NoPrintIsVarEmpty = dz.NoPrintIsVarEmpty
				newObject.PictureName = dz.PictureName
				newObject.Text = dz.Text
				newObject.Ausrichtung = dz.Ausrichtung
				newObject.Index = dz.Index
				newObject.Strech = dz.Strech
				newObject.LinienFarbe = dz.LinienFarbe
				newObject.LinienBreite = dz.LinienBreite
				.Objecte.Add(newObject)
			Next
		End With
		Return TempZone
	End Function

	Public Property WorkstationID As String
		Get
			Return mWorkstationID
		End Get
		Set(ByVal value As String) 'Alles übernehmen
			mWorkstationID = value
		End Set
	End Property

	''' <summary>
	''' True after a zero-value start, collective or annual receipt got a nonzero signing status.
	''' </summary>
	Public ReadOnly Property SignaturAusfall As Boolean
		Get
			Return mSignatureAusfall
		End Get
	End Property
	''' <summary>
	''' Set on each save from the item hash.
	''' </summary>
	Public Property Hashcode As String
		Get
			Return mHashCode
		End Get
		Set(value As String) 'Alles übernehmen
			mHashCode = value
		End Set
	End Property

	Friend Property QRCodeDateiName As String
		Get
			Return mQRCodeDateiName
		End Get
		Set(ByVal value As String) 'Alles übernehmen
			mQRCodeDateiName = value
		End Set
	End Property

	Friend Property PaypalID As String
		Get
			Return mPaypalID
		End Get
		Set(ByVal value As String) 'Alles übernehmen
			mPaypalID = value
		End Set
	End Property
	Friend Property KontoNr As Integer
		Get
			Return mKontoNr
		End Get
		Set(ByVal value As Integer) 'Alles übernehmen
			mKontoNr = value
		End Set
	End Property

	''' <summary>
	''' Negative for preview bills.
	''' </summary>
	Friend Property BillNrInt As Integer
		Get
			Return mBillNrInt
		End Get
		Set(ByVal value As Integer) 'Alles übernehmen
			mBillNrInt = value
		End Set
	End Property

	Friend Property IsGutschrift As Boolean
		Get
			Return mIsGutschrift
		End Get
		Set(ByVal value As Boolean) 'Alles übernehmen
			mIsGutschrift = value
		End Set
	End Property

	''' <summary>
	''' Passed through Fl.TeststringLen with limit 10.
	''' </summary>
	Friend Property GutschriftBillNr As String
		Get
			Return mGutschriftBillNr
		End Get
		Set(ByVal value As String) 'Alles übernehmen
			mGutschriftBillNr = Fl.TeststringLen(value, 10)
		End Set
	End Property

	''' <summary>
	''' Limit 255 via Fl.TeststringLen; printed by [BD070].
	''' </summary>
	Friend Property Zusatztext As String
		Get
			Return mZusatztext
		End Get
		Set(ByVal value As String)
			mZusatztext = Fl.TeststringLen(value, 255)
		End Set
	End Property

	''' <summary>
	''' Limit 20; printed by [GA060].
	''' </summary>
	Friend Property UmsatzsteuerID As String
		Get
			Return mUmsatzSteuerID
		End Get
		Set(ByVal value As String)
			mUmsatzSteuerID = Fl.TeststringLen(value, 20)
		End Set
	End Property

	''' <summary>
	''' Limit 20; printed by [GA065].
	''' </summary>
	Friend Property SteuerNr As String
		Get
			Return mSteuerNr
		End Get
		Set(ByVal value As String)
			mSteuerNr = Fl.TeststringLen(value, 20)
		End Set
	End Property

	Friend Property RabattBetrag As Decimal
		Get
			Return mRabattBetrag
		End Get
		Set(ByVal value As Decimal)
			mRabattBetrag = value
		End Set
	End Property

	''' <summary>
	''' Set by GetKonto and GetBill for numbered bills; while true, SaveRechnung neither rewrites
	''' child rows nor signs.
	''' </summary>
	Friend Property Kopie As Boolean
		Get
			Return mKopie
		End Get
		Set(ByVal value As Boolean)
			mKopie = value
		End Set
	End Property

	''' <summary>
	''' 0 versus any other value selects counter column, cash book text and the number's first
	''' digit.
	''' </summary>
	Friend Property BillType As Integer
		Get
			Return mBillType
		End Get
		Set(ByVal value As Integer)
			mBillType = value
		End Set
	End Property

	Friend Property UserID As String
		Get
			Return mUserID
		End Get
		Set(ByVal value As String) 'Alles übernehmen
			mUserID = value
		End Set
	End Property

	Friend Property PostenSort As Boolean
		Get
			Return mPostenSort
		End Get
		Set(ByVal value As Boolean) 'Alles übernehmen
			mPostenSort = value
		End Set
	End Property

	Friend Property NurTotal As Boolean
		Get
			Return mNurTotal
		End Get
		Set(ByVal value As Boolean) 'Alles übernehmen
			mNurTotal = value
		End Set
	End Property

	''' <summary>
	''' Limit 255; printed by [BD060].
	''' </summary>
	Friend Property FussText As String
		Get
			Return mFussText
		End Get
		Set(ByVal value As String)
			mFussText = Fl.TeststringLen(value, 255)
		End Set
	End Property

	''' <summary>
	''' Limit 20; a non-empty value enables the payment terms zone.
	''' </summary>
	Friend Property Zahlungsbedingung As String
		Get
			Return mZahlungsbedingung
		End Get
		Set(ByVal value As String)
			mZahlungsbedingung = Fl.TeststringLen(value, 20)
		End Set
	End Property

	''' <summary>
	''' Limit 100; printed by [BZB20].
	''' </summary>
	Friend Property ZahlungsbedingungsText As String
		Get
			Return mZahlungsbedingungsText
		End Get
		Set(ByVal value As String)
			mZahlungsbedingungsText = Fl.TeststringLen(value, 100)
		End Set
	End Property

	Friend Property Gutschein As Decimal
		Get
			Return mGutschein
		End Get
		Set(ByVal value As Decimal) 'Alles übernehmen
			mGutschein = value
		End Set
	End Property

	Friend Property Auslage As Decimal
		Get
			Return mAuslage
		End Get
		Set(ByVal value As Decimal) 'Alles übernehmen
			mAuslage = value
		End Set
	End Property


	Friend Property GastID As Integer
		Get
			Return mGastID
		End Get
		Set(ByVal value As Integer) 'Alles übernehmen
			mGastID = value
		End Set
	End Property

	Friend Property GastArt As Gastarten
		Get
			Return mGastArt
		End Get
		Set(ByVal value As Gastarten) 'Alles übernehmen
			mGastArt = value
		End Set
	End Property

	Friend Property BillDate As Date
		Get
			Return mBilldate
		End Get
		Set(ByVal value As Date)
			mBilldate = value
		End Set
	End Property

	''' <summary>
	''' Without the CID prefix.
	''' </summary>
	Friend Property BillNr As String
		Get
			Return mBillNr
		End Get
		Set(ByVal value As String)
			mBillNr = value
		End Set
	End Property

	Friend Property Brutto As Decimal
		Get
			Return mBrutto
		End Get
		Set(ByVal value As Decimal)
			mBrutto = value
		End Set
	End Property

	Friend Property Netto As Decimal
		Get
			Return mNetto
		End Get
		Set(ByVal value As Decimal)
			mNetto = value
		End Set
	End Property

	Friend Property Zahlbetrag() As Decimal
		Get
			Return mZahlbetrag
		End Get
		Set(ByVal Value As Decimal)
			mZahlbetrag = Value
		End Set
	End Property

	Friend Property MwstBetrag() As Decimal
		Get
			Return mMwstBetrag
		End Get
		Set(ByVal Value As Decimal)
			mMwstBetrag = Value
		End Set
	End Property

	''' <summary>
	''' Total of down-payment lines, added to the amount to pay.
	''' </summary>
	Friend Property aConto() As Decimal
		Get
			Return mAConto
		End Get
		Set(ByVal Value As Decimal)
			mAConto = Value
		End Set
	End Property

	Friend Property Tip() As Decimal
		Get
			Return mTip
		End Get
		Set(ByVal Value As Decimal)
			mTip = Value
		End Set
	End Property

	''' <summary>
	''' Start, collective and annual designations change signing of zero-value receipts; [BD064]
	''' prints it.
	''' </summary>
	Friend Property SigBezeichnung() As String
		Get
			Return mSigBezeichnung
		End Get
		Set(ByVal Value As String)
			mSigBezeichnung = Value
		End Set
	End Property

	''' <summary>
	''' Built during signing, handed to ClsPrint, and read by [TS076] and [BD061].
	''' </summary>
	Friend Property QRCodeText() As String
		Get
			Return mQRCodeText
		End Get
		Set(ByVal Value As String)
			mQRCodeText = Value
		End Set
	End Property

	''' <summary>
	''' Affects the cumulative signing path and the [BD064] token.
	''' </summary>
	Friend Property NullBeleg() As Boolean
		Get
			Return mNullBeleg
		End Get
		Set(ByVal Value As Boolean)
			mNullBeleg = Value
		End Set
	End Property

	Public Property SignaturZerstoeren As Boolean
		Get
			Return mSignaturZerstoeren
		End Get
		Set(ByVal value As Boolean)
			mSignaturZerstoeren = value
		End Set
	End Property
	''' <summary>
	''' Set by signing or reloaded from the stored bill.
	''' </summary>
	Public ReadOnly Property Fiskalstatus As Integer
		Get
			Return mFiskalStatus
		End Get
	End Property
	''' <summary>
	''' Account-level TSE fields, loaded from KontenSignatur.
	''' </summary>
	Public Property TSEStatus As Integer
		Get
			Return mTSEStatus
		End Get
		Set(ByVal value As Integer)
			mTSEStatus = value
		End Set
	End Property
	Public Property TSECaption As String
		Get
			Return mTSECaption
		End Get
		Set(ByVal value As String)
			mTSECaption = value
		End Set
	End Property
	Public Property TSETransactionID As String
		Get
			Return mTSETransactionID
		End Get
		Set(ByVal value As String)
			mTSETransactionID = value
		End Set
	End Property
	Public Property TSETransactionCounter As Integer
		Get
			Return mTSETransactionCounter
		End Get
		Set(ByVal value As Integer)
			mTSETransactionCounter = value
		End Set
	End Property
	Public Property SerialNumber As String
		Get
			Return mTSESerialNumber
		End Get
		Set(ByVal value As String)
			mTSESerialNumber = value
		End Set
	End Property
	Public Property TSEPublicKey As String
		Get
			Return mTSEPublicKey
		End Get
		Set(ByVal value As String)
			mTSEPublicKey = value
		End Set
	End Property
	Public Property TSESigAlgorithm As String
		Get
			Return mTSESigAlgorithm
		End Get
		Set(ByVal value As String)
			mTSESigAlgorithm = value
		End Set
	End Property
	Public Property TSEDateFormat As String
		Get
			Return mTSEDateFormat
		End Get
		Set(ByVal value As String)
			mTSEDateFormat = value
		End Set
	End Property
	''' <summary>
	''' Final fields of the bill's own TSE transaction.
	''' </summary>
	Public Property TSEFinalBEGIN As String
		Get
			Return mTSEFinalBEGIN
		End Get
		Set(ByVal value As String)
			mTSEFinalBEGIN = value
		End Set
	End Property
	Public Property TSEFinalEND As String
		Get
			Return mTSEFinalEND
		End Get
		Set(ByVal value As String)
			mTSEFinalEND = value
		End Set
	End Property
	Public Property TSEFinalTRANSID As String
		Get
			Return mTSEFinalTRANSID
		End Get
		Set(ByVal value As String)
			mTSEFinalTRANSID = value
		End Set
	End Property
	Public Property TSEFinalSignaturCounter As Integer
		Get
			Return mTSEFinalSignaturCounter
		End Get
		Set(ByVal value As Integer)
			mTSEFinalSignaturCounter = value
		End Set
	End Property

	Public Property TSEFinalCaption As String
		Get
			Return mTSEFinalCaption
		End Get
		Set(ByVal value As String)
			mTSEFinalCaption = value
		End Set
	End Property
	Public Property TSEFinalSignatur As String
		Get
			Return mTSEFinalSignatur
		End Get
		Set(ByVal value As String)
			mTSEFinalSignatur = value
		End Set
	End Property

	''' <summary>
	''' Builds the process data: type, five turnover buckets and payment sums, joined by ^. Amounts
	''' use F, drop dots and turn commas into dots; under a comma-decimal culture 1234.5 gives
	''' 1234,50, then 1234.50. E.g. 119.00 at 19 and 10.70 at 7, all cash:
	''' Beleg^119.00_10.70_0.00_0.00_0.00^129.70:Bar.
	''' </summary>
	Public Function GET_TSEBillContent(pProcess2 As ClsBill, Optional pProcessType As String = "Kassenbeleg-V1", Optional pProTransType As String = "") As String
		Dim lcSeparator As String = "^"
		Dim lcSeparator2 As String = "_"
		Dim lcSeparator3 As String = ":"
		Dim lcSeparator4 As String = "_"
		Dim lcBar As String = "Bar"
		Dim lcUnbar As String = "Unbar"
		Dim ltTseProcessType As String = pProcessType
		Dim lscTSE_Umsatzzaehler As String = ""
		Dim lscTSE_Zahlarten As String = ""

		' Any type not listed, including the default, maps to Beleg.
		Select Case pProcessType
			Case "Kassenbeleg-V1"
				ltTseProcessType = "Beleg"
			Case "Bestellung-V1"
				ltTseProcessType = "Bestellung-V1"
			Case "SonstigerVorgang-V1"
				ltTseProcessType = "SonstigerVorgang-V1"
			Case Else
				ltTseProcessType = "Beleg"
		End Select


		Dim lecTseBetrag_1stufe As Decimal = 0
		Dim lecTseBetrag_2stufe As Decimal = 0
		Dim lecTseBetrag_13prozent As Decimal = 0
		Dim lecTseBetrag_0prozent As Decimal = 0
		Dim lecTseBetrag_Sonder As Decimal = 0
		' Buckets group rates 19 or 16, 7 or 5, 10.7, 5.5 and the rest; the Fl.GetSonderBillItems
		' amount is added to the last.
		For Each vt As clsBillVat In pProcess2.BillVats
			Select Case vt.MwStProzent
				Case 19, 16
					lecTseBetrag_1stufe = lecTseBetrag_1stufe + vt.BrtuttoBetrag
				Case 7, 5
					lecTseBetrag_2stufe = lecTseBetrag_2stufe + vt.BrtuttoBetrag
				Case 10.7F
					lecTseBetrag_13prozent = lecTseBetrag_13prozent + vt.BrtuttoBetrag
				Case 5.5F
					lecTseBetrag_0prozent = lecTseBetrag_0prozent + vt.BrtuttoBetrag
				Case Else
					lecTseBetrag_Sonder = lecTseBetrag_Sonder + vt.BrtuttoBetrag
			End Select
		Next

		''##############################################'
		'Betrag von null Belegen
		''##############################################'
		lecTseBetrag_Sonder = lecTseBetrag_Sonder + Fl.GetSonderBillItems(mBillNr, True)

		lscTSE_Umsatzzaehler = lecTseBetrag_1stufe.ToString("F").Replace(".", "").Replace(",", ".") & lcSeparator2 _
	  & lecTseBetrag_2stufe.ToString("F").Replace(".", "").Replace(",", ".") & lcSeparator2 _
	  & lecTseBetrag_13prozent.ToString("F").Replace(".", "").Replace(",", ".") & lcSeparator2 _
	  & lecTseBetrag_0prozent.ToString("F").Replace(".", "").Replace(",", ".") & lcSeparator2 _
	   & lecTseBetrag_Sonder.ToString("F").Replace(".", "").Replace(",", ".")


		''##############################################'
		'  Zahlarten Mischnung Allgemein
		''##############################################'

		Dim ZoneM_Barzahlung As Decimal = 0
		Dim ZoneM_eLSUmsatz As Decimal = 0
		Dim ZoneM_Unbar As Decimal = 0
		Dim ZoneM_Zahlarten As Decimal = 0
		Dim ZoneM_ZahlartenUmsatz As String = ""
		Dim ZoneM_ZahlartenZahlart As String = ""

		For Each za As ClsBillZahlartItem In pProcess2.ZahlartItems
			Dim Zb As Decimal = Decimal.Zero
			' Each payment line adds its own amount, in net mode as well.
			If Cnf.Netto Then
				Zb = za.ZahlWegBetrag
			Else
				Zb = za.ZahlWegBetrag
			End If
			Select Case za.ZahlWegGruppe
				Case ZahlArten.Bar
					ZoneM_Barzahlung = ZoneM_Barzahlung + Zb
				Case Else
					ZoneM_Unbar = ZoneM_Unbar + Zb
			End Select
		Next
		' Down payments count as payments with the sign of GPreis reversed, as cash or non-cash by
		' the payment group of their payment method.
		For Each aco As ClsAKontoItem In pProcess2.AKontoItems
			If aco.Buchart = eBuchArten.aConto Then
				Dim zz As New clsZahlart(aco.ZahlartAconto)
				If Not IsNothing(zz) Then
					Dim tmpSummeItem As Decimal = aco.GPreis * -1
					Select Case zz.Zahlartgruppe
						Case ZahlArten.Bar
							ZoneM_Barzahlung += tmpSummeItem
						Case Else
							ZoneM_Unbar += tmpSummeItem
					End Select
				End If
			End If
		Next
		lscTSE_Zahlarten = ""
		' Each nonzero part is written as amount:Bar or amount:Unbar, parts joined by an
		' underscore.
		If Not ZoneM_Barzahlung = Decimal.Zero Then
			lscTSE_Zahlarten = (ZoneM_Barzahlung.ToString("F").Replace(".", "").Replace(",", ".") & lcSeparator3 & lcBar)
		End If
		If Not ZoneM_eLSUmsatz = Decimal.Zero Then
			If Not lscTSE_Zahlarten = "" Then lscTSE_Zahlarten = lscTSE_Zahlarten & lcSeparator4

			lscTSE_Zahlarten = (lscTSE_Zahlarten & (ZoneM_eLSUmsatz.ToString("F").Replace(".", "").Replace(",", ".") & lcSeparator3 & lcBar & lcSeparator3 & ZoneM_ZahlartenUmsatz))
		End If
		If Not ZoneM_Unbar = Decimal.Zero Then
			If Not lscTSE_Zahlarten = "" Then lscTSE_Zahlarten = lscTSE_Zahlarten & lcSeparator4

			lscTSE_Zahlarten = (lscTSE_Zahlarten & ZoneM_Unbar.ToString("F").Replace(".", "").Replace(",", ".") & lcSeparator3 & lcUnbar)

		End If
		If Not ZoneM_Zahlarten = Decimal.Zero Then
			If Not lscTSE_Zahlarten = "" Then lscTSE_Zahlarten = lscTSE_Zahlarten & lcSeparator4

			lscTSE_Zahlarten = (lscTSE_Zahlarten & ZoneM_Zahlarten.ToString("F").Replace(".", "").Replace(",", ".") & lcSeparator3 & lcUnbar & lcSeparator3 & ZoneM_ZahlartenZahlart)

		End If
		' With every sum at zero, each payment line is listed instead, e.g. one 0.00 cash line
		' gives 0.00:Bar.
		If lscTSE_Zahlarten = "" Then
			For Each zz As ClsBillZahlartItem In pProcess2.ZahlartItems
				If zz.ZahlWegGruppe = ZahlArten.Bar Then
					lscTSE_Zahlarten = lscTSE_Zahlarten & zz.ZahlWegBetrag.ToString("F").Replace(".", "").Replace(",", ".") & lcSeparator3 & lcBar
				Else
					lscTSE_Zahlarten = lscTSE_Zahlarten & zz.ZahlWegBetrag.ToString("F").Replace(".", "").Replace(",", ".") & lcSeparator3 & lcUnbar
				End If
			Next
		End If

		Return ltTseProcessType & lcSeparator & lscTSE_Umsatzzaehler & lcSeparator & lscTSE_Zahlarten

	End Function
	''' <summary>
	''' Reads Bills by bill number for BillsUndBillItems, KontenSignatur by account number for any
	''' other value.
	''' </summary>
	Public Sub LoadTSEInformation(pTabelle As eTabelle)
		If pTabelle = eTabelle.BillsUndBillItems Then
			LoadTSEInformationBills(Me.BillNr.ToString, pTabelle)
		Else
			LoadTSEInformation(Me.KontoNr.ToString, pTabelle)
		End If
	End Sub

	''' <summary>
	''' Account-level data for an account number.
	''' </summary>
	Private Sub LoadTSEInformation(ByVal pProcessID As Integer)
		LoadTSEInformation(pProcessID.ToString, eTabelle.ProcessUndBuchungen)
	End Sub

	Private Sub LoadTSEInformation(ByVal pBillNr As String)
		LoadTSEInformationBills(pBillNr, eTabelle.BillsUndBillItems)
	End Sub

	''' <summary>
	''' Final fields of the bill keyed by mCID &amp; pID; with several rows the last wins, with none
	''' the fields keep their values.
	''' </summary>
	Private Sub LoadTSEInformationBills(ByVal pID As String, pTabelle As eTabelle)
		Dim SQL As String = "SELECT TSEFINALTRANSID, TSEFINALSIGNATURCOUNTER, TSEFINALSIGNATUR, TSEFINALBEGIN, TSEFINALEND, TSEFINALCAPTION FROM Bills " _
		& " WHERE Billnr={$} "
		SQL = Fl.ImplantSQL(SQL, mCID & pID)
		Dim tmpreader As OleDb.OleDbDataReader = Con.ReaderRead(SQL)
		While tmpreader.Read
			With Fl
				Me.mTSEFinalTRANSID = .GetString(0, tmpreader)
				Me.mTSEFinalSignaturCounter = .GetInt(1, tmpreader)
				Me.mTSEFinalSignatur = .GetString(2, tmpreader)
				Me.mTSEFinalBEGIN = .GetString(3, tmpreader)
				Me.mTSEFinalEND = .GetString(4, tmpreader)
				Me.mTSEFinalCaption = .GetString(5, tmpreader)

			End With
		End While
		Con.ReaderClos(tmpreader)
	End Sub

	''' <summary>
	''' Account-level and final fields from KontenSignatur; the ID is appended as text, so it must
	''' be numeric.
	''' </summary>
	Private Sub LoadTSEInformation(ByVal pID As String, pTabelle As eTabelle)
		Dim SQL As String = "SELECT TSETRANSID, TSESIGNATURCOUNTER, TSESIGNATUR, TSESERIALNUMBER, TSEDATEFORMAT, TSEALGORITHM, TSEPUBKEY, TSEBEGIN, TSEFINISH, TSECAPTION, TSEFINALTRANSID, TSEFINALSIGNATURCOUNTER, TSEFINALSIGNATUR, TSEFINALBEGIN, TSEFINALEND, TSEFINALCAPTION FROM KONTENSignatur " _
		& " WHERE KontoID=" & pID
		Dim tmpreader As OleDb.OleDbDataReader = Con.ReaderRead(SQL)

		While tmpreader.Read
			With Fl
				Me.mTSETransactionID = .GetString(0, tmpreader)
				Me.mTSETransactionCounter = .GetInt(1, tmpreader)
				Me.mTSESignatur = .GetString(2, tmpreader)
				Me.mTSESerialNumber = .GetString(3, tmpreader)
				Me.mTSEDateFormat = .GetString(4, tmpreader)
				Me.mTSESigAlgorithm = .GetString(5, tmpreader)
				Me.mTSEPublicKey = .GetString(6, tmpreader)
				Me.mTSEBegin = .GetString(7, tmpreader)
				Me.mTSEFinish = .GetString(8, tmpreader)
				Me.mTSECaption = .GetString(9, tmpreader)
				Me.mTSEFinalTRANSID = .GetString(10, tmpreader)
				Me.mTSEFinalSignaturCounter = .GetInt(11, tmpreader)
				Me.mTSEFinalSignatur = .GetString(12, tmpreader)
				Me.mTSEFinalBEGIN = .GetString(13, tmpreader)
				Me.mTSEFinalEND = .GetString(14, tmpreader)
				Me.mTSEFinalCaption = .GetString(15, tmpreader)

			End With
		End While
		Con.ReaderClos(tmpreader)
	End Sub

	''' <summary>
	''' Joins twelve fields with semicolons: V0, client ID from the workstation, process type,
	''' process data, transaction number, counter, begin, finish, algorithm, date format code,
	''' signature and public key. pFinal swaps in the bill's final transaction values; algorithm,
	''' format and key come from a new clsTSEUnit. Any exception yields an empty string.
	''' </summary>
	Public Function Get_QRCodeSignaturDE(ByVal pProcess2 As ClsBill, Optional pFinal As Boolean = False, Optional pProcessType As String = "Kassenbeleg-V1", Optional pProTransType As String = "") As String
		Dim lReturnstring As String = ""
		Try
			Dim lTseUnit As New clsTSEUnit()
			Dim lcSeparator1 As String = ";" 'mit Semicolomn trennen 
			Dim lcseparator2 As String = "_" 'Kann auch für CSV verwendet werden 
			Dim ltTseProcessType As String = "Beleg" 'TSE Information zusammenbasteln 
			If Not pProTransType = "" Then
				ltTseProcessType = pProTransType
			End If
			Dim lUmsatz1 As Decimal = Decimal.Zero
			Dim lUmsatz2 As Decimal = Decimal.Zero
			Dim lUmsatz3 As Decimal = Decimal.Zero
			Dim lUmsatz4 As Decimal = Decimal.Zero
			Dim lUmsatz5 As Decimal = Decimal.Zero
			For Each vt As clsBillVat In pProcess2.BillVats
				Select Case vt.MwStProzent
					Case 19, 16
						lUmsatz1 = lUmsatz1 + vt.BrtuttoBetrag
					Case 7, 5
						lUmsatz2 = lUmsatz2 + vt.BrtuttoBetrag
					Case 10.7F
						lUmsatz3 = lUmsatz3 + vt.BrtuttoBetrag
					Case 5.5F
						lUmsatz4 = lUmsatz4 + vt.BrtuttoBetrag
					Case Else
						lUmsatz5 = lUmsatz5 + vt.BrtuttoBetrag
				End Select
			Next

			lUmsatz5 = lUmsatz5 + Fl.GetSonderBillItems(mBillNr, True)

			Dim lUmsatzZaelerNEU As String = lUmsatz1.ToString("F").Replace(".", "").Replace(",", ".") & lcseparator2 _
		   & lUmsatz2.ToString("F").Replace(".", "").Replace(",", ".") & lcseparator2 _
		   & lUmsatz3.ToString("F").Replace(".", "").Replace(",", ".") & lcseparator2 _
		   & lUmsatz4.ToString("F").Replace(".", "").Replace(",", ".") & lcseparator2 _
		   & lUmsatz5.ToString("F").Replace(".", "").Replace(",", ".")

			' The type lands in the pProTransType parameter, so pProcessType keeps its default and
			' the process data starts with Beleg.
			Dim tse_Prcessdata As String = GET_TSEBillContent(Me, , ltTseProcessType)
			Dim TSE_Version As String = "V0" ' fixe Version
			Dim TSE_Clientid As String = Fl.TSE_GETSerialnumberFromWorkstationID(pProcess2.WorkstationID)
			Dim TSE_processType As String = pProcessType
			Dim TSE_processdata As String = tse_Prcessdata
			Dim TSE_transactionNumber As String = pProcess2.TSETransactionID
			Dim TSE_signaturcounter As String = pProcess2.TSETransactionCounter.ToString
			Dim TSE_LogTimeFormat As String = "utcTime"
			Dim TSE_Begin As String = pProcess2.mTSEBegin
			Dim TSE_Finish As String = pProcess2.mTSEFinish
			Dim TSE_Signaturalgorithm As String = lTseUnit.signatureAlgorithm
			Dim TSE_LogtimeFormatCode As String = lTseUnit.tseDateformat
			Dim TSE_SignatureData As String = pProcess2.mTSESignatur
			Dim TSE_publicKey As String = lTseUnit.tsePublicKey
			If pFinal Then
				TSE_transactionNumber = pProcess2.mTSEFinalTRANSID
				TSE_signaturcounter = pProcess2.TSEFinalSignaturCounter.ToString
				TSE_Begin = pProcess2.mTSEFinalBEGIN
				TSE_Finish = pProcess2.mTSEFinalEND
				TSE_SignatureData = pProcess2.TSEFinalSignatur
			End If

			lReturnstring = TSE_Version & lcSeparator1 _
		  & TSE_Clientid & lcSeparator1 _
		  & TSE_processType & lcSeparator1 _
		  & TSE_processdata & lcSeparator1 _
		  & TSE_transactionNumber & lcSeparator1 _
		  & TSE_signaturcounter & lcSeparator1 _
		  & TSE_Begin & lcSeparator1 _
		  & TSE_Finish & lcSeparator1 _
		  & TSE_Signaturalgorithm & lcSeparator1 _
		  & TSE_LogtimeFormatCode & lcSeparator1 _
		  & TSE_SignatureData & lcSeparator1 _
		  & TSE_publicKey

		Catch ex As Exception
			gbl_ErrorBehandelt = True

		End Try
		Return lReturnstring
	End Function


End Class
