Imports Newtonsoft.Json
Imports Xunit

''' <summary>
''' German TSE signing of the till postings (Companys.SignaturUnit 2): the requests that
''' clsTSE_SignaturDE puts into TSESIGNATUR, answered here as the signature program answers them
''' (Erledigt, signature in INFORMATION, transaction number in TSEID) while the program waits.
''' </summary>
<Collection("DalmeLin")>
Public Class SignaturTests
    Implements IDisposable

    ''' <summary>
    ''' A Windows Forms timer stands in for the signature program. Its Tick runs on this thread's
    ''' message loop, so answers can only arrive while the code under test processes window messages
    ''' as it waits.
    ''' </summary>
    Private WithEvents Signaturprogramm As New Windows.Forms.Timer With {.Interval = 50}

    Public Sub New()
        ' Each test gets its own data folder, and the company is set to SignaturDE so that the
        ' till import takes the German signing path.
        StarteProgramm(ClsFuncLib.eSignaturUnit.SignaturDE)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer is disposed before BeendeProgramm closes ConSig, so no later tick can query a
        ' closed signature connection.
        Signaturprogramm.Dispose()
        BeendeProgramm()
    End Sub

    ''' <summary>Answers each request that was handed over (OK) and is not yet done, as 026's FrmSignatur does.</summary>
    Private Sub Antworte(ByVal sender As Object, ByVal e As EventArgs) Handles Signaturprogramm.Tick
        ' A row answered here gets Erledigt=True and so drops out of every later tick. A request
        ' that is not yet handed over (OK=False) is left alone.
        For Each r As DataRow In ConSig.TableRead("t", "SELECT ID FROM TSESIGNATUR WHERE OK=True AND Erledigt=False").Rows
            Dim ID As Integer = CInt(r(0))
            ' The values bind in order to the "?" placeholders. Signature and counter come from
            ' the row ID, so request 1 is answered "Signatur 1" with counter "1". Every request
            ' gets transaction "17", serial "TSE-1" and the same time.
            ConSig.ExecuteNQ("UPDATE TSESIGNATUR SET TSEID=?, SerialNumber=?, Caption=?, Status=?, Information=?, TSEDATE=?, TSECOUNTER=?, Erledigt=? WHERE ID=?",
                                               "17", "TSE-1", "", 0, "Signatur " & ID, "2024-05-17T10:00:00", ID.ToString, True, ID)
        Next
    End Sub

    <Fact>
    Public Sub NewAccountStartsATransactionAndItsChargesAreSentToTheSignatureQueue()
        ' The till section maps item 1 to article BAR with the text Getränke, and that text comes
        ' back in the signed content.
        INISetValue(mIniDateinameKasse, "CashRegisterNo00", "Umsatz", "1")
        INISetValue(mIniDateinameKasse, "CashRegisterNo00", "Item1", "BAR")
        INISetValue(mIniDateinameKasse, "CashRegisterNo00", "Text1", "Getränke")
        ' One fixed-width posting line carrying 101, 1 and 12.50, followed by the working date as
        ' yyyyMMdd.
        Dim Datei As String = SchreibeDatei("OSUMSATZ.DAT", "  101         1      12.50      0.00      0.00      0.00" & Arbeitsdatum.ToString("yyyyMMdd") & "00 ")
        ' The timer starts just before the import, so the requests written during ReadFile are
        ' answered while it waits.
        Signaturprogramm.Start()

        Assert.Equal(0, New clsResigoPOSUniversal().ReadFile(Datei))

        ' Only one account exists after the import, so row 0 is the one it opened.
        Dim Konto As Integer = CInt(Lies("SELECT KontoID FROM Konten").Rows(0)(0))
        Dim Anfragen As DataTable = ConSig.TableRead("t", "SELECT Signatur, BelegType, DBType FROM TSESIGNATUR ORDER BY ID")
        ' Exactly two requests are expected, the start of the transaction and one update.
        Assert.Equal(2, Anfragen.Rows.Count)
        ' First the transaction of the new account is started ...
        Dim Start = JsonConvert.DeserializeObject(Of clsTSE_SignaturDE.clsTSEContentClass)(CStr(Anfragen.Rows(0)("Signatur")))
        ' BelegType holds the eTseTransaction value of the request.
        Assert.Equal(CInt(clsTSE_SignaturDE.eTseTransaction.StartWait), CInt(Anfragen.Rows(0)("BelegType")))
        Assert.Equal("Bestellung-V1", Start.ProcessType)
        ' The answer to request 1 is copied into KontenSignatur: TSEID becomes TSETransID,
        ' INFORMATION becomes TSESignatur and TSEDATE becomes TSEBegin.
        Dim Signatur As DataRow = Lies("SELECT TSETransID, TSESignatur, TSESerialNumber, TSEBegin FROM KontenSignatur WHERE KontoID=?", Konto).Rows(0)
        Assert.Equal("17", Signatur("TSETransID"))
        Assert.Equal("Signatur 1", Signatur("TSESignatur"))
        Assert.Equal("2024-05-17T10:00:00", Signatur("TSEBegin"))
        ' ... then the charge goes into it: quantity;text;price.
        Dim Update = JsonConvert.DeserializeObject(Of clsTSE_SignaturDE.clsTSEContentClass)(CStr(Anfragen.Rows(1)("Signatur")))
        Assert.Equal(CInt(clsTSE_SignaturDE.eTseTransaction.Update), CInt(Anfragen.Rows(1)("BelegType")))
        ' The update carries the transaction number that the start answer returned.
        Assert.Equal("17", Update.TransactionNumber)
        Assert.Equal("1;""Getränke"";12.50" & vbCr, Update.Content)
        ' The posting is marked with TSESTATE 1 after signing.
        Assert.Equal(1, CInt(Lies("SELECT TSESTATE FROM Buchungen").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub WithNetPricesTheChargeIsSentWithItsVatToTheCent()
        Schreibe("UPDATE Companys SET Netto=?, Mwst1=?", True, 19)
        ' Cnf is built again so that the configuration sees the net prices and the 19 % just
        ' written. The one from StarteProgramm was read before this update.
        Cnf = New ClsConfiguration("01")
        INISetValue(mIniDateinameKasse, "CashRegisterNo00", "Umsatz", "1")
        INISetValue(mIniDateinameKasse, "CashRegisterNo00", "Item1", "BAR")
        INISetValue(mIniDateinameKasse, "CashRegisterNo00", "Text1", "Bankett")
        Dim Datei As String = SchreibeDatei("OSUMSATZ.DAT", "  101         1    3451.71      0.00      0.00      0.00" & Arbeitsdatum.ToString("yyyyMMdd") & "00 ")
        Signaturprogramm.Start()

        Assert.Equal(0, New clsResigoPOSUniversal().ReadFile(Datei))

        ' 3451.71 plus 19 % VAT of 655.8249 gives 4107.53.
        Dim Update = JsonConvert.DeserializeObject(Of clsTSE_SignaturDE.clsTSEContentClass)(CStr(ConSig.TableRead("t", "SELECT Signatur FROM TSESIGNATUR ORDER BY ID").Rows(1)(0)))
        ' 3451.71 + 655.8249 = 4107.5349, which rounds to 4107.53 at two places.
        Assert.Equal("1;""Bankett"";4107.53" & vbCr, Update.Content)
    End Sub

End Class
