Imports System.Globalization
Imports Xunit

''' <summary>PayPal's jobs, queued in PayPalList as the main program does, against the stand-in.</summary>
<Collection("PayPal")>
Public Class PayPalTests
    Implements IClassFixture(Of Stand)

    ''' <summary>
    ''' xUnit builds one Stand for the whole class, so all tests here share one running PayPal and
    ''' one service state, and each test works on IDs of its own.
    ''' </summary>
    Private ReadOnly S As Stand

    Public Sub New(ByVal s As Stand)
        Me.S = s
    End Sub

    ''' <summary>
    ''' Reads a member of a JSON object as JavaScriptSerializer returns it; a missing name throws
    ''' instead of giving Nothing.
    ''' </summary>
    Private Function Teil(ByVal Objekt As Object, ByVal Name As String) As Object
        Return CType(Objekt, Dictionary(Of String, Object))(Name)
    End Function

    <Fact>
    Public Sub RefundJobRefundsThePaymentAndIsMarkedDone()
        ' A blocked copy of the same refund is queued first, so the test can show that only the
        ' released job reaches the service.
        Dim Gesperrt As Integer = S.Auftrag(2, 7, "TX-1|INV-1", OK:=False)
        Dim ID As Integer = S.Auftrag(2, 7, "TX-1|INV-1")

        S.WarteAufAuftrag(ID)

        Dim Job() As String = S.Job(ID)
        Assert.Equal({"True", "False"}, Job.Take(2))
        Assert.Contains("""completed""", Job(2))
        ' Single also proves that the blocked job sent no second refund for TX-1.
        Dim Refund = S.Anfragen().Single(Function(a) CStr(a("path")).Contains("/TX-1/"))
        Assert.Equal("/v1/payments/sale/TX-1/refund/", Refund("path"))
        Assert.StartsWith("Bearer A", CStr(Refund("authorization")))
        Assert.Equal("refunded", Teil(Teil(S.Dienst()("sales"), "TX-1"), "state"))
        ' A job that is not released (OK False) stays untouched.
        Assert.Equal({"False", "False"}, S.Job(Gesperrt).Take(2))
    End Sub

    <Fact>
    Public Sub RefundOfAnUnknownPaymentIsMarkedAsError()
        ' The service knows only the sale TX-1, so TX-9 is refused: Error is True, Erledigt stays
        ' False, and the service's error text lands in Response.
        Dim ID As Integer = S.Auftrag(2, 7, "TX-9|INV-9")

        S.WarteAufAuftrag(ID)

        Dim Job() As String = S.Job(ID)
        Assert.Equal({"False", "True"}, Job.Take(2))
        Assert.Contains("INVALID_RESOURCE_ID", Job(2))
    End Sub

    <Fact>
    Public Sub InvoiceJobBillsTheAccountAndStaysUnpaid()
        Dim ID As Integer = S.Auftrag(1, 7, "T-1")

        S.WarteAufAuftrag(ID)

        ' The invoice holds the account's bookings but the cancelled one; the service takes no
        ' payment on its own, so the job fails with its answer.
        Dim Rechnung As Object = CType(S.Dienst()("invoices"), ArrayList).Cast(Of Object).Single()
        Assert.Equal("kasse@hotel.example", Teil(Rechnung, "merchantEmail"))
        ' Invariant culture with 0.## gives "12.5" and "80" whatever the machine's culture is; the
        ' cancelled Minibar booking must not appear.
        Dim Posten = CType(Teil(Rechnung, "items"), ArrayList).Cast(Of Object).Select(Function(p) String.Format(CultureInfo.InvariantCulture, "{0} {1:0.##} {2:0.##}", Teil(p, "name"), Teil(p, "quantity"), Teil(p, "unitPrice")))
        Assert.Equal({"Fruehstueck 2 12.5", "Zimmer 2 80"}, Posten)
        Assert.Equal("UNPAID", Teil(Rechnung, "status"))
        Dim Job() As String = S.Job(ID)
        Assert.Equal({"False", "True"}, Job.Take(2))
        Assert.Contains("PAYMENT_NOT_APPROVED", Job(2))
    End Sub

    <Fact>
    Public Sub OpenTabsAreSyncedIntoPayPalCustomer()
        ' Tabs are synced on PayPal's polling, so the test waits for the row instead of reading it
        ' once.
        S.WarteBis(Function() S.Lies("SELECT CustomerName FROM PayPalCustomer WHERE ID=?;", "T-1") = "Max Gast", "tab T-1")

        Assert.Equal(Stand.Foto, S.Lies("SELECT PhotoMemo FROM PayPalCustomer WHERE ID=?;", "T-1"))
        Assert.Equal("C-1", S.Lies("SELECT CustomerID FROM PayPalCustomer WHERE ID=?;", "T-1"))
        ' A tab the service no longer lists is dropped.
        S.WarteBis(Function() S.Lies("SELECT COUNT(*) FROM PayPalCustomer WHERE ID=?;", "T-0") = "0", "tab T-0 to go")
    End Sub

    <Fact>
    Public Sub TabWhosePhotoIsGoneIsSyncedAndPollingGoesOn()
        S.WarteBis(Function() S.Lies("SELECT CustomerName FROM PayPalCustomer WHERE ID=?;", "T-2") = "Eva Gast", "tab T-2")

        ' eva.png is missing from the service's photos, so the row is kept with an empty photo.
        Assert.Equal("", S.Lies("SELECT PhotoMemo FROM PayPalCustomer WHERE ID=?;", "T-2"))
    End Sub

    <Fact>
    Public Sub StartReportsTheLocationOpen()
        ' The service state starts with the location closed; only PayPal's start can make it open.
        S.WarteBis(Function() CStr(Teil(CType(S.Dienst()("locations"), ArrayList)(0), "availability")) = "open", "location L-1 open")
    End Sub

    <Fact>
    Public Sub OpeningKeepsTheLocationsStreetAndPosition()
        S.WarteBis(Function() S.Anfragen().Any(Function(a) CStr(a("method")) = "POST" AndAlso CStr(a("path")).EndsWith("/locations/L-1")), "location L-1 sent back")

        Dim Ort As Object = CType(S.Dienst()("locations"), ArrayList)(0)
        ' The street must stay the service's "Seestraße 1" rather than the Companys row's "Seeweg
        ' 1".
        Assert.Equal("Seestraße 1", Teil(Teil(Ort, "address"), "line1"))
        Assert.Equal(47.5037215D, CDec(Teil(Ort, "latitude")))
    End Sub

    <Fact>
    Public Sub StillPollsAfterSeveralTokenRefreshes()
        ' Tokens last one second, so four refreshes come quickly; a Typ 4 job afterwards shows the
        ' polling still works.
        S.WarteBis(Function() S.Anfragen().Where(Function(a) CStr(a("path")).EndsWith("/tokenservice")).Count >= 4, "four token refreshes")

        Dim ID As Integer = S.Auftrag(4, 7, "")
        S.WarteAufAuftrag(ID)
        Assert.Equal({"True", "False", "OK"}, S.Job(ID))
    End Sub
End Class

''' <summary>The job that ends PayPal, with a program of its own (one PayPal runs at a time).</summary>
<Collection("PayPal")>
Public Class PayPalEndeTests
    Implements IClassFixture(Of Stand)

    ''' <summary>
    ''' This class has its own fixture because a close job ends the program that other tests would
    ''' still need.
    ''' </summary>
    Private ReadOnly S As Stand

    Public Sub New(ByVal s As Stand)
        Me.S = s
    End Sub

    <Fact>
    Public Sub CloseJobReportsTheLocationClosedAndQuits()
        ' Waiting for "open" first makes the later "closed" a change that PayPal made.
        S.WarteBis(Function() CStr(CType(S.Dienst()("locations"), ArrayList)(0)("availability")) = "open", "location L-1 open")
        Dim ID As Integer = S.Auftrag(3, 0, "")

        Assert.True(S.WarteAufEnde(), "PayPal did not end")
        Assert.Equal({"True", "False"}, S.Job(ID).Take(2))
        Assert.Equal("closed", CType(S.Dienst()("locations"), ArrayList)(0)("availability"))
    End Sub
End Class
