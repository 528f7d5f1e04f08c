''' <summary>
''' One account's balance, guest and stay data, collected by cNichtBerechneteKonten.
''' </summary>
Public Class cNichtBerechnetesKonto
    Public KontoNr As Integer
    Public Saldo As Decimal = 0
    Public Kurzname As String = ""
    Public Anreise As Date
    Public Abreise As Date
    Public ResNr As String = ""
    Public GastID As Integer = 0
End Class

Public Class cNichtBerechneteKonten
    Inherits CollectionBase
    ''' <summary>
    ''' Running sum of Saldo, updated only in Add; inherited Clear or RemoveAt leave it unchanged.
    ''' </summary>
    Private mTotal As Decimal = 0
    Private mAnzahl As Integer = 0
    Public ReadOnly Property Anzahl As Integer
        Get
            Return mAnzahl
        End Get
    End Property
    Public ReadOnly Property Total As Decimal
        Get
            Return mTotal
        End Get
    End Property

    Friend Sub New()
        MyBase.New()
        List.Clear()
    End Sub

    Friend Sub Add(ByVal cItem As cNichtBerechnetesKonto)
        List.Add(cItem)
        ' Saldo values 120.50 and -20.50 give Total 100.00 and Anzahl 2.
        mTotal += cItem.Saldo
        mAnzahl += 1
    End Sub

End Class
