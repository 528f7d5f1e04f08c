''' <summary>
''' Two small value records: an integer BuchID with a decimal Gpreis, and ID with HC.
''' </summary>
Structure sKonvert
    Dim BuchID As Integer
    Dim Gpreis As Decimal
End Structure
Structure stMuliling
    Dim ID As Integer
    Dim HC As Integer

End Structure
