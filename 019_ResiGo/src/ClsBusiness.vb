' Reads the bills of the current CID for a date range into ClsBillExport records, and offers room,
' work-log and date helpers over the same OleDb database. clsRechnungsbuchListe does all its
' loading in its constructor. One query over Bills fills the header data of each record. Then, for
' each loaded bill, one query over BillVats and one over BillZahlarten fill six numbered slot
' groups and set shared flag arrays for the slots that hold data. ClsBusinesZimmer sets Unsauber
' flags, creates numbered wait rooms and removes unused ones. ClsArbeitsProtokoll fills a ListView
' from Arbeitsprotokoll, and each reader opened with ReaderRead is passed to ReaderClos after its
' read loop.
Imports System.Data.OleDb

''' <summary>
''' Flat record for one exported bill: header amounts and an address line from Bills, plus six
''' numbered slots for BillVats rows and six for BillZahlarten rows. For the MwSt groups, the slot
''' number is the Key of the matching rate in ClsMwStS. For the Zahlart groups, it is the
''' Zahlartgruppe value, as LoadBills fills them. Unused slots keep 0 or an empty string.
''' </summary>
Public Class ClsBillExport
    ''' <summary>
    ''' Full value of Bills.BillNr. The BillNr field below holds the same value without its first
    ''' five characters.
    ''' </summary>
    Private mBillID As String = ""
    Private mBillNr As String = ""
    ''' <summary>
    ''' Has no initializer, so it stays Nothing until the setter runs; LoadBills sets it for each
    ''' bill it reads.
    ''' </summary>
    Private mGutschriftBillNr As String
    Private mBilldate As Date
    Private mUsersID As String = ""

    Private mBrutto As Decimal = 0
    Private mNetto As Decimal = 0
    Private mZahlbetrag As Decimal = 0
    Private maConto As Decimal = 0
    Private mTip As Decimal = 0
    Private mAuslage As Decimal = 0
    Private mGutschrift As Decimal = 0
    Private mGutschein As Decimal = 0
    ''' <summary>
    ''' Single address line built by clsRechnungsbuchListe.MachInfoZeile, not an identifier.
    ''' </summary>
    Private mGast As String = ""
    Private mRabattBetrag As Decimal

    ''' <summary>
    ''' Payment slots 0 to 5: a Zahlart name and its ZahlartBetrag share one index, taken directly
    ''' from BillZahlarten.Zahlartgruppe.
    ''' </summary>
    Private mZahlart0 As String = ""
    Private mZahlart1 As String = ""
    Private mZahlart2 As String = ""
    Private mZahlart3 As String = ""
    Private mZahlart4 As String = ""
    Private mZahlart5 As String = ""

    Private mZahlartBetrag0 As Decimal = 0
    Private mZahlartBetrag1 As Decimal = 0
    Private mZahlartBetrag2 As Decimal = 0
    Private mZahlartBetrag3 As Decimal = 0
    Private mZahlartBetrag4 As Decimal = 0
    Private mZahlartBetrag5 As Decimal = 0

    ''' <summary>
    ''' Tax slots 0 to 5: MwstProzent, MwstBetrag, BruttoBetrag and NettoBetrag of one BillVats row
    ''' share one index. The rate is a Single, matched by exact equality against
    ''' ClsMwstBasis.Prozent when the slot is chosen.
    ''' </summary>
    Private mMwStprozent0 As Single = 0
    Private mMwStprozent1 As Single = 0
    Private mMwStprozent2 As Single = 0
    Private mMwStprozent3 As Single = 0
    Private mMwStprozent4 As Single = 0
    Private mMwStprozent5 As Single = 0

    Private mMwStBetrag0 As Decimal = 0
    Private mMwStBetrag1 As Decimal = 0
    Private mMwStBetrag2 As Decimal = 0
    Private mMwStBetrag3 As Decimal = 0
    Private mMwStBetrag4 As Decimal = 0
    Private mMwStBetrag5 As Decimal = 0

    Private mMwStBrutto0 As Decimal = 0
    Private mMwStBrutto1 As Decimal = 0
    Private mMwStBrutto2 As Decimal = 0
    Private mMwStBrutto3 As Decimal = 0
    Private mMwStBrutto4 As Decimal = 0
    Private mMwStBrutto5 As Decimal = 0

    Private mMwStNetto0 As Decimal = 0
    Private mMwStNetto1 As Decimal = 0
    Private mMwStNetto2 As Decimal = 0
    Private mMwStNetto3 As Decimal = 0
    Private mMwStNetto4 As Decimal = 0
    Private mMwStNetto5 As Decimal = 0
    ''' <summary>
    ''' Copied unchanged from Bills.HashCode; nothing in this class computes or checks it.
    ''' </summary>
    Private mHashCode As String = ""

    ''' <summary>
    ''' Friend, so only code in this assembly can create instances.
    ''' </summary>
    Friend Sub New()

    End Sub

    Public Property Hashcode() As String
        Get
            Return mHashCode
        End Get
        Set(ByVal value As String)
            mHashCode = value
        End Set
    End Property


    Public Property RabattBetrag() As Decimal
        Get
            Return mRabattBetrag
        End Get
        Set(ByVal value As Decimal)
            mRabattBetrag = value
        End Set
    End Property


    Public Property GutschriftBillNr() As String
        Get
            Return mGutschriftBillNr
        End Get
        Set(ByVal value As String)
            mGutschriftBillNr = value
        End Set
    End Property

    Public Property MwStNetto0() As Decimal
        Get
            Return mMwStNetto0
        End Get
        Set(ByVal value As Decimal)
            mMwStNetto0 = value
        End Set
    End Property

    Public Property MwStNetto1() As Decimal
        Get
            Return mMwStNetto1
        End Get
        Set(ByVal value As Decimal)
            mMwStNetto1 = value
        End Set
    End Property

    Public Property MwStNetto2() As Decimal
        Get
            Return mMwStNetto2
        End Get
        Set(ByVal value As Decimal)
            mMwStNetto2 = value
        End Set
    End Property

    Public Property MwStNetto3() As Decimal
        Get
            Return mMwStNetto3
        End Get
        Set(ByVal value As Decimal)
            mMwStNetto3 = value
        End Set
    End Property

    Public Property MwStNetto4() As Decimal
        Get
            Return mMwStNetto4
        End Get
        Set(ByVal value As Decimal)
            mMwStNetto4 = value
        End Set
    End Property
    Public Property MwStNetto5() As Decimal
        Get
            Return mMwStNetto5
        End Get
        Set(ByVal value As Decimal)
            mMwStNetto5 = value
        End Set
    End Property

    Public Property MwStBrutto0() As Decimal
        Get
            Return mMwStBrutto0
        End Get
        Set(ByVal value As Decimal)
            mMwStBrutto0 = value
        End Set
    End Property

    Public Property MwStBrutto1() As Decimal
        Get
            Return mMwStBrutto1
        End Get
        Set(ByVal value As Decimal)
            mMwStBrutto1 = value
        End Set
    End Property

    Public Property MwStBrutto2() As Decimal
        Get
            Return mMwStBrutto2
        End Get
        Set(ByVal value As Decimal)
            mMwStBrutto2 = value
        End Set
    End Property

    Public Property MwStBrutto3() As Decimal
        Get
            Return mMwStBrutto3
        End Get
        Set(ByVal value As Decimal)
            mMwStBrutto3 = value
        End Set
    End Property

    Public Property MwStBrutto4() As Decimal
        Get
            Return mMwStBrutto4
        End Get
        Set(ByVal value As Decimal)
            mMwStBrutto4 = value
        End Set
    End Property

    Public Property MwStBrutto5() As Decimal
        Get
            Return mMwStBrutto5
        End Get
        Set(ByVal value As Decimal)
            mMwStBrutto5 = value
        End Set
    End Property

    Public Property MwStBetrag0() As Decimal
        Get
            Return mMwStBetrag0
        End Get
        Set(ByVal value As Decimal)
            mMwStBetrag0 = value
        End Set
    End Property

    Public Property MwStBetrag1() As Decimal
        Get
            Return mMwStBetrag1
        End Get
        Set(ByVal value As Decimal)
            mMwStBetrag1 = value
        End Set
    End Property

    Public Property MwStBetrag2() As Decimal
        Get
            Return mMwStBetrag2
        End Get
        Set(ByVal value As Decimal)
            mMwStBetrag2 = value
        End Set
    End Property

    Public Property MwStBetrag3() As Decimal
        Get
            Return mMwStBetrag3
        End Get
        Set(ByVal value As Decimal)
            mMwStBetrag3 = value
        End Set
    End Property

    Public Property MwStBetrag4() As Decimal
        Get
            Return mMwStBetrag4
        End Get
        Set(ByVal value As Decimal)
            mMwStBetrag4 = value
        End Set
    End Property

    Public Property MwStBetrag5() As Decimal
        Get
            Return mMwStBetrag5
        End Get
        Set(ByVal value As Decimal)
            mMwStBetrag5 = value
        End Set
    End Property

    Public Property MwStprozent0() As Single
        Get
            Return mMwStprozent0
        End Get
        Set(ByVal value As Single)
            mMwStprozent0 = value
        End Set
    End Property

    Public Property MwStprozent1() As Single
        Get
            Return mMwStprozent1
        End Get
        Set(ByVal value As Single)
            mMwStprozent1 = value
        End Set
    End Property

    Public Property MwStprozent2() As Single
        Get
            Return mMwStprozent2
        End Get
        Set(ByVal value As Single)
            mMwStprozent2 = value
        End Set
    End Property

    Public Property MwStprozent3() As Single
        Get
            Return mMwStprozent3
        End Get
        Set(ByVal value As Single)
            mMwStprozent3 = value
        End Set
    End Property

    Public Property MwStprozent4() As Single
        Get
            Return mMwStprozent4
        End Get
        Set(ByVal value As Single)
            mMwStprozent4 = value
        End Set
    End Property

    Public Property MwStprozent5() As Single
        Get
            Return mMwStprozent5
        End Get
        Set(ByVal value As Single)
            mMwStprozent5 = value
        End Set
    End Property


    Public Property Zahlart0() As String
        Get
            Return mZahlart0
        End Get
        Set(ByVal value As String)
            mZahlart0 = value
        End Set
    End Property

    Public Property Zahlart1() As String
        Get
            Return mZahlart1
        End Get
        Set(ByVal value As String)
            mZahlart1 = value
        End Set
    End Property

    Public Property Zahlart2() As String
        Get
            Return mZahlart2
        End Get
        Set(ByVal value As String)
            mZahlart2 = value
        End Set
    End Property

    Public Property Zahlart3() As String
        Get
            Return mZahlart3
        End Get
        Set(ByVal value As String)
            mZahlart3 = value
        End Set
    End Property

    Public Property Zahlart4() As String
        Get
            Return mZahlart4
        End Get
        Set(ByVal value As String)
            mZahlart4 = value
        End Set
    End Property

    Public Property Zahlart5() As String
        Get
            Return mZahlart5
        End Get
        Set(ByVal value As String)
            mZahlart5 = value
        End Set
    End Property

    Public Property ZahlartBetrag0() As Decimal
        Get
            Return mZahlartBetrag0
        End Get
        Set(ByVal value As Decimal)
            mZahlartBetrag0 = value
        End Set
    End Property

    Public Property ZahlartBetrag1() As Decimal
        Get
            Return mZahlartBetrag1
        End Get
        Set(ByVal value As Decimal)
            mZahlartBetrag1 = value
        End Set
    End Property

    Public Property ZahlartBetrag2() As Decimal
        Get
            Return mZahlartBetrag2
        End Get
        Set(ByVal value As Decimal)
            mZahlartBetrag2 = value
        End Set
    End Property

    Public Property ZahlartBetrag3() As Decimal
        Get
            Return mZahlartBetrag3
        End Get
        Set(ByVal value As Decimal)
            mZahlartBetrag3 = value
        End Set
    End Property

    Public Property ZahlartBetrag4() As Decimal
        Get
            Return mZahlartBetrag4
        End Get
        Set(ByVal value As Decimal)
            mZahlartBetrag4 = value
        End Set
    End Property

    Public Property ZahlartBetrag5() As Decimal
        Get
            Return mZahlartBetrag5
        End Get
        Set(ByVal value As Decimal)
            mZahlartBetrag5 = value
        End Set
    End Property


    Public Property BillID() As String
        Get
            Return mBillID
        End Get
        Set(ByVal value As String)
            mBillID = value
        End Set
    End Property

    Public Property Gast() As String
        Get
            Return mGast
        End Get
        Set(ByVal value As String)
            mGast = value
        End Set
    End Property


    Public Property Gutschein() As Decimal
        Get
            Return mGutschein
        End Get
        Set(ByVal value As Decimal)
            mGutschein = value
        End Set
    End Property
    Public Property Tip() As Decimal
        Get
            Return mTip
        End Get
        Set(ByVal value As Decimal)
            mTip = value
        End Set
    End Property

    Public Property Auslage() As Decimal
        Get
            Return mAuslage
        End Get
        Set(ByVal value As Decimal)
            mAuslage = value
        End Set
    End Property

    Public Property Gutschrift() As Decimal
        Get
            Return mGutschrift
        End Get
        Set(ByVal value As Decimal)
            mGutschrift = value
        End Set
    End Property

    Public Property aConto() As Decimal
        Get
            Return maConto
        End Get
        Set(ByVal value As Decimal)
            maConto = value
        End Set
    End Property

    Public Property Zahlbetrag() As Decimal
        Get
            Return mZahlbetrag
        End Get
        Set(ByVal value As Decimal)
            mZahlbetrag = value
        End Set
    End Property

    Public Property Netto() As Decimal
        Get
            Return mNetto
        End Get
        Set(ByVal value As Decimal)
            mNetto = value
        End Set
    End Property

    Public Property Brutto() As Decimal
        Get
            Return mBrutto
        End Get
        Set(ByVal value As Decimal)
            mBrutto = value
        End Set
    End Property

    Public Property UsersID() As String
        Get
            Return mUsersID
        End Get
        Set(ByVal value As String)
            mUsersID = value
        End Set
    End Property

    Public Property Billdate() As Date
        Get
            Return mBilldate
        End Get
        Set(ByVal value As Date)
            mBilldate = value
        End Set
    End Property

    Public Property BillNr() As String
        Get
            Return mBillNr
        End Get
        Set(ByVal value As String)
            mBillNr = value
        End Set
    End Property

End Class

''' <summary>
''' Collection of ClsBillExport for one date range of the current CID, loaded entirely by the
''' constructor. mMwst and mZahl are shared across all bills: a slot's flag turns True as soon as
''' any bill has data in that slot. A caller can read them to tell which of the six slots of each
''' group are in use.
''' </summary>
Public Class clsRechnungsbuchListe
    Inherits CollectionBase

    ''' <summary>
    ''' Bounds passed to the Bills query; BETWEEN includes both ends.
    ''' </summary>
    Private mVon As Date
    Private mBis As Date
    ''' <summary>
    ''' Filter clause built by LoadBills and kept after it runs.
    ''' </summary>
    Private mWhere As String = ""

    ''' <summary>
    ''' Scratch fields: LoadBills writes the address columns of the current row here, and
    ''' MachInfoZeile joins them into mAdressZeile. After loading, they hold the values of whichever
    ''' row was read last.
    ''' </summary>
    Private mAdressZeile As String = ""
    Private mAnrede As String = ""
    Private mTitel As String = ""
    Private mVorname As String = ""
    Private mName1 As String = ""
    Private mName2 As String = ""
    Private mStrasse As String = ""
    Private mNation As String = ""
    Private mPlz As String = ""
    Private mOrt As String = ""

    ''' <summary>
    ''' Upper bound 6 gives seven elements; the constructor and LoadBills only touch indexes 0 to 5.
    ''' </summary>
    Public mMwst(6) As Boolean
    Public mZahl(6) As Boolean

    ''' <summary>
    ''' Loading runs inside the constructor, so creating the list queries the database at once, and
    ''' a database failure surfaces from New.
    ''' </summary>
    Public Sub New(ByVal Von As Date, ByVal Bis As Date)
        List.Clear()
        mVon = Von
        mBis = Bis

        ' Sets flags 0 to 5 to False before LoadBills marks those that receive data.
        Dim c As Integer = 0
        Do
            mMwst(c) = False
            mZahl(c) = False
            c += 1
        Loop While c <= 5


        LoadBills()
    End Sub

    ''' <summary>
    ''' Creates an empty record, appends it and returns it, so the caller fills it in place.
    ''' </summary>
    Friend Function AddNew() As ClsBillExport
        Dim NewItem As New ClsBillExport
        List.Add(NewItem)
        Return NewItem
    End Function

    Friend Sub Add(ByVal Item As ClsBillExport)
        List.Add(Item)
    End Sub

    ''' <summary>
    ''' Works in two phases. First, one pass over Bills creates a record per row in Billdate,
    ''' BillNrInt order. After that reader is closed, each record gets its BillVats and
    ''' BillZahlarten rows through two separate queries. The rate list is loaded once at the start
    ''' and reused for every tax row.
    ''' </summary>
    Private Sub LoadBills()

        ' Rates of the current CID; the Key of the matching entry decides which tax slot a
        ' BillVats row lands in.
        Dim mwst As New ClsMwStS(Cnf.CID)
        ' The three placeholders receive mVon, mBis and Cnf.CID, in that order.
        mWhere = "WHERE Billdate Between {@} And {@} AND CID={$} "
        mWhere = Fl.ImplantSQL(mWhere, mVon, mBis, Cnf.CID)

        Dim Order As String = " ORDER BY Billdate,BillNrInt;"
        Dim strSql As String = "SELECT BillNr, Billdate, Users_ID, Brutto, Netto, Zahlbetrag, " _
                               & " aConto, Tip, Auslage, Gutschrift, Gutschein, Anrede, Titel, " _
                               & "Vorname, Name1, Name2, StrasseNr, NationKurz, PLZ, Ort, " _
                               & "RabattBetrag, GutschriftBillNr,HashCode " _
                               & "FROM Bills " & mWhere & Order

        Dim rdr As OleDb.OleDbDataReader = Con.ReaderRead(strSql)

        Dim BillID As String = ""

        Do While rdr.Read
            BillID = Fl.GetString(0, rdr)
            Dim Bill As New ClsBillExport
            Bill.BillID = BillID
            ' The display number drops the first five characters. An ID of five characters or
            ' fewer gets a question mark appended instead, so 'ABC' becomes 'ABC?'.
            If BillID.Length > 5 Then
                Bill.BillNr = BillID.Substring(5)
            Else
                Bill.BillNr = BillID & "?"
            End If
            With Fl
                Bill.Billdate = .GetDate(1, rdr)
                Bill.UsersID = .GetString(2, rdr)
                Bill.Brutto = .GetDec(3, rdr)
                Bill.Netto = .GetDec(4, rdr)
                Bill.Zahlbetrag = .GetDec(5, rdr)
                Bill.aConto = .GetDec(6, rdr)
                Bill.Tip = .GetDec(7, rdr)
                Bill.Auslage = .GetDec(8, rdr)
                Bill.Gutschrift = .GetDec(9, rdr)
                Bill.Gutschein = .GetDec(10, rdr)

                ' Address columns go to the scratch fields rather than the record, because
                ' MachInfoZeile reads them from there.
                mAnrede = .GetString(11, rdr)
                mTitel = .GetString(12, rdr)
                mVorname = .GetString(13, rdr)
                mName1 = .GetString(14, rdr)
                mName2 = .GetString(15, rdr)
                mStrasse = .GetString(16, rdr)
                mNation = .GetString(17, rdr)
                mPlz = .GetString(18, rdr)
                mOrt = .GetString(19, rdr)

                ' Must come after the nine assignments above; called earlier, it would build the
                ' line from the previous row's values.
                MachInfoZeile()

                Bill.Gast = mAdressZeile

                Bill.RabattBetrag = .GetDec(20, rdr)
                Dim gutBill As String = .GetString(21, rdr)
                ' Same prefix rule as BillNr, but a short value gets a trailing space instead of a
                ' question mark, so an empty string becomes a single space.
                If gutBill.Length > 5 Then
                    Bill.GutschriftBillNr = gutBill.Substring(5)
                Else
                    Bill.GutschriftBillNr = gutBill & " "
                End If

                Bill.Hashcode = .GetString(22, rdr)

            End With
            List.Add(Bill)
        Loop
        Con.ReaderClos(rdr)

        ' Runs after the Bills reader is closed and issues two queries per bill, so a range
        ' holding N bills costs 2N further queries.
        For Each Bill As ClsBillExport In Me.List
            'Mwst+ Betrag
            strSql = Fl.ImplantSQL("SELECT MwstProzent,MwstBetrag,BruttoBetrag,NettoBetrag " _
                         & "FROM BillVats WHERE BillNr={$} ORDER BY MwstProzent;", Bill.BillID)

            Dim mwstProzent As Single = 0
            Dim mwstIndex As Integer = 0

            rdr = Con.ReaderRead(strSql)
            Do While rdr.Read
                mwstProzent = Fl.GetSng(0, rdr)
                ' Reset for every row. When no rate in mwst matches mwstProzent, the index stays 0
                ' and the row is written to slot 0.
                mwstIndex = 0
                For Each mwstSatz As ClsMwstBasis In mwst
                    ' Exact Single comparison: a rate of 7 matches only a Prozent holding that
                    ' same stored value.
                    If mwstSatz.Prozent = mwstProzent Then
                        mwstIndex = mwstSatz.Key
                        Exit For
                    End If
                Next

                ' Each case writes the four values into its own slot and sets the shared flag. A
                ' Key outside 0 to 5 matches no case, so that row is dropped. If two rows map to
                ' one slot, the later row wins, which by the ORDER BY has the higher or equal
                ' MwstProzent.
                Select Case mwstIndex
                    Case 0
                        Bill.MwStBetrag0 = Fl.GetDec(1, rdr)
                        Bill.MwStBrutto0 = Fl.GetDec(2, rdr)
                        Bill.MwStNetto0 = Fl.GetDec(3, rdr)
                        Bill.MwStprozent0 = mwstProzent
                        mMwst(0) = True
                    Case 1
                        Bill.MwStBetrag1 = Fl.GetDec(1, rdr)
                        Bill.MwStBrutto1 = Fl.GetDec(2, rdr)
                        Bill.MwStNetto1 = Fl.GetDec(3, rdr)
                        Bill.MwStprozent1 = mwstProzent
                        mMwst(1) = True
                    Case 2
                        Bill.MwStBetrag2 = Fl.GetDec(1, rdr)
                        Bill.MwStBrutto2 = Fl.GetDec(2, rdr)
                        Bill.MwStNetto2 = Fl.GetDec(3, rdr)
                        Bill.MwStprozent2 = mwstProzent
                        mMwst(2) = True
                    Case 3
                        Bill.MwStBetrag3 = Fl.GetDec(1, rdr)
                        Bill.MwStBrutto3 = Fl.GetDec(2, rdr)
                        Bill.MwStNetto3 = Fl.GetDec(3, rdr)
                        Bill.MwStprozent3 = mwstProzent
                        mMwst(3) = True
                    Case 4
                        Bill.MwStBetrag4 = Fl.GetDec(1, rdr)
                        Bill.MwStBrutto4 = Fl.GetDec(2, rdr)
                        Bill.MwStNetto4 = Fl.GetDec(3, rdr)
                        Bill.MwStprozent4 = mwstProzent
                        mMwst(4) = True
                    Case 5
                        Bill.MwStBetrag5 = Fl.GetDec(1, rdr)
                        Bill.MwStBrutto5 = Fl.GetDec(2, rdr)
                        Bill.MwStNetto5 = Fl.GetDec(3, rdr)
                        Bill.MwStprozent5 = mwstProzent
                        mMwst(5) = True
                End Select
            Loop
            Con.ReaderClos(rdr)

            strSql = Fl.ImplantSQL("SELECT Zahlartgruppe, Zahlart,Betrag " _
                                & "FROM BillZahlarten WHERE BillNr={$} ORDER BY Zahlartgruppe;", Bill.BillID)

            rdr = Con.ReaderRead(strSql)

            ' Zahlartgruppe is used directly as the slot number, with no lookup.
            Dim index As Integer = 0

            Do While rdr.Read
                index = Fl.GetInt(0, rdr)
                ' Groups outside 0 to 5 are skipped. Several rows with the same group overwrite
                ' each other, so only the last one read stays in the record.
                Select Case index
                    Case 0
                        Bill.Zahlart0 = Fl.GetString(1, rdr)
                        Bill.ZahlartBetrag0 = Fl.GetDec(2, rdr)
                        mZahl(0) = True
                    Case 1
                        Bill.Zahlart1 = Fl.GetString(1, rdr)
                        Bill.ZahlartBetrag1 = Fl.GetDec(2, rdr)
                        mZahl(1) = True
                    Case 2
                        Bill.Zahlart2 = Fl.GetString(1, rdr)
                        Bill.ZahlartBetrag2 = Fl.GetDec(2, rdr)
                        mZahl(2) = True
                    Case 3
                        Bill.Zahlart3 = Fl.GetString(1, rdr)
                        Bill.ZahlartBetrag3 = Fl.GetDec(2, rdr)
                        mZahl(3) = True
                    Case 4
                        Bill.Zahlart4 = Fl.GetString(1, rdr)
                        Bill.ZahlartBetrag4 = Fl.GetDec(2, rdr)
                        mZahl(4) = True
                    Case 5
                        Bill.Zahlart5 = Fl.GetString(1, rdr)
                        Bill.ZahlartBetrag5 = Fl.GetDec(2, rdr)
                        mZahl(5) = True
                End Select
            Loop
            Con.ReaderClos(rdr)

        Next

    End Sub

    ''' <summary>
    ''' Joins the non-empty address fields in the fixed order Anrede, Titel, Vorname, Name1, Name2,
    ''' Strasse, Nation, Plz, Ort, each trimmed and followed by one space. Example: Anrede ' Herr ',
    ''' Name1 'Kunde' and Ort 'Graz' with all others empty give 'Herr Kunde Graz ', with a trailing
    ''' space. When all fields are empty, the result is an empty string.
    ''' </summary>
    Private Sub MachInfoZeile()
        Dim Sb As New System.Text.StringBuilder(128)
        If Not Fl.IsLeerStr(mAnrede) Then Sb.Append(mAnrede.Trim & " ")
        If Not Fl.IsLeerStr(mTitel) Then Sb.Append(mTitel.Trim & " ")
        If Not Fl.IsLeerStr(mVorname) Then Sb.Append(mVorname.Trim & " ")
        If Not Fl.IsLeerStr(mName1) Then Sb.Append(mName1.Trim & " ")
        If Not Fl.IsLeerStr(mName2) Then Sb.Append(mName2.Trim & " ")
        If Not Fl.IsLeerStr(mStrasse) Then Sb.Append(mStrasse.Trim & " ")
        If Not Fl.IsLeerStr(mNation) Then Sb.Append(mNation.Trim & " ")
        If Not Fl.IsLeerStr(mPlz) Then Sb.Append(mPlz.Trim & " ")
        If Not Fl.IsLeerStr(mOrt) Then Sb.Append(mOrt.Trim & " ")
        mAdressZeile = Sb.ToString
        Sb = Nothing
    End Sub

End Class

#Region " Domain Business "

''' <summary>
''' Holds one ClsBusinesBuchung, one ClsBusinesReservierung and one ClsBusinesZimmer, each created
''' in New, plus a lookup of the smallest Arbeitsdatum.
''' </summary>
Friend Class ClsBusines
    Friend Buchung As ClsBusinesBuchung
    Friend Reservierung As ClsBusinesReservierung
    Friend Zimmer As ClsBusinesZimmer

    Public Sub New()
        Buchung = New ClsBusinesBuchung
        Reservierung = New ClsBusinesReservierung
        Zimmer = New ClsBusinesZimmer
    End Sub


    ''' <summary>
    ''' Reads the smallest Arbeitsdatum across all Companys rows, with no CID filter. If no row is
    ''' read, MinDatum keeps the default Date, which is never later than any other Date, so it is
    ''' replaced by Date.Today. Any value at or before modResiStart.MinDatum is replaced the same
    ''' way.
    ''' </summary>
    Friend Function GetMinArbeitsdatum() As Date
        Dim MinDatum As Date
        Dim rdr As OleDb.OleDbDataReader = Con.ReaderRead("SELECT MIN(Arbeitsdatum) FROM Companys;")
        If rdr.Read Then MinDatum = Fl.GetDate(0, rdr)
        Con.ReaderClos(rdr)
        If MinDatum <= modResiStart.MinDatum Then
            MinDatum = Date.Today
        End If
        Return MinDatum
    End Function

End Class

Friend Class ClsArbeitsProtokoll

    Friend Sub LoescheAlteEintraege()

    End Sub

    Friend Sub LoescheIDs(ByVal IDs As String)

    End Sub

    ''' <summary>
    ''' Builds one query: the fixed CID and Datum range filter, then one AND clause for each
    ''' optional filter that is given, then ORDER BY Datum. A filter counts as given when ReservNr
    ''' or User is non-empty, or when GastID is above 0. Each row becomes an item with Datum as its
    ''' text and subitems User_ID, ReservNr, GastID, Konto and WorkText, in that order. The
    ''' ListView's columns must follow the same order.
    ''' </summary>
    Friend Sub FuelleListview(ByRef lv As ListView, _
                           ByVal Von As Date, ByVal Bis As Date, _
                           Optional ByVal ReservNr As String = "", Optional ByVal User As String = "", Optional ByVal GastID As Integer = 0)

        Dim strSql As String
        Dim strFromWhere As String = ""
        Dim strOrderBy As String = ""

        strSql = Fl.ImplantSQL("SELECT Datum, User_ID, ReservNr, GastID, Konto, WorkText, ID " _
                                & "FROM Arbeitsprotokoll " _
                                & "WHERE CID={$} AND (Datum >= {§} AND Datum <= {§}) ", Cnf.CID, Von, Bis)

        ' The first optional clause assigns and the later ones append, so any mix of the three
        ' filters combines correctly.
        If ReservNr <> "" Then strFromWhere = Fl.ImplantSQL(" AND ReservNr = {$} ", ReservNr)
        If User <> "" Then strFromWhere += Fl.ImplantSQL(" AND User_ID = {$} ", User)
        If GastID > 0 Then strFromWhere += Fl.ImplantSQL(" AND GastID = {#} ", GastID)
        strOrderBy = " ORDER BY Datum "

        Dim strResult As String

        strResult = strSql & strFromWhere & strOrderBy & ";"

        ' Existing items are removed even when the query returns no rows.
        lv.Items.Clear()
        lv.BeginUpdate()

        Dim rdr As OleDb.OleDbDataReader = Con.ReaderRead(strResult)

        Dim SubItemText As String

        Do While rdr.Read
            Dim item As ListViewItem = lv.Items.Add(Fl.GetDate(0, rdr).ToString)
            With item.SubItems
                .Add(Fl.GetString(1, rdr))
                .Add(Fl.GetString(2, rdr))
                ' A 0 in GastID or Konto is shown as an empty cell rather than as 0.
                SubItemText = Fl.GetInt(3, rdr).ToString
                If SubItemText = "0" Then SubItemText = ""
                .Add(SubItemText)
                SubItemText = Fl.GetInt(4, rdr).ToString
                If SubItemText = "0" Then SubItemText = ""
                .Add(SubItemText)
                .Add(Fl.GetString(5, rdr))
                ' Tag carries the ID as text, so 42 becomes '42'.
                item.Tag = Fl.GetInt(6, rdr).ToString
            End With
        Loop
        lv.EndUpdate()
        Con.ReaderClos(rdr)

    End Sub
End Class

''' <summary>
''' Room operations on the Rooms and Base tables, with wait rooms marked by Wartezimmer and numbered
''' by GetNewWaitRoom.
''' </summary>
Friend Class ClsBusinesZimmer

    ''' <summary>
    ''' Sets Unsauber for one ordinary room or, for the Alle values, for every non-wait room of the
    ''' current CID. The comparison with AlleSauber picks the statement, so the single-room values
    ''' must sort below AlleSauber in RoomCondition. Example: Schmutzig for room '12' updates
    ''' Rooms_ID Cnf.CID &amp; '12' with Unsauber True.
    ''' </summary>
    Friend Sub ZimmerZustand(ByVal Zimmer As String, ByVal Zustand As RoomCondition)
        ' Static flag kept across calls: a call that arrives while an earlier one is still inside
        ' the Try returns at once without updating. Finally resets the flag even when the update
        ' throws.
        Static IsSch As Boolean 'Lock

        If IsSch Then Return

        IsSch = True
        Try

        ' Rooms_ID is the CID followed by the room text passed in.
        Dim ZimmerID As String = Cnf.CID & Zimmer
        Dim strSql As String
        Dim Unsauber As Boolean

        ' A Zustand not listed here leaves Unsauber at its default, False.
        Select Case Zustand
            Case RoomCondition.Sauber
                Unsauber = False
            Case RoomCondition.Schmutzig
                Unsauber = True
            Case RoomCondition.AlleSauber
                Unsauber = False
            Case RoomCondition.AlleSchmutzig
                Unsauber = True
        End Select

        If Zustand < RoomCondition.AlleSauber Then
            strSql = "UPDATE Rooms SET Unsauber={!} WHERE Rooms_ID ={$} AND Wartezimmer={!};"
            strSql = Fl.ImplantSQL(strSql, Unsauber, ZimmerID, False)
        Else
            strSql = "UPDATE Rooms SET Unsauber={!} WHERE  Wartezimmer={!} AND CID={$};"
            strSql = Fl.ImplantSQL(strSql, Unsauber, False, Cnf.CID)
        End If
        Con.ExecuteNQ(strSql)

        Finally
        IsSch = False
        End Try

    End Sub

    ''' <summary>
    ''' Finds the first free number from 1 upward, inserts a wait room with it and returns the ID
    ''' from its third character on. Example: if Cnf.CID &amp; '#1' and Cnf.CID &amp; '#2' exist,
    ''' the loop stops at 3. The new row then gets RoomNr -3 and the Betten value of its category.
    ''' </summary>
    Friend Function GetNewWaitRoom(ByVal Kategorie As String) As String

        Dim strSql As String = ""
        Dim RoomID As String = ""

        Dim RoomNr As Integer = 0
        Dim RoomNrInt As Integer = 0

        ' Both checks throw before any query runs.
        If Kategorie.Length > 20 Then Throw New Exception("Kategoriebezeichnung zu lang. Wartezimmer kann nicht erzeugt werden.")
        If Fl.IsLeerStr(Kategorie) Then Throw New Exception("Wartezimmer ohne Kategorie kann nicht erzeugt werden.")

        ' Probes one ID per pass. The loop ends when the scalar query returns something other than
        ' the probed ID, meaning no row has that ID. Past 9999 it throws instead of probing.
        Do
            RoomNr += 1
            If RoomNr > 9999 Then
                RoomID = ""
                Throw New Exception("Überlauf bei laufender Nummer. Wartezimmer kann nicht erzeugt werden.")
            Else
                RoomID = Cnf.CID & "#" & RoomNr.ToString
            End If
            strSql = "SELECT TOP 1 Rooms_ID FROM Rooms WHERE Rooms_ID={$};"
        Loop While Con.ExecuteSCString(Fl.ImplantSQL(strSql, RoomID)) = RoomID

        ' The insert runs only for an ID of one to seven characters; the return below does not
        ' depend on this check.
        If RoomID.Length > 0 And RoomID.Length < 8 Then
            Dim Betten As Integer = 1
            strSql = Fl.ImplantSQL("Select Betten From Categorys WHERE Categorys_ID={$};", Cnf.CID & Kategorie)
            ' The initial 1 is overwritten by whatever ExecuteSCInt returns for the category.
            Betten = Con.ExecuteSCInt(strSql)
            ' Stored as a negative number, so 3 becomes -3 and wait rooms carry negative RoomNr
            ' values.
            RoomNrInt = RoomNr * -1
            strSql = "INSERT INTO Rooms (Rooms_ID, CID, Categorys_ID, Wartezimmer, Betten, RoomNr ) " & _
                   "VALUES ({$},{$},{$},{!},{#},{#});"
            strSql = Fl.ImplantSQL(strSql, RoomID, Cnf.CID, Cnf.CID & Kategorie, True, Betten, RoomNrInt)
            Con.ExecuteNQ(strSql)
        End If

        If RoomID.Length > 2 Then
            Return RoomID.Substring(2)
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Frees wait rooms that no active Base row uses. First, it collects the Rooms_ID of wait-room
    ''' Base rows with BInaktiv False. Then inactive wait-room rows pointing to a room outside that
    ''' list lose their Rooms_ID, and wait rooms outside the list are deleted from Rooms. With no
    ''' active rows, every inactive wait-room row is detached and every wait room is deleted.
    ''' </summary>
    Friend Sub ClearWaitRoom()

        Dim strSql As String
        Dim strResult As String = ""

        strSql = Fl.ImplantSQL("Select distinct Rooms_ID FROM Base" _
                               & " WHERE Base.WarteZimmer ={!} And BInaktiv={!}" _
                               & " GROUP BY Base.Rooms_ID;", True, False)

        Dim rdr As OleDb.OleDbDataReader = Con.ReaderRead(strSql)

        Do While rdr.Read
            ' Builds a list of quoted IDs with a leading comma: rows A1 and B2 give ",'A1','B2'".
            ' Substring(1) below removes that leading comma.
            strResult = strResult & ",'" & Fl.GetString(0, rdr) & "'"
        Loop
        Con.ReaderClos(rdr)

        ' Only the update and delete are inside the Try. A failure there sets gbl_ErrorBehandelt
        ' and passes a message with the ID list to SchreibProblemLog instead of throwing.
        Try
            If strResult <> "" Then
                strResult = strResult.Substring(1)

                ' BInaktiv is True here, the opposite of the reading query, so only inactive rows
                ' are detached.
                strSql = Fl.ImplantSQL("UPDATE BASE SET Rooms_ID = NULL WHERE Wartezimmer = {!} AND BInaktiv={!} AND NOT Rooms_ID IS NULL AND Rooms_ID Not In (" & strResult & ");", True, True)
                Con.ExecuteNQ(strSql)
            Else
                strSql = Fl.ImplantSQL("UPDATE BASE SET Rooms_ID = NULL WHERE Wartezimmer = {!} AND BInaktiv={!} AND NOT Rooms_ID IS NULL ;", True, True)
                Con.ExecuteNQ(strSql)
            End If


            ' Neither this delete nor the queries above filter on CID, so they act on wait rooms
            ' of every CID.
            If strResult <> "" Then
                strSql = "DELETE FROM Rooms WHERE Wartezimmer = {!} And Rooms_ID Not In(" & strResult & ");"
            Else
                strSql = "DELETE FROM Rooms WHERE Wartezimmer = {!};"
            End If

            strSql = Fl.ImplantSQL(strSql, True)
            Con.ExecuteNQ(strSql)
        Catch
            gbl_ErrorBehandelt = True
            Fl.SchreibProblemLog("Problem bei Wartezimmer löschen. " & strResult)
        End Try

    End Sub

    ''' <summary>
    ''' Counts only rooms of the current CID with Wartezimmer False, so wait rooms created by
    ''' GetNewWaitRoom are left out.
    ''' </summary>
    Friend Function GetZimmerZahlReal() As Integer
        Dim i As Integer
        Dim strSql As String
        strSql = "SELECT COUNT(Rooms_ID) FROM Rooms WHERE CID={$} AND Wartezimmer={!};"
        strSql = Fl.ImplantSQL(strSql, Cnf.CID, False)
        i = Con.ExecuteSCInt(strSql)
        Return i
    End Function

End Class
#End Region
