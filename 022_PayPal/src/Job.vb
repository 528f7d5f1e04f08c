''' <summary>
''' One row of the PayPalList queue: Typ 1 invoice the account KontoNr and pay it from the tab
''' TabID, 2 refund the payment TabID ("transaction|invoice"), 3 close the location, 4 mark done.
''' </summary>
Friend Class Job
    Property ID As Integer
    Property KontoNr As Integer
    Property TabID As String = ""
    Property Typ As Integer
End Class
