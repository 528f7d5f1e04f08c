''' <summary>
''' Holds the cash-book entries of one period of company pp.CID, together with that period's totals
''' and closed state. Both constructors build the Periode in year-then-two-digit-month form and call
''' LeseAlleBuchungenPeriode. That method loads the entries with LfdNr greater than 0 ordered by
''' Datum and LfdNr, sums incomes and expenses, takes the LfdNr 0 carry-over as AnfangsBestand and
''' decides IsClosed. The totals are computed only at load time, so AddNew and later saves leave
''' them unchanged until a new instance is built.
''' </summary>
Friend Class clsKassenbuchungen
    Inherits CollectionBase
    Private mPeriode As Integer = 0
    Private mIsClosed As Boolean = False
    Private mEinnahmen As Decimal = 0
    Private mAusgaben As Decimal = 0
    Private mAnfangsBestand As Decimal = 0


    Friend Sub New(ByVal Monat As String, ByVal Jahr As String)
        List.Clear()
        ' Only the month is padded. For example, Monat "3" with Jahr "2024" gives 202403.
        Monat = Monat.PadLeft(2, "0")
        ' CInt raises InvalidCastException when the joined text is not numeric.
        mPeriode = CInt(Jahr & Monat)
        LeseAlleBuchungenPeriode()

    End Sub

    Friend Sub New(ByVal Monat As Integer, ByVal Jahr As Integer)
        List.Clear()
        Dim mMonat As String = Monat.ToString.PadLeft(2, "0")
        Dim mJahr As String = Jahr.ToString()


        mPeriode = CInt(mJahr & mMonat)
        LeseAlleBuchungenPeriode()

    End Sub


    Public ReadOnly Property AnfangsBestand() As Decimal
        Get
            Return mAnfangsBestand
        End Get
    End Property
    Public ReadOnly Property Ausgaben() As Decimal
        Get
            Return mAusgaben
        End Get
    End Property
    Public ReadOnly Property Einnahmen() As Decimal
        Get
            Return mEinnahmen
        End Get
    End Property
    Public ReadOnly Property Saldo() As Decimal
        Get
            ' For example, AnfangsBestand 100, Einnahmen 50 and Ausgaben 30 give 120. This is the
            ' same figure ErzeugeUebertrag writes into the next period's carry-over.
            Return mEinnahmen - mAusgaben + mAnfangsBestand
        End Get
    End Property
    Default Friend ReadOnly Property Item(ByVal Index As Integer) As clsKassenbuchung
        Get
            Return CType(List(Index), clsKassenbuchung)
        End Get
    End Property

    Friend Function AddNew() As clsKassenbuchung
        Dim AddItem As New clsKassenbuchung
        ' The new entry is unsaved and has CID "" and Periode 0. SaveKassenbuch fills these from
        ' pp.CID and Datum, so its period can differ from this list's.
        List.Add(AddItem)
        Return AddItem
    End Function

    Friend Sub ClosePeriode()
        Dim mSQL As String
        ' Closing is cumulative: every row of pp.CID with Periode up to and including this one gets
        ' Abschluss, so closing March also closes earlier months.
        mSQL = pp.ConDB.ImplantSQL("UPDATE KassenBuch SET Abschluss={!} WHERE CID={$} AND Periode <= {#};", True, pp.CID, mPeriode)

        pp.ConDB.ExecuteNQ(mSQL)
    End Sub

    Private Sub LeseAlleBuchungenPeriode()
        Dim mAccReader As OleDb.OleDbDataReader
        Dim mSQL As String
        Dim mBetrag As Decimal = 0,
        mEinnahme As Boolean

        '----- Den AufgezeigtenMonat Lesen

        mIsClosed = False
        ' Only the income and expense totals are reset here. AnfangsBestand keeps its field
        ' default of 0 when no carry-over row exists.
        mEinnahmen = 0
        mAusgaben = 0

        ' mSQl inkl Datum

        Dim mKassenbuchung As clsKassenbuchung
        ' LfdNr>0 leaves out the carry-over row, which is read separately as AnfangsBestand below.
        mSQL = "SELECT ID,CID,LfdNr,Periode,Abschluss,Datum,Betrag,Einnahme,BuchText,BelegNr,RechnungsNr,RechnungsNrInt, BuchIDInt, Konto FROM KassenBuch WHERE CID={$} AND Periode={#} AND LfdNr>0 ORDER BY Datum,LfdNr;"
        mSQL = pp.ConDB.ImplantSQL(mSQL, pp.CID, mPeriode)
        mAccReader = pp.ConDB.ReaderRead(mSQL)
        While mAccReader.Read()
            mKassenbuchung = New clsKassenbuchung
            mKassenbuchung.ID = pp.ConDB.GetInt(0, mAccReader)
            mKassenbuchung.CID = pp.ConDB.GetString(1, mAccReader)
            mKassenbuchung.LfdNr = pp.ConDB.GetInt(2, mAccReader)
            mKassenbuchung.Periode = pp.ConDB.GetInt(3, mAccReader)
            mKassenbuchung.Abschluss = pp.ConDB.GetBool(4, mAccReader)
            mKassenbuchung.Datum = pp.ConDB.GetDate(5, mAccReader)
            mBetrag = pp.ConDB.GetDec(6, mAccReader)
            mKassenbuchung.Betrag = mBetrag
            mEinnahme = pp.ConDB.GetBool(7, mAccReader)
            mKassenbuchung.Einnahme = mEinnahme
            mKassenbuchung.BuchText = pp.ConDB.GetString(8, mAccReader)
            mKassenbuchung.BelegNr = pp.ConDB.GetString(9, mAccReader)
            mKassenbuchung.RechnungsNr = pp.ConDB.GetString(10, mAccReader)
            mKassenbuchung.RechnungsNrInt = pp.ConDB.GetString(11, mAccReader)
            mKassenbuchung.BuchIDInt = pp.ConDB.GetInt(12, mAccReader)
            mKassenbuchung.Konto = pp.ConDB.GetInt(13, mAccReader)


            ' A single closed entry marks the whole period as closed.
            If mKassenbuchung.Abschluss Then mIsClosed = True

            List.Add(mKassenbuchung)

            ' The Einnahme flag decides which total an amount goes into, so amounts are added as
            ' stored, without changing their sign.
            If mEinnahme = True Then
                mEinnahmen += mBetrag
            Else
                mAusgaben += mBetrag
            End If

        End While
        pp.ConDB.ReaderClos(mAccReader)

        '--------------- Der Anfangsbestand
        mSQL = "SELECT Betrag ,Abschluss FROM KassenBuch WHERE CID={$} AND Periode={#} AND LfdNr=0;"
        mSQL = pp.ConDB.ImplantSQL(mSQL, pp.CID, mPeriode)
        mAccReader = pp.ConDB.ReaderRead(mSQL)

        If mAccReader.Read Then
            mAnfangsBestand = pp.ConDB.GetDec(0, mAccReader)
            ' A closed carry-over row also marks the period as closed.
            If pp.ConDB.GetBool(1, mAccReader) = True Then mIsClosed = True
        End If
        pp.ConDB.ReaderClos(mAccReader)

        '----------- Jetzt Schauen ob Abschluss bereits geschehen
        mSQL = "SELECT MAX(Periode) FROM KassenBuch WHERE CID={$} AND Abschluss={!};"
        mSQL = pp.ConDB.ImplantSQL(mSQL, pp.CID, True)
        ' The period also counts as closed when any closed row of the company exists in this
        ' period or a later one. This matches the cumulative flagging in ClosePeriode.
        If pp.ConDB.ExecuteSCInt(mSQL) >= mPeriode Then mIsClosed = True
    End Sub

    Public Property IsClosed() As Boolean
        Get
            Return mIsClosed
        End Get
        Set(ByVal value As Boolean)
            ' This changes only the in-memory flag. The table is written only by ClosePeriode.
            mIsClosed = value
        End Set
    End Property
End Class
