''' <summary>
''' Holds one cash-book entry and keeps per-period numbering and carry-over rows consistent. A
''' period is a yyyyMM integer. Each period may have an opening row with LfdNr 0, whose Betrag is
''' the previous period's income minus expenses. SaveKassenbuch either updates an existing entry or
''' inserts a numbered one, creating the opening row when a period gets its first entry. Saving and
''' both delete methods then call TesteZukunft, which recomputes the opening rows of all later
''' periods in ascending order.
''' </summary>
Friend Class clsKassenbuchung

#Region "Properties"

    ''' <summary>
    ''' 0 until the row is inserted. A positive value turns SaveKassenbuch into an update and
    ''' enables Delete.
    ''' </summary>
    Private mID As Integer = 0
    Private mCID As String = ""
    Private mLfdNr As Integer = 0
    ''' <summary>
    ''' 0 means "derive from mDatum" at save or delete time.
    ''' </summary>
    Private mPeriode As Integer = 0
    Private mAbschluss As Boolean = False
    Private mDatum As Date
    Private mBetrag As Decimal = 0
    Private mBuchText As String = ""
    ''' <summary>
    ''' True counts the amount as income and False as an expense in the carry-over sums.
    ''' </summary>
    Private mEinnahme As Boolean = True
    Private mBelegNr As String = ""
    Private mRechnungsNr As String = ""
    Private mRechnungsNrInt As String = ""
    Private mBuchIDInt As Integer = 0
    Private mKonto As Integer = 0

    Public Property Konto() As Integer
        Get
            Return mKonto
        End Get
        Set(ByVal Value As Integer)
            mKonto = Value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return mID
        End Get
        Set(ByVal Value As Integer)
            mID = Value
        End Set
    End Property

    Public Property BuchIDInt() As Integer
        Get
            Return mBuchIDInt
        End Get
        Set(ByVal Value As Integer)
            mBuchIDInt = Value
        End Set
    End Property

    Public Property RechnungsNrInt() As String
        Get
            Return mRechnungsNrInt
        End Get
        Set(ByVal Value As String)
            ' Every string setter passes the value through Fl.TeststringLen with a column length:
            ' 12 here, then 8, 20, 2 and 50 in the others.
            mRechnungsNrInt = Fl.TeststringLen(Value, 12)
        End Set
    End Property

    Public Property RechnungsNr() As String
        Get
            Return mRechnungsNr
        End Get
        Set(ByVal Value As String)
            mRechnungsNr = Fl.TeststringLen(Value, 8)
        End Set
    End Property

    Public Property BelegNr() As String
        Get
            Return mBelegNr
        End Get
        Set(ByVal Value As String)
            mBelegNr = Fl.TeststringLen(Value, 20)
        End Set
    End Property


    Public Property Einnahme() As Boolean
        Get
            Return mEinnahme
        End Get
        Set(ByVal Value As Boolean)
            mEinnahme = Value
        End Set
    End Property


    Public Property Abschluss() As Boolean
        Get
            Return mAbschluss
        End Get
        Set(ByVal Value As Boolean)
            mAbschluss = Value
        End Set
    End Property


    Public Property Periode() As Integer
        Get
            Return mPeriode
        End Get
        Set(ByVal Value As Integer)
            mPeriode = Value
        End Set
    End Property

    Public Property LfdNr() As Integer
        Get
            Return mLfdNr
        End Get
        Set(ByVal Value As Integer)
            mLfdNr = Value
        End Set
    End Property

    Public Property CID() As String
        Get
            Return mCID
        End Get
        Set(ByVal Value As String)
            mCID = Fl.TeststringLen(Value, 2)
        End Set
    End Property

    Public Property BuchText() As String
        Get
            Return mBuchText
        End Get
        Set(ByVal Value As String)
            mBuchText = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property Datum() As Date
        Get
            Return mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
    End Property

    Public Property Betrag() As Decimal
        Get
            Return mBetrag
        End Get
        Set(ByVal Value As Decimal)
            mBetrag = Value
        End Set
    End Property

#End Region

#Region "Methodes"

    Friend Sub New()
        ' Defaults to the current date and time, so an entry saved without a Datum falls into the
        ' current period.
        mDatum = Now
    End Sub

    Friend Sub SaveKassenbuch()
        'lfdnr ermitteln und speichern

        Dim sql As String
        Dim LfdNr As Integer
        Dim sWhere As String

        'Periode bestimmen
        If mPeriode = 0 Then mPeriode = CInt(mDatum.Year & mDatum.Month.ToString.PadLeft(2, CChar("0")))

        ' The update leaves Datum, Periode, LfdNr and Einnahme unchanged, so the entry stays at
        ' its place in its period.
        If mID > 0 Then
            'nur Update
            sql = Fl.ImplantSQL("UPDATE KassenBuch SET Betrag={€},BuchText={$},BelegNr={$},RechnungsNr={$},Konto={#},RechnungsNrInt={$},BuchIDInt={#}" & _
            " WHERE ID={#};", mBetrag, mBuchText, mBelegNr, mRechnungsNr, mKonto, mRechnungsNrInt, mBuchIDInt, mID)
            Con.ExecuteNQ(sql)
        Else
            'lfd Nr bestimmen
            LfdNr = 0
            ' Numbering uses Cnf.CID, not the CID property.
            sWhere = " WHERE CID={$} AND Periode={#}"

            'LfdNr = Periode zählen
            sql = Fl.ImplantSQL("SELECT MAX(LfdNr) FROM KassenBuch" & sWhere & ";", Cnf.CID, mPeriode)
            LfdNr = Con.ExecuteSCInt(sql)
            ' A maximum of 0 means the period has no numbered entry yet, even if its opening row
            ' exists. The opening row is then created, or refreshed, before the first entry gets
            ' LfdNr 1.
            If LfdNr = 0 Then
                'Neuer Monat alles lfd mit lfdnr=0 updaten
                ErzeugeUebertrag(mPeriode, True)
            End If
            LfdNr = LfdNr + 1

            sql = "INSERT INTO Kassenbuch (CID, LfdNr, Datum, Periode, Betrag, Einnahme, BuchText, BelegNr, RechnungsNr, Konto,RechnungsNrInt,BuchIDInt) VALUES({$},{#},{@},{#},{€},{!},{$},{$},{$},{#},{$},{#});"
            sql = Fl.ImplantSQL(sql, Cnf.CID, LfdNr, mDatum, mPeriode, mBetrag, mEinnahme, mBuchText, mBelegNr, mRechnungsNr, mKonto, _
                mRechnungsNrInt, mBuchIDInt)
            ' Storing the new key makes a later save on this object an update instead of a second
            ' insert.
            mID = Con.ExecuteQKey(sql)
        End If

        ' Changing this period's totals alters every later opening row, so the recalculation runs
        ' after each save.
        TesteZukunft()

    End Sub

    Private Sub TesteZukunft()
        'Zunächst prüfen ob es zukünftoge Perioden gibt die upgedatet werden müssen
        Dim Periode2 As Integer
        Dim PeriodenMAX As Integer
        Dim sql As String
        Dim PeriodenListe As New ArrayList

        PeriodenMAX = 0

        sql = "SELECT MAX(Periode) FROM KassenBuch;"
        ' The maximum is taken over the whole table, not only over Cnf.CID.
        PeriodenMAX = Con.ExecuteSCInt(sql)

        If PeriodenMAX > mPeriode Then
            Periode2 = mPeriode
            'alle Perioden testen und update
            Do
                'Folgeperiode 
                Periode2 = GetPeriodePlus(Periode2)

                If Periode2 > PeriodenMAX Then Exit Do

                ' Periods are walked in ascending order because each opening row is built from the
                ' previous period's sums, including that period's own opening row that was just
                ' updated. Only existing opening rows are updated; periods without one are
                ' skipped.
                ErzeugeUebertrag(Periode2, False)
            Loop
        End If
    End Sub


    Private Function GetPeriodePlus(ByVal P As Integer) As Integer
        Dim iJahr As Integer = 0
        Dim iMonat As Integer = 0

        iJahr = 0
        iJahr = P \ 100
        ' Example: 202412 gives year 2024 and month 13. That rolls over to month 1 of year 2025,
        ' which is 202501.
        iMonat = P - (iJahr * 100) + 1
        'Abfangen Silvester
        If iMonat > 12 Then
            iMonat = 1
            iJahr = iJahr + 1
        End If

        Return CInt(iJahr.ToString & iMonat.ToString.PadLeft(2, CChar("0")))
    End Function

    Private Sub ErzeugeUebertrag(ByVal AktuellePeriode As Integer, ByVal NeuAnlegenErlaubt As Boolean)
        Dim VormonatPeriode As Integer = 0
        Dim iMonat As Integer = 0
        Dim iJahr As Integer = 0
        Dim sql As String
        Dim r As OleDb.OleDbDataReader
        Dim UeberTrag As Decimal = 0
        Dim Einnahme As Decimal = 0
        Dim Ausgabe As Decimal = 0
        Dim saldoid As Integer
        Dim Sa As Date

        'Vormonat ermitteln (Jahr drop Monat)
        iJahr = AktuellePeriode \ 100
        ' Example: 202401 gives month 0, which becomes month 12 of year 2023, so 202312.
        iMonat = AktuellePeriode - (iJahr * 100) - 1
        If iMonat < 1 Then
            'Vorjahermittelung Monat=12 Jahr=jahr-1
            iMonat = 12
            iJahr = iJahr - 1
        End If
        VormonatPeriode = CInt(iJahr.ToString & iMonat.ToString.PadLeft(2, CChar("0")))

        'EinnahmeSumme Vormonat
        sql = Fl.ImplantSQL("Select sum(Betrag) as X FROM KassenBuch WHERE CID={$} AND Periode={#} AND Einnahme={!};", _
            Cnf.CID, VormonatPeriode, True)
        r = Con.ReaderRead(sql)
        If r.Read Then
            Einnahme = Fl.GetDec(0, r)
        End If
        Con.ReaderClos(r)

        'AusgabeSumme Vormonat
        sql = Fl.ImplantSQL("Select sum(Betrag) as X FROM KassenBuch WHERE CID={$} AND Periode={#} AND Einnahme={!};", _
            Cnf.CID, VormonatPeriode, False)
        r = Con.ReaderRead(sql)
        If r.Read Then
            Ausgabe = Fl.GetDec(0, r)
        End If
        Con.ReaderClos(r)

        UeberTrag = Einnahme - Ausgabe

        'wurde ein Saldo ID gefunden ?
        saldoid = 0
        sql = Fl.ImplantSQL("SELECT ID FROM KassenBuch WHERE CID={$} AND Periode={#} AND LfdNr=0;", _
            Cnf.CID, AktuellePeriode)
        saldoid = Con.ExecuteSCInt(sql)
        ' An existing opening row is always updated. A new one is created only when the caller
        ' allows it, which SaveKassenbuch does for a period's first entry.
        If saldoid > 0 Then
            'nur Update
            sql = Fl.ImplantSQL("UPDATE KassenBuch SET Betrag={€} WHERE ID={#};", UeberTrag, saldoid)
            Con.ExecuteNQ(sql)
        ElseIf NeuAnlegenErlaubt And saldoid = 0 Then
            'neuen anlegen
            iMonat = 0 : iJahr = 0
            iJahr = AktuellePeriode \ 100
            iMonat = AktuellePeriode - (iJahr * 100)
            'den Neuen Monat die neue Saldo ID anlegen
            Sa = DateSerial(iJahr, iMonat, 1)
            sql = "INSERT INTO Kassenbuch (CID, LfdNr, Datum, Periode, Betrag, Einnahme, BuchText) VALUES({$},{#},{@},{#},{€},{!},{$});"
            sql = Fl.ImplantSQL(sql, Cnf.CID, 0, Sa, AktuellePeriode, UeberTrag, True, "---")
            Con.ExecuteNQ(sql)
        End If
    End Sub

    ''' <summary>
    ''' Deletes by ID only, so an entry never saved (mID 0) is neither deleted nor recalculated.
    ''' mPeriode must match the deleted row's period, because recalculation starts from the period
    ''' after it.
    ''' </summary>
    Friend Sub Delete()
        Dim sql As String

        If mPeriode = 0 Then mPeriode = CInt(mDatum.Year.ToString & mDatum.Month.ToString.PadLeft(2, CChar("0")))

        If mID > 0 Then
            sql = "DELETE From Kassenbuch WHERE ID=" & mID.ToString & ";"
            Con.ExecuteNQ(sql)
            TesteZukunft()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Deletes every entry whose RechnungsNrInt equals the given value, with single quotes doubled
    ''' for the SQL literal. Later periods are recalculated only from the month after Datum, so
    ''' Datum must lie in the period of the deleted rows.
    ''' </summary>
    Friend Sub DeleteKassenbuchEintrag(ByVal Rechnungs_ID As String, ByVal Datum As Date)
        Dim sql As String

        mDatum = Datum
        mPeriode = CInt(mDatum.Year.ToString & mDatum.Month.ToString.PadLeft(2, CChar("0")))

        sql = "DELETE From Kassenbuch WHERE RechnungsNrInt='" & Replace(Rechnungs_ID, "'", "''") & "';"
        Con.ExecuteNQ(sql)
        TesteZukunft()
    End Sub

End Class
