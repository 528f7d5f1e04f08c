''' <summary>
''' Represents one row of the Buchungen table on top of ClsBuchItem, adding account, room,
''' cancellation, pricing flags and the account owner. One constructor loads a row by BuchID, and
''' the other starts an empty booking. SaveBuchung looks up the account owner in Konten, then
''' updates the row if its BuchID still exists or inserts a new one. It finally calls SaldoEintragen
''' for that owner and account. Stored IDs carry the mCID prefix, and loading drops their first two
''' characters again.
''' </summary>
Friend Class ClsBuchung
    Inherits ClsBuchItem
    ''' <summary>
    ''' Guest ID of the account owner, filled only from Konten by KontoInnhaber. It is separate from
    ''' the inherited GastID, which is read from BuchGastID.
    ''' </summary>
    Private mGastIDInhaber As Integer = 0
    ''' <summary>
    ''' mCID is taken from pp.CID when the object is built and is prepended to the article, group
    ''' and room IDs on every save.
    ''' </summary>
    Private mBuchID As Integer = 0, mCID As String = Dris21StartModul.pp.CID
    Private mKontoNr As Integer = 0
    Private mZimmer As String = ""
    Private mStorno As Boolean = False, mStorniertAm As Date = Dris21StartModul.MinDatum
    Private mStorniertVon As String = ""

    Private mAbweichenderPreis As Boolean = False
    Private mEvent As String = ""
    Private mPreisliste As String = ""
    Private mPauschale As Boolean = False
    Private mVerlaengerung As Boolean = False
    Private mFixPreis As Boolean = False

    Friend Sub New()
        BuchID = 0
        mGastIDInhaber = 0
        Return
    End Sub
    Friend Sub New(ByVal BuchID As Integer)
        ' Rejects IDs below 1 before any query runs. A new, unsaved booking uses the parameterless
        ' constructor instead.
        If BuchID < 1 Then Throw New Exception("Buchung ohne BuchID!")
        ' The column order here is the index order used by the Get calls below, so adding or
        ' moving a column means renumbering them.
        Dim sSQLF As String = "Artikel_ID,Hauptgruppen_ID,BuchGastID,Bezeichnung,Anzahl,EPreis,Buchdatum,MwStKey,MwStKeyZusatz,Users_ID,HauptgruppenArt,ZahlartAconto,BelegNr,Belegdatum,ZusatzText,Buchart,Rooms_ID,BuchID,KontenID,Storno,StorniertAm,StorniertVon,Event,AbweichenderPreis,Pauschale,Preisliste,Verlaengerung,FixPreis,RabattProzent,RabattBetrag,BasisPreis,Gpreis "
        Dim sSQL, s As String
        sSQL = "Select " & sSQLF & " From Buchungen WHERE BuchID = " & BuchID.ToString & ";"
        Dim Rdr As OleDb.OleDbDataReader = pp.ConDB.ReaderRead(sSQL)
        ' If no row matches, every field keeps its default and mKontoNr stays 0.
        Do While Rdr.Read
            With pp.ConDB
                s = .GetString(0, Rdr)
                ' Drops the first two characters of the stored ID, and values of two characters or
                ' fewer load as empty. For example, "XXBIER" makes Artikel "BIER".
                If s.Length > 2 Then Artikel = s.Substring(2) Else Artikel = ""
                s = .GetString(1, Rdr)
                If s.Length > 2 Then Hauptgruppe = s.Substring(2) Else Hauptgruppe = ""
                GastID = .GetInt(2, Rdr)
                Bezeichnung = .GetString(3, Rdr)
                Anzahl = .GetSng(4, Rdr)
                EPreis = .GetDec(5, Rdr)
                Buchdatum = .GetDate(6, Rdr)
                MwStKey = .GetInt16(7, Rdr)
                MwStKeyZusatz = .GetInt16(8, Rdr)
                UserID = .GetString(9, Rdr)
                HauptgruppenArt = .GetInt(10, Rdr)
                ZahlartAconto = .GetString(11, Rdr)
                BelegNr = .GetString(12, Rdr)
                BelegDatum = .GetDate(13, Rdr)
                Zusatztext = .GetString(14, Rdr)
                BuchArt = .GetInt(15, Rdr)

                s = .GetString(16, Rdr)
                If s.Length > 2 Then mZimmer = s.Substring(2) Else mZimmer = ""

                mBuchID = .GetInt(17, Rdr)
                mKontoNr = .GetInt(18, Rdr)
                mStorno = .GetBool(19, Rdr)
                mStorniertAm = .GetDate(20, Rdr)
                mStorniertVon = .GetString(21, Rdr)
                mEvent = .GetString(22, Rdr)
                mAbweichenderPreis = .GetBool(23, Rdr)
                mPauschale = .GetBool(24, Rdr)
                mPreisliste = .GetString(25, Rdr)
                mVerlaengerung = .GetBool(26, Rdr)
                mFixPreis = .GetBool(27, Rdr)
                RabattProzent = .GetSng(28, Rdr)
                RabattBetrag = .GetDec(29, Rdr)
                BasisPreis = .GetDec(30, Rdr)
                ' GPreis is set last so the stored total wins over the values computed while
                ' Anzahl and EPreis were being set.
                GPreis = .GetDec(31, Rdr)
            End With
        Loop
        pp.ConDB.ReaderClos(Rdr)
        ' Resolves the account owner right after loading, using the KontenID just read.
        KontoInnhaber()
        Return
    End Sub
    Private Sub KontoInnhaber()
        ' With mKontoNr 0, as after a load that found no row, the query runs for KontoID=0.
        mGastIDInhaber = pp.ConDB.ExecuteSCInt("Select GastID FROM Konten WHERE KontoID=" & mKontoNr.ToString & ";")
    End Sub

    Friend Function SaveBuchung() As Integer
        Dim s As String
        ' A booking must belong to an account before it can be stored.
        If mKontoNr < 1 Then Throw New Exception("Buchung Speichern ohne Konto!")
        ' The owner is looked up again on every save, so a changed KontoNr takes effect. If the
        ' Konten lookup yields a value below 1, the save stops with an exception.
        KontoInnhaber()
        If mGastIDInhaber < 1 Then Throw New Exception("Buchung Speichern ohne Kontobesitzer!")
        Dim HauptGruppeID As String = "", ArtikelID As String = ""
        ' An empty group or article stays empty instead of becoming just the prefix. The room gets
        ' no such check and is always written as mCID & mZimmer.
        If Hauptgruppe.Length > 0 Then HauptGruppeID = mCID & Hauptgruppe Else HauptGruppeID = ""
        If Artikel.Length > 0 Then ArtikelID = mCID & Artikel Else ArtikelID = ""

        ' Confirms the row still exists: mBuchID is replaced by the lookup result. Only a nonzero
        ' result leads to UPDATE; otherwise a new row is inserted.
        If mBuchID <> 0 Then mBuchID = pp.ConDB.ExecuteSCInt("SELECT BuchID FROM Buchungen WHERE BuchID=" & mBuchID.ToString & ";")

        If mBuchID <> 0 Then 'Update oder neu?
            ' The placeholder kinds follow the argument types: # integer, $ string, @ date, €
            ' decimal, % single, ! boolean. ImplantSQL fills them in order, so this text and the
            ' argument list must change together.
            s = "UPDATE Buchungen SET  BuchGastID={#}, CID={$},KontenID={#}, " &
            "BuchDatum={@}, EPreis={€}, Bezeichnung={$}, Artikel_ID={$}, " &
            "MwstKey={#}, MwstKeyZusatz={#}, Users_ID={$},Rooms_ID={$},Anzahl={%}, " &
            "Storno={!}, StorniertAm={@}, StorniertVon={$}, BuchArt={#}, " &
            "Hauptgruppen_ID={$}, HauptgruppenArt={#}, ZusatzText={$}, " &
            "AbweichenderPreis={!}, Event={$}, Preisliste={$}, Pauschale={!}, Verlaengerung={!}, " &
            "ZahlartAconto={$}, BelegNr={$}, BelegDatum={@}, FixPreis={!},RabattProzent={%},RabattBetrag={€},BasisPreis={€},Gpreis={€} " &
            "WHERE BuchID={#};"
            ' The argument order matches the SET list one for one, with mBuchID last for the WHERE
            ' clause. It differs from the INSERT order below; for example, KontenID comes first
            ' there.
            s = pp.ConDB.ImplantSQL(s, GastID, mCID, mKontoNr, Buchdatum, EPreis, Bezeichnung, ArtikelID, MwStKey, MwStKeyZusatz, _
                    UserID, mCID & mZimmer, Anzahl, mStorno, mStorniertAm, mStorniertVon, CInt(BuchArt), HauptGruppeID, _
                    CInt(HauptgruppenArt), Zusatztext, _
                    mAbweichenderPreis, mEvent, mPreisliste, mPauschale, mVerlaengerung, ZahlartAconto, BelegNr, BelegDatum, mFixPreis, RabattProzent, _
                    RabattBetrag, BasisPreis, GPreis, mBuchID)
            pp.ConDB.ExecuteNQ(s)
        Else

            ' No BuchID column is listed. The new key comes back from ExecuteQKey and is kept in
            ' mBuchID, so the next save of this object becomes an UPDATE.
            s = "INSERT INTO Buchungen (KontenID, BuchGastID, CID, BuchDatum, " &
            "Epreis, Bezeichnung, Artikel_ID, MwstKey, MwstKeyZusatz, Storno, " &
            "Users_ID, Rooms_ID, Anzahl, " &
            "StorniertAm, StorniertVon, BuchArt, Hauptgruppen_ID, HauptgruppenArt, ZusatzText, " &
            "AbweichenderPreis, Event, Preisliste, Pauschale, Verlaengerung, " &
            "ZahlartAconto, BelegNr, BelegDatum, FixPreis,RabattProzent, RabattBetrag, BasisPreis,Gpreis)" &
            "VALUES({#},{#},{$},{@},{€}, {$},{$},{#},{#},{!},{$},{$},{%}, {@},{$},{#}, " &
            "{$},{#},{$}, {!},{$},{$},{!},{!},{$}, {$},{@},{!},{%},{€},{€},{€});"

            s = pp.ConDB.ImplantSQL(s, mKontoNr, GastID, mCID, Buchdatum, EPreis, Bezeichnung, ArtikelID, MwStKey, MwStKeyZusatz, mStorno, _
                    UserID, mCID & mZimmer, Anzahl, _
                    mStorniertAm, mStorniertVon, CInt(BuchArt), HauptGruppeID, CInt(HauptgruppenArt), Zusatztext, _
                    mAbweichenderPreis, mEvent, mPreisliste, mPauschale, mVerlaengerung, _
                    ZahlartAconto, BelegNr, BelegDatum, mFixPreis, RabattProzent, RabattBetrag, BasisPreis, GPreis)
            mBuchID = pp.ConDB.ExecuteQKey(s)
        End If
        ' Runs after both the update and the insert, for the owner found above and this account.
        Dris21StartModul.SaldoEintragen(mGastIDInhaber, mKontoNr)
        ' Callers get the ID of the saved row, whether it is new or existing.
        Return mBuchID
    End Function



    Friend Property FixPreis() As Boolean
        Get
            Return mFixPreis
        End Get
        Set(ByVal Value As Boolean)
            mFixPreis = Value
        End Set
    End Property

    Friend Property BuchID() As Integer
        Get
            Return mBuchID
        End Get
        Set(ByVal Value As Integer)
            mBuchID = Value
        End Set
    End Property

    Friend Property KontoNr() As Integer
        Get
            Return mKontoNr
        End Get
        Set(ByVal Value As Integer)
            mKontoNr = Value
        End Set
    End Property

    Friend Property Zimmer() As String
        Get
            Return mZimmer
        End Get
        Set(ByVal Value As String)
            mZimmer = Dris21StartModul.Fl.TeststringLen(Value, 5)
        End Set
    End Property

    Friend Property Storniert() As Boolean
        Get
            Return mStorno
        End Get
        Set(ByVal Value As Boolean)
            mStorno = Value
        End Set
    End Property

    Friend Property StorniertAm() As Date
        Get
            Return mStorniertAm
        End Get
        Set(ByVal Value As Date)
            mStorniertAm = Value
        End Set
    End Property
    Friend Property StorniertVon() As String
        Get
            Return mStorniertVon
        End Get
        Set(ByVal Value As String)
            mStorniertVon = Dris21StartModul.Fl.TeststringLen(Value.ToUpper, 20)
        End Set
    End Property


    Friend Property Preisliste() As String
        Get
            Return mPreisliste
        End Get
        Set(ByVal Value As String)
            mPreisliste = Value
        End Set
    End Property
    Friend Property EventText() As String
        Get
            Return mEvent
        End Get
        Set(ByVal Value As String)
            mEvent = Dris21StartModul.Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Friend Property AbweichenderPreis() As Boolean
        Get
            Return mAbweichenderPreis
        End Get
        Set(ByVal Value As Boolean)
            mAbweichenderPreis = Value
        End Set
    End Property

    Friend Property Pauschale() As Boolean
        Get
            Return mPauschale
        End Get
        Set(ByVal Value As Boolean)
            mPauschale = Value
        End Set
    End Property

    Friend Property Verlaengerung() As Boolean
        Get
            Return mVerlaengerung
        End Get
        Set(ByVal Value As Boolean)
            mVerlaengerung = Value
        End Set
    End Property

End Class
