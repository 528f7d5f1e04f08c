''' <summary>
''' One room row as built by GetBPLZimmer; ZimmerNr is negative for rooms whose ID carries a '#'.
''' </summary>
Public Class clsZimmer
    Public ZimmerNr As Integer
    Public Zimmername As String = ""
    Public Kategorie As String = ""
    Public Merkmal As String = ""
    Public Belegung As Integer = 0
    Public Unsauber As Boolean = False
End Class
