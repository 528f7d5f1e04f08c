''' <summary>
''' Represents one row of the Buchungen table: the ID constructor loads a booking, and SaveBuchung
''' writes it back. The ID constructor reads every listed column into the inherited properties and
''' the private m-fields, then KontoInnhaber looks up the owner of the booking's account in Konten.
''' SaveBuchung repeats that owner lookup as a guard and adds the mCID prefix to the article,
''' main-group and room codes. It then updates the existing row or inserts a new one, and returns
''' the resulting BuchID. The properties expose the private fields, and StorniertVon is uppercased
''' on assignment.
''' </summary>
Friend Class ClsBuchung : Inherits ClsBuchItem

    Private mGastID As Integer = 0
    Private mBuchID As Integer = 0
    ''' <summary>
    ''' Read from Cnf.CID once, when the instance is created. SaveBuchung puts this value in front
    ''' of the stored codes and also writes it to the CID column.
    ''' </summary>
    Private mCID As String = Cnf.CID
    Private mKontoNr As Integer = 0
    Private mZimmer As String = ""
    Private mStorno As Boolean = False
    ''' <summary>
    ''' Holds MinDatum until a cancellation date is loaded from the row or assigned.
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
    ''' Kept only in memory: neither the constructor nor SaveBuchung reads or writes this value.
    ''' </summary>
    Private mTSESendState As Integer = 0

    ''' <summary>
    ''' A new booking starts with BuchID 0, so SaveBuchung takes the INSERT path and assigns the
    ''' real ID.
    ''' </summary>
    Friend Sub New()
        Me.BuchID = 0
        mGastID = 0
    End Sub

    Friend Sub New(ByVal BuchID As Integer)
        ' An ID below 1 raises an exception before any query is sent.
        If BuchID < 1 Then Throw New Exception("Buchung ohne BuchID!")
        Dim felder As String =
            "Artikel_ID,Hauptgruppen_ID,BuchGastID,Bezeichnung,Anzahl,EPreis,Buchdatum,MwStKey,MwStKeyZusatz,Users_ID," &
            "HauptgruppenArt,ZahlartAconto,BelegNr,Belegdatum,ZusatzText,Buchart,Rooms_ID,BuchID,KontenID,Storno,StorniertAm," &
            "StorniertVon,Event,AbweichenderPreis,Pauschale,Preisliste,Verlaengerung,FixPreis,RabattProzent,RabattBetrag,BasisPreis,Gpreis,isBettensteuer,isKurTaxe "
        Dim schrieb As String
        Dim sql As String = "Select " & felder & " From Buchungen WHERE BuchID = " & BuchID.ToString & ";"
        Dim fs As OleDb.OleDbDataReader = ConDB.ReaderRead(sql)
        ' If no row matches, the loop body never runs and every field keeps its default, including
        ' mBuchID 0. A later SaveBuchung on such an object would insert instead of update.
        Do While fs.Read
            With Fl
                schrieb = .GetString(0, fs)
                ' Stored codes carry a prefix, so the first two characters are dropped on load,
                ' and a value of two characters or fewer becomes empty. With a two-character CID
                ' such as "01", a stored "014711" loads as "4711".
                If schrieb.Length > 2 Then Artikel = schrieb.Substring(2) Else Artikel = ""
                schrieb = .GetString(1, fs)
                If schrieb.Length > 2 Then Hauptgruppe = schrieb.Substring(2) Else Hauptgruppe = ""
                ' GastID comes from the row's BuchGastID column. It is separate from mGastID,
                ' which KontoInnhaber fills from the account.
                GastID = .GetInt(2, fs)
                Bezeichnung = .GetString(3, fs)
                Anzahl = .GetSng(4, fs)
                EPreis = .GetDec(5, fs)
                Buchdatum = .GetDate(6, fs)
                MwStKey = .GetInt16(7, fs)
                MwStKeyZusatz = .GetInt16(8, fs)
                UserID = .GetString(9, fs)
                HauptgruppenArt = .GetInt(10, fs)
                ZahlartAconto = .GetString(11, fs)
                BelegNr = .GetString(12, fs)
                BelegDatum = .GetDate(13, fs)
                Zusatztext = .GetString(14, fs)
                BuchArt = .GetInt(15, fs)
                schrieb = .GetString(16, fs)
                ' The room code follows the same two-character stripping rule as the article and
                ' main-group codes.
                If schrieb.Length > 2 Then mZimmer = schrieb.Substring(2) Else mZimmer = ""
                mBuchID = .GetInt(17, fs)
                mKontoNr = .GetInt(18, fs)
                mStorno = .GetBool(19, fs)
                mStorniertAm = .GetDate(20, fs)
                mStorniertVon = .GetString(21, fs)
                mEvent = .GetString(22, fs)
                mAbweichenderPreis = .GetBool(23, fs)
                mPauschale = .GetBool(24, fs)
                mPreisliste = .GetString(25, fs)
                mVerlaengerung = .GetBool(26, fs)
                mFixPreis = .GetBool(27, fs)
                RabattProzent = .GetSng(28, fs)
                RabattBetrag = .GetDec(29, fs)
                BasisPreis = .GetDec(30, fs)
                GPreis = .GetDec(31, fs)
                Bettensteuer = .GetBool(32, fs)
                Kurtaxe = .GetBool(33, fs)
            End With
        Loop
        ConDB.ReaderClos(fs)
        ' Runs after the loop, so it uses the KontenID read from the row, or 0 if no row was
        ' found.
        Me.KontoInnhaber()
    End Sub

    ''' <summary>
    ''' Stores the GastID of the Konten row whose KontoID equals mKontoNr. SaveBuchung calls this
    ''' again right before saving, so an account change made since loading is respected.
    ''' </summary>
    Private Sub KontoInnhaber()
        mGastID = ConDB.ExecuteSCInt("Select GastID FROM Konten WHERE KontoID=" & mKontoNr.ToString & ";")
    End Sub

    Friend Function SaveBuchung() As Integer
        ' An account number must be set, and the owner lookup must then return a guest ID of 1 or
        ' more. Otherwise an exception is raised and nothing is written.
        If mKontoNr < 1 Then Throw New Exception("Buchung Speichern ohne Konto!")
        Me.KontoInnhaber()
        If mGastID < 1 Then Throw New Exception("Buchung Speichern ohne Kontobesitzer!")
        Dim sql As String
        Dim Hauptgruppe As String
        ' These locals shadow the properties, which is why Me. is used to read them. An empty code
        ' stays empty instead of becoming the bare CID. The room code, by contrast, always gets
        ' mCID in front of it.
        If Me.Hauptgruppe.Length > 0 Then Hauptgruppe = mCID & Me.Hauptgruppe Else Hauptgruppe = ""
        Dim Artikel As String
        If Me.Artikel.Length > 0 Then Artikel = mCID & Me.Artikel Else Artikel = ""
        ' A nonzero BuchID is checked against the table first. When no row has that ID and the
        ' lookup yields 0, the booking goes to the INSERT branch and gets a new ID.
        If mBuchID <> 0 Then mBuchID = ConDB.ExecuteSCInt("SELECT BuchID FROM Buchungen WHERE BuchID=" & mBuchID.ToString & ";")
        If mBuchID <> 0 Then
            ' ImplantSQL fills the placeholders in order from its arguments. Judging by the
            ' argument types, {#} takes integers, {$} strings, {@} dates, {€} decimals, {%}
            ' singles and {!} booleans. A new column therefore needs both a token and an argument
            ' at the same position.
            sql = "UPDATE Buchungen " &
                "SET  BuchGastID={#}, " &
                "CID={$},KontenID={#}, " &
                "BuchDatum={@}, " &
                "EPreis={€}, " &
                "Bezeichnung={$}, " &
                "Artikel_ID={$}, " &
                "MwstKey={#}, " &
                "MwstKeyZusatz={#}, " &
                "Users_ID={$}," &
                "Rooms_ID={$}," &
                "Anzahl={%}, " &
                "Storno={!}, " &
                "StorniertAm={@}, " &
                "StorniertVon={$}, " &
                "BuchArt={#}, " &
                "Hauptgruppen_ID={$}, " &
                "HauptgruppenArt={#}, " &
                "ZusatzText={$}, " &
                "AbweichenderPreis={!}, " &
                "Event={$}, " &
                "Preisliste={$}, " &
                "Pauschale={!}, " &
                "Verlaengerung={!}, " &
                "ZahlartAconto={$}, " &
                "BelegNr={$}, " &
                "BelegDatum={@}, " &
                "FixPreis={!}," &
                "RabattProzent={%}," &
                "RabattBetrag={€}," &
                "BasisPreis={€}," &
                "Gpreis={€}," &
                "isBettensteuer={!}, " &
                "isKurTaxe={!} " &
                "WHERE BuchID={#};"

            ' BuchGastID is written from the GastID property, not from the looked-up mGastID. The
            ' room is written as mCID & mZimmer even when mZimmer is empty. The last argument,
            ' mBuchID, fills the WHERE clause.
            sql = ConDB.ImplantSQL(sql,
                    GastID, mCID, mKontoNr, Buchdatum, EPreis, Bezeichnung, Artikel, MwStKey, MwStKeyZusatz, UserID, mCID & mZimmer, Anzahl,
                    mStorno, mStorniertAm, mStorniertVon, CInt(BuchArt), Hauptgruppe, CInt(HauptgruppenArt), Zusatztext, mAbweichenderPreis, mEvent,
                    mPreisliste, mPauschale, mVerlaengerung, ZahlartAconto, BelegNr, BelegDatum, mFixPreis, RabattProzent, RabattBetrag, BasisPreis, GPreis, Bettensteuer, Kurtaxe, mBuchID)
            ConDB.ExecuteNQ(sql)
        Else
            ' The column order differs from the UPDATE (Storno comes right after MwstKeyZusatz),
            ' and the argument list below follows this order.
            sql = "INSERT INTO Buchungen " &
                "(KontenID, BuchGastID, CID, BuchDatum, Epreis, Bezeichnung, Artikel_ID, " &
                "MwstKey, MwstKeyZusatz, Storno, Users_ID, Rooms_ID, Anzahl, " &
                "StorniertAm, StorniertVon, BuchArt, Hauptgruppen_ID, HauptgruppenArt, " &
                "ZusatzText, AbweichenderPreis, Event, Preisliste, Pauschale, Verlaengerung, " &
                "ZahlartAconto, BelegNr, BelegDatum, FixPreis,RabattProzent, RabattBetrag, BasisPreis,Gpreis,isBettensteuer,isKurTaxe)VALUES(" &
                "{#},{#},{$},{@},{€}, " &
                "{$},{$},{#},{#},{!},{$},{$},{%}, " &
                "{@},{$},{#}, " &
                "{$},{#},{$}, " &
                "{!},{$},{$},{!},{!},{$}, " &
                "{$},{@},{!},{%},{€},{€},{€},{!},{!});"
            sql = ConDB.ImplantSQL(sql,
                    mKontoNr, GastID, mCID, Buchdatum, EPreis, Bezeichnung, Artikel, MwStKey, MwStKeyZusatz, mStorno, UserID, mCID & mZimmer, Anzahl,
                    mStorniertAm, mStorniertVon, CInt(BuchArt), Hauptgruppe, CInt(HauptgruppenArt), Zusatztext, mAbweichenderPreis, mEvent,
                    mPreisliste, mPauschale, mVerlaengerung, ZahlartAconto, BelegNr, BelegDatum, mFixPreis, RabattProzent, RabattBetrag, BasisPreis, GPreis, Bettensteuer, Kurtaxe)
            ' The value ExecuteQKey returns becomes mBuchID. The object therefore refers to the
            ' saved row afterwards, and the caller gets the same value back.
            mBuchID = ConDB.ExecuteQKey(sql)
        End If
        Return mBuchID
    End Function

    Public Property TSESendState As Integer
        Get
            Return mTSESendState
        End Get
        Set(value As Integer)
            mTSESendState = value
        End Set
    End Property

    Friend Property FixPreis As Boolean
        Get
            Return mFixPreis
        End Get
        Set(value As Boolean)
            mFixPreis = value
        End Set
    End Property

    ''' <summary>
    ''' Setting an ID that exists in the table makes SaveBuchung update that row, while 0 forces an
    ''' insert.
    ''' </summary>
    Friend Property BuchID As Integer
        Get
            Return mBuchID
        End Get
        Set(value As Integer)
            mBuchID = value
        End Set
    End Property

    Friend Property KontoNr() As Integer
        Get
            Return mKontoNr
        End Get
        Set(ByVal value As Integer)
            mKontoNr = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor assigns mZimmer directly, so values loaded from the database bypass this
    ''' setter.
    ''' </summary>
    Friend Property Zimmer As String
        Get
            Return mZimmer
        End Get
        Set(value As String)
            mZimmer = Fl.TeststringLen(value, 5)
        End Set
    End Property

    Friend Property Storniert() As Boolean
        Get
            Return mStorno
        End Get
        Set(ByVal value As Boolean)
            mStorno = value
        End Set
    End Property

    Friend Property StorniertAm() As Date
        Get
            Return mStorniertAm
        End Get
        Set(ByVal value As Date)
            mStorniertAm = value
        End Set
    End Property

    Friend Property StorniertVon() As String
        Get
            Return mStorniertVon
        End Get
        Set(ByVal value As String)
            ' The name is uppercased before being passed on. The constructor writes mStorniertVon
            ' directly, so loaded values are not uppercased.
            mStorniertVon = Fl.TeststringLen(value.ToUpper(), 20)
        End Set
    End Property

    Friend Property Preisliste As String
        Get
            Return mPreisliste
        End Get
        Set(value As String)
            mPreisliste = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by mEvent, which the Event column fills and saves; the constructor bypasses this
    ''' setter.
    ''' </summary>
    Friend Property EventText As String
        Get
            Return mEvent
        End Get
        Set(value As String)
            mEvent = Fl.TeststringLen(value, 20)
        End Set
    End Property

    Friend Property AbweichenderPreis As Boolean
        Get
            Return mAbweichenderPreis
        End Get
        Set(value As Boolean)
            mAbweichenderPreis = value
        End Set
    End Property

    Friend Property Pauschale As Boolean
        Get
            Return mPauschale
        End Get
        Set(value As Boolean)
            mPauschale = value
        End Set
    End Property

    Friend Property Verlaengerung As Boolean
        Get
            Return mVerlaengerung
        End Get
        Set(value As Boolean)
            mVerlaengerung = value
        End Set
    End Property

End Class 'ClsBuchung
