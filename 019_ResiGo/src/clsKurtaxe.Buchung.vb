''' <summary>
''' Data holders with no logic of their own: one object carries a guest entry's prices, stay
''' details, counts and a flag, plus a list of date-stamped entries that each hold four decimal
''' amounts.
''' </summary>
Friend Class clsKurtaxeBuchung
    Friend GastID As Integer = 0
    ''' <summary>
    ''' Anzahl is a Single, so it can hold fractional quantities.
    ''' </summary>
    Friend Anzahl As Single = 0
    Friend Artikel As String = ""
    Friend EPreis, GPreis, BasisPreis As Decimal
    Friend Zimmer As String = ""
    Friend GastInfo As String = ""
    Friend Anreise, Abreise As Date

    Friend AnzahlPersonen As Integer = 0
    Friend AnzahlNächte As Integer = 0
    Friend InfoString As String = ""
    Friend Buchen As Boolean = False

    Friend PersAnzS1, PersAnzS2, PersAnzS3, PersAnzS4 As Integer

    ''' <summary>
    ''' Created empty with the object, so callers can add to it without a Nothing check.
    ''' </summary>
    Friend cTagesprise As New List(Of clsKurtaxeTagesPreis)
End Class

Friend Class clsKurtaxeTagesPreis
    Friend Datum As DateTime
    Friend S1 As Decimal = 0
    Friend S2 As Decimal = 0
    Friend S3 As Decimal = 0
    Friend S4 As Decimal = 0

End Class
