' Payment methods recorded against a bill, one entry per method with its code, group, text and
' amount. A collection built with a bill number immediately loads that bill's rows from the
' BillZahlarten table, one ClsBillZahlartItem per row in reader order. The parameterless
' constructor starts empty, for entries added by hand. Summe adds the stored amounts across all
' entries.
Imports System.Data.OleDb
''' <summary>
''' Not a ClsBasBillItem: it has no quantity or unit price, only a single amount per payment method.
''' </summary>
Class ClsBillZahlartItem
    ''' <summary>
    ''' Taken from pp.CID when the entry is created.
    ''' </summary>
    Private mCID As String = pp.CID
    Private mBillNr As String = ""
    Private mZahlWeg As String = ""
    Private mZahlWegBetrag As Decimal = 0
    Private mZahlWegGruppe As ZahlArten
    Private mZahlWegText As String = ""

    Public Sub New()

    End Sub
    Friend Property ZahlWegGruppe() As ZahlArten
        Get
            Return mZahlWegGruppe
        End Get
        Set(ByVal Value As ZahlArten)
            mZahlWegGruppe = Value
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
            Return mZahlWegText
        End Get
        Set(ByVal Value As String)
            mZahlWegText = Fl.TeststringLen(Value, 50)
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
Class ClsBillZahlartItems
    Inherits CollectionBase
    Private CItem As ClsBillZahlartItem

    Friend Sub New()
        MyBase.new()
        List.Clear()
    End Sub
    ''' <summary>
    ''' Loading happens inside the constructor, so the collection is complete once New returns; a
    ''' bill number with no rows leaves it empty.
    ''' </summary>
    Friend Sub New(ByVal BillNr As String)
        MyBase.new()
        List.Clear()
        LoadZahlartenZurRechnung(BillNr)
    End Sub
    Private Sub LoadZahlartenZurRechnung(ByVal BillNr As String)
        ' The key compared with BillNr is pp.CID followed by the given number, not the bare
        ' number.
        Dim SQ1 As String = pp.ConDB.ImplantSQL("SELECT BillNr,Zahlart,Zahlartgruppe,ZahlartText, Betrag FROM BillZahlarten WHERE BillNr={$};", pp.CID & BillNr)
        Dim Reader As OleDbDataReader = pp.ConDB.ReaderRead(SQ1)
        While Reader.Read
            CItem = New ClsBillZahlartItem
            With CItem
                ' Columns are read by position in the SELECT order BillNr, Zahlart, Zahlartgruppe,
                ' ZahlartText, Betrag; reordering the SELECT without changing these indexes mixes
                ' up the fields.
                .BillNr = pp.ConDB.GetString(0, Reader)
                .Zahlweg = pp.ConDB.GetString(1, Reader)
                ' The stored group number is cast to ZahlArten as it is, with no range check.
                .ZahlWegGruppe = CType(pp.ConDB.GetInt(2, Reader), ZahlArten)
                .ZahlWegText = pp.ConDB.GetString(3, Reader)
                .ZahlWegBetrag = pp.ConDB.GetDec(4, Reader)
            End With
            List.Add(CItem)
        End While
        pp.ConDB.ReaderClos(Reader)
    End Sub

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
            Item = CType(List.Item(index), ClsBillZahlartItem)
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other item lists, this sums ZahlWegBetrag, because these entries have no GPreis;
    ''' an empty list gives 0.
    ''' </summary>
    Friend ReadOnly Property Summe() As Decimal
        Get
            Dim mItem As ClsBillZahlartItem
            Dim mSumme As Decimal = 0
            For Each mItem In List
                mSumme += mItem.ZahlWegBetrag
            Next
            Summe = mSumme
        End Get
    End Property

End Class
