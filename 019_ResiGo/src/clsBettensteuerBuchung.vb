''' <summary>
''' Plain container with no behaviour, only Friend fields for one booking line: guest, item,
''' quantity, prices, room, stay dates, counts, lodging sums and a Buchen flag.
''' </summary>
Class clsBettensteuerBuchung
    Friend GastID As Integer
    ''' <summary>
    ''' Single, unlike the Integer counts, so it can hold fractional quantities.
    ''' </summary>
    Friend Anzahl As Single
    Friend Artikel As String
    Friend EPreis As Decimal
    Friend GPreis As Decimal
    Friend BasisPreis As Decimal
    Friend Zimmer As String
    Friend GastInfo As String
    Friend Anreise As Date
    Friend Abreise As Date
    Friend AnzahlPersonen As Integer
    Friend AnzahlNächte As Integer
    Friend InfoString As String
    Friend LogisSummeBrutto As Decimal
    Friend LogisSummeNetto As Decimal
    Friend Buchen As Boolean
End Class
