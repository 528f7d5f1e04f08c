''' <summary>
''' Compresses a day-by-day series of ID, availability, price and minimum stay into spans of
''' consecutive entries with identical values. Eintragen is called once per day in date order; when
''' any value differs from the previous call, it closes the open span at the last day seen and opens
''' a new one. Abschluss must be called after the last day, or the still open span never reaches the
''' list.
''' </summary>
Public Class cTimespan
    Public ID As Integer
    Public From As Date
    Public Until As Date
    Public Available As Integer = -1
    Public Price As Double = 0.0#
    Public MinSty As Integer = -1
End Class

Public Class cTimespans
    Inherits CollectionBase

    Private LastObjekt As New cTimespan
    Private ActivObject As cTimespan = Nothing
    Private LastDate As Date

    Sub New()
        list.clear()
    End Sub

    Public Sub Eintragen(ByVal id As Integer, ByVal Datum As Date, ByVal Available As Integer, ByVal Price As Double, ByVal MinSty As Integer)

        If id <> LastObjekt.ID Or Available <> LastObjekt.Available Or Price <> LastObjekt.Price Or MinSty <> LastObjekt.MinSty Then
            If Not IsNothing(ActivObject) Then
                ActivObject.Until = LastDate
                list.Add(ActivObject)
            End If

            ' Spans are split only when a value changes, not when there is a gap between the dates
            ' passed in.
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
            list.Add(ActivObject)
            ' The next Eintragen opens a new span.
            ActivObject = Nothing
            LastObjekt = New cTimespan
        End If

    End Sub
End Class
