''' <summary>
''' One row of the per-room day matrix built by getBPLMatrixZimmer. The constructor zeroes every
''' field and sets Datum to modResiStart.MinDatum, so an unfilled row still has a defined date.
''' </summary>
Public Class clsMatrix

    Public GastID As Integer
    Public Datum As Date
    Public ZimmerNr As Integer

    Public AnreiseStatus As Boolean
    Public AbreiseStatus As Boolean

    Public KV As Integer
    Public GN As Integer

    Public AnzPersonen As Integer

    Public Sub New()
        Me.GastID = 0
        Me.Datum = modResiStart.MinDatum
        Me.ZimmerNr = 0
        Me.AnreiseStatus = False
        Me.AbreiseStatus = False
        Me.KV = 0
        Me.GN = 0
        Me.AnzPersonen = 0
    End Sub

End Class
