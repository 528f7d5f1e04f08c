''' <summary>
''' Produces a per-article revenue and quantity list for a booking date range, optionally limited to
''' one main group and to the top N articles by revenue. clsArtikelumsatz holds one result row;
''' clsArtikelumsaetze fills its inherited list from two grouped queries on Buchungen when it is
''' constructed. The first query sums all non-cancelled bookings of type 0. The second sums only
''' credit-note bookings and uses them to reduce the quantities already collected.
''' </summary>
Public Class clsArtikelumsatz
    Private mArtikel As String = ""
    Private mBezeichnung As String = ""
    Private mUmsatz As Decimal = 0
    Private mAnzahl As Single = 0
    Private mHauptgruppe As String = ""
    Public Sub New()


    End Sub
    Public Property Hauptgruppe() As String
        Get
            Return mHauptgruppe
        End Get
        Set(ByVal value As String)
            mHauptgruppe = value
        End Set
    End Property
    Public Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal value As Single)
            mAnzahl = value
        End Set
    End Property
    Public Property Umsatz() As Decimal
        Get
            Return mUmsatz
        End Get
        Set(ByVal value As Decimal)
            mUmsatz = value
        End Set
    End Property
    Public Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal value As String)
            mBezeichnung = value
        End Set
    End Property
    Public Property Artikel() As String
        Get
            Return mArtikel
        End Get
        Set(ByVal value As String)
            mArtikel = value
        End Set
    End Property


End Class

Public Class clsArtikelumsaetze
    Inherits CollectionBase
    Private iVon As Date
    Private iBis As Date
    Private iHauptgruppe As String = ""
    Private iTop As Integer = 0

    ''' <summary>
    ''' Scratch reference shared by both loops in LadeArtikelUmsatz; each row gets a new instance
    ''' before it is added.
    ''' </summary>
    Dim ar As clsArtikelumsatz

    Public Sub New(ByVal von As Date, ByVal Bis As Date, ByVal Hauptgruppe As String, ByVal Top As Integer)
        List.Clear()
        iHauptgruppe = Hauptgruppe
        iTop = Top
        iVon = von
        iBis = Bis
        LadeArtikelUmsatz()
    End Sub

    Private Sub LadeArtikelUmsatz()
        Dim SQL, SQL2 As String
        ' Top 0 means no limit; otherwise both queries return only the N groups with the highest
        ' summed GPreis, following the ORDER BY added below.
        If iTop = 0 Then
            SQL = "SELECT Sum(GPreis) AS SummevonGPreis, Sum(Anzahl) AS SummevonAnzahl, Artikel_ID, Bezeichnung, Hauptgruppen_ID FROM Buchungen "
            SQL2 = "SELECT Sum(GPreis) AS SummevonGPreis, Sum(Anzahl) AS SummevonAnzahl, Artikel_ID, Bezeichnung, Hauptgruppen_ID FROM Buchungen INNER JOIN KONTEN ON Konten.KontoID = Buchungen.KontenID "

        Else
            SQL = "SELECT TOP " & iTop.ToString & " Sum(GPreis) AS SummevonGPreis, Sum(Anzahl) AS SummevonAnzahl, Artikel_ID, Bezeichnung, Hauptgruppen_ID FROM Buchungen "
            SQL2 = "SELECT TOP " & iTop.ToString & " Sum(GPreis) AS SummevonGPreis, Sum(Anzahl) AS SummevonAnzahl, Artikel_ID, Bezeichnung, Hauptgruppen_ID FROM Buchungen INNER JOIN KONTEN ON Konten.KontoID = Buchungen.KontenID "

        End If
        If iHauptgruppe <> "" Then
            ' The main-group filter matches the stored ID, which is Cnf.CID followed by the given
            ' group.
            SQL = SQL & " WHERE Hauptgruppen_ID={$} AND BuchArt=0 AND Storno={!} AND BuchDatum Between {@} And {@} "
            SQL = Fl.ImplantSQL(SQL, New Object() {Cnf.CID & iHauptgruppe, False, iVon, iBis})

            SQL2 = SQL2 & " WHERE Hauptgruppen_ID={$} AND BuchArt=0 AND Storno={!} AND BuchDatum Between {@} And {@} AND IsGutschrift={!} "
            SQL2 = Fl.ImplantSQL(SQL2, New Object() {Cnf.CID & iHauptgruppe, False, iVon, iBis, True})
        Else

            SQL = SQL & " WHERE BuchArt=0 AND Storno={!} AND BuchDatum Between {@} And {@} "
            SQL = Fl.ImplantSQL(SQL, New Object() {False, iVon, iBis})

            SQL2 = SQL2 & " WHERE BuchArt=0 AND Storno={!} AND BuchDatum Between {@} And {@} AND IsGutschrift={!} "
            SQL2 = Fl.ImplantSQL(SQL2, New Object() {False, iVon, iBis, True})
        End If

        ' Rows are grouped by article, description and main group, so one article with two
        ' descriptions yields two rows.
        SQL = SQL & "GROUP BY Artikel_ID, Bezeichnung, Hauptgruppen_ID ORDER BY Sum(Buchungen.GPreis) DESC;"
        SQL2 = SQL2 & "GROUP BY Artikel_ID, Bezeichnung, Hauptgruppen_ID ORDER BY Sum(Buchungen.GPreis) DESC;"

        Dim rd As OleDb.OleDbDataReader = Con.ReaderRead(SQL)
        Dim myArtikel As String
        While rd.Read
            ar = New clsArtikelumsatz
            ar.Umsatz = Fl.GetDec(0, rd)
            ar.Anzahl = CSng(Fl.GetDbl(1, rd))
            myArtikel = Fl.GetString(2, rd)
            ' IDs of two characters or fewer are kept as they are; longer ones lose their first
            ' two characters.
            If myArtikel.Length > 2 Then
                myArtikel = myArtikel.Substring(2)
            End If
            ar.Artikel = myArtikel
            ar.Bezeichnung = Fl.GetString(3, rd)
            'Hauptgruppe
            myArtikel = Fl.GetString(4, rd)
            If myArtikel.Length > 2 Then
                myArtikel = myArtikel.Substring(2)
            End If
            ar.Hauptgruppe = myArtikel
            List.Add(ar)
        End While

        Con.ReaderClos(rd)

        'Einzelne Belege abziehen bei Gutschriften
        rd = Con.ReaderRead(SQL2)
        ' Credit-note pass: the first query did not exclude credit notes, so their quantities are
        ' already in the totals.
        While rd.Read
            Dim DbAnzahl As Single = CSng(Fl.GetDbl(1, rd))
            Dim myArtik As String = ""
            myArtikel = Fl.GetString(2, rd)
            If myArtikel.Length > 2 Then
                myArtikel = myArtikel.Substring(2)
            End If
            myArtik = myArtikel
            Dim vorhanden As Boolean = False
            ' Matching uses the article ID only and stops at the first hit, so when one article
            ' has several rows only the first is reduced.
            For Each myart As clsArtikelumsatz In List
                If myart.Artikel = myArtik Then
                    ' Twice the credit quantity is subtracted: an article summed to 12 units, of
                    ' which credit rows sum 2, ends at 12 − 2 × 2 = 8; Umsatz is left unchanged.
                    myart.Anzahl -= DbAnzahl * 2
                    vorhanden = True
                    Exit For
                End If
            Next

            ' A credit-note article missing from the first result, for example cut off by TOP, is
            ' added with its own positive sums.
            If Not vorhanden Then
                ar = New clsArtikelumsatz
                ar.Umsatz = Fl.GetDec(0, rd)
                ar.Anzahl = CSng(Fl.GetDbl(1, rd))
                myArtikel = Fl.GetString(2, rd)
                If myArtikel.Length > 2 Then
                    myArtikel = myArtikel.Substring(2)
                End If
                ar.Artikel = myArtikel
                ar.Bezeichnung = Fl.GetString(3, rd)
                'Hauptgruppe
                myArtikel = Fl.GetString(4, rd)
                If myArtikel.Length > 2 Then
                    myArtikel = myArtikel.Substring(2)
                End If
                ar.Hauptgruppe = myArtikel
                List.Add(ar)
            End If
        End While

        Con.ReaderClos(rd)

    End Sub
End Class
