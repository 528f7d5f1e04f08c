Partial Friend Class ClsBill

    ''' <summary>The credit amount of the bill (bookings of kind Gutschrift); a credit note negates it with the other totals.</summary>
    Friend Property Gutschrift As Decimal

End Class
