''' <summary>
''' Loads one reservation header from the Reservations table, saves it back, and fills a
''' confirmation print document from it. Stored numbers are the company ID followed by the number;
''' mResNr holds the number without that prefix, Substring(2) strips it, and the queries here
''' rebuild the key as mCID &amp; mResNr. Loading sums the guests' prices and, when asked, builds
''' the room groups and each guest's fixed-service lines, which the group and per-guest print stages
''' need later. Saving either updates the existing row or draws a new number and inserts, then
''' stores the orderer through the base class. Printing loads a template, replaces bracketed tokens
''' in each print object through cursor fields that FuelleVariablen sets before each zone, clones
''' zones per guest or group, and passes the result to ClsPrint.
''' </summary>
Friend Class ClsReservierung
    Inherits ClsBesteller
    ''' <summary>
    ''' Guest list of the reservation, assigned only by the constructors; the number constructor
    ''' leaves it Nothing when MitZusat is False, so the per-guest print stage and any loop over it
    ''' need a load with MitZusat True.
    ''' </summary>
    Friend Guests As ClsGaeste
    ''' <summary>
    ''' Reservation number without the company prefix; an empty value means there is no stored row
    ''' yet, which sends SaveReservierung down the insert branch with a freshly drawn number.
    ''' </summary>
    Private mResNr As String = ""
    ''' <summary>
    ''' Company ID used as the key prefix and written to the CID column on insert; LadeReservierung
    ''' replaces it with the stored value.
    ''' </summary>
    Private mCID As String = Cnf.CID
    Private mReservArt As ResArten = ResArten.Normal
    Private mReservDurch As String = ""
    Private mReservWie As String = ""
    ''' <summary>
    ''' Set at construction and written only by INSERT, so a new reservation records the time the
    ''' object was created, not the time it was saved.
    ''' </summary>
    Private mReservDatum As Date = Now()
    Private mWiedervorlage As Date = MinDatum
    Private mDepositDatum As Date = MinDatum
    Private mDepositBetrag As Decimal = 0D
    ''' <summary>
    ''' Together with a non-zero mDepositBetrag this decides whether the deposit zone of a printed
    ''' confirmation is kept or removed.
    ''' </summary>
    Private mDeposit As Boolean = False
    Private mDepositInProzent As Boolean = False
    Private mDepositProzent As Single = 0!
    ''' <summary>
    ''' Starts as Cnf.Users_ID, but LadeReservierung clears it before reading; it reaches the
    ''' database only through INSERT.
    ''' </summary>
    Private mUsers_ID As String = Cnf.Users_ID
    Private mKurzname As String = ""
    Private mAdresszeile As String = ""
    Private mVermittler As String = ""
    ''' <summary>
    ''' Totals summed over the guests in LadeReservierung; SaveReservierung does not write them,
    ''' they feed the print tokens [RD030] and [RD035].
    ''' </summary>
    Private mGesamtpreis As Decimal = 0D
    Private mSchnittpreis As Decimal = 0D
    ''' <summary>
    ''' Read only by the print token [RD060]; SaveReservierung does not store it.
    ''' </summary>
    Private mFussText As String = ""
    Private mFreiText As String = ""
    ''' <summary>
    ''' Chooses the print mode in FuelleVariablen and InterpretiereVariableTargetGast: True prints
    ''' one target zone per room group from mZgr, False one per guest from Guests.
    ''' </summary>
    Private mGruppenDruck As Boolean
    ''' <summary>
    ''' Filled only when a load runs with MitZusatzgruppen True; group printing finds nothing to
    ''' print otherwise.
    ''' </summary>
    Private mZgr As New ClsZimmerGruppen
    ''' <summary>
    ''' Company address, contact, bank and tax data behind the CA, CC, CB and CV print tokens.
    ''' </summary>
    Private Ca As New ClsCompanyAdress
    '-------------------------------------------------
    ' Serientypdruck
    Private ResTargetGast As ClsGast
    ''' <summary>
    ''' Print cursors: the interpreter functions receive only the token text, so FuelleVariablen
    ''' stores the guest, room group or service line being printed in these fields before replacing
    ''' the tokens of its zone.
    ''' </summary>
    Private ResTargetKat As ClsZimmerGruppe
    ''' <summary>
    ''' Supplies the category text for [GT070] in per-guest printing.
    ''' </summary>
    Private KatHelp As New ClsReservKategorieTest
    Private ResTargetGruppeFixleistungen As ClsGruppenFixleistung
    '-------------------------------------------------

    ''' <summary>
    ''' Lädt eine bestehende Reservierungsnummer
    ''' </summary>
    ''' <param name="ReservierungsNummer"></param>
    ''' <param name="MitZusat"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal ReservierungsNummer As String, _
                    Optional ByVal MitZusat As Boolean = True, _
                          Optional ByVal MitZusatzgruppen As Boolean = False)
        ' The base part gets the same number first; LadeReservierung then resets the header fields
        ' and reads them using the prefix from Cnf.CID.
        MyBase.New(ReservierungsNummer)
        mResNr = ReservierungsNummer
        LadeReservierung(MitZusat, MitZusatzgruppen)
    End Sub

    ''' <summary>
    ''' Neue LEERE Reservierung
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub New()
        ' Nothing is read and mResNr stays empty, so the first SaveReservierung draws a new number
        ' and inserts.
        Guests = New ClsGaeste '.....Reservierungs
    End Sub


    ''' <summary>
    ''' Lädt Reservierung mit einer bestimmten GastID
    ''' </summary>
    ''' <param name="GastID"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal GastID As Integer, _
                    Optional ByVal MitZusat As Boolean = True, _
                          Optional ByVal MitZusatzgruppen As Boolean = False)

        Dim SQL As String
        mResNr = ""
        ' GastID is an Integer, so concatenating it yields a plain number in the SQL. The base
        ' part is built by its parameterless constructor here, since no MyBase.New call is made.
        SQL = "SELECT ReservNr FROM Guests WHERE GastID= " & GastID.ToString & ";"
        ' The company prefix is stripped here as in LadeReservierung. A lookup result without a
        ' number after the prefix leaves mResNr empty.
        Dim R As String = Con.ExecuteSCString(SQL)
        If R IsNot Nothing AndAlso R.Length > 2 Then mResNr = R.Substring(2)
        ' With no guest row or no number after the prefix, the object acts as a new empty
        ' reservation, and saving it draws a fresh number.
        If mResNr.Length > 0 Then
            LadeReservierung(MitZusat, MitZusatzgruppen)
        Else
            Guests = New ClsGaeste '.....Reservierungs
        End If
    End Sub

    ''' <summary>
    ''' Reads the header row for mCID &amp; mResNr, then optionally the guests, the price totals,
    ''' the room groups and the fixed-service lines. With an empty number nothing happens and Guests
    ''' stays unassigned.
    ''' </summary>
    Private Sub LadeReservierung(ByVal MitZusat As Boolean, _
                           Optional ByVal MitZusatzgruppen As Boolean = False)
        If Not Fl.IsLeerStr(mResNr) Then
            '--------
            Dim FeldNamen As String
            Dim SQL As String
            Dim Rd As OleDb.OleDbDataReader

            '---------------------------------
            '  Lade Reservierungsdaten
            FeldNamen = "ReservNr,CID,ReservArt,ReservDurch,ReservWie,ReservDatum," _
                                 & "WiederVorlage,DepositDatum,Depositbetrag,Users_ID,Kurzname,Freitext,Deposit,DepositProzent,DepositInProzent,GruppenDruck,Vermittler"
            ' The SQL has to be built before the reset below, because that reset clears mResNr and
            ' mCID, which together form the key.
            SQL = "SELECT " & FeldNamen & " FROM Reservations WHERE ReservNr ={$};"
            SQL = Fl.ImplantSQL(SQL, mCID & mResNr)
            '-------------------------------------------
            '   Alte Daten löschen
            '   Defaultbelegungen in Property vor dem laden
            mResNr = ""
            mCID = Cnf.CID
            mReservArt = ResArten.Normal
            mReservDurch = ""
            mReservWie = ""
            mReservDatum = Now()
            mWiedervorlage = MinDatum
            mDepositDatum = MinDatum
            mDepositBetrag = 0D
            mDeposit = False
            mDepositProzent = 0!
            mDepositInProzent = False
            mUsers_ID = ""
            mKurzname = ""
            mFreiText = ""
            mVermittler = ""
            '-------------------
            Rd = Con.ReaderRead(SQL)
            With Fl
                While Rd.Read
                    ' Substring(2) drops the two-character company prefix, so a stored key made of
                    ' the CID and 1043 becomes 1043; if several rows matched, the last one read
                    ' wins.
                    mResNr = .GetString(0, Rd).Substring(2)
                    mCID = .GetString(1, Rd)
                    ' ReservArt is stored as an integer and cast back to the enum.
                    mReservArt = CType(.GetInt(2, Rd), ResArten)
                    mReservDurch = .GetString(3, Rd)
                    mReservWie = .GetString(4, Rd)
                    mReservDatum = .GetDate(5, Rd)
                    mWiedervorlage = .GetDate(6, Rd)
                    mDepositDatum = .GetDate(7, Rd)
                    mDepositBetrag = .GetDec(8, Rd)
                    mUsers_ID = .GetString(9, Rd)
                    mKurzname = .GetString(10, Rd)
                    mFreiText = .GetString(11, Rd)
                    mDeposit = .GetBool(12, Rd)
                    mDepositProzent = .GetSng(13, Rd)
                    mDepositInProzent = .GetBool(14, Rd)
                    mGruppenDruck = .GetBool(15, Rd)
                    mVermittler = .GetString(16, Rd)
                End While
            End With
            Con.ReaderClos(Rd)

            '------------------------------
            ' Lade zusätzliche Gäste Daten

            If MitZusat Then
                ' ClsGaeste gets the number without the prefix; if no header row was found, mResNr
                ' is empty at this point.
                Guests = New ClsGaeste(mResNr) '.....Reservierungs

                For Each G As ClsGast In Guests
                    '-----------------------------------------
                    'Summierung der Reservierungs-Gesamtpreise
                    With G
                        ' Sums start from the field values, which are zero for a freshly built
                        ' object; two guests with Gesamtpreis 300 and 200 give 500, and
                        ' Schnittpreis is likewise a plain sum over the guests.
                        mGesamtpreis += .Gesamtpreis
                        mSchnittpreis += .Schnittpreis
                    End With
                    ' Room groups and service lines are built only on request; group printing and
                    ' the service zones of per-guest printing depend on them.
                    If MitZusatzgruppen Then
                        mZgr.AddNew(G)
                        MachGruppeFixleistungGast(G)
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Replaces the guest's service list with one line for each filled slot among FixArtikel1 to
    ''' FixArtikel4, in slot order, so a guest gets zero to four lines. Count, unit price and the
    ''' guest-wide Rabatt come from the guest; main group, article code, designation and
    ''' confirmation text come from the article record. With slots 1 and 3 filled, for example,
    ''' there are two lines, the first from slot 1.
    ''' </summary>
    Private Sub MachGruppeFixleistungGast(ByVal G As ClsGast)
        Dim A As clsArticle
        G.GruppeFixleistungen = New ClsGruppenFixleistungen
        If G.FixArtikel1.Length > 0 Then
            A = New clsArticle(G.FixArtikel1)
            With G.GruppeFixleistungen.AddNew
                .Anzahl = G.FixAnzahl1
                .EPreis = G.FixEpreis1
                .Rabatt = G.Rabatt
                .Hauptgruppe = A.Hauptgruppe
                .Artikel = A.Artikel
                .Bezeichnung = A.Bezeichnung
                .Zusatztext = A.BestaetigungsZusatztext
            End With
        End If
        If G.FixArtikel2.Length > 0 Then
            A = New clsArticle(G.FixArtikel2)
            With G.GruppeFixleistungen.AddNew
                .Anzahl = G.FixAnzahl2
                .EPreis = G.FixEpreis2
                .Rabatt = G.Rabatt
                .Hauptgruppe = A.Hauptgruppe
                .Artikel = A.Artikel
                .Bezeichnung = A.Bezeichnung
                .Zusatztext = A.BestaetigungsZusatztext
            End With
        End If
        If G.FixArtikel3.Length > 0 Then
            A = New clsArticle(G.FixArtikel3)
            With G.GruppeFixleistungen.AddNew
                .Anzahl = G.FixAnzahl3
                .EPreis = G.FixEpreis3
                .Rabatt = G.Rabatt
                .Hauptgruppe = A.Hauptgruppe
                .Artikel = A.Artikel
                .Bezeichnung = A.Bezeichnung
                .Zusatztext = A.BestaetigungsZusatztext
            End With
        End If
        If G.FixArtikel4.Length > 0 Then
            A = New clsArticle(G.FixArtikel4)
            With G.GruppeFixleistungen.AddNew
                .Anzahl = G.FixAnzahl4
                .EPreis = G.FixEpreis4
                .Rabatt = G.Rabatt
                .Hauptgruppe = A.Hauptgruppe
                .Artikel = A.Artikel
                .Bezeichnung = A.Bezeichnung
                .Zusatztext = A.BestaetigungsZusatztext
            End With
        End If
    End Sub


    ''' <summary>
    ''' Writes the header: an existing row is updated, otherwise a new number is drawn and a row
    ''' inserted; then the orderer is saved through the base class. It throws when the orderer's
    ''' Kurzname is empty, and before that point only a SELECT has run, so nothing is written.
    ''' </summary>
    Friend Sub SaveReservierung()
        Dim SQL As String
        Dim NeueNr As Boolean = False

        '-----------------------------------
        'Testen, ob Reservierung schon existiert.
        If Not Fl.IsLeerStr(mResNr) Then
            Dim R As String = ""
            R = Con.ExecuteSCString(Fl.ImplantSQL("SELECT ReservNr FROM Reservations WHERE ReservNr={$};", mCID & mResNr))
            ' A number whose row no longer exists, or a result too short to hold anything after
            ' the two-character prefix, is cleared so that the insert branch below draws a new
            ' number instead of updating nothing.
            If R IsNot Nothing Then
                If R.Length < 3 Then
                    mResNr = ""
                Else
                    mResNr = R.Substring(2)
                End If
            Else
                mResNr = ""
            End If
        End If

        '-----------------------------------
        'Immer den aktuellen Wert als Kurzname erzwingen
        '(falls ein anderer Gast in der Besteller-Eigenschaft steckt)
        mKurzname = Kurzname
        '------------------
        'entweder schon bei Reservierungen-Kopf  vergebene Nummer, 
        'oder neue Reservierungsnummer holen
        If Fl.IsLeerStr(mKurzname) Then Throw New Exception("Reservierung speichern ohne BestellerKurzname!")
        ' UPDATE leaves CID, ReservArt, ReservDatum and Users_ID alone, so those keep their
        ' inserted values. The placeholder kinds follow the argument types: {$} for strings, {@}
        ' for dates, {€} for the decimal amount, {!} for booleans and {#} for numbers.
        If Not Fl.IsLeerStr(mResNr) Then
            SQL = "UPDATE Reservations SET " _
            & "Kurzname={$}, " _
            & "ReservDurch={$}," _
            & "ReservWie={$}, " _
            & "WiederVorlage={@}," _
            & "DepositDatum={@}," _
            & "Depositbetrag={€}," _
            & "Freitext={$}, " _
            & "Deposit={!}, " _
            & "DepositInProzent={!}, " _
            & "DepositProzent={#}, " _
            & "GruppenDruck={!}, " _
            & "Vermittler={$} " _
            & "WHERE ReservNr={$};"
            SQL = Fl.ImplantSQL(SQL, Kurzname, _
                                     mReservDurch, _
                                     mReservWie, _
                                     mWiedervorlage, _
                                     mDepositDatum, _
                                     mDepositBetrag, _
                                     mFreiText, _
                                     mDeposit, mDepositInProzent, mDepositProzent, mGruppenDruck, mVermittler, _
                                     mCID & mResNr)
            Con.ExecuteNQ(SQL)
        Else
            ' IncrementResNr sets mResNr; NeueNr records that this call created the row, which
            ' gates the sync starts below.
            IncrementResNr()
            NeueNr = True
            ' New rows get RInaktiv False, and this is the only place where CID, ReservArt,
            ' ReservDatum and Users_ID are written.
            SQL = "INSERT INTO Reservations" _
            & " (Kurzname, ReservNr, CID, ReservArt, ReservDurch, ReservWie, ReservDatum," _
            & " WiederVorlage, DepositDatum, Depositbetrag, Users_ID, FreiText," _
            & " Deposit, DepositInProzent, DepositProzent, GruppenDruck, Vermittler,RInaktiv)" _
            & " VALUES({$},{$},{$},{#},{$},{$},{@}, {@},{@},{€},{$},{$},{!},{!},{#},{!},{$},{!});"
            SQL = Fl.ImplantSQL(SQL, Kurzname, _
                                     mCID & mResNr, _
                                     mCID, _
                                     CInt(mReservArt), _
                                     mReservDurch, _
                                     mReservWie, _
                                     mReservDatum, _
                                     mWiedervorlage, _
                                     mDepositDatum, _
                                     mDepositBetrag, _
                                     mUsers_ID, _
                                     mFreiText, _
                                     mDeposit, mDepositInProzent, mDepositProzent, mGruppenDruck, mVermittler, _
                                     False)
            Con.ExecuteNQ(SQL)
        End If
        'Rückgabe der aktuellen oder neuen ReservNr an aufrufende Instanz
        ReservierungsNr = mResNr
        ' The assignment above goes through the ReservierungsNr setter, so the base class holds
        ' the same number when SaveBesteller runs. Passant reservations store their orderer as
        ' Passant and skip both the booking-method lookup and the sync starts.
        If mReservArt <> ResArten.Passant Then
            '-------------------------------
            ' Besteller(-Array) speichern


            SaveBesteller(Gastarten.Besteller)
            SaveReservierungsForm()

            ' Web and global sync start only for a reservation inserted by this call and only when
            ' their interval setting equals 8; updates never trigger them.
            If NeueNr And Cnf.Webres And Cnf.WebresIntervall = 8 Then
                StartWebres()
            End If


            If NeueNr And Cnf.Global And Cnf.GlobalIntervall = 8 Then
                StartGlobal()
            End If

        Else
            SaveBesteller(Gastarten.Passant)
        End If

    End Sub


    ''' <summary>
    ''' Adds mReservWie to the ReservArten lookup table when the query returns no entry; the ToUpper
    ''' comparison stops a returned entry that differs only in letter case from counting as missing.
    ''' An empty mReservWie is never added.
    ''' </summary>
    Private Sub SaveReservierungsForm()
        Dim SQL As String

        With Fl
            If Not .IsLeerStr(mReservWie) Then
                SQL = .ImplantSQL("SELECT ReservArten FROM ReservArten WHERE ReservArten={$};", mReservWie)
                If Con.ExecuteSCString(SQL).ToUpper <> mReservWie.ToUpper Then
                    SQL = .ImplantSQL("INSERT INTO ReservArten (ReservArten) VALUES({$});", mReservWie)
                    Con.ExecuteNQ(SQL)
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Passes the number without the company prefix and the reason on to the reservation logic and
    ''' returns whatever StornoReservierung returns.
    ''' </summary>
    Public Function Storno(Optional ByVal StornoGrund As String = "") As Integer
        Return Blog.Reservierung.StornoReservierung(mResNr, _
                                                    StornoGrund, True)
    End Function

    ''' <summary>
    ''' Draws the next free number from the counter in Companys.ReservierungsNr and writes it back.
    ''' The first candidate is the counter plus one, or 2 if the counter is not numeric, and it
    ''' rises until no Reservations row has the key mCID &amp; candidate; a candidate longer than
    ''' eight digits becomes 1. With counter 1041 and 1042 already taken, the result is 1043 and the
    ''' counter becomes 1043.
    ''' </summary>
    Private Sub IncrementResNr()
        Dim SQL As String
        Dim Irnn As Integer

        ' Passant numbers come from ResNrPassant instead and leave the company counter unchanged.
        If mReservArt = ResArten.Passant Then ResNrPassant() : Exit Sub

        '----------------------------------------
        ' Aktuelle ResNr aus Company holen und 1 dazuzählen

        mResNr = Con.ExecuteSCString(Fl.ImplantSQL("SELECT ReservierungsNr FROM Companys Where CID={$};", mCID))
        If IsNumeric(mResNr) Then
            Irnn = CInt(mResNr)
        Else
            Irnn = 1
        End If

        Do
            Irnn += 1
            mResNr = Irnn.ToString
            If mResNr.Length > 8 Then
                mResNr = "1"
            End If
        Loop Until Con.ExecuteSCString(Fl.ImplantSQL("SELECT ReservNr FROM Reservations Where CID={$} and ReservNr={$};", mCID, mCID & mResNr)) <> mCID & mResNr

        ' The counter is set to the chosen number itself, so the next call starts after it even
        ' when taken numbers were skipped.
        SQL = Fl.ImplantSQL("UPDATE Companys SET ReservierungsNr={$} WHERE CID={$};", mResNr, mCID)
        Con.ExecuteNQ(SQL)
    End Sub

    ''' <summary>
    ''' Builds P followed by a negative random number, that is P- and one to six digits, and retries
    ''' until the key is free; these never equal a counter number, which is digits only.
    ''' </summary>
    Private Sub ResNrPassant()
        Dim Irnn As Integer

        '----------------------------------------
        ' Zufällige Passanten-Nummer erzeugen


        mResNr = ""
        Do
            ' Rnd() returning 0.5 gives Int(499999.5 + 1) = 500000, negated and prefixed to
            ' P-500000.
            Irnn = CInt(Int(999999 * Rnd() + 1)) * -1
            mResNr = "P" & Irnn.ToString
            If mResNr.Length > 8 Then
                mResNr = "1"
            End If
        Loop Until Con.ExecuteSCString(Fl.ImplantSQL("SELECT ReservNr FROM Reservations Where CID={$} and ReservNr={$};", mCID, mCID & mResNr)) <> mCID & mResNr

    End Sub

    ''' <summary>
    ''' Joins the orderer's non-empty name and address parts from the base class, each trimmed and
    ''' followed by one space, so the result ends in a space. Line breaks in Strasse are flattened:
    ''' CR becomes a space and LF is dropped, so Hauptstr. 1, CR, LF, Hof becomes Hauptstr. 1 Hof.
    ''' </summary>
    Private Sub MachAdresszeile()
        Dim sb As New System.Text.StringBuilder(100)
        With Fl
            If Not .IsLeerStr(Anrede) Then sb.Append(Anrede.Trim & " ")
            If Not .IsLeerStr(Titel) Then sb.Append(Titel.Trim & " ")
            If Not .IsLeerStr(Vorname) Then sb.Append(Vorname.Trim & " ")
            If Not .IsLeerStr(Name1) Then sb.Append(Name1.Trim & " ")
            If Not .IsLeerStr(Name2) Then sb.Append(Name2.Trim & " ")
            If Not .IsLeerStr(Strasse) Then
                Dim s As String
                s = Strasse.Replace(Chr(13), " "c)
                s = s.Replace(Chr(10), "")
                sb.Append(s.Trim & " ")
            End If
            If Not .IsLeerStr(PLZ) Then sb.Append(PLZ.Trim & " ")
            If Not .IsLeerStr(Ort) Then sb.Append(Ort.Trim & " ")
        End With
        mAdresszeile = sb.ToString
        sb = Nothing
    End Sub

    ''' <summary>
    ''' Setting the property first puts the length-checked value into mVermittler, and that value is
    ''' written to every Guests row of this reservation; the Reservations row gets it only with the
    ''' next SaveReservierung.
    ''' </summary>
    Friend Sub SchreibVermittler(ByVal MyVermittler As String)
        Vermittler = MyVermittler
        Dim SQL As String = "UPDATE Guests Set Vermittler={$} WHERE ReservNr={$};"
        Con.ExecuteNQ(Fl.ImplantSQL(SQL, mVermittler, mCID & mResNr))
    End Sub
    ''' <summary>
    ''' Writes the frame colour straight to every Guests row of this reservation; no field of this
    ''' class keeps it.
    ''' </summary>
    Friend Sub SchreibRahmenfarbe(ByVal Farbe As Integer)
        Dim SQL As String = "UPDATE Guests Set Rahmenfarbe={#} WHERE ReservNr={$};"
        Con.ExecuteNQ(Fl.ImplantSQL(SQL, Farbe, mCID & mResNr))
    End Sub
    ''' <summary>
    ''' Returns the number without the company prefix, empty for an unsaved reservation.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return mResNr
    End Function

#Region "Eigenschaften"

    Friend Property GruppenDruck() As Boolean
        Get
            Return mGruppenDruck
        End Get
        Set(ByVal value As Boolean)
            mGruppenDruck = value
        End Set
    End Property
    Friend Property DepositProzent() As Single
        Get
            Return mDepositProzent
        End Get
        Set(ByVal value As Single)
            mDepositProzent = value
        End Set
    End Property

    Friend Property DepositInProzent() As Boolean
        Get
            Return mDepositInProzent
        End Get
        Set(ByVal value As Boolean)
            mDepositInProzent = value
        End Set
    End Property

    Friend Property Deposit() As Boolean
        Get
            Return mDeposit
        End Get
        Set(ByVal value As Boolean)
            mDeposit = value
        End Set
    End Property

    Friend ReadOnly Property ZimmerGruppen() As ClsZimmerGruppen
        Get
            Return mZgr
        End Get
    End Property


    ''' <summary>
    ''' Cut through TeststringLen to 255 and kept for printing only.
    ''' </summary>
    Friend Property FussText() As String
        Get
            Return mFussText
        End Get
        Set(ByVal Value As String)
            mFussText = Fl.TeststringLen(Value, 255)
        End Set
    End Property

    ''' <summary>
    ''' Cut to 255 and stored by both UPDATE and INSERT.
    ''' </summary>
    Friend Property Freitext() As String
        Get
            Return mFreiText
        End Get
        Set(ByVal Value As String)
            mFreiText = Fl.TeststringLen(Value, 255)
        End Set
    End Property

    ''' <summary>
    ''' Setting this overwrites the sum from loading; the value is used in printing but never saved.
    ''' </summary>
    Friend Property Schnittpreis() As Decimal
        Get
            Return mSchnittpreis
        End Get
        Set(ByVal Value As Decimal)
            mSchnittpreis = Value
        End Set
    End Property


    Friend Property Gesamtpreis() As Decimal
        Get
            Return mGesamtpreis
        End Get
        Set(ByVal Value As Decimal)
            mGesamtpreis = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilt from the current orderer fields on every read, so it always reflects the latest
    ''' base-class values.
    ''' </summary>
    Friend ReadOnly Property Adresszeile() As String
        Get
            MachAdresszeile()
            Return mAdresszeile
        End Get
    End Property
    ''' <summary>
    ''' Overloads the base property; the setter keeps both numbers equal, whereas assignments to
    ''' mResNr elsewhere in this class do not touch the base.
    ''' </summary>
    Friend Overloads Property ReservierungsNr() As String
        Get
            Return mResNr
        End Get
        Set(ByVal value As String)
            mResNr = value
            MyBase.ReservierungsNr = mResNr

        End Set
    End Property

    ''' <summary>
    ''' Read by IncrementResNr and SaveReservierung to choose the kind of number and the orderer
    ''' type; only INSERT stores it.
    ''' </summary>
    Friend Property ReservArt() As ResArten
        Get
            Return mReservArt
        End Get
        Set(ByVal Value As ResArten)
            mReservArt = Value
        End Set
    End Property


    ''' <summary>
    ''' Cut to 50 through TeststringLen before storing.
    ''' </summary>
    Friend Property ReservDurch() As String
        Get
            Return mReservDurch
        End Get
        Set(ByVal Value As String)
            mReservDurch = Fl.TeststringLen(Value, 50)
        End Set
    End Property


    ''' <summary>
    ''' Cut to 20; after saving, a new value is also added to the ReservArten lookup table.
    ''' </summary>
    Friend Property ReservWie() As String
        Get
            Return mReservWie
        End Get
        Set(ByVal Value As String)
            mReservWie = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    ''' <summary>
    ''' Written only on insert; changing it on a saved reservation affects printing alone.
    ''' </summary>
    Friend Property ReservDatum() As Date
        Get
            Return mReservDatum
        End Get
        Set(ByVal Value As Date)
            mReservDatum = Value
        End Set
    End Property

    Friend Property Wiedervorlage() As Date
        Get
            Return mWiedervorlage
        End Get
        Set(ByVal Value As Date)
            mWiedervorlage = Value
        End Set
    End Property

    Friend Property DepositDatum() As Date
        Get
            Return mDepositDatum
        End Get
        Set(ByVal Value As Date)
            mDepositDatum = Value
        End Set
    End Property

    Friend Property DepositBetrag() As Decimal
        Get
            Return mDepositBetrag
        End Get
        Set(ByVal Value As Decimal)
            mDepositBetrag = Value
        End Set
    End Property

    ''' <summary>
    ''' Written only on insert.
    ''' </summary>
    Friend Property UserID() As String
        Get
            Return mUsers_ID
        End Get
        Set(ByVal Value As String)
            mUsers_ID = Value
        End Set
    End Property

    ''' <summary>
    ''' SaveReservierung replaces mKurzname with the base-class Kurzname, so a value set here never
    ''' reaches the database.
    ''' </summary>
    Friend Property KurznameBesteller() As String
        Get
            Return mKurzname
        End Get
        Set(ByVal Value As String)
            mKurzname = Fl.TeststringLen(Value, 16)
        End Set
    End Property

    ''' <summary>
    ''' Cut to 16 through TeststringLen; SchreibVermittler uses this setter before writing to the
    ''' Guests rows.
    ''' </summary>
    Friend Property Vermittler() As String
        Get
            Return mVermittler
        End Get
        Set(ByVal Value As String)
            mVermittler = Fl.TeststringLen(Value, 16)
        End Set
    End Property

#End Region


#Region "Druckfunktionen"

    ''' <summary>
    ''' Direct print, preview and printer dialog map to Duckart 0, 1 and 2 in DruckeBestaetigung.
    ''' </summary>
    Friend Sub PrintBest(ByVal DocumentName As String)
        DruckeBestaetigung(DocumentName, 0)
    End Sub

    Friend Sub PrintVorschau(ByVal DocumentName As String)
        DruckeBestaetigung(DocumentName, 1)
    End Sub

    Friend Sub PrintDuckerauswahl(ByVal DocumentName As String)
        DruckeBestaetigung(DocumentName, 2)
    End Sub


    ''' <summary>
    ''' Loads the named confirmation template, fills its tokens and prints according to Duckart. An
    ''' unknown template name does nothing; a Duckart outside 0 to 2 fills the document but prints
    ''' nothing. The print object is disposed after any of these branches.
    ''' </summary>
    Private Sub DruckeBestaetigung(ByVal DocumentName As String, _
                                    ByVal Duckart As Integer)

        Dim D As ClsDruckDocument
        Dim PPar As New ClsPrintParm
        D = PPar.LoadDocument(DocumentName, 1)  '1 = BESTDOCS 0 = OTDocs
        If Not D Is Nothing Then
            ' Filling changes the loaded document in place, adding cloned zones and perhaps
            ' removing the deposit zone, before ClsPrint receives it.
            FuelleVariablen(D)

            Dim P As New ClsPrint(D, False, False)
            With P
                If Duckart = 0 Then
                    .Print()
                ElseIf Duckart = 1 Then
                    .PrintPreview()
                ElseIf Duckart = 2 Then
                    .PrintDialog(Nothing)
                End If
                .Dispose()
            End With
            D = Nothing
        End If
    End Sub
#End Region

#Region "Druckvariablen"


    ''' <summary>
    ''' Replaces tokens in three stages: one pass over all zones for general, receiver and
    ''' reservation data; the target zone of Mitte1, repeated per room group or guest with its
    ''' service lines; and the deposit zone of MitteFuss1, filled or removed. Repeated zones are
    ''' clones made by InsertNewZoneInBereich.
    ''' </summary>
    Private Sub FuelleVariablen(ByVal Document As ClsDruckDocument)

        Dim Doz As ClsDruckZone
        Dim Dob As ClsDruckBereich
        Dim Dojo As ClsDruckObject
        Dim ZielDoz As ClsDruckZone

        '----------------------------------
        'ALLE Bereiche und Zonen abarbeiten
        'ReceiverAdresse, Reservierungsdaten
        For Each Dob In Document.Bereiche
            For Each Doz In Dob.Zonen
                ' Non-exclusive zones are filled here whatever their type; exclusive zones only
                ' when they hold the receiver address or the reservation data, the rest being left
                ' to the stages below.
                If Not Doz.Exklusiv Then
                    For Each Dojo In Doz.Objecte
                        TauscheVariablenAlle(Dojo, Doz.ZonenTyp)
                    Next
                ElseIf Doz.ZonenTyp = drZonenTypen.ReceiverAdresse Then
                    For Each Dojo In Doz.Objecte
                        TauscheVariablenAlle(Dojo, Doz.ZonenTyp)
                    Next
                ElseIf Doz.ZonenTyp = drZonenTypen.ReservierungsDaten Then
                    If Doz IsNot Nothing Then
                        For Each Dojo In Doz.Objecte
                            TauscheVariablenAlle(Dojo, Doz.ZonenTyp)
                        Next
                    End If
                End If
            Next ' Zonen
        Next 'Bereiche
        '-----------------------------------------------
        'TargetGast- Zone(n)
        Dim ARDoz As ClsDruckZone = Nothing  'nur wg. Array
        Dim Count As Integer = 0
        ' The template found here is filled for the first guest or group and cloned for each
        ' further one; ARDoz keeps hold of it because Doz is reused for the service template.
        Doz = Document.Bereiche(drBereichsTypen.Mitte1).Zonen(drZonenTypen.TargetGastReservierung)
        ' Group mode needs mZgr built by a load with MitZusatzgruppen; with no groups the target
        ' zone stays unfilled.
        If mGruppenDruck Then
            If mZgr.Count > 0 Then
                For I As Integer = 0 To mZgr.Count - 1
                    ResTargetKat = mZgr(I)
                    If I = 0 Then
                        ZielDoz = Doz
                        ARDoz = Doz
                    Else
                        ' The template's Text still holds the raw tokens, since
                        ' TauscheVariablenAlle writes only TextReal, so each clone starts
                        ' unfilled. In Mitte1 clones are appended at the end of the zone list in
                        ' creation order: further service lines of the first entry, then each
                        ' following guest or group zone followed by its own service lines.
                        ZielDoz = InsertNewZoneInBereich(ARDoz, drBereichsTypen.Mitte1, Document)
                        Count += 1
                    End If
                    For Each Dojo In ZielDoz.Objecte
                        TauscheVariablenAlle(Dojo, ZielDoz.ZonenTyp, I)
                    Next
                    '-----------------------------------------------
                    'Gruppe hat LeistungsPosten
                    Doz = Document.Bereiche(drBereichsTypen.Mitte1).Zonen(drZonenTypen.LeistungsPosten)
                    If Doz IsNot Nothing Then
                        If ResTargetKat.GruppenFixleistungen.Count > 0 Then

                            For P As Integer = 0 To ResTargetKat.GruppenFixleistungen.Count - 1
                                ResTargetGruppeFixleistungen = ResTargetKat.GruppenFixleistungen(P)
                                If P = 0 And Count = 0 Then
                                    ZielDoz = Doz
                                Else
                                    ZielDoz = InsertNewZoneInBereich(Doz, drBereichsTypen.Mitte1, Document)
                                End If
                                For Each Dojo In ZielDoz.Objecte
                                    TauscheVariablenAlle(Dojo, ZielDoz.ZonenTyp)
                                Next
                            Next
                        End If
                    End If
                Next
            End If
        Else
            If Guests.Count > 0 Then
                For I As Integer = 0 To Guests.Count - 1
                    ResTargetGast = Guests(I)
                    If I = 0 Then
                        ZielDoz = Doz
                        ARDoz = Doz
                    Else
                        ZielDoz = InsertNewZoneInBereich(ARDoz, drBereichsTypen.Mitte1, Document)
                        Count += 1
                    End If
                    For Each Dojo In ZielDoz.Objecte
                        TauscheVariablenAlle(Dojo, ZielDoz.ZonenTyp, I)
                    Next
                    '-----------------------------------------------
                    'Gast hat LeistungsPosten
                    Doz = Document.Bereiche(drBereichsTypen.Mitte1).Zonen(drZonenTypen.LeistungsPosten)
                    If Doz IsNot Nothing Then
                        ' GruppeFixleistungen is built in LadeReservierung only when
                        ' MitZusatzgruppen was True.
                        If ResTargetGast.GruppeFixleistungen.Count > 0 Then

                            For P As Integer = 0 To ResTargetGast.GruppeFixleistungen.Count - 1
                                ResTargetGruppeFixleistungen = _
                                ResTargetGast.GruppeFixleistungen(P)
                                ' Only the very first service line overall uses the template
                                ' itself; Count is 0 only while the first guest is handled, so
                                ' later guests always clone. With two guests having two and one
                                ' services, the template takes guest 1 service 1, and clones take
                                ' guest 1 service 2 and guest 2 service 1.
                                If P = 0 And Count = 0 Then
                                    ZielDoz = Doz
                                Else
                                    ZielDoz = InsertNewZoneInBereich(Doz, _
                                                                    drBereichsTypen.Mitte1, _
                                                                    Document)
                                End If
                                For Each Dojo In ZielDoz.Objecte
                                    TauscheVariablenAlle(Dojo, ZielDoz.ZonenTyp)
                                Next
                            Next
                        End If
                    End If
                Next  'Gaeste
            End If
        End If
        '----------------------------
        If ARDoz IsNot Nothing Then ARDoz = Nothing

        '-----------------------------------------------
        'Leistungen Footer
        Doz = Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen(drZonenTypen.Deposit)
        If Doz IsNot Nothing Then
            ' The deposit zone is kept only when a deposit is flagged and its amount is non-zero;
            ' with Deposit True and an amount of 0, for example, the zone is removed from
            ' MitteFuss1 and does not print.
            If mDeposit And (mDepositBetrag <> 0) Then
                For Each Dojo In Doz.Objecte
                    TauscheVariablenAlle(Dojo, Doz.ZonenTyp)
                Next
            Else
                Document.Bereiche(drBereichsTypen.MitteFuss1).Zonen.Remove(Doz)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Creates a zone with the template's size, colours, frame, type and picture, marks it
    ''' IsZusatzZone, inserts it, and adds new print objects carrying the template objects'
    ''' properties, raw Text included.
    ''' </summary>
    Private Function InsertNewZoneInBereich(ByVal VorZone As ClsDruckZone, _
                                        ByVal BereichsTyp As drBereichsTypen, _
                                        ByVal doc As ClsDruckDocument) As ClsDruckZone
        Dim DoZiel As ClsDruckZone
        Dim DoQuelle As ClsDruckObject
        Dim DowZiel As ClsDruckObject
        Dim Index As Integer

        DoZiel = New ClsDruckZone
        With DoZiel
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
            ' In Mitte1 the new zone goes to the end of the list, elsewhere right after the
            ' template; Top is 0 either way, and Index records the position used.
            If BereichsTyp = drBereichsTypen.Mitte1 Then
                Index = doc.Bereiche(BereichsTyp).Zonen.Count
            Else
                Index = doc.Bereiche(BereichsTyp).Zonen.IndexOf(VorZone) + 1
            End If
            .Index = Index

            doc.Bereiche(BereichsTyp).Zonen.Insert(Index, DoZiel)
        End With
        '---------------------------------------------
        'DoZiel Objecte erzeugen
        For Each DoQuelle In VorZone.Objecte
            With DoQuelle
                DowZiel = New ClsDruckObject
                DowZiel.ObjectTyp = DoQuelle.ObjectTyp
                DowZiel.Ausrichtung = DoQuelle.Ausrichtung
                DowZiel.Font = DoQuelle.Font
                DowZiel.Forecolor = DoQuelle.Forecolor
                DowZiel.Left = DoQuelle.Left
                DowZiel.Height = DoQuelle.Height
                DowZiel.Top = DoQuelle.Top
                DowZiel.Width = DoQuelle.Width
                DowZiel.NoPrintIsVarEmpty = DoQuelle.NoPrintIsVarEmpty
                DowZiel.PictureName = DoQuelle.PictureName
                DowZiel.Text = DoQuelle.Text
                DowZiel.Ausrichtung = DoQuelle.Ausrichtung
                DowZiel.Index = DoQuelle.Index
                DowZiel.Strech = DoQuelle.Strech
                DowZiel.LinienFarbe = DoQuelle.LinienFarbe
                DowZiel.LinienBreite = DoQuelle.LinienBreite
                DoZiel.Objecte.Add(DowZiel)
            End With  'DoQuelle
        Next  'Objecte
        Return DoZiel
    End Function

    ''' <summary>
    ''' Scans Doj.Text from left to right for tokens running from a [ to the next ], replaces each
    ''' through the interpreter for ZonenTyp and stores the result in TextReal, leaving Text
    ''' unchanged for later clones. Pos is 1-based for InStr and Mid, hence Pos - 1 for the
    ''' StringBuilder.
    ''' </summary>
    Private Sub TauscheVariablenAlle(ByVal Doj As ClsDruckObject, _
                                      ByVal ZonenTyp As drZonenTypen, _
                                      Optional ByVal Count As Integer = 0)

        Dim S1 As String = Doj.Text
        Dim SB As New System.Text.StringBuilder(S1, S1.Length * 2)
        Dim Pos As Integer = 1
        Dim PosEnd As Integer = 0
        Dim Sw As String = ""      'Suchwort
        Dim L As Integer = 0      'Länge Suchwort
        Dim S2 As String
        Dim TableInsertOK As Boolean = False
        Dim IstLeer As Boolean = False


        IstLeer = False
        'Konstruktion soll das gefundene Suchwort zuerst eliminiert, 
        'und anschließend das Ergebnis wieder eingesetzt



        Do
            S2 = SB.ToString
            PosEnd = 0

            Pos = InStr(Pos, S2, "[")
            Dim S As New System.Text.StringBuilder
            If Pos > 0 Then
                PosEnd = InStr(Pos + 1, S2, "]")
                If PosEnd > 0 Then
                    Sw = Mid(S2, Pos, PosEnd - Pos + 1)
                    L = Len(Sw)
                    TableInsertOK = False
                    ' These three tokens stay in the text unchanged and the scan moves past them.
                    If Sw = "[DC020]" Or Sw = "[DC021]" Or Sw = "[DC022]" Then
                        TableInsertOK = False
                    Else
                        ' Each zone type has its own token set; a token the chosen interpreter
                        ' does not handle, bracketed plain text included, becomes an empty string,
                        ' so [CA025] in a Deposit zone vanishes.
                        Select Case ZonenTyp
                            Case Is = drZonenTypen.ReceiverAdresse
                                S.Append(InterpretiereVariableReceiver(Sw))
                            Case Is = drZonenTypen.TargetGastReservierung
                                S.Append(InterpretiereVariableTargetGast(Sw))
                            Case Is = drZonenTypen.LeistungsPosten
                                S.Append(InterpretiereVariableFixLeisungen(Sw))
                            Case Is = drZonenTypen.Deposit
                                S.Append(InterpretiereDeposit(Sw))
                            Case Else
                                S.Append(InterpretiereVariableAllgemein(Sw))
                        End Select
                        TableInsertOK = True
                    End If
                    If TableInsertOK Then
                        SB.Remove(Pos - 1, L)
                        SB.Insert(Pos - 1, S)
                        ' One empty replacement is enough to mark the whole object through
                        ' VariableIstLeer.
                        If S.Length = 0 Then IstLeer = True
                        ' Scanning resumes after the inserted value, so brackets inside a value
                        ' are not expanded. For Nr. [RD010] with number 1043: [ at 5, ] at 11, the
                        ' seven-character token is removed at index 4, 1043 is inserted, and the
                        ' search resumes at 9.
                        Pos = Pos + S.Length

                    Else
                        Pos = Pos + L
                    End If

                Else
                    ' A [ without a closing ] ends the scan and leaves the rest of the text as it
                    ' is.
                    Pos = 0
                End If
            End If

        Loop Until Pos < 1
        '------------------------------------
        'Doj.TextReal übertragen
        Doj.VariableIstLeer = IstLeer
        Doj.TextReal = SB.ToString  'Ergebnis nach Doj.TextReal übertragen
    End Sub

    ''' <summary>
    ''' Reads the service line placed in ResTargetGruppeFixleistungen; EPreis is shown as currency
    ''' and Rabatt in the current culture's fixed-point format.
    ''' </summary>
    Private Function InterpretiereVariableFixLeisungen(ByVal Variable As String) As String
        Dim S1 As String = ""
        Select Case Variable
            Case Is = "[GP010]"      'Kurzcode
                S1 = ResTargetGruppeFixleistungen.Artikel
            Case Is = "[GP020]"      'Bezeichnung
                S1 = ResTargetGruppeFixleistungen.Bezeichnung
            Case Is = "[GP030]"      'Zusatzbezeichnung
                S1 = ResTargetGruppeFixleistungen.Zusatztext
            Case Is = "[GP040]"      'Anzahl
                S1 = ResTargetGruppeFixleistungen.Anzahl.ToString
            Case Is = "[GP050]"      'EPreis
                S1 = FormatCurrency(ResTargetGruppeFixleistungen.EPreis)
            Case Is = "[GP060]"      'Hauptgruppe
                S1 = ResTargetGruppeFixleistungen.Hauptgruppe
            Case Is = "[GP065]"      'Rabatt
                S1 = Format(ResTargetGruppeFixleistungen.Rabatt, "F")
        End Select
        Return S1
    End Function

    Private Function InterpretiereVariableTargetGast(ByVal Variable As String) As String
        Dim S1 As String = ""

        '-------------------------------
        ' Gruppendruck
        If mGruppenDruck Then
            ' In group mode the values come from the room group in ResTargetKat; address tokens
            ' and other per-guest tokens give an empty string there.
            With ResTargetKat
                Select Case Variable
                    Case Is = "[GT060]"      'Anreise
                        If .Anreise > MinDatum Then
                            S1 = .Anreise.ToShortDateString
                        Else
                            S1 = ""
                        End If
                    Case Is = "[GT065]"      'Abreise
                        ' Abreise is printed only when Anreise is set, so a missing arrival date
                        ' blanks both dates.
                        If .Anreise > MinDatum Then
                            S1 = .Abreise.ToShortDateString
                        Else
                            S1 = ""
                        End If
                    Case Is = "[GT067]"      'Zimmeranzahl
                        S1 = .Anzahl.ToString
                    Case Is = "[GT070]"      'KategorieText
                        S1 = .KategorieText
                    Case Is = "[GT080]"      'Kategorie
                        S1 = .Kategorie
                    Case Is = "[GT090]"      'PersonenJeZimmer/Belegung
                        S1 = .PersonenJeZimmer.ToString
                    Case Is = "[GT095]"    'SingleGastPreis
                        S1 = FormatCurrency(.SchnittPreis)
                    Case Is = "[GT100]"    'GastGesamtPreis
                        S1 = FormatCurrency(.GesamtPreis)
                End Select
            End With

            '-------------------------------
            ' Einzelgastdruck
        Else
            With ResTargetGast
                Select Case Variable
                    Case Is = "[GT001]"      'AdressZeile
                        S1 = .AdressZeile
                    Case Is = "[GT010]"      'Anrede
                        S1 = .Anrede
                    Case Is = "[GT015]"      'Titel
                        S1 = .Titel
                    Case Is = "[GT020]"      'Vorname
                        S1 = .Vorname
                    Case Is = "[GT025]"      'Name1
                        S1 = .Name1
                    Case Is = "[GT030]"      'Name2
                        S1 = .Name2
                    Case Is = "[GT035]"      'Strasse
                        S1 = .Strasse
                    Case Is = "[GT040]"      'PLZ
                        S1 = .PLZ
                    Case Is = "[GT045]"      'Ort
                        S1 = .Ort
                    Case Is = "[GT050]"      'Nation
                        S1 = .Nation
                    Case Is = "[GT051]"      'NationKurz
                        S1 = .NationKurz
                    Case Is = "[GT055]"      'Land
                        S1 = .Land
                    Case Is = "[GT056]"      'LandKurz
                        S1 = .LandKurz
                    Case Is = "[GT060]"      'Anreise
                        If .Anreise > MinDatum Then
                            S1 = .Anreise.ToShortDateString
                        Else
                            S1 = ""
                        End If
                    Case Is = "[GT065]"      'Abreise
                        If .Anreise > MinDatum Then
                            S1 = .Abreise.ToShortDateString
                        Else
                            S1 = ""
                        End If
                    Case Is = "[GT067]"      'Zimmeranzahl
                        ' A single guest always counts as one room.
                        S1 = "1"
                    Case Is = "[GT070]"      'KategorieText
                        ' The category text depends on both the current category and the guest's
                        ' person count.
                        S1 = KatHelp.GetKategorieBestText(.AktuelleKategorie, .PersonenZahl)
                    Case Is = "[GT075]"      'Zimmernummer
                        S1 = .AktuellesZimmer
                    Case Is = "[GT080]"      'Kategorie
                        S1 = .AktuelleKategorie
                    Case Is = "[GT085]"      'Ankunftzeit
                        S1 = .AnkunftZeit
                    Case Is = "[GT090]"      'Personen
                        S1 = .PersonenZahl.ToString
                    Case Is = "[GT091]"      'Rabatt
                        S1 = Format(.Rabatt, "F")
                    Case Is = "[GT095]"    'GastChargedPrice
                        S1 = FormatCurrency(.Schnittpreis)
                    Case Is = "[GT100]"    'GastGesamtPreis
                        S1 = FormatCurrency(.Gesamtpreis)
                End Select
            End With
        End If
        Return S1
    End Function

    ''' <summary>
    ''' Receiver zone: tokens read the orderer fields inherited from the base class, and only GA
    ''' tokens give a value.
    ''' </summary>
    Private Function InterpretiereVariableReceiver(ByVal Variable As String) As String
        Dim S1 As String = ""
        Select Case Variable
            Case Is = "[GA010]"      'Anrede
                S1 = Anrede
            Case Is = "[GA015]"      'Titel
                S1 = Titel
            Case Is = "[GA020]"      'Vorname
                S1 = Vorname
            Case Is = "[GA025]"      'Name1
                S1 = Name1
            Case Is = "[GA030]"      'Name2
                S1 = Name2
            Case Is = "[GA035]"      'Strasse
                S1 = Strasse
            Case Is = "[GA040]"      'PLZ
                S1 = PLZ
            Case Is = "[GA045]"      'Ort
                S1 = Ort
            Case Is = "[GA050]"      'Nation
                S1 = Nation

            Case Is = "[GA051]"      'NationKurz
                S1 = NationKurz


            Case Is = "[GA055]"      'Land
                S1 = Land
            Case Is = "[GA056]"      'LandKurz
                S1 = LandKurz
            Case Is = "[GA060]"      'UmsatzSteuerID
                S1 = UmsatzSteuerID
            Case Is = "[GA065]"      'SteuerNr
                S1 = SteuerNr
            Case Is = "[GA100]"      'Briefanrede
                S1 = Briefanrede

        End Select
        Return S1
    End Function

    ''' <summary>
    ''' Deposit zone: the deposit amount and date plus the company's two bank accounts; any other
    ''' token is blanked here.
    ''' </summary>
    Private Function InterpretiereDeposit(ByVal Variable As String) As String
        Dim S1 As String = ""
        Select Case Variable
            Case Is = "[RD040]"      'DepositBetrag
                S1 = FormatCurrency(mDepositBetrag)
            Case Is = "[RD050]"      'DepositDatum
                ' The date prints whatever mDepositDatum holds, including MinDatum when none was
                ' set.
                S1 = mDepositDatum.ToShortDateString
            Case Is = "[CB010]"      'Bank1
                S1 = Ca.Bank1
            Case Is = "[CB011]"      'Konto1
                S1 = Ca.Konto1
            Case Is = "[CB012]"      'BLZ1
                S1 = Ca.BLZ1
            Case Is = "[CB013]"      'Iban1
                S1 = Ca.Iban1
            Case Is = "[CB014]"      'BIC1
                S1 = Ca.BIC1
            Case Is = "[CB020]"      'Bank2
                S1 = Ca.Bank2
            Case Is = "[CB021]"      'Konto2
                S1 = Ca.Konto2
            Case Is = "[CB022]"      'BLZ2
                S1 = Ca.BLZ2
            Case Is = "[CB023]"      'Iban2
                S1 = Ca.Iban2
            Case Is = "[CB024]"      'BIC2
                S1 = Ca.BIC2


        End Select
        Return S1
    End Function

    ''' <summary>
    ''' Used for non-exclusive zones and the reservation-data zone: company address and contact,
    ''' bank and tax data, orderer fields, user, current date and reservation values.
    ''' </summary>
    Private Function InterpretiereVariableAllgemein(ByVal Variable As String) As String
        Dim S1 As String = ""

        Select Case Variable
            Case Is = "[CA025]"      'Name1
                S1 = Ca.Name1
            Case Is = "[CA030]"      'Name2
                S1 = Ca.Name2
            Case Is = "[CA035]"      'Strasse
                S1 = Ca.Strasse
            Case Is = "[CA040]"      'PLZ
                S1 = Ca.PLZ
            Case Is = "[CA045]"      'Ort
                S1 = Ca.Ort
            Case Is = "[CA050]"      'Nation
                S1 = Ca.Nation
            Case Is = "[CA051]"      'NationKurz
                S1 = Ca.NationKurz
            Case Is = "[CA055]"      'Land
                S1 = Ca.Land
            Case Is = "[CA056]"      'LandKurz
                S1 = Ca.LandKurz
            Case Is = "[CAA10]"      'Absender
                S1 = Ca.Absender
            Case Is = "[CC010]"      'Telefon
                S1 = Ca.Telefon
            Case Is = "[CC020]"      'Telefax
                S1 = Ca.TeleFax
            Case Is = "[CC030]"      'Mobile
                S1 = Ca.Mobile
            Case Is = "[CC040]"      'E-Mail
                S1 = Ca.EMail
            Case Is = "[CC050]"      'WebSite
                S1 = Ca.URL
            Case Is = "[CB010]"      'Bank1
                S1 = Ca.Bank1
            Case Is = "[CB011]"      'Konto1
                S1 = Ca.Konto1
            Case Is = "[CB012]"      'BLZ1
                S1 = Ca.BLZ1
            Case Is = "[CB013]"      'Iban1
                S1 = Ca.Iban1
            Case Is = "[CB014]"      'BIC1
                S1 = Ca.BIC1
            Case Is = "[CB020]"      'Bank2
                S1 = Ca.Bank2
            Case Is = "[CB021]"      'Konto2
                S1 = Ca.Konto2
            Case Is = "[CB022]"      'BLZ2
                S1 = Ca.BLZ2
            Case Is = "[CB023]"      'Iban2
                S1 = Ca.Iban2
            Case Is = "[CB024]"      'BIC2
                S1 = Ca.BIC2
            Case Is = "[CV010]"      'Steuernummer
                S1 = Ca.Steuernummer
            Case Is = "[CV020]"      'USsteuerID
                S1 = Ca.UmsatzSteuerID
            Case Is = "[GA010]"      'Anrede
                S1 = Anrede
            Case Is = "[GA015]"      'Titel
                S1 = Titel
            Case Is = "[GA020]"      'Vorname
                S1 = Vorname
            Case Is = "[GA025]"      'Name1
                S1 = Name1
            Case Is = "[GA030]"      'Name2
                S1 = Name2
            Case Is = "[GA035]"      'Strasse
                S1 = Strasse
            Case Is = "[GA040]"      'PLZ
                S1 = PLZ
            Case Is = "[GA045]"      'Ort
                S1 = Ort
            Case Is = "[GA050]"      'Nation
                S1 = Nation
            Case Is = "[GA051]"      'NationKurz
                S1 = NationKurz

            Case Is = "[GA055]"      'Land
                S1 = Land
            Case Is = "[GA056]"      'LandKurz
                S1 = LandKurz
            Case Is = "[GA060]"      'UmsatzSteuerID
                S1 = UmsatzSteuerID
            Case Is = "[GA065]"      'SteuerNr
                S1 = SteuerNr
            Case Is = "[GA100]"      'Briefanrede
                S1 = Briefanrede
            Case Is = "[DC010]"      'UserName
                S1 = Cnf.UserKurzzeichen
            ' Both date tokens give the date of printing, not a date of the reservation.
            Case Is = "[DC030]"      'KurzDatum
                S1 = Now.ToShortDateString
            Case Is = "[DC040]"      'LangeDatum
                S1 = Now.ToLongDateString
            Case Is = "[RD010]"      'ReservNr
                S1 = mResNr
            Case Is = "[RD020]"      'ReservDatum
                S1 = mReservDatum.ToShortDateString
            ' The totals are those summed in LadeReservierung; without a guest load they stay zero
            ' unless set through the properties.
            Case Is = "[RD030]"      'Gesamtpreis
                S1 = FormatCurrency(mGesamtpreis)
            Case Is = "[RD035]"      'Schnittpreis
                S1 = FormatCurrency(mSchnittpreis)
            Case Is = "[RD040]"      'DepositBetrag
                S1 = FormatCurrency(mDepositBetrag)
            Case Is = "[RD050]"      'DepositDatum
                S1 = mDepositDatum.ToShortDateString
            Case Is = "[RD055]"      'AnkunftsZeit
                S1 = Ca.AnkunftsZeit
            Case Is = "[RD060]"      'Fusstext
                S1 = mFussText
            Case Is = "[RD070]"      'Freitext
                S1 = mFreiText

        End Select
        Return S1
    End Function
#End Region

End Class
