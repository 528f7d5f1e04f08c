''' <summary>
''' Builds occupancy statistics for one calendar year. It creates a ClsFreeCategorys for each of the
''' twelve months, stores them in month order in the underlying collection and adds their bed and
''' room figures into yearly totals. The totals are fixed once construction ends. The utilisation
''' properties turn them into percentages on every read, and the two indexers return the monthly
''' objects.
''' </summary>
Friend Class ClsStatKatJahr
    Inherits CollectionBase
    Private cStatMon As ClsFreeCategorys
    Private mVon As Date
    Private mBis As Date
    Private mBelegteBetten As Integer = 0
    Private mBelegteZimmer As Integer = 0
    Private mVorhandeneBetten As Integer = 0
    Private mVorhandeneZimmer As Integer = 0
    Private mAuslastungBetten As Single = 0
    Private mAuslastungZimmer As Single = 0


    ''' <summary>
    ''' Month boundaries: mVon is day 1 of the month and mBis is one day before day 1 of the next
    ''' month. So month 2 of a leap year ends on the 29th, and month 12 ends on the 31st because
    ''' DateAdd rolls into the next year.
    ''' </summary>
    Friend Sub New(ByVal Jahr As Integer)
        For Monat As Integer = 1 To 12
            mVon = DateSerial(Jahr, Monat, 1)
            Dim mBismon As Date = DateAdd(DateInterval.Month, 1, mVon)
            mBis = DateAdd(DateInterval.Day, -1, mBismon)
            cStatMon = New ClsFreeCategorys(mVon, mBis)
            mBelegteBetten += cStatMon.BelegteBetten
            mBelegteZimmer += cStatMon.BelegteZimmer
            mVorhandeneBetten += cStatMon.VorhandeneBetten
            mVorhandeneZimmer += cStatMon.VorhandeneZimmer
            Me.List.Add(cStatMon)
        Next Monat
    End Sub
    ''' <summary>
    ''' The index is positional: 0 holds month 1 and 11 holds month 12, in the order the constructor
    ''' added them.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal Index As Integer) As ClsFreeCategorys
        Get
            Return CType(List.Item(Index), ClsFreeCategorys)
        End Get
    End Property
    ''' <summary>
    ''' Linear search that returns the first monthly entry whose Monat equals the argument, or
    ''' Nothing when none does. The loop reuses the cStatMon field as its variable, so after a call
    ''' that field refers to the last month examined.
    ''' </summary>
    Friend ReadOnly Property ItemMon(ByVal Monat As Integer) As ClsFreeCategorys
        Get
            For Each cStatMon In List
                If cStatMon.Monat = Monat Then
                    Return cStatMon
                End If
            Next
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Prozentzahl Auslastung. Bsp. 87,7%
    ''' </summary>
    Friend ReadOnly Property AuslastungBetten() As Single
        Get
            ' VB '/' divides as floating point, so the percentage keeps its decimals: 877 occupied
            ' of 1000 available beds gives 87.7. With no available beds the result is 0 rather
            ' than a division by zero.
            If mVorhandeneBetten > 0 Then
                mAuslastungBetten = CSng(mBelegteBetten / mVorhandeneBetten * 100)
            Else
                mAuslastungBetten = 0
            End If
            Return mAuslastungBetten
        End Get
    End Property
    ''' <summary>
    ''' Prozentzahl Auslastung. Bsp. 87,7%
    ''' </summary>
    Friend ReadOnly Property AuslastungZimmer() As Single
        Get
            If mVorhandeneZimmer > 0 Then
                mAuslastungZimmer = CSng(mBelegteZimmer / mVorhandeneZimmer * 100)
            Else
                mAuslastungZimmer = 0
            End If
            Return mAuslastungZimmer
        End Get
    End Property
    ''' <summary>
    ''' Anzahl aller vorhandenen Zimmer im Jahr
    ''' </summary>
    Friend ReadOnly Property VorhandeneZimmer() As Integer
        Get
            Return mVorhandeneZimmer
        End Get
    End Property
    ''' <summary>
    ''' Anzahl aller vorhandenen Betten im Jahr
    ''' </summary>
    Friend ReadOnly Property VorhandeneBetten() As Integer
        Get
            Return mVorhandeneBetten
        End Get
    End Property
    ''' <summary>
    ''' Anzahl aller belegten Zimmer im Jahr
    ''' </summary>
    Friend ReadOnly Property BelegteZimmer() As Integer
        Get
            Return mBelegteZimmer
        End Get
    End Property
    ''' <summary>
    ''' Anzahl aller belegten Betten im Jahr
    ''' </summary>
    Friend ReadOnly Property BelegteBetten() As Integer
        Get
            Return mBelegteBetten
        End Get
    End Property
End Class
