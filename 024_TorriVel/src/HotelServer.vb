' Groups day-by-day rate values into time spans. cTimespans.Eintragen is called once per day in
' date order and starts a new cTimespan whenever ID, availability, price or minimum stay differ
' from the previous day, closing the old span at the last date seen. Abschluss must follow the
' last day to add the open span; Init resets tracking but keeps spans already listed.
Imports UniNum.UNINUM

Public Class cTimespan
    Public ID As Integer
    Public From As Date
    Public Until As Date
    Public Available As Integer = -1
    Public Price As Double = 0
    Public MinSty As Integer = -1
End Class

Public Class cTimespans
    Inherits CollectionBase
    Private LastObjekt As New cTimespan
    Private ActivObject As cTimespan = Nothing
    Private LastDate As Date

    Public Sub New()
        MyBase.List.Clear()
    End Sub

    Public Sub Init()
        LastObjekt = New cTimespan
        ActivObject = Nothing
    End Sub
    Public Sub Eintragen(ByVal id As Integer, ByVal Datum As Date, ByVal Available As Integer, ByVal Price As Double, ByVal MinSty As Integer)
        ' Example: days 1 to 3 at 80 and day 4 at 90 close a span 1 to 3 when day 4 arrives; a
        ' skipped day with equal values stays inside one span.
        If IsNothing(ActivObject) Or id <> LastObjekt.ID Or Available <> LastObjekt.Available Or Price <> LastObjekt.Price Or
        MinSty <> LastObjekt.MinSty Then
            If Not IsNothing(ActivObject) Then
                ActivObject.Until = LastDate
                MyBase.List.Add(ActivObject)
            End If
            LastDate = Datum
            ActivObject = New cTimespan
            With ActivObject
                .ID = id
                .From = Datum
                .Available = Available
                .MinSty = MinSty
                .Price = Price
            End With
            LastObjekt = New cTimespan
            With LastObjekt
                .ID = id
                .Available = Available
                .MinSty = MinSty
                .Price = Price
            End With
        End If
        LastDate = Datum
    End Sub
    Public Sub Abschluss()
        If Not IsNothing(ActivObject) Then
            ActivObject.Until = LastDate
            MyBase.List.Add(ActivObject)
        End If
    End Sub
End Class
