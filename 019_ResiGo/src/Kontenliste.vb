' Pairs an integer account number with a bill number kept as a string.
Imports System.Drawing.Printing

Friend Structure Kontenliste

    Dim KontoNr As Integer
    Dim BillNr As String

End Structure
