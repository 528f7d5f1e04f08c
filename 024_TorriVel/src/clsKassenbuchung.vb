''' <summary>
''' Represents one cash-book entry and keeps, in table KassenBuch, a carry-over row for each company
''' and period. Periode is an integer of the form year then two-digit month. The carry-over row has
''' LfdNr 0, Einnahme True and holds the balance of the latest earlier period that has rows.
''' SaveKassenbuch updates an existing row, or inserts with the next LfdNr and creates the
''' carry-over when it is the first entry of a period. SaveKassenbuch and both delete methods end
''' with TesteZukunft, which recomputes the carry-overs of all later periods in ascending order. CID
''' and Periode default to pp.CID and the month of Datum when they are unset at save time.
''' </summary>
Friend Class clsKassenbuchung

    Private mID As Integer
    Private mCID As String
    Private mLfdNr As Integer
    Private mPeriode As Integer
    Private mAbschluss As Boolean
    Private mDatum As Date
    Private mBetrag As Decimal
    Private mBuchText As String
    Private mEinnahme As Boolean
    Private mBelegNr As String
    Private mRechnungsNr As String
    Private mRechnungsNrInt As String
    Private mBuchIDInt As Integer
    Private mKonto As Integer

    ''' <summary>
    ''' ID 0 marks an unsaved entry, so SaveKassenbuch will insert it. Periode 0 makes the save
    ''' derive the period from Datum.
    ''' </summary>
    Friend Sub New()
        mID = 0
        mCID = ""
        mLfdNr = 0
        mPeriode = 0
        mAbschluss = False
        mBetrag = 0
        mBuchText = ""
        mEinnahme = True
        mBelegNr = ""
        mRechnungsNr = ""
        mRechnungsNrInt = ""
        mBuchIDInt = 0
        mKonto = 0

        ' Datum defaults to the current time, so an entry saved without setting it lands in the
        ' current month's period.
        mDatum = Now()

    End Sub

    Public Property Konto() As Integer
        Get
            Return mKonto
        End Get
        Set(ByVal value As Integer)
            mKonto = value
        End Set
    End Property


    Public Property ID() As Integer
        Get
            Return mID
        End Get
        Set(ByVal value As Integer)
            mID = value
        End Set
    End Property

    Public Property BuchIDInt() As Integer
        Get
            Return mBuchIDInt
        End Get
        Set(ByVal value As Integer)
            mBuchIDInt = value
        End Set
    End Property

    Public Property RechnungsNrInt() As String
        Get
            Return mRechnungsNrInt
        End Get
        Set(ByVal value As String)
            ' Holds the internal invoice reference, limited to 12 characters.
            ' DeleteKassenbuchEintrag deletes rows by this value.
            mRechnungsNrInt = Fl.TeststringLen(value, 12)
        End Set
    End Property

    Public Property RechnungsNr() As String
        Get
            Return mRechnungsNr
        End Get
        Set(ByVal value As String)
            mRechnungsNr = Fl.TeststringLen(value, 8)
        End Set
    End Property

    Public Property BelegNr() As String
        Get
            Return mBelegNr
        End Get
        Set(ByVal value As String)
            mBelegNr = Fl.TeststringLen(value, 20)
        End Set
    End Property

    Public Property Einnahme() As Boolean
        Get
            Return mEinnahme
        End Get
        Set(ByVal value As Boolean)
            mEinnahme = value
        End Set
    End Property

    Public Property Abschluss() As Boolean
        Get
            Return mAbschluss
        End Get
        Set(ByVal value As Boolean)
            mAbschluss = value
        End Set
    End Property

    Public Property Periode() As Integer
        Get
            Return mPeriode
        End Get
        Set(ByVal value As Integer)
            mPeriode = value
        End Set
    End Property

    Public Property LfdNr() As Integer
        Get
            Return mLfdNr
        End Get
        Set(ByVal value As Integer)
            mLfdNr = value
        End Set
    End Property

    Public Property CID() As String
        Get
            Return mCID
        End Get
        Set(ByVal value As String)
            ' The company key is passed through Fl.TeststringLen with a limit of 2.
            mCID = Fl.TeststringLen(value, 2)
        End Set
    End Property

    Public Property BuchText() As String
        Get
            Return mBuchText
        End Get
        Set(ByVal value As String)
            mBuchText = Fl.TeststringLen(value, 50)
        End Set
    End Property

    Public Property Datum() As DateTime
        Get
            Return mDatum
        End Get
        Set(ByVal value As DateTime)
            mDatum = value
        End Set
    End Property

    Public Property Betrag() As Decimal
        Get
            Return mBetrag
        End Get
        Set(ByVal value As Decimal)
            mBetrag = value
        End Set
    End Property


    Friend Sub SaveKassenbuch()
        Dim mSQL As String
        Dim mNewLfd As Integer = 0


        If mPeriode = 0 Then
            ' The string is converted implicitly to Integer. For example, month 3 of year 2024
            ' gives 202403, so periods sort numerically in time order.
            mPeriode = mDatum.Year.ToString & mDatum.Month.ToString.PadLeft(2, "0")

        End If

        If mCID = "" Then
            ' This goes through the property setter rather than the field, so pp.CID is also
            ' passed through TeststringLen.
            CID = pp.CID
        End If

        If mID > 0 Then

            ' An update writes only the amount, texts, account and internal references. The stored
            ' Datum, Periode, Einnahme and LfdNr stay as they are, so changing those on a saved
            ' entry has no effect in the table.
            mSQL = pp.ConDB.ImplantSQL("UPDATE KassenBuch SET Betrag={€},BuchText={$},BelegNr={$},RechnungsNr={$},Konto={#},RechnungsNrInt={$},BuchIDInt={#} WHERE ID={#};", mBetrag, mBuchText, mBelegNr, mRechnungsNr, mKonto, mRechnungsNrInt, mBuchIDInt, mID)
            pp.ConDB.ExecuteNQ(mSQL)
        Else

            mSQL = pp.ConDB.ImplantSQL("SELECT MAX(LfdNr) FROM KassenBuch WHERE CID={$} AND Periode={#};", mCID, mPeriode)
            ' The carry-over row has LfdNr 0, so a result of 0 covers a period holding only a
            ' carry-over, or nothing at all.
            mNewLfd = pp.ConDB.ExecuteSCInt(mSQL)

            If mNewLfd = 0 Then
                ' The first real entry of a period makes sure the carry-over exists. An existing
                ' one is refreshed instead, because ErzeugeUebertrag updates before it inserts.
                ErzeugeUebertrag(mPeriode, True)
            End If

            ' Entries are numbered 1, 2, 3 and so on per company and period, which keeps 0 for the
            ' carry-over.
            mNewLfd += 1

            mSQL = "INSERT INTO Kassenbuch (CID, LfdNr, Datum, Periode, Betrag, Einnahme, BuchText, BelegNr, RechnungsNr, Konto,RechnungsNrInt,BuchIDInt) VALUES({$},{#},{@},{#},{€},{!},{$},{$},{$},{#},{$},{#});"
            mSQL = pp.ConDB.ImplantSQL(mSQL, mCID, mNewLfd, mDatum, mPeriode, mBetrag, mEinnahme, mBuchText, mBelegNr, mRechnungsNr, mKonto, mRechnungsNrInt, mBuchIDInt)

            ' Storing the returned key as mID makes a second save of the same instance an UPDATE
            ' rather than a duplicate INSERT.
            mID = pp.ConDB.ExecuteQKey(mSQL)

            '------- Ist vor heutiger Periode neue Buchung eingefügt worden
            '------- Dann müssen alle Folge Übertäg der Periode angepasst werden
        End If
        ' This runs after both the update and the insert, since any change of an amount in this
        ' period shifts the balances carried into later periods.
        TesteZukunft()
    End Sub

    ''' <summary>
    ''' Walks forward one period at a time from the entry's period up to the highest Periode in the
    ''' whole table. That query has no CID filter.
    ''' </summary>
    Private Sub TesteZukunft()
        Dim mSQL As String
        Dim mLastPeriode As Integer = 0
        Dim mZukunftPeriode As Integer = 0
        Dim mListPeriode As New ArrayList


        mSQL = "SELECT MAX(Periode) FROM KassenBuch;"
        mLastPeriode = pp.ConDB.ExecuteSCInt(mSQL)
        ' For example, with mPeriode 202311 and a highest period of 202402, the carry-overs of
        ' 202312, 202401 and 202402 are refreshed in that order. The ascending order matters
        ' because each one sums the period before it, including that period's just-updated
        ' carry-over.
        If mLastPeriode > mPeriode Then
            mZukunftPeriode = mPeriode
            Do
                mZukunftPeriode = GetPeriodePlus(mZukunftPeriode)
                If mZukunftPeriode > mLastPeriode Then
                    Exit Do
                Else
                    ' Creation is not allowed here, so a later period without a carry-over row is
                    ' left without one.
                    ErzeugeUebertrag(mZukunftPeriode, False)

                End If
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Sets the LfdNr 0 row of AktuellePeriode to the earlier period's incomes minus its expenses.
    ''' It inserts that row only when NeuAnlegenErlaubt is True and none exists.
    ''' </summary>
    Private Sub ErzeugeUebertrag(ByVal AktuellePeriode As Integer, ByVal NeuAnlegenErlaubt As Boolean)

        Dim mSQL As String
        Dim mAccReader As OleDb.OleDbDataReader
        Dim mSumm As Decimal
        Dim mSumm2 As Decimal
        Dim mSumm3 As Decimal
        Dim NewPeriode As Integer
        Dim mUebertragID As Integer
        Dim mNewJahr As Integer
        Dim mNewMonat As Integer


        mSumm = 0
        mSumm2 = 0
        mSumm3 = 0

        NewPeriode = 0
        mUebertragID = 0

        mNewJahr = AktuellePeriode \ 100
        ' The minus 1 steps back one month. For example, 202401 gives month 0, which becomes month
        ' 12 of 2023 below, so the period is 202312.
        mNewMonat = AktuellePeriode - (mNewJahr * 100) - 1


        If mNewMonat < 1 Then
            mNewMonat = 12
            mNewJahr -= 1
        End If

        NewPeriode = mNewJahr.ToString & mNewMonat.ToString.PadLeft(2, "0")

        ' Months without any booking are skipped: the latest earlier period with rows holds the balance.
        mSQL = pp.ConDB.ImplantSQL("SELECT MAX(Periode) FROM KassenBuch WHERE CID={$} AND Periode<{#};", mCID, AktuellePeriode)
        Dim mLetztePeriode As Integer = pp.ConDB.ExecuteSCInt(mSQL)
        ' If no earlier rows exist for the company, NewPeriode keeps the arithmetic previous
        ' month.
        If mLetztePeriode > 0 Then
            NewPeriode = mLetztePeriode
        End If

        '--------- Jetzt die Einnahmen Auslesen
        mSQL = pp.ConDB.ImplantSQL("Select sum(Betrag) as X FROM KassenBuch WHERE CID={$} AND Periode={#} AND Einnahme={!};", mCID, NewPeriode, True)
        mAccReader = pp.ConDB.ReaderRead(mSQL)
        If mAccReader.Read() Then
            mSumm = pp.ConDB.GetDec(0, mAccReader)
        End If
        pp.ConDB.ReaderClos(mAccReader)
        '---------------Jetzt Ausgaben
        mSQL = pp.ConDB.ImplantSQL("Select sum(Betrag) as X FROM KassenBuch WHERE CID={$} AND Periode={#} AND Einnahme={!};", mCID, NewPeriode, False)
        mAccReader = pp.ConDB.ReaderRead(mSQL)
        If mAccReader.Read() Then
            mSumm2 = pp.ConDB.GetDec(0, mAccReader)
        End If
        pp.ConDB.ReaderClos(mAccReader)

        mSumm3 = mSumm - mSumm2

        '------------- Eintrag updaten
        mSQL = pp.ConDB.ImplantSQL("SELECT ID FROM KassenBuch WHERE CID={$} AND Periode={#} AND LfdNr=0;", mCID, AktuellePeriode)
        ' This finds the existing carry-over row of the target period, if there is one.
        mUebertragID = pp.ConDB.ExecuteSCInt(mSQL)

        ' An existing carry-over is updated whatever NeuAnlegenErlaubt says, and the method ends
        ' there.
        If mUebertragID > 0 Then
            mSQL = pp.ConDB.ImplantSQL("UPDATE KassenBuch SET Betrag={€} WHERE ID={#};", mSumm3, mUebertragID)
            pp.ConDB.ExecuteNQ(mSQL)
            Exit Sub
        End If
        If NeuAnlegenErlaubt And mUebertragID = 0 Then
            mNewMonat = 0
            mNewJahr = 0
            mNewJahr = AktuellePeriode \ 100
            ' No minus 1 here, because the inserted row belongs to AktuellePeriode itself.
            mNewMonat = AktuellePeriode - (mNewJahr * 100)

            ' The carry-over row is dated on the first day of its period's month.
            Dim mDatum As Date = DateSerial(mNewJahr, mNewMonat, 1)


            mSQL = "INSERT INTO Kassenbuch (CID, LfdNr, Datum, Periode, Betrag, Einnahme, BuchText) VALUES({$},{#},{@},{#},{€},{!},{$});"
            ' The row gets LfdNr 0 and Einnahme True. The True flag is what lets the next period's
            ' income sum pick up this balance.
            mSQL = pp.ConDB.ImplantSQL(mSQL, mCID, 0, mDatum, AktuellePeriode, mSumm3, True, "---")

            pp.ConDB.ExecuteNQ(mSQL)
        End If
    End Sub

    ''' <summary>
    ''' Returns the following period. For example, 202312 gives month 13, which rolls over to
    ''' 202401.
    ''' </summary>
    Private Function GetPeriodePlus(ByVal P As Integer) As Integer
        Dim mNewMonat As Integer = 0
        Dim mNewJahr As Integer = 0
        mNewJahr = P \ 100
        mNewMonat = P - (mNewJahr * 100) + 1
        If mNewMonat > 12 Then
            mNewMonat = 1
            mNewJahr += 1
        End If
        Return mNewJahr.ToString & mNewMonat.ToString.PadLeft(2, "0")
    End Function

    Friend Sub Delete()
        If mPeriode = 0 Then
            ' The period is derived here as well, because TesteZukunft uses mPeriode as its
            ' starting point.
            mPeriode = mDatum.Year.ToString & mDatum.Month.ToString.PadLeft(2, "0")
        End If
        Dim mSQL As String
        ' Only a saved entry deletes a row. The carry-over of its own period does not depend on
        ' it, so only later periods are refreshed.
        If mID > 0 Then
            mSQL = "DELETE From Kassenbuch WHERE ID=" & mID.ToString & ";"

            pp.ConDB.ExecuteNQ(mSQL)
            '------- Ist vor heutiger Periode neue Buchung eingefügt worden
            '------- Dann müssen alle Folge Übertäg der Periode angepasst werden
            TesteZukunft()
        End If
    End Sub

    Friend Sub DeleteKassenbuchEintrag(ByVal Rechnungs_ID As String, ByVal Datum As Date)
        Dim mSQL As String
        mDatum = Datum
        ' Datum only sets the period from which TesteZukunft refreshes the later carry-overs.
        mPeriode = mDatum.Year.ToString & mDatum.Month.ToString.PadLeft(2, "0")

        ' Deletes every row with this RechnungsNrInt, whatever its period. The statement has no
        ' CID filter.
        mSQL = pp.ConDB.ImplantSQL("DELETE From Kassenbuch WHERE RechnungsNrInt={$};", Rechnungs_ID)

        pp.ConDB.ExecuteNQ(mSQL)
        '------- Ist vor heutiger Periode neue Buchung eingefügt worden
        '------- Dann müssen alle Folge Übertäg der Periode angepasst werden
        TesteZukunft()

    End Sub

End Class
