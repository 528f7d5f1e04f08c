''' <summary>
''' Models the lines of a bill and the lists that hold them. An abstract base keeps the fields that
''' every booked line shares (booking date, text, quantity, unit price, guest ID) and works out the
''' line total from price and quantity. Subclasses for articles, a-conto payments, outlays, vouchers
''' and tips add their own fields, and most fix their booking type through a constant. Each of these
''' line types has a CollectionBase wrapper whose AddNew creates, appends and returns an item and
''' whose Summe adds up the GPreis of every entry. Article lines and payment rows can be filled from
''' the database, with columns read by position; VAT rows and the guest and main-group containers
''' only hold values, and their Summe and Anzahl are set from outside.
''' </summary>
Friend MustInherit Class ClsBasBillItem
    ''' <summary>
    ''' These mc_ constants are the starting values for the matching private fields below, so a new
    ''' line starts with zero quantity, zero prices and empty texts.
    ''' </summary>
    Private Const mc_ItemID As Integer = 0
    Private Const mc_Bezeichnung As String = ""
    Private Const mc_Zusatztext As String = ""
    Private Const mc_Anzahl As Single = 0

    Private Const mc_EPreis As Decimal = 0.0
    Private Const mc_GPreis As Decimal = 0.0

    Private mItemID As Integer = mc_ItemID
    ''' <summary>
    ''' mBuchdatum has no initializer, so until Buchdatum is set it holds the Date type's default
    ''' value.
    ''' </summary>
    Private mBuchdatum As Date
    Private mBezeichnung As String = mc_Bezeichnung
    Private mZusatztext As String = mc_Zusatztext
    Private mAnzahl As Single = mc_Anzahl
    Private mEpreis As Decimal = mc_EPreis
    Private mGpreis As Decimal = mc_GPreis
    ''' <summary>
    ''' mBuchGastID has no initializer, so until BuchGastID is set it is 0.
    ''' </summary>
    Private mBuchGastID As Integer

    ''' <summary>
    ''' mItemID is private to this base class and has no setter here, so derived classes cannot
    ''' assign it.
    ''' </summary>
    Friend ReadOnly Property ItemID() As Integer
        Get
            Return mItemID
        End Get
    End Property
    Friend Property Buchdatum() As Date
        Get
            Return mBuchdatum
        End Get
        Set(ByVal Value As Date)
            mBuchdatum = Value
        End Set
    End Property
    Friend Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            ' The incoming text is passed through Fl.TeststringLen with the limit argument 50
            ' before it is stored. Zusatztext below uses the same call with 255.
            mBezeichnung = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Friend Property Zusatztext() As String
        Get
            Return mZusatztext
        End Get
        Set(ByVal Value As String)
            mZusatztext = Fl.TeststringLen(Value, 255)
        End Set
    End Property
    Friend Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal Value As Single)
            mAnzahl = Value
        End Set
    End Property
    Friend Property EPreis() As Decimal
        Get
            Return mEpreis
        End Get
        Set(ByVal Value As Decimal)
            ' Besides storing the price, this setter also writes mGpreis using the quantity at
            ' that moment. The GPreis getter below computes its value fresh and does not read that
            ' field.
            mEpreis = Value
            mGpreis = Fl.CommercialRound(CSng(mEpreis) * mAnzahl, 2)
        End Set
    End Property
    Friend ReadOnly Property GPreis() As Decimal
        Get
            ' Recalculated on every read from EPreis and Anzahl, so a quantity set after the price
            ' still counts. The quantity is converted with CDec before multiplying, so the product
            ' keeps Decimal precision when it goes to Fl.CommercialRound with 2. Example: EPreis
            ' 12.50 and Anzahl 3 give 37.50.
            Return Fl.CommercialRound(mEpreis * CDec(mAnzahl), 2)
        End Get
    End Property
    Friend Property BuchGastID() As Integer
        Get
            Return mBuchGastID
        End Get
        Set(ByVal Value As Integer)
            mBuchGastID = Value
        End Set
    End Property
End Class

''' <summary>
''' Article line of a bill. It can be built empty, with only an article identifier, or loaded by
''' item ID. Its own fields and defaults sit below the constructors and Load.
''' </summary>
Friend Class ClsBillItem
    Inherits ClsBasBillItem


    Private Const mc_BillNr As String = ""
    Private Const mc_Artikel As String = ""

    ''' <summary>
    ''' New article lines default to booking type Artikel and main-group type Logis until the
    ''' properties or Load change them.
    ''' </summary>
    Private Const mc_Buchart As eBuchArten = eBuchArten.Artikel
    Private Const mc_Hauptgruppe As String = ""
    Private Const mc_HauptgruppenArt As HauptgruppenArten = HauptgruppenArten.Logis
    Private Const mc_MwstKey As Integer = 0
    Private Const mc_MwstBezeichnung As String = ""
    Private Const mc_MwStProzent As Single = 0.0

    Private Const mc_MwstKeyZusatz As Integer = 0
    Private Const mc_MwstBezeichnungZusatz As String = ""
    Private Const mc_MwStProzentzusatz As Single = 0.0
    Private Const mc_RabattProzent As Single = 0.0
    Private Const mc_RabattBetrag As Decimal = 0.0
    Private Const mc_BasisPreis As Decimal = 0.0
    Private Const mc_Bettensteuer As Boolean = False
    Private Const mc_Kurtaxe As Boolean = False

    Private Const mc_ZahlartAKonto As String = ""

    Friend Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Only the article identifier is stored. Every other field keeps its initializer, including
    ''' mCID taken from Cnf.CID.
    ''' </summary>
    Friend Sub New(ByVal Artikel As String)
        MyBase.New()
        mArtikel = Artikel
    End Sub
    ''' <summary>
    ''' Load runs inside the constructor. If no row has this ItemID, the object keeps all its
    ''' defaults and no error is raised.
    ''' </summary>
    Friend Sub New(ByVal ItemID As Integer)
        MyBase.New()
        Load(ItemID)
    End Sub

    ''' <summary>
    ''' Fl.ImplantSQL puts LoadItemID in place of {#}, and only the first matching row is read. The
    ''' assignments below take columns by index in the order of the SELECT list, 0 for CID up to 12
    ''' for BasisPreis. Adding or reordering a column in the query means renumbering every Fl.GetXxx
    ''' call after it. The reader is closed whether or not a row was found.
    ''' </summary>
    Friend Sub Load(ByVal LoadItemID As Integer)
        Dim SQL As String _
        = Fl.ImplantSQL("SELECT CID, BillNr, Artikel_ID, Buchart, Hauptgruppen_ID, HauptgruppenArt, MwstBezeichnung, MwStProzent, MwstBezeichnungZusatz, MwStProzentZusatz, RabattProzent, RabattBetrag, BasisPreis FROM BillItems WHERE ItemID={#};", _
        LoadItemID)
        Dim Reader As OleDb.OleDbDataReader = Con.ReaderRead(SQL)
        If Reader.Read Then
            mCID = Fl.GetString(0, Reader)
            mBillNr = Fl.GetString(1, Reader)
            mArtikel = Fl.GetString(2, Reader)
            ' The integer from Fl.GetInt goes straight into the enum field without a cast. The
            ' same applies to HauptgruppenArt two lines down, so this relies on implicit
            ' conversion being allowed.
            mBuchart = Fl.GetInt(3, Reader)
            mHauptgruppe = Fl.GetString(4, Reader)
            mHauptgruppenArt = Fl.GetInt(5, Reader)
            mMwstBezeichnung = Fl.GetString(6, Reader)
            mMwstProzent = Fl.GetSng(7, Reader)
            mMwstBezeichnungZusatz = Fl.GetString(8, Reader)
            mMwstProzentZusatz = Fl.GetSng(9, Reader)
            mRabattProzent = Fl.GetSng(10, Reader)
            mRabattBetrag = Fl.GetDec(11, Reader)
            mBasisPreis = Fl.GetDec(12, Reader)

            ' The query has no key columns, so after a successful load both VAT keys become -1,
            ' while an item that was never loaded keeps 0. mMwstKey is set through its field and
            ' MwstKeyZusatz through its property; both have the same effect, because that setter
            ' only stores the value.
            mMwstKey = -1
            MwstKeyZusatz = -1


        End If
        Con.ReaderClos(Reader)
    End Sub

    ''' <summary>
    ''' In VB.NET, field initializers run at the start of every constructor, after MyBase.New and
    ''' before the rest of the body. So in New(ItemID) these defaults are applied first and the
    ''' values from Load then overwrite them, even though the fields are declared below Load. mCID
    ''' starts from Cnf.CID and Load replaces it with column 0.
    ''' </summary>
    Private mCID As String = Cnf.CID
    Private mBillNr As String = mc_BillNr
    Private mArtikel As String = mc_Artikel

    Private mBuchart As eBuchArten = mc_Buchart
    Private mHauptgruppe As String = mc_Hauptgruppe
    Private mHauptgruppenArt As HauptgruppenArten _
    = mc_HauptgruppenArt
    Private mMwstKey As Integer = mc_MwstKey
    Private mMwstBezeichnung As String = mc_MwstBezeichnung
    Private mMwstProzent As Single = mc_MwStProzent

    Private mMwstKeyZusatz As Integer = mc_MwstKeyZusatz
    Private mMwstBezeichnungZusatz As String = mc_MwstBezeichnungZusatz
    Private mMwstProzentZusatz As Single = mc_MwStProzentzusatz

    Private mRabattProzent As Single = mc_RabattProzent
    Private mRabattBetrag As Decimal = mc_RabattBetrag
    Private mBasisPreis As Decimal = mc_BasisPreis
    Private mBettensteuer As Boolean = mc_Bettensteuer
    Private mKurtaxe As Boolean = mc_Kurtaxe

    Private mZahlartAKonto As String = mc_ZahlartAKonto

    Property ZahlartAKonto() As String
        Get
            Return mZahlartAKonto
        End Get
        Set(ByVal Value As String)
            mZahlartAKonto = Value
        End Set
    End Property

    Property Kurtaxe() As Boolean
        Get
            Return mKurtaxe
        End Get
        Set(ByVal Value As Boolean)
            mKurtaxe = Value
        End Set
    End Property
    Property Bettensteuer() As Boolean
        Get
            Return mBettensteuer
        End Get
        Set(ByVal Value As Boolean)
            mBettensteuer = Value
        End Set
    End Property
    Property BasisPreis() As Decimal
        Get
            Return mBasisPreis
        End Get
        Set(ByVal Value As Decimal)
            mBasisPreis = Value
        End Set
    End Property

    Property RabattBetrag() As Decimal
        Get
            Return mRabattBetrag
        End Get
        Set(ByVal Value As Decimal)
            mRabattBetrag = Value
        End Set
    End Property
    Property RabattProzent() As Single
        Get
            Return mRabattProzent
        End Get
        Set(ByVal Value As Single)
            ' An out-of-range percentage is reset to 0, not clamped. For example, 120 or -5 is
            ' stored as 0, while 0 and 100 are kept as they are.
            If Value < 0.0 Or Value > 100.0 Then Value = 0.0
            mRabattProzent = Value
        End Set
    End Property

    Property MwstKeyZusatz() As Integer
        Get
            Return mMwstKeyZusatz
        End Get
        Set(ByVal Value As Integer)
            mMwstKeyZusatz = Value
        End Set
    End Property

    Property MwstBezeichnungZusatz() As String
        Get
            Return mMwstBezeichnungZusatz
        End Get
        Set(ByVal Value As String)
            mMwstBezeichnungZusatz = Value
        End Set
    End Property

    Property MwStProzentZusatz() As Single
        Get
            Return mMwstProzentZusatz
        End Get
        Set(ByVal Value As Single)
            mMwstProzentZusatz = Value
        End Set
    End Property

    Property MwstKey() As Integer
        Get
            Return mMwstKey
        End Get
        Set(ByVal Value As Integer)
            mMwstKey = Value
        End Set
    End Property

    Property MwstBezeichnung() As String
        Get
            Return mMwstBezeichnung
        End Get
        Set(ByVal Value As String)
            mMwstBezeichnung = Value
        End Set
    End Property
    Property MwStProzent() As Single
        Get
            Return mMwstProzent
        End Get
        Set(ByVal Value As Single)
            mMwstProzent = Value
        End Set
    End Property

    Property BillNr() As String
        Get
            Return mBillNr
        End Get
        Set(ByVal Value As String)
            mBillNr = Value
        End Set
    End Property
    Property Artikel() As String
        Get
            Return mArtikel
        End Get
        Set(ByVal Value As String)
            mArtikel = Value
        End Set
    End Property

    Property Buchart() As eBuchArten
        Get
            Return mBuchart
        End Get
        Set(ByVal Value As eBuchArten)
            mBuchart = Value
        End Set
    End Property

    Property Hauptgruppe() As String
        Get
            Return mHauptgruppe
        End Get
        Set(ByVal Value As String)
            mHauptgruppe = Value
        End Set
    End Property

    Property HauptgruppenArt() As HauptgruppenArten
        Get
            Return mHauptgruppenArt
        End Get
        Set(ByVal Value As HauptgruppenArten)
            mHauptgruppenArt = Value
        End Set
    End Property

End Class

''' <summary>
''' Typed list of article lines built on CollectionBase, so List only ever receives ClsBillItem
''' instances through AddNew or Add.
''' </summary>
Friend Class ClsBillItems
    Inherits CollectionBase

    ''' <summary>
    ''' CItem is a shared working reference. AddNew points it at the new item, and Summe uses it as
    ''' its For Each variable, so afterwards it holds whatever item was last touched.
    ''' </summary>
    Private CItem As ClsBillItem

    Friend Sub New()
        List.Clear()
    End Sub

    ''' <summary>
    ''' The new item is already in the list when it is returned, so the caller fills its properties
    ''' on the returned reference and no separate Add is needed. Calling Add with that same object
    ''' as well would list it twice.
    ''' </summary>
    Friend Function AddNew() As ClsBillItem
        CItem = New ClsBillItem
        List.Add(CItem)
        Return CItem
    End Function
    Friend Function AddNew(ByVal Artikel As String) As ClsBillItem
        CItem = New ClsBillItem(Artikel)
        List.Add(CItem)
        Return CItem
    End Function
    Friend Sub Add(ByVal cItem As ClsBillItem)
        List.Add(cItem)
    End Sub

    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsBillItem
        Get
            ' The index goes directly to CollectionBase.List, so an index outside 0 to Count-1
            ' throws ArgumentOutOfRangeException.
            Item = DirectCast(List.Item(index), ClsBillItem)
        End Get
    End Property
    ''' <summary>
    ''' Adds GPreis of every line, and each GPreis is worked out when it is read. For example, lines
    ''' of 37.50 and 12.00 give 49.50. An empty list gives 0.
    ''' </summary>
    Friend ReadOnly Property Summe() As Decimal
        Get
            Dim L_Summe As Decimal = 0.0
            ' For Each assigns each element to the field CItem, which is typed ClsBillItem. Every
            ' add path takes a ClsBillItem, so the implicit cast holds.
            For Each CItem In List
                L_Summe += CItem.GPreis
            Next
            Summe = L_Summe
        End Get
    End Property

End Class
''' <summary>
''' One payment-method row of a bill: code, group, text and amount.
''' </summary>
Friend Class ClsBillZahlartItem
    Private Const mc_BillNr As String = ""
    Private Const mc_Zahlweg As String = ""
    Private Const mc_ZahlwegBetrag As Decimal = 0.0
    Private Const mc_ZahlwegText As String = ""

    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' mCID is taken from Cnf.CID when the object is created. This class has no member that changes
    ''' it afterwards.
    ''' </summary>
    Private mCID As String = Cnf.CID
    Private mBillNr As String = mc_BillNr
    Private mZahlWeg As String = mc_Zahlweg
    Private mZahlWegBetrag As Decimal = mc_ZahlwegBetrag
    Private mZahlwegGruppe As ZahlArten
    Private mZahlwegText As String = mc_ZahlwegText

    Friend Property ZahlWegGruppe() As ZahlArten
        Get
            Return mZahlwegGruppe
        End Get
        Set(ByVal Value As ZahlArten)
            mZahlwegGruppe = Value
        End Set
    End Property

    Friend Property ZahlWegBetrag() As Decimal
        Get
            Return mZahlWegBetrag
        End Get
        Set(ByVal Value As Decimal)
            mZahlWegBetrag = Value
        End Set
    End Property
    Friend Property ZahlWegText() As String
        Get
            Return mZahlwegText
        End Get
        Set(ByVal Value As String)
            ' The text is passed through Fl.TeststringLen with limit 50. Zahlweg below uses limit
            ' 5.
            mZahlwegText = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Friend Property Zahlweg() As String
        Get
            Return mZahlWeg
        End Get
        Set(ByVal Value As String)
            mZahlWeg = Fl.TeststringLen(Value, 5)
        End Set
    End Property

    Friend Property BillNr() As String
        Get
            Return mBillNr
        End Get
        Set(ByVal Value As String)
        End Set
    End Property
End Class
Friend Class ClsBillZahlartItems
    Inherits CollectionBase

    Private CItem As ClsBillZahlartItem

    Friend Sub New()
        List.Clear()
    End Sub
    ''' <summary>
    ''' Builds the list and fills it at once from the stored payment rows for this bill number.
    ''' </summary>
    Friend Sub New(ByVal BillNr As String)
        List.Clear()
        LoadZahlartenZurRechnung(BillNr)
    End Sub
    ''' <summary>
    ''' The {$} placeholder is filled with Cnf.CID followed by BillNr. The stored BillNr column is
    ''' therefore matched against the bill number with that prefix in front, not against the bare
    ''' number. Every matching row becomes one item, and columns are read by index in the order of
    ''' the SELECT list. No rows leaves the list empty.
    ''' </summary>
    Private Sub LoadZahlartenZurRechnung(ByVal BillNr As String)
        Dim SQL As String _
            = Fl.ImplantSQL("SELECT BillNr,Zahlart,Zahlartgruppe,ZahlartText, Betrag FROM BillZahlarten WHERE BillNr={$};", _
             Cnf.CID & BillNr)
        Dim Reader As OleDb.OleDbDataReader = Con.ReaderRead(SQL)
        While Reader.Read
            CItem = New ClsBillZahlartItem
            With CItem
                .BillNr = Fl.GetString(0, Reader)
                .Zahlweg = Fl.GetString(1, Reader)
                ' The integer from Fl.GetInt goes into the ZahlArten property without a cast,
                ' which relies on implicit conversion.
                .ZahlWegGruppe = Fl.GetInt(2, Reader)
                .ZahlWegText = Fl.GetString(3, Reader)
                .ZahlWegBetrag = Fl.GetDec(4, Reader)
            End With
            List.Add(CItem)
        End While
        Con.ReaderClos(Reader)
    End Sub

    ''' <summary>
    ''' The returned item is already in the list and starts with empty strings, amount 0 and mCID
    ''' from Cnf.CID.
    ''' </summary>
    Friend Function AddNew() As ClsBillZahlartItem
        CItem = New ClsBillZahlartItem
        List.Add(CItem)
        Return CItem
    End Function

    Friend Sub Add(ByVal cItem As ClsBillZahlartItem)
        List.Add(cItem)
    End Sub

    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsBillZahlartItem
        Get
            Item = DirectCast(List.Item(index), ClsBillZahlartItem)
        End Get
    End Property
    ''' <summary>
    ''' Adds ZahlWegBetrag over all rows, not a price times a quantity. For example, rows of 50.00
    ''' and 25.50 give 75.50, and an empty list gives 0.
    ''' </summary>
    Friend ReadOnly Property Summe() As Decimal
        Get
            Dim L_Summe As Decimal = 0.0
            For Each CItem In List
                L_Summe += CItem.ZahlWegBetrag
            Next
            Summe = L_Summe
        End Get
    End Property

End Class


''' <summary>
''' A-conto line on a bill. It uses the shared price and quantity fields of the base class and adds
''' a VAT percentage, a VAT key and a payment code.
''' </summary>
Friend Class ClsAKontoItem
    Inherits ClsBasBillItem

    Private Const mc_BillNr As String = ""
    Private Const mc_MwStProzent As Single = 0.0
    Private Const mc_MwStKey As Integer = 0
    Private Const mc_ZahlartAConto As String = ""
    ''' <summary>
    ''' The booking type is fixed to aConto. The Buchart property below is read-only and nothing in
    ''' this class assigns mBuchart again.
    ''' </summary>
    Private Const mc_Buchart As eBuchArten = eBuchArten.aConto


    Friend Sub New()
        MyBase.New()
    End Sub

    Private mBillNr As String = mc_BillNr
    Private mMwstProzent As Single = mc_MwStProzent
    Private mMwstKey As Integer = mc_MwStKey
    Private mZahlartAconto As String = mc_ZahlartAConto
    Private mBuchart As eBuchArten = mc_Buchart

    Friend Property MwStProzent() As Single
        Get
            Return mMwstProzent
        End Get
        Set(ByVal Value As Single)
            mMwstProzent = Value
        End Set
    End Property

    Property MwstKey() As Integer
        Get
            Return mMwstKey
        End Get
        Set(ByVal Value As Integer)
            mMwstKey = Value
        End Set
    End Property

    Friend Property BillNr() As String

        Get
            Return mBillNr
        End Get
        Set(ByVal Value As String)
        End Set
    End Property
    Friend ReadOnly Property Buchart() As eBuchArten
        Get
            Return mBuchart
        End Get
    End Property
    Friend Property ZahlartAconto() As String
        Get
            Return mZahlartAconto
        End Get
        Set(ByVal Value As String)
            ' The payment code is passed through Fl.TeststringLen with limit 5 before it is
            ' stored.
            mZahlartAconto = Fl.TeststringLen(Value, 5)
        End Set
    End Property
End Class

''' <summary>
''' Typed list of a-conto lines that follows the same AddNew, Add, Item and Summe pattern as
''' ClsBillItems.
''' </summary>
Friend Class ClsAKontoItems
    Inherits CollectionBase

    Private CItem As ClsAKontoItem

    Friend Sub New()
        List.Clear()
    End Sub
    Friend Function AddNew() As ClsAKontoItem
        CItem = New ClsAKontoItem
        List.Add(CItem)
        Return CItem
    End Function

    Friend Sub Add(ByVal cItem As ClsAKontoItem)
        List.Add(cItem)
    End Sub

    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsAKontoItem
        Get
            Item = DirectCast(List.Item(index), ClsAKontoItem)
        End Get
    End Property
    ''' <summary>
    ''' Each item's GPreis is EPreis times Anzahl, so an a-conto of 200.00 with quantity 1 adds
    ''' 200.00. An empty list gives 0.
    ''' </summary>
    Friend ReadOnly Property Summe() As Decimal
        Get
            Dim L_Summe As Decimal = 0.0
            For Each CItem In List
                L_Summe += CItem.GPreis
            Next
            Summe = L_Summe
        End Get
    End Property
End Class



''' <summary>
''' Outlay line. It carries a document number and a document date, and its booking type is fixed to
''' Auslage.
''' </summary>
Friend Class ClsAuslageItem
    Inherits ClsBasBillItem

    Private Const mc_BillNr As String = ""
    Private Const mc_Buchart As eBuchArten = eBuchArten.Auslage

    Friend Sub New()
        MyBase.New()
    End Sub

    Private mBillNr As String = mc_BillNr
    ''' <summary>
    ''' mBelegNr and mBelegDatum have no initializers, so they stay Nothing and the Date default
    ''' until they are set.
    ''' </summary>
    Private mBelegNr As String
    Private mBelegDatum As Date
    Private mBuchart As eBuchArten = mc_Buchart

    Friend Property BillNr() As String

        Get
            Return mBillNr
        End Get
        Set(ByVal Value As String)
        End Set
    End Property
    Friend ReadOnly Property Buchart() As eBuchArten
        Get
            Return mBuchart
        End Get
    End Property
    Friend Property BelegNr() As String
        Get
            Return mBelegNr
        End Get
        Set(ByVal Value As String)
            ' The document number is passed through Fl.TeststringLen with limit 20.
            mBelegNr = Fl.TeststringLen(Value, 20)
        End Set
    End Property
    Friend Property BelegDatum() As Date
        Get
            Return mBelegDatum
        End Get
        Set(ByVal Value As Date)
            mBelegDatum = Value
        End Set
    End Property
End Class
''' <summary>
''' Typed list of outlay lines. Summe adds their GPreis values and gives 0 for an empty list.
''' </summary>
Friend Class ClsAuslageItems
    Inherits CollectionBase

    Private CItem As ClsAuslageItem

    Friend Sub New()
        List.Clear()
    End Sub
    Friend Function AddNew() As ClsAuslageItem
        CItem = New ClsAuslageItem
        List.Add(CItem)
        Return CItem
    End Function

    Friend Sub Add(ByVal cItem As ClsAuslageItem)
        List.Add(cItem)
    End Sub

    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsAuslageItem
        Get
            Item = DirectCast(List.Item(index), ClsAuslageItem)
        End Get
    End Property
    Friend ReadOnly Property Summe() As Decimal
        Get
            Dim L_Summe As Decimal = 0.0
            For Each CItem In List
                L_Summe += CItem.GPreis
            Next
            Summe = L_Summe
        End Get
    End Property
End Class



''' <summary>
''' Voucher line with the same shape as ClsAuslageItem, but its booking type is fixed to Gutschein.
''' </summary>
Friend Class ClsGutscheinItem
    Inherits ClsBasBillItem

    Private Const mc_BillNr As String = ""
    Private Const mc_Buchart As eBuchArten = eBuchArten.Gutschein

    Friend Sub New()
        MyBase.New()
    End Sub

    Private mBillNr As String = mc_BillNr
    Private mBelegNr As String
    Private mBelegDatum As Date
    Private mBuchart As eBuchArten = mc_Buchart


    Friend Property BillNr() As String

        Get
            Return mBillNr
        End Get
        Set(ByVal Value As String)
        End Set
    End Property
    Friend ReadOnly Property Buchart() As eBuchArten
        Get
            Return mBuchart
        End Get
    End Property
    Friend Property BelegNr() As String
        Get
            Return mBelegNr
        End Get
        Set(ByVal Value As String)
            ' The document number is passed through Fl.TeststringLen with limit 20, as for
            ' outlays.
            mBelegNr = Fl.TeststringLen(Value, 20)
        End Set
    End Property
    Friend Property BelegDatum() As Date
        Get
            Return mBelegDatum
        End Get
        Set(ByVal Value As Date)
            mBelegDatum = Value
        End Set
    End Property

End Class
''' <summary>
''' Typed list of voucher lines. Summe adds their GPreis values, so with EPreis 10.00 and Anzahl 2
''' one voucher line adds 20.00.
''' </summary>
Friend Class ClsGutscheinItems
    Inherits CollectionBase

    Private CItem As ClsGutscheinItem

    Friend Sub New()
        List.Clear()
    End Sub
    Friend Function AddNew() As ClsGutscheinItem
        CItem = New ClsGutscheinItem
        List.Add(CItem)
        Return CItem
    End Function

    Friend Sub Add(ByVal cItem As ClsGutscheinItem)
        List.Add(cItem)
    End Sub

    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsGutscheinItem
        Get
            Item = DirectCast(List.Item(index), ClsGutscheinItem)
        End Get
    End Property
    Friend ReadOnly Property Summe() As Decimal
        Get
            Dim L_Summe As Decimal = 0.0
            For Each CItem In List
                L_Summe += CItem.GPreis
            Next
            Summe = L_Summe
        End Get
    End Property
End Class


''' <summary>
''' One VAT summary row of a bill. Net, VAT and gross amounts are stored independently and none is
''' worked out from the others, so whoever fills a row must set all three consistently.
''' </summary>
Friend Class clsBillVat
    ''' <summary>
    ''' mID is private and has no setter, so ID returns 0 unless this class assigns it.
    ''' </summary>
    Private mID As Integer = 0
    ''' <summary>
    ''' mBillNr and mBezeichnung have no initializers and stay Nothing until they are set.
    ''' </summary>
    Private mBillNr As String
    Private mMwstProzent As Single = 0.0
    Private mMwstBetrag As Decimal = 0.0
    Private mBrtuttoBetrag As Decimal = 0.0
    Private mNettoBetrag As Decimal = 0.0
    Private mBezeichnung As String
    Private mZusatz As Boolean
    Private mMwstKey As Integer = 0

    Public Sub New()
        MyBase.New()
    End Sub

    Friend ReadOnly Property ID() As Integer
        Get
            Return mID
        End Get

    End Property

    Friend Property NettoBetrag() As Decimal
        Get
            Return mNettoBetrag
        End Get
        Set(ByVal value As Decimal)
            mNettoBetrag = value
        End Set

    End Property

    Friend Property Zusatz() As Boolean
        Get
            Return mZusatz
        End Get
        Set(ByVal value As Boolean)
            mZusatz = value
        End Set
    End Property

    Friend Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal value As String)
            mBezeichnung = value
        End Set
    End Property

    Friend Property BillNr() As String
        Get
            Return mBillNr
        End Get
        Set(ByVal Value As String)
            mBillNr = Value
        End Set
    End Property
    Friend Property MwStProzent() As Single
        Get
            Return mMwstProzent
        End Get
        Set(ByVal Value As Single)
            mMwstProzent = Value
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
    Friend Property BrtuttoBetrag() As Decimal
        Get
            Return mBrtuttoBetrag
        End Get
        Set(ByVal Value As Decimal)
            mBrtuttoBetrag = Value
        End Set
    End Property


    Friend Property MwstKey() As Integer
        Get
            Return mMwstKey
        End Get
        Set(ByVal Value As Integer)
            mMwstKey = Value
        End Set
    End Property
End Class

''' <summary>
''' Typed list of VAT rows. Unlike the line-item lists it has no Summe, so any totals across rows
''' are the caller's job.
''' </summary>
Friend Class ClsBillVats
    Inherits CollectionBase

    Private CItem As clsBillVat

    Friend Sub New()
        List.Clear()

    End Sub

    Friend Function AddNew() As clsBillVat
        CItem = New clsBillVat
        List.Add(CItem)
        Return CItem
    End Function
    ''' <summary>
    ''' The object passed in is appended as it is, and this list does not check for duplicates.
    ''' </summary>
    Friend Sub Add(ByVal Item As clsBillVat)
        List.Add(Item)

    End Sub
    Default Friend ReadOnly Property Item(ByVal index As Integer) As clsBillVat
        Get
            Item = DirectCast(List.Item(index), clsBillVat)
        End Get
    End Property

End Class

''' <summary>
''' Guest entry for a bill. It is built from a guest ID through the ClsGast base class and owns one
''' list of bill lines plus two summary objects.
''' </summary>
Friend Class ClsBillGast
    Inherits ClsGast

    ''' <summary>
    ''' mSumme and mAnzahl are plain stored values. Nothing here works them out from mGastBillItems,
    ''' so they stay 0 until a caller sets them.
    ''' </summary>
    Private mSumme As Decimal
    Private mAnzahl As Single
    Private mGastBillItems As ClsBillItems
    Private mDatumSummen As ClsBillDatumSummen
    Private mTotalSummen As ClsBillTotalSummen

    Friend Sub New(ByVal GastID As Integer)
        ' The base constructor gets the guest ID and True. The three containers are then created
        ' empty, so the getters do not return Nothing unless a setter replaces them.
        MyBase.New(GastID, True)

        mGastBillItems = New ClsBillItems
        mDatumSummen = New ClsBillDatumSummen
        mTotalSummen = New ClsBillTotalSummen
    End Sub
    Public Property TotalSummen() As ClsBillTotalSummen
        Get
            Return mTotalSummen
        End Get
        Set(ByVal Value As ClsBillTotalSummen)
            mTotalSummen = Value
        End Set
    End Property
    Friend Property DatumSummen() As ClsBillDatumSummen
        Get
            Return mDatumSummen
        End Get
        Set(ByVal Value As ClsBillDatumSummen)
            mDatumSummen = Value
        End Set
    End Property
    Friend Property GastBillItems() As ClsBillItems
        Get
            Return mGastBillItems
        End Get
        Set(ByVal Value As ClsBillItems)
            mGastBillItems = Value
        End Set
    End Property

    Friend Property Summe() As Decimal
        Get
            Return mSumme
        End Get
        Set(ByVal Value As Decimal)
            mSumme = Value
        End Set
    End Property
    Friend Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal Value As Single)
            mAnzahl = Value
        End Set
    End Property

End Class

''' <summary>
''' Typed list of guest entries. It can only grow through AddNew, which builds each entry from a
''' guest ID.
''' </summary>
Friend Class ClsBillGuests
    Inherits CollectionBase

    Private CItem As ClsBillGast

    Friend Sub New()
        List.Clear()
    End Sub
    Friend Function AddNew(ByVal GastID As Integer) As ClsBillGast
        CItem = New ClsBillGast(GastID)
        List.Add(CItem)
        Return CItem
    End Function

    ''' <summary>
    ''' The index goes directly to CollectionBase.List, so an index outside 0 to Count-1 throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal Index As Integer) As ClsBillGast
        Get
            Item = DirectCast(List.Item(Index), ClsBillGast)
        End Get
    End Property
End Class


''' <summary>
''' Main-group entry for a bill. The base ClsHauptgruppe is built from the group key, and the entry
''' owns its own list of bill lines.
''' </summary>
Friend Class ClsBillHauptgruppe
    Inherits ClsHauptgruppe

    ''' <summary>
    ''' As in ClsBillGast, Summe and Anzahl are stored rather than worked out from the line list,
    ''' and both start at 0.
    ''' </summary>
    Private mSumme As Decimal
    Private mAnzahl As Single
    Private mHauptgruppenBillItems As ClsBillItems

    Friend Sub New(ByVal Hauptgruppe As String)
        MyBase.New(Hauptgruppe)
        mHauptgruppenBillItems = New ClsBillItems
    End Sub

    Friend Property HauptgruppenBillItems() As ClsBillItems
        Get
            Return mHauptgruppenBillItems
        End Get
        Set(ByVal Value As ClsBillItems)
            mHauptgruppenBillItems = Value
        End Set
    End Property
    Friend Property Summe() As Decimal
        Get
            Return mSumme
        End Get
        Set(ByVal Value As Decimal)
            mSumme = Value
        End Set
    End Property
    Friend Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal Value As Single)
            mAnzahl = Value
        End Set
    End Property

End Class

''' <summary>
''' List of main-group entries. It has no indexer, so entries are reached through the reference that
''' AddNew returns or by enumerating the collection.
''' </summary>
Friend Class ClsBillHauptgruppen
    Inherits CollectionBase

    Private CItem As ClsBillHauptgruppe

    Friend Sub New()
        List.Clear()
    End Sub
    Friend Function AddNew(ByVal Hauptgruppe As String) As ClsBillHauptgruppe
        CItem = New ClsBillHauptgruppe(Hauptgruppe)
        List.Add(CItem)
        Return CItem
    End Function
End Class

''' <summary>
''' Tip line. Its booking type is fixed to Tip, and its VAT percentage starts at 0 and can be set
''' through MwStProzent.
''' </summary>
Friend Class ClsTipItem
    Inherits ClsBasBillItem

    Private Const mc_BillNr As String = ""
    Private Const mc_Buchart As eBuchArten = eBuchArten.Tip
    Private Const mc_MwStProz As Single = 0

    Friend Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' mCID is taken from Cnf.CID when the object is created. This class has no member that reads
    ''' or changes it.
    ''' </summary>
    Private mCID As String = Cnf.CID
    Private mBillNr As String = mc_BillNr
    Private mBuchart As eBuchArten = mc_Buchart
    Private mMwStProz As Single = mc_MwStProz

    Friend Property BillNr() As String

        Get
            Return mBillNr
        End Get
        Set(ByVal Value As String)
        End Set
    End Property
    Friend ReadOnly Property Buchart() As eBuchArten
        Get
            Return mBuchart
        End Get
    End Property
    Friend Property MwStProzent() As Single
        Get
            Return mMwStProz
        End Get
        Set(ByVal Value As Single)
            mMwStProz = Value
        End Set
    End Property
End Class

''' <summary>
''' Typed list of tip lines that follows the same AddNew, Add, Item and Summe pattern as the other
''' line-item lists.
''' </summary>
Friend Class ClsTipItems
    Inherits CollectionBase

    Private CItem As ClsTipItem

    Friend Sub New()
        List.Clear()
    End Sub
    Friend Function AddNew() As ClsTipItem
        CItem = New ClsTipItem
        List.Add(CItem)
        Return CItem
    End Function

    Friend Sub Add(ByVal cItem As ClsTipItem)
        List.Add(cItem)
    End Sub

    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsTipItem
        Get
            Item = DirectCast(List.Item(index), ClsTipItem)
        End Get
    End Property

    ''' <summary>
    ''' Adds GPreis over all tips. For example, tips of 5.00 and 2.50, each with quantity 1, give
    ''' 7.50, and an empty list gives 0. As elsewhere, the loop reuses the field CItem, which then
    ''' points at the last tip.
    ''' </summary>
    Friend ReadOnly Property Summe() As Decimal
        Get
            Dim L_Summe As Decimal = 0.0
            For Each CItem In List
                L_Summe += CItem.GPreis
            Next


            Summe = L_Summe
        End Get
    End Property
End Class
