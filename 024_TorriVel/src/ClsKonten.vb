' Loads every account of a guest from Konten, ordered by Berechnet and then KontoID, and wraps
' each in a ClsKonto. When the guest has none, one is first created from the guest's data through
' KontoNeu. The balances are summed into the two totals while loading.
Imports System.Data.OleDb

Friend Class ClsKonten
    Inherits System.Collections.CollectionBase
    Private mSaldoTotal As Decimal = CDec(0)
    Private mUmsatz As Decimal = CDec(0)
    Private arrKontoID() As Integer
    Private KontenVorhanden As Boolean
    Private mGastID As Integer
    Private Counter As Integer

    Friend Sub New()
        MyBase.New()
        List.Clear()
    End Sub
    Friend Sub New(ByVal GastID As Integer)
        MyBase.New()
        Counter = 0
        KontenVorhanden = False
        mGastID = GastID
        List.Clear()
        Dim SQ As String = "Select KontoID From Konten WHERE GastID ={#} ORDER BY Berechnet, KontoID;"
        SQ = pp.ConDB.ImplantSQL(SQ, GastID, False)
        Dim rdr As OleDbDataReader = pp.ConDB.ReaderRead(SQ)

        With Fl
            While rdr.Read
                ReDim Preserve arrKontoID(Counter)
                arrKontoID(Counter) = pp.ConDB.GetInt(0, rdr)
                Counter += 1
                KontenVorhanden = True
            End While
        End With

        pp.ConDB.ReaderClos(rdr)
        ' With no stored account a new one is made, so the list always holds at least one entry;
        ' if KontoNeu returns 0, that entry is built from id 0.
        If Not KontenVorhanden Then
            Dim gefundeneKontonummer As Integer
            gefundeneKontonummer = KontoNeu(GastID)
            ReDim Preserve arrKontoID(0)
            arrKontoID(Counter) = gefundeneKontonummer
            KontenVorhanden = True
        End If
        Dim ii As Integer
        Dim KonT As ClsKonto
        For ii = 0 To arrKontoID.GetUpperBound(0)
            KonT = New ClsKonto(arrKontoID(ii))
            ' Umsatz adds every balance, SaldoTotal only those of accounts not Berechnet. Example:
            ' balances 100 (Berechnet) and 50 give SaldoTotal 50 and Umsatz 150.
            If Not KonT.Berechnet Then mSaldoTotal += KonT.Saldo
            mUmsatz += KonT.Saldo
            List.Add(KonT)
        Next ii


    End Sub

    ''' <summary>
    ''' Creates another account for the stored guest and records its number in arrKontoID only;
    ''' List, SaldoTotal and Umsatz keep the values loaded by the constructor.
    ''' </summary>
    Friend Function AddNew() As Integer
        Dim KontoNr As Integer
        KontoNr = KontoNeu(mGastID)
        Counter += 1
        ReDim Preserve arrKontoID(Counter)
        arrKontoID(Counter) = KontoNr
        KontenVorhanden = True
        Return KontoNr

    End Function

    ''' <summary>
    ''' Returns 0 when GastID is below 1 or the guest loads with no GastID; otherwise copies name,
    ''' address and tax fields into a new ClsKonto, saves it and returns its KontoNr.
    ''' </summary>
    Friend Function KontoNeu(ByVal GastID As Integer) As Integer
        Dim Gast As ClsGast
        Dim Konto As ClsKonto

        'a. Welche Nummer? - Konto neu anlegen
        If GastID < 1 Then Return 0

        Gast = New ClsGast(GastID, False)
        If Gast.GastID > 0 Then
            Konto = New ClsKonto

            With Gast
                Konto.GastID = .GastID
                Konto.Briefanrede = .Briefanrede
                Konto.Anrede = .Anrede
                Konto.Titel = .Titel
                Konto.Vorname = .Vorname
                Konto.Name1 = .Name1
                Konto.Name2 = .Name2
                Konto.Nation = .Nation
                Konto.PLZ = .PLZ
                Konto.Ort = .Ort
                Konto.Strasse = .Strasse
                ' GastArt is used both as the account type and, as an integer, as BillType.
                Konto.KontenTyp = CType(.GastArt, KontoTypen)
                Konto.BillType = CInt(.GastArt)
                Konto.SteuerNr = .SteuerNr
                Konto.UmsatzsteuerID = .UmsatzSteuerID
            End With

            Konto.SaveKonto(True)

            Return Konto.KontoNr

        Else
            Return 0
        End If

    End Function

    Default Friend ReadOnly Property Item(ByVal Index As Integer) As ClsKonto
        Get
            Return CType(List.Item(Index), ClsKonto)
        End Get
    End Property

    Friend ReadOnly Property SaldoTotal() As Decimal
        Get
            Return mSaldoTotal
        End Get
    End Property

    Friend ReadOnly Property Umsatz() As Decimal
        Get
            Return mUmsatz
        End Get
    End Property

End Class
