''' <summary>
''' Groups the totals for one date into group sums and item sums, each a ClsBillSummen created in
''' the constructor. Its members match ClsBillDatumSumme, and the getters return the held lists, so
''' additions made through them change this object.
''' </summary>
Friend Class ClsBillTotalSumme

    Private mDatum As Date
    Private mGruppenSummen As ClsBillSummen
    Private mPostenSummen As ClsBillSummen


    Friend Sub New()
        mGruppenSummen = New ClsBillSummen
        mPostenSummen = New ClsBillSummen
    End Sub
    Friend Sub New(ByVal Datum As Date)
        mDatum = Datum
        mGruppenSummen = New ClsBillSummen
        mPostenSummen = New ClsBillSummen
    End Sub

    Friend Property Datum() As Date
        Get
            Return mDatum
        End Get
        Set(ByVal value As Date)
            mDatum = value
        End Set
    End Property

    Friend Function GetGruppensummen() As ClsBillSummen
        Return mGruppenSummen
    End Function

    Friend Function GetPostenSummen() As ClsBillSummen
        Return mPostenSummen
    End Function
End Class
