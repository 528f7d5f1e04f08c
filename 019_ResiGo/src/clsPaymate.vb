' Reads the line items of bills whose Billdate lies in a given range and belongs to the configured
' CID, and turns each item into a cPosten. cPosten is a property bag. Several of its string
' setters pass the value through Fl.TeststringLen with a fixed per-field length. The
' clsPostenExport constructor stores the range, builds the column list and calls LoadAll
' immediately, so a new instance is already filled. LoadAll reads each row by column ordinal in
' the order of FeldString, converts it into a cPosten, and adds the cPosten to the collection
' ordered by BillNrInt.
Imports System.Data.OleDb

Public Class cPosten
    ''' <summary>
    ''' mBuchDatum has no initializer and so starts as the default Date. mBelegDatum is kept as
    ''' display text rather than a Date.
    ''' </summary>
    Private mBuchDatum As Date, mArtikel_ID As String = "", mBezeichnung As String = "", mAnzahl As Single = 0, mEPreis As Decimal = 0
    Private mGPreis As Decimal = 0, mMwStProzent As Single = 0, mBuchArt As Integer, mBuchartText As String = "", mHauptgruppen_ID As String = ""
    Private mHauptgruppenArt As Integer, mHauptgruppenArtText As String = "", mBuchGastID As Integer = 0, mBelegNr As String = ""
    Private mBelegDatum As String, mZahlartAconto As String = "", mMwStBezeichnung As String = "", mMwStProzentZusatz As Single = 0, mMwStBezeichnungZusatz As String = ""
    Private mRabattProzent As Single = 0, mRabattBetrag As Decimal = 0, mBasisPreis As Decimal = 0
    Private mBillNrInt As Integer = 0
    Private rdr As OleDbDataReader

    Public Property BuchartText() As String
        Get
            Return mBuchartText
        End Get
        Set(ByVal Value As String)
            mBuchartText = Value
        End Set
    End Property

    Public Property HauptgruppenArtText() As String
        Get
            Return mHauptgruppenArtText
        End Get
        Set(ByVal Value As String)
            mHauptgruppenArtText = Value
        End Set
    End Property
    Public Property BillNrInt() As Integer
        Get
            Return mBillNrInt
        End Get
        Set(ByVal Value As Integer)
            mBillNrInt = Value
        End Set
    End Property


    Public Property BuchDatum() As System.DateTime
        Get
            Return mBuchDatum
        End Get
        Set(ByVal Value As System.DateTime)
            mBuchDatum = Value
        End Set
    End Property
    Public Property Artikel_ID() As String
        Get
            Return mArtikel_ID
        End Get
        Set(ByVal Value As String)
            ' LoadAll passes in the stored Artikel_ID with its first two characters already
            ' removed.
            mArtikel_ID = Fl.TeststringLen(Value, 12)
        End Set
    End Property
    Public Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal Value As Single)
            mAnzahl = Value
        End Set
    End Property
    Public Property EPreis() As Decimal
        Get
            Return mEPreis
        End Get
        Set(ByVal Value As Decimal)
            mEPreis = Value
        End Set
    End Property
    Public Property GPreis() As Decimal
        Get
            Return mGPreis
        End Get
        Set(ByVal Value As Decimal)
            mGPreis = Value
        End Set
    End Property
    Public Property MwStProzent() As Single
        Get
            Return mMwStProzent
        End Get
        Set(ByVal Value As Single)
            mMwStProzent = Value
        End Set
    End Property
    Public Property BuchArt() As Integer
        Get
            Return mBuchArt
        End Get
        Set(ByVal Value As Integer)
            mBuchArt = Value
        End Set
    End Property

    Public Property Hauptgruppen_ID() As String
        Get
            Return mHauptgruppen_ID
        End Get
        Set(ByVal Value As String)
            mHauptgruppen_ID = Fl.TeststringLen(Value, 22)
        End Set
    End Property
    Public Property HauptgruppenArt() As Integer
        Get
            Return mHauptgruppenArt
        End Get
        Set(ByVal Value As Integer)
            mHauptgruppenArt = Value
        End Set
    End Property

    Public Property BuchGastID() As Integer
        Get
            Return mBuchGastID
        End Get
        Set(ByVal Value As Integer)
            mBuchGastID = Value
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
    ''' <summary>
    ''' LoadAll sets this either to a short date string in the current culture or to "" when the
    ''' stored date falls outside MinDatum and MaxDatum.
    ''' </summary>
    Public Property BelegDatum() As String
        Get
            Return mBelegDatum
        End Get
        Set(ByVal Value As String)
            mBelegDatum = Value
        End Set
    End Property

    Public Property ZahlartAconto() As String
        Get
            Return mZahlartAconto
        End Get
        Set(ByVal Value As String)
            mZahlartAconto = Fl.TeststringLen(Value, 5)
        End Set
    End Property

    Public Property MwStBezeichnung() As String
        Get
            Return mMwStBezeichnung
        End Get
        Set(ByVal Value As String)
            mMwStBezeichnung = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property MwStProzentZusatz() As Single
        Get
            Return mMwStProzentZusatz
        End Get
        Set(ByVal Value As Single)
            mMwStProzentZusatz = Value
        End Set
    End Property

    Public Property MwStBezeichnungZusatz() As String
        Get
            Return mMwStBezeichnungZusatz
        End Get
        Set(ByVal Value As String)
            mMwStBezeichnungZusatz = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property RabattProzent() As Single
        Get
            Return mRabattProzent
        End Get
        Set(ByVal Value As Single)
            mRabattProzent = Value
        End Set
    End Property

    Public Property RabattBetrag() As Decimal
        Get
            Return mRabattBetrag
        End Get
        Set(ByVal Value As Decimal)
            mRabattBetrag = Value
        End Set
    End Property
    Public Property BasisPreis() As Decimal
        Get
            Return mBasisPreis
        End Get
        Set(ByVal Value As Decimal)
            mBasisPreis = Value
        End Set
    End Property

End Class

''' <summary>
''' Is a collection of cPosten for one date range and CID, filled once at construction. Items are
''' added to the base List as cPosten objects.
''' </summary>
Public Class clsPostenExport : Inherits System.Collections.CollectionBase
    Private mVon As Date
    Private mBis As Date
    ''' <summary>
    ''' rdr and cItem are fields reused row by row inside LoadAll. FeldString fixes the ordinal of
    ''' each column that LoadAll reads.
    ''' </summary>
    Private rdr As OleDbDataReader, FeldString As String
    Private cItem As cPosten

    Sub New(ByVal Von As Date, ByVal Bis As Date)
        mVon = Von
        mBis = Bis
        List.Clear()
        ' Ordinals 0 to 20 in LoadAll follow this exact order, with Bills.BillNrInt last at 20.
        ' Inserting or removing a column here shifts every later Get call.
        FeldString = "BillItems.BuchDatum, BillItems.Artikel_ID, BillItems.Bezeichnung, BillItems.Anzahl, BillItems.EPreis, BillItems.GPreis, BillItems.MwStProzent, BillItems.BuchArt, BillItems.Hauptgruppen_ID, BillItems.HauptgruppenArt, BillItems.BuchGastID, BillItems.BelegNr, BillItems.BelegDatum, BillItems.ZahlartAconto, BillItems.MwStBezeichnung, BillItems.MwStProzentZusatz, BillItems.MwStBezeichnungZusatz, BillItems.RabattProzent, BillItems.RabattBetrag, BillItems.BasisPreis, Bills.BillNrInt"

        ' The database query runs inside the constructor, so creating an instance needs Con and
        ' Cnf to be ready.
        LoadAll()
    End Sub

    Private Sub LoadAll()

        Dim sArt As String

        ' SQL BETWEEN includes both bounds. Fl.ImplantSQL receives mVon, mBis and Cnf.CID in the
        ' same order as the {@}, {@}, {$} placeholders. Sorting by BillNrInt keeps all items of
        ' one bill next to each other.
        Dim strSQL As String = "SELECT " & FeldString & " FROM Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr WHERE Bills.Billdate Between {@} And {@} AND Bills.CID={$} ORDER BY Bills.BillNrInt;"
        strSQL = Fl.ImplantSQL(strSQL, mVon, mBis, Cnf.CID)
        rdr = Con.ReaderRead(strSQL)

        Do While rdr.Read

            ' A fresh object for each row is required. Reusing one instance would leave every list
            ' entry pointing at the last row's values.
            cItem = New cPosten

            With Fl
                cItem.BuchDatum = .GetDate(0, rdr)
                sArt = .GetString(1, rdr)
                ' Drops the first two characters of the ID. For example, "AB1234" becomes "1234",
                ' while a value of length 2 or less, such as "AB", becomes "".
                If sArt.Length > 2 Then
                    cItem.Artikel_ID = sArt.Substring(2)
                Else
                    cItem.Artikel_ID = ""
                End If
                cItem.Bezeichnung = .GetString(2, rdr)
                cItem.Anzahl = .GetSng(3, rdr)
                cItem.EPreis = .GetDec(4, rdr)
                cItem.GPreis = .GetDec(5, rdr)
                cItem.MwStProzent = .GetSng(6, rdr)
                cItem.BuchArt = .GetInt(7, rdr)
                sArt = .GetString(8, rdr)
                ' Same rule as for Artikel_ID: the stored Hauptgruppen_ID loses its first two
                ' characters, or becomes "" if it is two characters or shorter.
                If sArt.Length > 2 Then
                    cItem.Hauptgruppen_ID = sArt.Substring(2)
                Else
                    cItem.Hauptgruppen_ID = ""
                End If
                cItem.HauptgruppenArt = .GetInt(9, rdr)
                cItem.BuchGastID = .GetInt(10, rdr)
                cItem.BelegNr = .GetString(11, rdr)
                Dim dtBelegDatum As Date = .GetDate(12, rdr)
                ' Both bounds are exclusive. A date equal to MinDatum or MaxDatum is therefore
                ' written as "" as well.
                If dtBelegDatum > MinDatum And dtBelegDatum < MaxDatum Then
                    cItem.BelegDatum = dtBelegDatum.ToShortDateString
                Else
                    cItem.BelegDatum = ""
                End If
                cItem.ZahlartAconto = .GetString(13, rdr)
                cItem.MwStBezeichnung = .GetString(14, rdr)
                cItem.MwStProzentZusatz = .GetSng(15, rdr)
                cItem.MwStBezeichnungZusatz = .GetString(16, rdr)
                cItem.RabattProzent = .GetSng(17, rdr)
                cItem.RabattBetrag = .GetDec(18, rdr)
                cItem.BasisPreis = .GetDec(19, rdr)
                cItem.BillNrInt = .GetInt(20, rdr)

                ' Casting the integer to the enum and calling ToString yields the member name. If
                ' no member has that value, the result is the number as text, for example "7".
                cItem.HauptgruppenArtText = CType(cItem.HauptgruppenArt, HauptgruppenArten).ToString
                cItem.BuchartText = CType(cItem.BuchArt, eBuchArten).ToString

            End With

            List.Add(cItem)
        Loop
        ' Closes the reader only after every row has been read into the list.
        Con.ReaderClos(rdr)

    End Sub

End Class
