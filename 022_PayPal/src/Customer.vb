''' <summary>
''' An open tab of the location as the payment service lists it, kept as a row of PayPalCustomer
''' (ID is the tab's ID; PhotoMemo holds the customer's photo as base64).
''' </summary>
Friend Class Customer
    Property ID As String = ""
    Property Status As String = ""
    Property CustomerID As String = ""
    Property UpdateDate As Date = MinDatum
    Property PhotoUrl As String = ""
    Property PhotoMemo As String = ""
    Property ExpirationDate As Date = MinDatum
    Property CreateDate As Date = MinDatum
    Property CustomerName As String = ""

    Friend Function Exists() As Boolean
        Return pp.ConDB.ExecuteSCInt("SELECT COUNT(*) FROM PayPalCustomer WHERE ID=?;", ID) > 0
    End Function

    Friend Sub Insert()
        Dim SQL As String = "INSERT INTO PayPalCustomer (ID, Status, CustomerID, UpdateDate, PhotoUrl, PhotoMemo, ExpirationDate, CreateDate, CustomerName) VALUES (?,?,?,?,?,?,?,?,?);"
        pp.ConDB.ExecuteNQ(SQL, ID, Status, CustomerID, UpdateDate, PhotoUrl, PhotoMemo, ExpirationDate, CreateDate, CustomerName)
    End Sub
End Class
