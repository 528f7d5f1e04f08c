''' <summary>
''' Maps VAT rates and main groups to bookkeeping identifiers and accounts, and provides simple
''' collections for them. clsZahlartengruppe, clsErloesgruppe and clsMwStDifferenz are plain field
''' holders. ClsErloesgruppen and clsMwStDifferenzen extend CollectionBase and expose only an Add
''' method. MachKennungUndKonto first copies the FiBu value and Key of the first Cnf.Mwst entry
''' whose Prozent exactly equals the item's Prozent. It then reads that item's Hauptgruppen row and
''' takes whichever KTO column sits beside the matching MwstKey column. Sammelkonto is stored from
''' the constructor argument and is not used by the shown methods.
''' </summary>
Friend Class clsZahlartengruppe
    Friend Zahlart As String = ""
    Friend ZahlartGruppe As Integer = 0
End Class

Friend Class clsErloesgruppe
    Friend Hauptgruppe As String = ""
    Friend Summe As Decimal = 0
    Friend Prozent As Single = 0
    Friend Kennung As String = ""
    Friend Konto As Integer = 0
    Friend MwStKey As Integer = 0
End Class

Friend Class ClsErloesgruppen : Inherits System.Collections.CollectionBase

    Private mSammelkonto As Integer = 0

    Friend Sub New(ByVal VerrechnungsKonto As Integer)
        MyBase.New()
        List.Clear()
        mSammelkonto = VerrechnungsKonto
    End Sub

    Public Property Sammelkonto() As Integer
        Get
            Return mSammelkonto
        End Get
        Set(ByVal Value As Integer)
            mSammelkonto = Value
        End Set
    End Property

    Friend Sub Add(ByVal cItem As clsErloesgruppe)
        List.Add(cItem)
    End Sub

    ''' <summary>
    ''' Must run after every item's Prozent and Hauptgruppe are set, because both lookups depend on
    ''' them.
    ''' </summary>
    Friend Sub MachKennungUndKonto()

        For Each it As clsErloesgruppe In List
            For Each MwSt As ClsMwstBasis In Cnf.Mwst
                ' Single values are compared exactly. If no rate matches, Kennung and MwStKey keep
                ' their previous values, which are "" and 0 on a new item.
                If MwSt.Prozent = it.Prozent Then
                    it.Kennung = MwSt.FiBu
                    it.MwStKey = MwSt.Key
                    Exit For
                End If
            Next

            Dim strSQL = Fl.ImplantSQL("SELECT KTO1, KTO2, KTO3, MwstKey1, MwstKey2, MwstKey3 FROM Hauptgruppen WHERE Hauptgruppen_ID={$};", Cnf.CID & it.Hauptgruppe)
            Dim rdr = Con.ReaderRead(strSQL)

            Do While rdr.Read
                ' Columns are checked in the order MwstKey1, MwstKey2, MwstKey3, and the first
                ' match wins. If none matches, Konto keeps its previous value.
                If Fl.GetInt(3, rdr) = it.MwStKey Then
                    it.Konto = Fl.GetInt(0, rdr)
                    Exit Do
                ElseIf Fl.GetInt(4, rdr) = it.MwStKey Then
                    it.Konto = Fl.GetInt(1, rdr)
                    Exit Do
                ElseIf Fl.GetInt(5, rdr) = it.MwStKey Then
                    it.Konto = Fl.GetInt(2, rdr)
                    Exit Do
                End If
            Loop
            Con.ReaderClos(rdr)
        Next
    End Sub
End Class

Friend Class clsMwStDifferenz
    Friend SummeMwStDatenbank As Decimal = 0
    Friend SummeMwStBerechnet As Decimal = 0
    Friend Prozent As Single = 0
End Class

Friend Class clsMwStDifferenzen : Inherits System.Collections.CollectionBase

    Friend Sub New()
        MyBase.New()
        List.Clear()
    End Sub

    Friend Sub Add(ByVal cItem As clsMwStDifferenz)
        List.Add(cItem)
    End Sub

End Class
