' Represents one posting row of the Buchungen table and lists of such rows, and keeps account
' balances and TSE data in step whenever a posting is written, cancelled or moved. ClsBuchung is
' filled either from a BuchID or field by field by ClsBuchungen, whose constructors read all
' postings of one account or of all accounts of one guest. SaveBuchung chooses between UPDATE and
' INSERT from mBuchID, fills every column through Fl.ImplantSQL placeholders and then has
' Blog.Buchung.SaldoEintragen recompute the balance. Stornieren flags the row as cancelled and,
' for cash prepayments, adds a cash-book counter entry; UmbuchenAufAnderesKonto chains Stornieren
' and an insert under the new account. Artikel, Hauptgruppe and Zimmer are held without the prefix
' that saving puts in front of them from mCID.
Imports ADODB
Imports System.Data.OleDb

''' <summary>
''' One posting, adding account link, cancellation data and pricing flags to the item fields of
''' ClsBuchItem. The base GastID is the BuchGastID column, while mGastID is the owner of account
''' mKontoNr as found by KontoInnhaber; the two can differ, for instance after a move to another
''' account.
''' </summary>
Friend Class ClsBuchung
	Inherits ClsBuchItem
	
	''' <summary>
	''' Owner of the account, not the guest stored on the row; it is 0 until KontoInnhaber runs, and
	''' the list loaders never call it.
	''' </summary>
	Private mGastID As Integer = 0
   Private mBuchID As Integer = 0
   ''' <summary>
   ''' Prefix written before Artikel, Hauptgruppe and Zimmer and into the CID column on save; it is
   ''' copied from Cnf.CID when the object is created.
   ''' </summary>
   Private mCID As String = Cnf.CID
   Private mKontoNr As Integer = 0
   Private mZimmer As String = ""
   Private mStorno As Boolean = False
   ''' <summary>
   ''' An uncancelled posting keeps MinDatum here.
   ''' </summary>
   Private mStorniertAm As Date = MinDatum
   Private mStorniertVon As String = ""
	Private mAbweichenderPreis As Boolean = False
   Private mEvent As String = ""
	Private mPreisliste As String = ""
   Private mPauschale As Boolean = False
   Private mVerlaengerung As Boolean = False
   Private mFixPreis As Boolean = False
   ''' <summary>
   ''' Filled from the TSESTATE column by the ClsBuchungen loaders; UmbuchenAufAnderesKonto sets it
   ''' to eTSESend.NotSend for the moved copy.
   ''' </summary>
   Private mTSESendState As Integer = 0
   '................................
   Friend Sub New()
      MyBase.New()
      ' BuchID 0 makes the first SaveBuchung insert a new row.
      BuchID = 0
      mGastID = 0
	End Sub
   '................................
   Friend Sub New(ByVal BuchID As Integer)
      ' Only positive ids are looked up; 0 stands for a posting not yet saved.
      If BuchID < 1 Then Throw New Exception("Buchung ohne BuchID!")
      ' The order of this list fixes the reader indexes 0 to 33 used below; adding or moving a
      ' column means shifting every GetX index after it.
      Dim BuchItFelder As String = "Artikel_ID,Hauptgruppen_ID,BuchGastID,Bezeichnung,Anzahl,EPreis,Buchdatum,MwStKey," & _
                                   "MwStKeyZusatz,Users_ID,HauptgruppenArt,ZahlartAconto,BelegNr,Belegdatum,ZusatzText," & _
                                   "Buchart,Rooms_ID,BuchID,KontenID,Storno,StorniertAm,StorniertVon,Event,AbweichenderPreis,Pauschale,Preisliste,Verlaengerung,FixPreis,RabattProzent,RabattBetrag,BasisPreis,Gpreis,isBettensteuer,isKurTaxe "

      Dim StrSql, HGrup As String
		StrSql = "Select " & BuchItFelder & " From Buchungen WHERE BuchID = " & BuchID.ToString & ";"
      Dim rdr As OleDbDataReader = Con.ReaderRead(StrSql)
      ' Each row overwrites the same fields; if no row matches, every field keeps its initial
      ' value and mBuchID stays 0, so a later SaveBuchung inserts instead of updating.
      Do While rdr.Read
			With Fl
				'Artikel_ID,Hauptgruppen_ID,BuchGastID,Bezeichnung,Anzahl,EPreis,Buchdatum,MwStKey,
            'MwStKeyZusatz,Users_ID,HauptgruppenArt,ZahlartAconto,BelegNr,Belegdatum,ZusatzText,
            'Buchart,Rooms_ID,BuchID,KontenID,Storno,StorniertAm,StorniertVon,Event,AbweichenderPreis,Pauschale,Preisliste,Verlaengerung
            HGrup = .GetString(0, rdr)
            ' Stored keys begin with the prefix SaveBuchung adds; the first two characters are
            ' dropped and a value of two characters or fewer becomes empty. Example: a stored
            ' "AB4711" gives Artikel "4711", a stored "AB" gives "".
            If HGrup.Length > 2 Then
               Artikel = HGrup.Substring(2)
            Else
               Artikel = ""
            End If
            HGrup = .GetString(1, rdr)
            If HGrup.Length > 2 Then
               Hauptgruppe = HGrup.Substring(2)
            Else
               Hauptgruppe = ""
            End If
            GastID = .GetInt(2, rdr)
            Bezeichnung = .GetString(3, rdr)
            Anzahl = .GetSng(4, rdr)
            EPreis = .GetDec(5, rdr)
            Buchdatum = .GetDate(6, rdr)
            MwStKey = .GetInt16(7, rdr)
            MwStKeyZusatz = .GetInt16(8, rdr)
            UserID = .GetString(9, rdr)
            HauptgruppenArt = .GetInt(10, rdr)
            ZahlartAconto = .GetString(11, rdr)
            BelegNr = .GetString(12, rdr)
            BelegDatum = .GetDate(13, rdr)
            Zusatztext = .GetString(14, rdr)
            BuchArt = .GetInt(15, rdr)
            ' Rooms_ID is saved as mCID & mZimmer in both save branches, even with no room, so an
            ' entry holding only a prefix of up to two characters reads back as an empty room.
            HGrup = .GetString(16, rdr)
            If HGrup.Length > 2 Then
               mZimmer = HGrup.Substring(2)
            Else
               mZimmer = ""
            End If
            ' Fields are set directly here, so Zimmer, StorniertVon and EventText skip the
            ' Fl.TeststringLen and upper-case handling their setters apply when the list loaders
            ' fill them.
            mBuchID = .GetInt(17, rdr)
            mKontoNr = .GetInt(18, rdr)
            mStorno = .GetBool(19, rdr)
            mStorniertAm = .GetDate(20, rdr)
            mStorniertVon = .GetString(21, rdr)
            mEvent = .GetString(22, rdr)
            mAbweichenderPreis = .GetBool(23, rdr)
            mPauschale = .GetBool(24, rdr)
            mPreisliste = .GetString(25, rdr)
            mVerlaengerung = .GetBool(26, rdr)
            mFixPreis = .GetBool(27, rdr)
            RabattProzent = .GetSng(28, rdr)
            RabattBetrag = .GetDec(29, rdr)
            BasisPreis = .GetDec(30, rdr)
            GPreis = .GetDec(31, rdr)
            Bettensteuer = .GetBool(32, rdr)
            Kurtaxe = .GetBool(33, rdr)
         End With
      Loop
      Con.ReaderClos(rdr)
      ' The owner can only be resolved after the loop, because mKontoNr is known only once the row
      ' has been read.
      KontoInnhaber()
   End Sub
   '...................................
   Private Sub KontoInnhaber()
      ' Looks up the owner of account mKontoNr in Konten and stores it in mGastID; the
      ' constructor, SaveBuchung and Stornieren call it before mGastID is used for balances and
      ' the work log.
      mGastID = Con.ExecuteSCInt("Select GastID FROM Konten WHERE KontoID=" & mKontoNr.ToString & ";")
   End Sub
	'.................................................
	Friend Function SaveBuchung() As Integer
      ' An account is required, and the check after KontoInnhaber also requires that account to
      ' have an owner in Konten; otherwise nothing is written.
      If mKontoNr < 1 Then Throw New Exception("Buchung Speichern ohne Konto!")
      KontoInnhaber()
      If mGastID < 1 Then Throw New Exception("Buchung Speichern ohne Kontobesitzer!")
      Dim strSql, HGrup, Artikl As String
      ' Unlike Rooms_ID, which gets mCID even for an empty room, empty group and article keys are
      ' written as empty strings rather than a bare prefix.
      If Hauptgruppe.Length > 0 Then HGrup = mCID & Hauptgruppe Else HGrup = ""
      If Artikel.Length > 0 Then Artikl = mCID & Artikel Else Artikl = ""
      'Gibt es schon einen Buchungssatz?
      If mBuchID <> 0 Then mBuchID = Con.ExecuteSCInt("SELECT BuchID FROM Buchungen WHERE BuchID=" & mBuchID.ToString & ";")
      ' The lookup above replaces mBuchID with the id found in the table, so when it yields 0 the
      ' posting is inserted as new rather than updated.
      If mBuchID <> 0 Then 'Update
         ' Placeholders are filled in order from the ImplantSQL arguments, and each sign matches
         ' the argument type used with it: {#} Integer, {$} String, {@} Date, {€} Decimal, {%}
         ' Single, {!} Boolean. Adding a column means adding a placeholder and an argument at the
         ' same position.
         strSql = "UPDATE Buchungen SET " & _
            " BuchGastID={#}, CID={$},KontenID={#}, BuchDatum={@}, EPreis={€}, Bezeichnung={$}, Artikel_ID={$}," & _
            " MwstKey={#}, MwstKeyZusatz={#}, Users_ID={$}," & _
            "Rooms_ID={$},Anzahl={%}, Storno={!}, StorniertAm={@}, StorniertVon={$}, BuchArt={#}," & _
            " Hauptgruppen_ID={$}, HauptgruppenArt={#}, ZusatzText={$}, AbweichenderPreis={!}," & _
            " Event={$}, Preisliste={$}, Pauschale={!}, Verlaengerung={!}, ZahlartAconto={$}, BelegNr={$}," & _
            " BelegDatum={@}, FixPreis={!},RabattProzent={%},RabattBetrag={€},BasisPreis={€},Gpreis={€},isBettensteuer={!}, isKurTaxe={!} " & _
            "WHERE BuchID={#};"
         ' BuchArt and HauptgruppenArt are converted with CInt to match their {#} placeholders;
         ' the last argument, mBuchID, fills the WHERE clause.
         strSql = Fl.ImplantSQL(strSql, GastID, mCID, mKontoNr, Buchdatum, EPreis, Bezeichnung, Artikl, MwStKey, MwStKeyZusatz, UserID, _
                                mCID & mZimmer, Anzahl, mStorno, mStorniertAm, mStorniertVon, CInt(BuchArt), HGrup, _
                                CInt(HauptgruppenArt), Zusatztext, mAbweichenderPreis, mEvent, mPreisliste, mPauschale, mVerlaengerung, _
                                ZahlartAconto, BelegNr, BelegDatum, mFixPreis, RabattProzent, RabattBetrag, BasisPreis, GPreis, Bettensteuer, Kurtaxe, mBuchID)
         Con.ExecuteNQ(strSql)
		Else 'Insert
         ' The column order differs from the UPDATE (KontenID before BuchGastID, Storno before
         ' Users_ID), so the argument list below follows this order, not the one above.
         strSql = "INSERT INTO Buchungen " & _
                 "(KontenID, BuchGastID, CID, BuchDatum, Epreis, Bezeichnung, Artikel_ID, " & _
                 "MwstKey, MwstKeyZusatz, Storno, Users_ID, Rooms_ID, Anzahl, StorniertAm, " & _
                 "StorniertVon, BuchArt, Hauptgruppen_ID, HauptgruppenArt, ZusatzText, AbweichenderPreis, " & _
                 "Event, Preisliste, Pauschale, Verlaengerung, ZahlartAconto, BelegNr, BelegDatum, FixPreis,RabattProzent, RabattBetrag, BasisPreis,Gpreis,isBettensteuer,isKurTaxe)" & _
                 "VALUES({#},{#},{$},{@},{€}, {$},{$},{#},{#},{!},{$},{$},{%}, {@},{$},{#}, {$},{#},{$}, " & _
                 "{!},{$},{$},{!},{!},{$}, {$},{@},{!},{%},{€},{€},{€},{!},{!});"
         strSql = Fl.ImplantSQL(strSql, mKontoNr, GastID, mCID, Buchdatum, EPreis, Bezeichnung, Artikl, MwStKey, _
                                MwStKeyZusatz, mStorno, UserID, mCID & mZimmer, Anzahl, mStorniertAm, mStorniertVon, CInt(BuchArt), HGrup, _
                                CInt(HauptgruppenArt), Zusatztext, mAbweichenderPreis, mEvent, mPreisliste, mPauschale, mVerlaengerung, _
                                ZahlartAconto, BelegNr, BelegDatum, mFixPreis, RabattProzent, RabattBetrag, BasisPreis, GPreis, Bettensteuer, Kurtaxe)
         ' The key returned by ExecuteQKey becomes mBuchID, so a second SaveBuchung on the same
         ' object updates that row instead of inserting again.
         mBuchID = Con.ExecuteQKey(strSql)

		End If
      'Saldo des Kunden errechnen
      Blog.Buchung.SaldoEintragen(mGastID, mKontoNr)
		' Returns the id of the updated or inserted row; the balance of the account owner has
		' already been recomputed in either branch.
		Return mBuchID
	End Function
   '............................................................
   Friend Sub UmbuchenAufAnderesKonto(ByVal NeuesKonto As Integer)
      'Buchung wird auf ein anderes Konto umgebucht, aber nicht auf der anderen Guestbilling umgebucht. Der Vorgang kann bzgl. einer möglichen Reservierung nur hier erfolgen
      If Not Me.mStorno Then
         ' The signing process is checked before anything changes, so neither cancellation nor
         ' re-booking starts without it; Stornieren checks again on its own.
         If Not Fl.SignaturBistDuDa(True) Then
            Mel.Message("Sigantur.exe ist nich am laufen. Starten Sie diese um Arbeiten zu können.")
            Return
         End If
         ' Cancels the existing row in the table under the old account. Stornieren does not change
         ' mStorno in memory, so the object still counts as uncancelled and the copy saved below
         ' is an active posting.
         Stornieren()
         Dim AltesKonto As Integer = mKontoNr
         ' From here on mKontoNr is the new account, so SaveBuchung looks up the new owner and
         ' posts to it, while AltesKonto keeps the old number for the log and the final balance.
         mKontoNr = NeuesKonto
         ' The old owner is read by account number because mGastID is overwritten by SaveBuchung.
         Dim AltGastID As Integer = Con.ExecuteSCInt("Select GastID FROM Konten WHERE KontoID=" & AltesKonto.ToString & ";")
         'Reset to store as new Buchung
         mBuchID = 0
         ' The moved copy starts as not yet sent to the TSE.
         mTSESendState = eTSESend.NotSend
         ' With mBuchID reset to 0 this inserts a new row for the new account and recomputes that
         ' account's balance; GastID, prices and dates are carried over unchanged, and the old row
         ' stays cancelled.
         SaveBuchung()
         ' TSE data is checked here for the new account; Stornieren already did this for the old
         ' one.
         Dim TSEDEClass As clsTSE_SignaturDE = New clsTSE_SignaturDE(mKontoNr)
         TSEDEClass.CheckSendTSEData(Nothing)

         ' mGastID now names the new owner because SaveBuchung ran KontoInnhaber for the new
         ' account.
         Fl.SchreibArbeitsProtokoll("Artikel /Leistung von Konto " & AltesKonto.ToString & " /Gast " & AltGastID.ToString & " auf Konto " & _
                                    mKontoNr.ToString & " /Gast " & mGastID.ToString & " umgebucht", mGastID, "", mKontoNr)
         'Saldo des Kunden errechnen
         Blog.Buchung.SaldoEintragen(AltGastID, AltesKonto)
      End If
   End Sub
	'................................
	Friend Sub Stornieren()
      ' Without the signing process the method shows the message and returns without changes, and
      ' the caller gets no result telling it so.
      If Not Fl.SignaturBistDuDa(True) Then
         Mel.Message("Sigantur.exe ist nich am laufen. Starten Sie diese um Arbeiten zu können.")
         Return
      End If
      ' A posting without BuchID is left as it is.
      If mBuchID <> 0 Then
         ' The cancellation date is the configured working date, not the clock, and TSEState is
         ' reset to 0 in the same statement. Only the row changes: mStorno, mStorniertAm and
         ' mStorniertVon of this object keep their old values.
         Dim StornoDatum As Date = Cnf.Arbeitsdatum
         Dim uname As String = Cnf.Users_ID
         Dim StrSql As String = "UPDATE Buchungen SET Storno={!}, StorniertAm={@}, StorniertVon={$},TSEState={#} WHERE BuchID={#};"
         StrSql = Fl.ImplantSQL(StrSql, True, StornoDatum, uname, 0, mBuchID)
         Con.ExecuteNQ(StrSql)
			KontoInnhaber()
			'Saldo des Kunden errechnen
			Blog.Buchung.SaldoEintragen(mGastID, mKontoNr)
         ' The description is read back from the table rather than taken from Bezeichnung, so the
         ' log and the cash-book text show what is stored.
         StrSql = "SELECT Bezeichnung FROM Buchungen WHERE BuchID={#};"
         StrSql = Fl.ImplantSQL(StrSql, mBuchID)
         Dim Bez As String = Con.ExecuteSCString(StrSql)
         Fl.SchreibArbeitsProtokoll(Mu.TransText("Artikel /Leistung storniert:") & " " & Bez, mGastID, "", mKontoNr)
         Dim TSEDEClass As clsTSE_SignaturDE = New clsTSE_SignaturDE(mKontoNr)
         TSEDEClass.CheckSendTSEData(Nothing)

         ' Only prepayments get a counter entry, and only while the cash book is enabled.
         If Cnf.Kassenbuch AndAlso BuchArt = eBuchArten.aConto Then
            'Buchung auch aus dem Kassenbuch löschen
            Dim Found As Boolean = False
            ' The first payment type whose name equals ZahlartAconto decides and ends the search;
            ' a counter entry is made only if that type belongs to the cash group.
            For Each RechnPos As clsZahlart In Bbl_Stm.Zahlart
               If RechnPos.Zahlart = ZahlartAconto Then
                  If RechnPos.Zahlartgruppe = ZahlArten.Bar Then Found = True
                  Exit For
               End If
            Next
            If Found Then
               ' The counter entry goes into the cash-book period of the working date.
               Dim KB As ClsKassenbuch = New ClsKassenbuch(Cnf.Arbeitsdatum)
               Dim BP As cKassenbuchung = KB.BuchPeriode.Buchungen.AddNew
               If Cnf.IsDatev Then
                  ' With DATEV export on, the account number comes from the Vorauszahlung key in
                  ' the Config section of DatevExport.ini in the application folder.
                  BP.Konto = ini.INIGetInt(gbl_AppPfad & "DatevExport.ini", "Config", "Vorauszahlung")
               End If
               BP.CID = Cnf.CID
               BP.Datum = Cnf.Arbeitsdatum
               ' The total price is entered negated as an expense. Example: GPreis 80.00 gives
               ' BetragAusgaben -80.00.
               BP.BetragAusgaben = GPreis * -1
               ' Falls back to the translated word "Vorauszahlung" when the stored description is
               ' empty.
               If Bez = "" Then
                  BP.BuchText = Mu.TransText("Vorauszahlung")
               Else
                  BP.BuchText = Bez
               End If
               KB.SaveBuchung(BP, True)
            End If
         End If
	   End If
   End Sub
   '...........................
   Public Property TSESendState() As Integer
      Get
         Return mTSESendState
      End Get
      Set(ByVal value As Integer)
         mTSESendState = value
      End Set
   End Property
   '...........................
   Friend Property FixPreis() As Boolean
		Get
         Return mFixPreis
		End Get
		Set(ByVal Value As Boolean)
         mFixPreis = Value
      End Set
	End Property
	'...........................
	Friend Property BuchID() As Integer
		Get
         Return mBuchID
		End Get
		Set(ByVal Value As Integer)
         mBuchID = Value
		End Set
   End Property
   '...........................
   Friend Property KontoNr() As Integer
      Get
         Return mKontoNr
      End Get
      Set(ByVal Value As Integer)
         mKontoNr = Value
      End Set
   End Property
   '...................................
   Friend Property Zimmer() As String
      Get
         Return mZimmer
      End Get
      Set(ByVal Value As String)
         ' Values pass through Fl.TeststringLen with 5 before they are stored.
         mZimmer = Fl.TeststringLen(Value, 5)
      End Set
   End Property
	''' <summary>
	''' Sets only the in-memory flag; the table changes through SaveBuchung, while Stornieren writes
	''' the table without touching this flag.
	''' </summary>
	Friend Property Storniert() As Boolean
      Get
         Return mStorno
      End Get
      Set(ByVal Value As Boolean)
         mStorno = Value
      End Set
   End Property
   '...........................
   Friend Property StorniertAm() As Date
      Get
         Return mStorniertAm
      End Get
      Set(ByVal Value As Date)
         mStorniertAm = Value
      End Set
   End Property
   '...........................
   Friend Property StorniertVon() As String
      Get
         Return mStorniertVon
      End Get
      Set(ByVal Value As String)
         ' Upper-cased, then passed through Fl.TeststringLen with 20; the list loaders go through
         ' this setter, the BuchID constructor does not.
         mStorniertVon = Fl.TeststringLen(Value.ToUpper, 20)
      End Set
   End Property
   '........................................
   Friend Property Preisliste() As String
      Get
         Return mPreisliste
      End Get
      Set(ByVal Value As String)
         mPreisliste = Value
      End Set
   End Property
   '...........................
	Friend Property EventText() As String
		Get
         Return mEvent
		End Get
		Set(ByVal Value As String)
         ' EventText maps to mEvent and the Event column and passes through Fl.TeststringLen with
         ' 20.
         mEvent = Fl.TeststringLen(Value, 20)
		End Set
	End Property
	'...........................
   Friend Property AbweichenderPreis() As Boolean
		Get
         Return mAbweichenderPreis
		End Get
		Set(ByVal Value As Boolean)
         mAbweichenderPreis = Value
		End Set
   End Property
   '...........................
   Friend Property Pauschale() As Boolean
      Get
         Return mPauschale
      End Get
      Set(ByVal Value As Boolean)
         mPauschale = Value
      End Set
   End Property
   '...........................
   Friend Property Verlaengerung() As Boolean
      Get
         Return mVerlaengerung
      End Get
      Set(ByVal Value As Boolean)
         mVerlaengerung = Value
      End Set
   End Property
	'...........................
End Class


''' <summary>
''' List of postings loaded by account or by guest. All loaders read the same 35 columns in the same
''' order, so indexes 0 to 34 must be changed in all three when the field list changes.
''' </summary>
Friend Class ClsBuchungen
   Inherits CollectionBase
   ''' <summary>
   ''' Shared by all loaders; each one opens it and closes it within the same call.
   ''' </summary>
   Private Rdr As OleDbDataReader
   '........................................
   Friend Sub New()
      MyBase.New()
      List.Clear()
   End Sub
   '...........................
   Friend Sub New(ByVal ProcessID As Integer, ByVal ProcessID2 As Integer)
      MyBase.New()
      List.Clear()
      LadeAlleOffenenTSEBuchungen(ProcessID)
   End Sub
   '...................................
   Friend Sub LadeAlleOffenenTSEBuchungen(ByVal ProcessID As Integer)
      ' Clearing first makes a repeated call replace the list rather than append to it.
      List.Clear()
      Dim feld, HGrup, Artikl As String
      ' Like ClsBuchung(BuchID), this list also reads RabattProzent, RabattBetrag and BasisPreis,
      ' appended after TSESTATE.
      Dim BuchItFelder As String = "BuchID,BuchGastID,Buchungen.KontenID,Rooms_ID,Artikel_ID,Hauptgruppen_ID,Bezeichnung,Anzahl,EPreis,Buchdatum," & _
                                    "MwStKey,MwStKeyZusatz,Users_ID,Storno,StorniertAm,StorniertVon,BuchArt,HauptgruppenArt,Event,AbweichenderPreis,Pauschale,Preisliste," & _
                                    "Verlaengerung,ZahlartAconto,BelegNr,BelegDatum,Zusatztext,FixPreis,GPreis,isBettensteuer,isKurtaxe,TSESTATE,RabattProzent,RabattBetrag,BasisPreis "
      ' The field list ends with a space because FROM follows directly; without it BasisPreis and
      ' FROM merge into one word. Rows are selected by KontenID alone; TSESTATE is read into
      ' TSESendState for each row but does not filter them.
      Dim StrSql As String = "SELECT  " & BuchItFelder & "FROM Buchungen  WHERE Buchungen.KontenID={#};"
      StrSql = Fl.ImplantSQL(StrSql, ProcessID)
      Rdr = Con.ReaderRead(StrSql)
      Do While Rdr.Read
         ' Loaded postings are filled through the public setters and KontoInnhaber is not called,
         ' so mGastID stays 0 until SaveBuchung or Stornieren looks it up.
         Dim Buchung As New ClsBuchung
         With Fl
            Buchung.BuchID = .GetInt(0, Rdr)
            Buchung.GastID = .GetInt(1, Rdr)
            Buchung.KontoNr = .GetInt(2, Rdr)
            ' Same prefix stripping as in ClsBuchung(BuchID): values of two characters or fewer
            ' become empty.
            feld = .GetString(3, Rdr)
            If feld.Length > 2 Then
               Buchung.Zimmer = feld.Substring(2)
            Else
               Buchung.Zimmer = ""
				End If
            Artikl = .GetString(4, Rdr)
            If Artikl.Length > 2 Then
               Buchung.Artikel = Artikl.Substring(2)
            Else
               Buchung.Artikel = ""
            End If
            HGrup = .GetString(5, Rdr)
            If HGrup.Length > 2 Then
               Buchung.Hauptgruppe = HGrup.Substring(2)
            Else
               Buchung.Hauptgruppe = ""
            End If
            Buchung.Bezeichnung = .GetString(6, Rdr)
				Buchung.Anzahl = .GetSng(7, Rdr)
            Buchung.EPreis = .GetDec(8, Rdr)
            Buchung.Buchdatum = .GetDate(9, Rdr)
				Buchung.MwStKey = .GetInt16(10, Rdr)
            Buchung.MwStKeyZusatz = .GetInt16(11, Rdr)
            Buchung.UserID = .GetString(12, Rdr)
            Buchung.Storniert = .GetBool(13, Rdr)
            Buchung.StorniertAm = .GetDate(14, Rdr)
            Buchung.StorniertVon = .GetString(15, Rdr)
            Buchung.BuchArt = .GetInt(16, Rdr)
            Buchung.HauptgruppenArt = .GetInt(17, Rdr)
            Buchung.EventText = .GetString(18, Rdr)
            Buchung.AbweichenderPreis = .GetBool(19, Rdr)
            Buchung.Pauschale = .GetBool(20, Rdr)
            Buchung.Preisliste = .GetString(21, Rdr)
            Buchung.Verlaengerung = .GetBool(22, Rdr)
            Buchung.ZahlartAconto = .GetString(23, Rdr)
            Buchung.BelegNr = .GetString(24, Rdr)
            Buchung.BelegDatum = .GetDate(25, Rdr)
            Buchung.Zusatztext = .GetString(26, Rdr)
            Buchung.FixPreis = .GetBool(27, Rdr)
            Buchung.GPreis = .GetDec(28, Rdr)
            Buchung.Bettensteuer = .GetBool(29, Rdr)
            Buchung.Kurtaxe = .GetBool(30, Rdr)
            Buchung.TSESendState = .GetInt(31, Rdr)
            Buchung.RabattProzent = .GetSng(32, Rdr)
            Buchung.RabattBetrag = .GetDec(33, Rdr)
            Buchung.BasisPreis = .GetDec(34, Rdr)
         End With
			List.Add(Buchung)
		Loop
      Con.ReaderClos(Rdr)
   End Sub
   '...................................
   Friend Sub New(ByVal GastID As Integer, ByVal Berechnet As Boolean)
      MyBase.New()
      List.Clear()
      Dim feld, HGrup, Artikl As String
      Dim BuchItFelder As String = "BuchID,BuchGastID,Buchungen.KontenID,Rooms_ID,Artikel_ID,Hauptgruppen_ID,Bezeichnung,Anzahl,EPreis,Buchdatum," & _
                                    "MwStKey,MwStKeyZusatz,Users_ID,Storno,StorniertAm,StorniertVon,BuchArt,HauptgruppenArt,Event,AbweichenderPreis,Pauschale,Preisliste," & _
                                    "Verlaengerung,ZahlartAconto,BelegNr,BelegDatum,Zusatztext,FixPreis,GPreis,isBettensteuer,isKurtaxe,TSESTATE,RabattProzent,RabattBetrag,BasisPreis "
      ' Joins Konten to collect the postings of every account of the guest whose Berechnet flag
      ' equals the argument; with no ORDER BY the rows come in whatever order the database
      ' returns.
      Dim StrSql As String = "SELECT  " & BuchItFelder & "FROM Konten INNER JOIN Buchungen ON Konten.KontoID = Buchungen.KontenID " & _
                              "WHERE Konten.GastID={#} AND Konten.Berechnet={!};"
      StrSql = Fl.ImplantSQL(StrSql, GastID, Berechnet)
      Rdr = Con.ReaderRead(StrSql)
      Do While Rdr.Read
         Dim Buchung As New ClsBuchung
         With Fl
            Buchung.BuchID = .GetInt(0, Rdr)
            Buchung.GastID = .GetInt(1, Rdr)
            Buchung.KontoNr = .GetInt(2, Rdr)
            feld = .GetString(3, Rdr)
            If feld.Length > 2 Then
               Buchung.Zimmer = feld.Substring(2)
            Else
               Buchung.Zimmer = ""
            End If
            Artikl = .GetString(4, Rdr)
            If Artikl.Length > 2 Then
               Buchung.Artikel = Artikl.Substring(2)
            Else
               Buchung.Artikel = ""
            End If
            HGrup = .GetString(5, Rdr)
            If HGrup.Length > 2 Then
               Buchung.Hauptgruppe = HGrup.Substring(2)
            Else
               Buchung.Hauptgruppe = ""
            End If
            Buchung.Bezeichnung = .GetString(6, Rdr)
            Buchung.Anzahl = .GetSng(7, Rdr)
            Buchung.EPreis = .GetDec(8, Rdr)
            Buchung.Buchdatum = .GetDate(9, Rdr)
            Buchung.MwStKey = .GetInt16(10, Rdr)
            Buchung.MwStKeyZusatz = .GetInt16(11, Rdr)
            Buchung.UserID = .GetString(12, Rdr)
            Buchung.Storniert = .GetBool(13, Rdr)
            Buchung.StorniertAm = .GetDate(14, Rdr)
            Buchung.StorniertVon = .GetString(15, Rdr)
            Buchung.BuchArt = .GetInt(16, Rdr)
            Buchung.HauptgruppenArt = .GetInt(17, Rdr)
            Buchung.EventText = .GetString(18, Rdr)
            Buchung.AbweichenderPreis = .GetBool(19, Rdr)
            Buchung.Pauschale = .GetBool(20, Rdr)
            Buchung.Preisliste = .GetString(21, Rdr)
            Buchung.Verlaengerung = .GetBool(22, Rdr)
            Buchung.ZahlartAconto = .GetString(23, Rdr)
            Buchung.BelegNr = .GetString(24, Rdr)
            Buchung.BelegDatum = .GetDate(25, Rdr)
            Buchung.Zusatztext = .GetString(26, Rdr)
            Buchung.FixPreis = .GetBool(27, Rdr)
            Buchung.GPreis = .GetDec(28, Rdr)
            Buchung.Bettensteuer = .GetBool(29, Rdr)
            Buchung.Kurtaxe = .GetBool(30, Rdr)
            Buchung.TSESendState = .GetInt(31, Rdr)
            Buchung.RabattProzent = .GetSng(32, Rdr)
            Buchung.RabattBetrag = .GetDec(33, Rdr)
            Buchung.BasisPreis = .GetDec(34, Rdr)
         End With
         List.Add(Buchung)
      Loop
      Con.ReaderClos(Rdr)
   End Sub
   '...................................
   Friend Sub New(ByVal KontoNr As Integer)
      MyBase.New()
      List.Clear()
      Dim feld, HGrup, Artikl As String
      Dim BuchItFelder As String = "BuchID,BuchGastID,KontenID,Rooms_ID,Artikel_ID,Hauptgruppen_ID,Bezeichnung,Anzahl,EPreis,Buchdatum," & _
                                   "MwStKey,MwStKeyZusatz,Users_ID,Storno,StorniertAm,StorniertVon,BuchArt,HauptgruppenArt,Event,AbweichenderPreis,Pauschale,Preisliste," & _
                                   "Verlaengerung,ZahlartAconto,BelegNr,BelegDatum,Zusatztext,FixPreis,GPreis,isBettensteuer,isKurtaxe,TSESTATE,RabattProzent,RabattBetrag,BasisPreis "
      ' Rows come sorted by Buchdatum and then by the stored Artikel_ID, prefix included.
      Dim StrSql As String = "Select " & BuchItFelder & " From Buchungen WHERE KontenID = " & _
                              KontoNr.ToString & " ORDER BY Buchdatum, Artikel_ID;"
      Rdr = Con.ReaderRead(StrSql)
      Do While Rdr.Read
         Dim Buchung As New ClsBuchung
         With Fl
            Buchung.BuchID = .GetInt(0, Rdr)
            Buchung.GastID = .GetInt(1, Rdr)
            Buchung.KontoNr = .GetInt(2, Rdr)
            feld = .GetString(3, Rdr)
            If feld.Length > 2 Then
               Buchung.Zimmer = feld.Substring(2)
            Else
               Buchung.Zimmer = ""
            End If
            Artikl = .GetString(4, Rdr)
            If Artikl.Length > 2 Then
               Buchung.Artikel = Artikl.Substring(2)
            Else
               Buchung.Artikel = ""
            End If
            HGrup = .GetString(5, Rdr)
            If HGrup.Length > 2 Then
               Buchung.Hauptgruppe = HGrup.Substring(2)
            Else
               Buchung.Hauptgruppe = ""
            End If
            Buchung.Bezeichnung = .GetString(6, Rdr)
            Buchung.Anzahl = .GetSng(7, Rdr)
            Buchung.EPreis = .GetDec(8, Rdr)
            Buchung.Buchdatum = .GetDate(9, Rdr)
            Buchung.MwStKey = .GetInt16(10, Rdr)
            Buchung.MwStKeyZusatz = .GetInt16(11, Rdr)
            Buchung.UserID = .GetString(12, Rdr)
            Buchung.Storniert = .GetBool(13, Rdr)
            Buchung.StorniertAm = .GetDate(14, Rdr)
            Buchung.StorniertVon = .GetString(15, Rdr)
            Buchung.BuchArt = .GetInt(16, Rdr)
            Buchung.HauptgruppenArt = .GetInt(17, Rdr)
            Buchung.EventText = .GetString(18, Rdr)
            Buchung.AbweichenderPreis = .GetBool(19, Rdr)
            Buchung.Pauschale = .GetBool(20, Rdr)
            Buchung.Preisliste = .GetString(21, Rdr)
            Buchung.Verlaengerung = .GetBool(22, Rdr)
            Buchung.ZahlartAconto = .GetString(23, Rdr)
            Buchung.BelegNr = .GetString(24, Rdr)
            Buchung.BelegDatum = .GetDate(25, Rdr)
            Buchung.Zusatztext = .GetString(26, Rdr)
            Buchung.FixPreis = .GetBool(27, Rdr)
            Buchung.GPreis = .GetDec(28, Rdr)
            Buchung.Bettensteuer = .GetBool(29, Rdr)
            Buchung.Kurtaxe = .GetBool(30, Rdr)
            Buchung.TSESendState = .GetInt(31, Rdr)
            Buchung.RabattProzent = .GetSng(32, Rdr)
            Buchung.RabattBetrag = .GetDec(33, Rdr)
            Buchung.BasisPreis = .GetDec(34, Rdr)
         End With
         List.Add(Buchung)
      Loop
      Con.ReaderClos(Rdr)
   End Sub
   '.............................................
   Default Friend ReadOnly Property Item(ByVal Index As Integer) As ClsBuchung
      Get
         ' Index goes straight to List.Item, so an index outside the list raises
         ' ArgumentOutOfRangeException.
         Return CType(List.Item(Index), ClsBuchung)
      End Get
   End Property
   '.............................................
   Friend Sub Add(ByVal Buchung As ClsBuchung)
      ' There is no duplicate check; an object added twice is saved twice by SaveAll, the second
      ' time as an update.
      List.Add(Buchung)
   End Sub
   '.................................................
   Friend Sub SaveAll()
      Dim Buchung As ClsBuchung
      ' Each SaveBuchung recomputes its own balance; an exception for a posting without account or
      ' owner ends the loop, leaving earlier postings saved and later ones unsaved.
      For Each Buchung In List
         Buchung.SaveBuchung()
      Next
   End Sub
	'..............................................
	Friend Sub SaveAllNew()
      For Each Buchung As ClsBuchung In List
         ' Only unsaved postings are inserted; SaveBuchung gives each a new BuchID, so calling
         ' this again skips them.
         If Buchung.BuchID = 0 Then
            Buchung.SaveBuchung()
         End If
      Next
   End Sub

End Class
